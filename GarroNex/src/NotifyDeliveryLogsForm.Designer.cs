using System;
using System.Collections.Generic;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinTabControl;
using GARRATO.WinForm.Controls;

namespace GarroNex
{
	partial class NotifyDeliveryLogsForm
	{
		#region Windows Form Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar r_Toolbar = new Infragistics.Win.UltraWinToolbars.UltraToolbar("ToolBar");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool pmtBalance = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("printt");
            Infragistics.Win.UltraWinToolbars.ButtonTool btnCopy = new Infragistics.Win.UltraWinToolbars.ButtonTool("copy");
            Infragistics.Win.UltraWinToolbars.ButtonTool btnCopyColumnHeader = new Infragistics.Win.UltraWinToolbars.ButtonTool("copy");
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ListTool pmtReports = new Infragistics.Win.UltraWinToolbars.ListTool("repbx");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool pmtExcel = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("printt");
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ListTool btnExexcel = new Infragistics.Win.UltraWinToolbars.ListTool("repbx");
            this.ugData = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.contextualContextMenu = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.ToolBar_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ToolBar_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ToolBar_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ToolBar_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.gdtpDateEdit = new GARRATO.WinForm.Controls.GZDateTimePicker();
            ((System.ComponentModel.ISupportInitialize)(this.ugData)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.contextualContextMenu)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gdtpDateEdit)).BeginInit();
            this.SuspendLayout();
            // 
            // ugData
            // 
            this.ugData.Cursor = System.Windows.Forms.Cursors.Default;
            this.ugData.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.AutoFixed;
            this.ugData.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.EntireRow;            
            this.ugData.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ugData.Location = new System.Drawing.Point(0, 26);
            this.ugData.Name = "ugData";
            this.ugData.Size = new System.Drawing.Size(536, 499);
            this.ugData.TabIndex = 1;
            this.ugData.Text = "Repair Orders";
            this.ugData.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.InitializeRow);
            this.ugData.AfterColPosChanged += new Infragistics.Win.UltraWinGrid.AfterColPosChangedEventHandler(this.GridAfterColPosChanged);
            this.ugData.MouseDown += new System.Windows.Forms.MouseEventHandler(this.GridMouseDown);
            // 
            // contextualContextMenu
            // 
            this.contextualContextMenu.DesignerFlags = 1;
            this.contextualContextMenu.DockWithinContainer = this;
            this.contextualContextMenu.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.contextualContextMenu.MdiMergeable = false;
            this.contextualContextMenu.ShowFullMenusDelay = 500;
            r_Toolbar.DockedColumn = 0;
            r_Toolbar.DockedRow = 0;
            r_Toolbar.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            pmtBalance,
            btnCopy});
            r_Toolbar.Text = "ToolBar";
            this.contextualContextMenu.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            r_Toolbar});
            this.contextualContextMenu.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.contextualContextMenu.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            this.contextualContextMenu.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            appearance6.Image = global::GarroNex.Properties.Resources.Refresh32;
            btnCopyColumnHeader.SharedPropsInternal.AppearancesLarge.Appearance = appearance6;
            appearance8.Image = global::GarroNex.Properties.Resources.Refresh16;
            btnCopyColumnHeader.SharedPropsInternal.AppearancesSmall.Appearance = appearance8;
            btnCopyColumnHeader.SharedPropsInternal.Caption = "copy";
            btnCopyColumnHeader.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
            pmtReports.DisplayCheckmark = false;
            appearance9.Image = global::GarroNex.Properties.Resources.Print32;
            pmtExcel.SharedPropsInternal.AppearancesLarge.Appearance = appearance9;
            appearance10.Image = global::GarroNex.Properties.Resources.Print16;
            pmtExcel.SharedPropsInternal.AppearancesSmall.Appearance = appearance10;
            pmtExcel.SharedPropsInternal.Caption = "printt";
            pmtExcel.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            pmtExcel.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            btnExexcel});
            this.contextualContextMenu.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            btnCopyColumnHeader,
            pmtReports,
            pmtExcel});
            this.contextualContextMenu.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.contextualContextMenu_ToolClick);
            // 
            // ToolBar_Left
            // 
            this.ToolBar_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ToolBar_Left.BackColor = System.Drawing.SystemColors.Control;
            this.ToolBar_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this.ToolBar_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ToolBar_Left.Location = new System.Drawing.Point(0, 26);
            this.ToolBar_Left.Name = "ToolBar_Left";
            this.ToolBar_Left.Size = new System.Drawing.Size(0, 499);
            this.ToolBar_Left.ToolbarsManager = this.contextualContextMenu;
            // 
            // ToolBar_Right
            // 
            this.ToolBar_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ToolBar_Right.BackColor = System.Drawing.SystemColors.Control;
            this.ToolBar_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this.ToolBar_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ToolBar_Right.Location = new System.Drawing.Point(536, 26);
            this.ToolBar_Right.Name = "ToolBar_Right";
            this.ToolBar_Right.Size = new System.Drawing.Size(0, 499);
            this.ToolBar_Right.ToolbarsManager = this.contextualContextMenu;
            // 
            // ToolBar_Top
            // 
            this.ToolBar_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ToolBar_Top.BackColor = System.Drawing.SystemColors.Control;
            this.ToolBar_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this.ToolBar_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ToolBar_Top.Location = new System.Drawing.Point(0, 0);
            this.ToolBar_Top.Name = "ToolBar_Top";
            this.ToolBar_Top.Size = new System.Drawing.Size(536, 26);
            this.ToolBar_Top.ToolbarsManager = this.contextualContextMenu;
            // 
            // ToolBar_Bottom
            // 
            this.ToolBar_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ToolBar_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this.ToolBar_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this.ToolBar_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ToolBar_Bottom.Location = new System.Drawing.Point(0, 525);
            this.ToolBar_Bottom.Name = "ToolBar_Bottom";
            this.ToolBar_Bottom.Size = new System.Drawing.Size(536, 0);
            this.ToolBar_Bottom.ToolbarsManager = this.contextualContextMenu;
            // 
            // gdtpDateEdit
            // 
            this.gdtpDateEdit.GZEnabled = true;
            this.gdtpDateEdit.GZReadOnly = false;
            this.gdtpDateEdit.Location = new System.Drawing.Point(259, 291);
            this.gdtpDateEdit.Name = "gdtpDateEdit";
            this.gdtpDateEdit.Size = new System.Drawing.Size(125, 24);
            this.gdtpDateEdit.TabIndex = 152;
            this.gdtpDateEdit.Visible = false;
            // 
            // NotifyDeliveryLogsForm
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(536, 525);
            this.ControlBox = false;
            this.Controls.Add(this.ugData);
            this.Controls.Add(this.gdtpDateEdit);
            this.Controls.Add(this.ToolBar_Left);
            this.Controls.Add(this.ToolBar_Right);
            this.Controls.Add(this.ToolBar_Bottom);
            this.Controls.Add(this.ToolBar_Top);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Name = "NotifyDeliveryLogsForm";
            this.Text = "NotifyDeliveryLogsForm";
            this.Load += new System.EventHandler(this.NotifyDeliveryLogsForm_Load);
            this.VisibleChanged += new System.EventHandler(this.NotifyDeliveryLogsForm_VisibleChanged);            
            this.Closing += new System.ComponentModel.CancelEventHandler(this.NotifyDeliveryLogsForm_Closing);            
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.ServiceBusForm_FormClosing);
            ((System.ComponentModel.ISupportInitialize)(this.ugData)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.contextualContextMenu)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gdtpDateEdit)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

		}
		#endregion

        private Infragistics.Win.UltraWinGrid.UltraGrid ugData;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ToolBar_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ToolBar_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ToolBar_Top;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ToolBar_Bottom;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager contextualContextMenu;
        private GARRATO.WinForm.Controls.GZDateTimePicker gdtpDateEdit;
        private System.ComponentModel.IContainer components = null;

	}
}
