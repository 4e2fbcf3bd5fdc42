using System;
using System.ComponentModel;
using System.Drawing;
using GARRATO.WinForm.Controls;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinToolTip;

using static GARRATO.GarroNex.BLL.AyaBizUtils;
using System.Collections.Generic;
using Microsoft.VisualBasic;

using static GarroNex.Util;

namespace GarroNex
{
	public partial class WorkorderFormLite : System.Windows.Forms.Form
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;

		private void InitializeComponent() 
		{
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("Main");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("ToolPrint");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolSaveExit");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolHistory");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolFollowup");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolClientNotes");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolAddWoNotes");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolOptions");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolDeleteSelectedItem");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolAddWoWorkorderItem");
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar2 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("Types");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolWorkorderTypes");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolWoStatus");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolPriorityManager");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolHistory");
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar3 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("Window");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolRateManager");
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar4 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("PrintToolbar");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool14 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolWoWorkorderItemPtU");
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar5 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("DateToolbar");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool15 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolRateManager");
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar6 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("LaborToolbar");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool16 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolAddUserToWob");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool17 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolSaveExit");
            Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool18 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolHistory");
            Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance22 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool19 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolAddWoNotes");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool20 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolAddWoWorkorderItem");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool21 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolClientNotes");
            Infragistics.Win.Appearance appearance23 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance24 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool22 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolDeleteSelectedItem");
            Infragistics.Win.Appearance appearance25 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance26 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool23 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolOptions");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool24 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolWoWorkorderItemPtU");
            Infragistics.Win.Appearance appearance27 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance28 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool25 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolWorkorderTypes");
            Infragistics.Win.Appearance appearance29 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance30 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool26 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolWoStatus");
            Infragistics.Win.Appearance appearance31 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance32 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool27 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolPriorityManager");
            Infragistics.Win.Appearance appearance33 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance34 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool28 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolRateManager");
            Infragistics.Win.Appearance appearance35 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance36 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool29 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolAddUserToWob");
            Infragistics.Win.Appearance appearance37 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance38 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("ToolPrint");
            Infragistics.Win.Appearance appearance39 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance40 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ListTool listTool1 = new Infragistics.Win.UltraWinToolbars.ListTool("ToolReportSelection");
            Infragistics.Win.UltraWinToolbars.ListTool listTool2 = new Infragistics.Win.UltraWinToolbars.ListTool("ToolReportSelection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool30 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolFollowup");
            Infragistics.Win.Appearance appearance41 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance42 = new Infragistics.Win.Appearance();
            this.clientPanel = new System.Windows.Forms.Panel();
            this.routeAndDatePanel = new System.Windows.Forms.Panel();
            this.tbxServiceRoutePrefix = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel15 = new Infragistics.Win.Misc.UltraLabel();
            this.tbxCustomertag = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.tbxServiceRoute = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel14 = new Infragistics.Win.Misc.UltraLabel();
            this.chbReportServiceRoute = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.dtpCompletion = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.datePanel = new System.Windows.Forms.Panel();
            this.ultraCombo4 = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.btnSecondaryUser = new Infragistics.Win.Misc.UltraButton();
            this.tbxSecondaryUser = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel13 = new Infragistics.Win.Misc.UltraLabel();
            this.primaryUserPanel = new System.Windows.Forms.Panel();
            this.ultraCombo2 = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.tbxUser = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel16 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel3 = new Infragistics.Win.Misc.UltraLabel();
            this.chbClientNotify = new System.Windows.Forms.CheckBox();
            this.tbxNotes = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.btnNotes = new Infragistics.Win.Misc.UltraButton();
            this.optionsPanel = new System.Windows.Forms.Panel();
            this.clientInfoPanel = new System.Windows.Forms.Panel();
            this.chbPartsOnOrder = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.chbLaborScheduled = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.chbBillable = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.customerInfoPanel = new System.Windows.Forms.Panel();
            this.ultraLabel23 = new Infragistics.Win.Misc.UltraLabel();
            this.dtpRequestedSD = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.tbxRequested = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel24 = new Infragistics.Win.Misc.UltraLabel();
            this.clientButtonPanel = new System.Windows.Forms.Panel();
            this.ultraCombo3 = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.btnClient = new Infragistics.Win.Misc.UltraButton();
            this.groupBoxQuoteStages = new System.Windows.Forms.Panel();
            this.dataGrid = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.mainPanel = new System.Windows.Forms.Panel();
            this.groupBoxWorkorderHistory = new System.Windows.Forms.Panel();
            this.ultraGrid7 = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.ultraPanel2 = new System.Windows.Forms.Panel();
            this.lbltest = new System.Windows.Forms.Label();
            this.btnHistoryRefresh = new System.Windows.Forms.Button();
            this.btnHistoryNew = new System.Windows.Forms.Button();
            this.dataGrid1 = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.dataGrid2 = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.errorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this.helpProvider = new System.Windows.Forms.HelpProvider();
            this.ultraToolTipManager = new Infragistics.Win.UltraWinToolTip.UltraToolTipManager(this.components);
            this.leftDockArea = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsManager1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.rightDockArea = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.topDockArea = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.bottomDockArea = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.clientPanel.SuspendLayout();
            this.routeAndDatePanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.tbxServiceRoutePrefix)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxCustomertag)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxServiceRoute)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chbReportServiceRoute)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dtpCompletion)).BeginInit();
            this.datePanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCombo4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxSecondaryUser)).BeginInit();
            this.primaryUserPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCombo2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxUser)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxNotes)).BeginInit();
            this.optionsPanel.SuspendLayout();
            this.clientInfoPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.chbPartsOnOrder)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chbLaborScheduled)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chbBillable)).BeginInit();
            this.customerInfoPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dtpRequestedSD)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxRequested)).BeginInit();
            this.clientButtonPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCombo3)).BeginInit();
            this.groupBoxQuoteStages.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGrid)).BeginInit();
            this.mainPanel.SuspendLayout();
            this.groupBoxWorkorderHistory.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGrid7)).BeginInit();
            this.ultraPanel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGrid1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGrid2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).BeginInit();
            this.SuspendLayout();
            // 
            // clientPanel
            // 
            this.clientPanel.Controls.Add(this.routeAndDatePanel);
            this.clientPanel.Controls.Add(this.datePanel);
            this.clientPanel.Controls.Add(this.primaryUserPanel);
            this.clientPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.clientPanel.Location = new System.Drawing.Point(0, 0);
            this.clientPanel.Name = "clientPanel";
            this.clientPanel.Size = new System.Drawing.Size(1016, 111);
            this.clientPanel.TabIndex = 0;
            this.clientPanel.SizeChanged += new System.EventHandler(this.Workorder_FormShown);
            // 
            // routeAndDatePanel
            // 
            this.routeAndDatePanel.Controls.Add(this.tbxServiceRoutePrefix);
            this.routeAndDatePanel.Controls.Add(this.ultraLabel15);
            this.routeAndDatePanel.Controls.Add(this.tbxCustomertag);
            this.routeAndDatePanel.Controls.Add(this.tbxServiceRoute);
            this.routeAndDatePanel.Controls.Add(this.ultraLabel2);
            this.routeAndDatePanel.Controls.Add(this.ultraLabel14);
            this.routeAndDatePanel.Controls.Add(this.chbReportServiceRoute);
            this.routeAndDatePanel.Controls.Add(this.dtpCompletion);
            this.routeAndDatePanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.routeAndDatePanel.Location = new System.Drawing.Point(586, 0);
            this.routeAndDatePanel.Name = "routeAndDatePanel";
            this.routeAndDatePanel.Size = new System.Drawing.Size(430, 111);
            this.routeAndDatePanel.TabIndex = 2;
            // 
            // tbxServiceRoutePrefix
            // 
            this.tbxServiceRoutePrefix.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.tbxServiceRoutePrefix.Location = new System.Drawing.Point(325, 65);
            this.tbxServiceRoutePrefix.Name = "tbxServiceRoutePrefix";
            this.tbxServiceRoutePrefix.Size = new System.Drawing.Size(48, 21);
            this.tbxServiceRoutePrefix.TabIndex = 153;
            // 
            // ultraLabel15
            // 
            this.ultraLabel15.Location = new System.Drawing.Point(0, 65);
            this.ultraLabel15.Name = "ultraLabel15";
            this.ultraLabel15.Size = new System.Drawing.Size(69, 19);
            this.ultraLabel15.TabIndex = 154;
            this.ultraLabel15.Tag = "";
            this.ultraLabel15.Text = "Route prefix:";
            this.ultraLabel15.WrapText = false;
            // 
            // tbxCustomertag
            // 
            this.tbxCustomertag.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.tbxCustomertag.Location = new System.Drawing.Point(325, 45);
            this.tbxCustomertag.Name = "tbxCustomertag";
            this.tbxCustomertag.Size = new System.Drawing.Size(48, 21);
            this.tbxCustomertag.TabIndex = 1;
            // 
            // tbxServiceRoute
            // 
            this.tbxServiceRoute.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.tbxServiceRoute.Location = new System.Drawing.Point(325, 26);
            this.tbxServiceRoute.Name = "tbxServiceRoute";
            this.tbxServiceRoute.Size = new System.Drawing.Size(48, 21);
            this.tbxServiceRoute.TabIndex = 2;
            // 
            // ultraLabel2
            // 
            this.ultraLabel2.Location = new System.Drawing.Point(0, 26);
            this.ultraLabel2.Name = "ultraLabel2";
            this.ultraLabel2.Size = new System.Drawing.Size(69, 19);
            this.ultraLabel2.TabIndex = 149;
            this.ultraLabel2.Tag = "";
            this.ultraLabel2.Text = "Route number:";
            this.ultraLabel2.WrapText = false;
            // 
            // ultraLabel14
            // 
            this.ultraLabel14.Location = new System.Drawing.Point(0, 45);
            this.ultraLabel14.Name = "ultraLabel14";
            this.ultraLabel14.Size = new System.Drawing.Size(69, 19);
            this.ultraLabel14.TabIndex = 152;
            this.ultraLabel14.Tag = "";
            this.ultraLabel14.Text = "Customer ref:";
            this.ultraLabel14.WrapText = false;
            // 
            // chbReportServiceRoute
            // 
            this.chbReportServiceRoute.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.chbReportServiceRoute.Checked = true;
            this.chbReportServiceRoute.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chbReportServiceRoute.Location = new System.Drawing.Point(0, 83);
            this.chbReportServiceRoute.Name = "chbReportServiceRoute";
            this.chbReportServiceRoute.Size = new System.Drawing.Size(423, 19);
            this.chbReportServiceRoute.TabIndex = 0;
            this.chbReportServiceRoute.Tag = "";
            this.chbReportServiceRoute.Text = "Use service route/customer ref on reports";
            // 
            // dtpCompletion
            // 
            this.dtpCompletion.GZEnabled = true;
            this.dtpCompletion.GZReadOnly = false;
            this.dtpCompletion.Location = new System.Drawing.Point(230, 0);
            this.dtpCompletion.Name = "dtpCompletion";
            this.dtpCompletion.Size = new System.Drawing.Size(39, 21);
            this.dtpCompletion.TabIndex = 150;
            this.dtpCompletion.Visible = false;
            // 
            // datePanel
            // 
            this.datePanel.BackColor = System.Drawing.SystemColors.Control;
            this.datePanel.Controls.Add(this.ultraCombo4);
            this.datePanel.Controls.Add(this.btnSecondaryUser);
            this.datePanel.Controls.Add(this.tbxSecondaryUser);
            this.datePanel.Controls.Add(this.ultraLabel13);
            this.datePanel.Dock = System.Windows.Forms.DockStyle.Left;
            this.datePanel.Location = new System.Drawing.Point(278, 0);
            this.datePanel.Name = "datePanel";
            this.datePanel.Size = new System.Drawing.Size(308, 111);
            this.datePanel.TabIndex = 1;
            // 
            // ultraCombo4
            // 
            this.ultraCombo4.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.ultraCombo4.Location = new System.Drawing.Point(202, 81);
            this.ultraCombo4.Name = "ultraCombo4";
            this.ultraCombo4.Size = new System.Drawing.Size(105, 21);
            this.ultraCombo4.TabIndex = 3;
            this.ultraCombo4.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.LoadTaxCodeList);
            // 
            // btnSecondaryUser
            // 
            appearance1.TextHAlignAsString = "Left";
            this.btnSecondaryUser.Appearance = appearance1;
            this.btnSecondaryUser.Location = new System.Drawing.Point(0, 77);
            this.btnSecondaryUser.Name = "btnSecondaryUser";
            this.btnSecondaryUser.Size = new System.Drawing.Size(106, 25);
            this.btnSecondaryUser.TabIndex = 4;
            this.btnSecondaryUser.Tag = "";
            this.btnSecondaryUser.Text = "Add &tech";
            this.btnSecondaryUser.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnSecondaryUser.WrapText = false;
            this.btnSecondaryUser.Click += new System.EventHandler(this.StatusEdit_Click);
            // 
            // tbxSecondaryUser
            // 
            this.tbxSecondaryUser.Anchor = System.Windows.Forms.AnchorStyles.Top;
            appearance18.BackGradientStyle = Infragistics.Win.GradientStyle.None;
            this.tbxSecondaryUser.Appearance = appearance18;
            this.tbxSecondaryUser.Location = new System.Drawing.Point(202, 28);
            this.tbxSecondaryUser.Name = "tbxSecondaryUser";
            this.tbxSecondaryUser.Size = new System.Drawing.Size(105, 21);
            this.tbxSecondaryUser.TabIndex = 0;
            // 
            // ultraLabel13
            // 
            this.ultraLabel13.Location = new System.Drawing.Point(0, 28);
            this.ultraLabel13.Name = "ultraLabel13";
            this.ultraLabel13.Size = new System.Drawing.Size(202, 18);
            this.ultraLabel13.TabIndex = 153;
            this.ultraLabel13.Tag = "";
            this.ultraLabel13.Text = "Secondary tech to labor:";
            this.ultraLabel13.WrapText = false;
            // 
            // primaryUserPanel
            // 
            this.primaryUserPanel.AutoScroll = true;
            this.primaryUserPanel.Controls.Add(this.ultraCombo2);
            this.primaryUserPanel.Controls.Add(this.ultraLabel1);
            this.primaryUserPanel.Controls.Add(this.tbxUser);
            this.primaryUserPanel.Controls.Add(this.ultraLabel16);
            this.primaryUserPanel.Controls.Add(this.ultraLabel3);
            this.primaryUserPanel.Controls.Add(this.chbClientNotify);
            this.primaryUserPanel.Controls.Add(this.tbxNotes);
            this.primaryUserPanel.Controls.Add(this.btnNotes);
            this.primaryUserPanel.Dock = System.Windows.Forms.DockStyle.Left;
            this.primaryUserPanel.Location = new System.Drawing.Point(0, 0);
            this.primaryUserPanel.Name = "primaryUserPanel";
            this.primaryUserPanel.Size = new System.Drawing.Size(278, 111);
            this.primaryUserPanel.TabIndex = 0;
            // 
            // ultraCombo2
            // 
            this.ultraCombo2.AllowEmptySelection = false;
            this.ultraCombo2.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.ultraCombo2.Location = new System.Drawing.Point(195, 80);
            this.ultraCombo2.Name = "ultraCombo2";
            this.ultraCombo2.Size = new System.Drawing.Size(80, 21);
            this.ultraCombo2.TabIndex = 156;
            this.ultraCombo2.Visible = false;
            this.ultraCombo2.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.LoadCategoryList);
            // 
            // ultraLabel1
            // 
            this.ultraLabel1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel1.Location = new System.Drawing.Point(3, 80);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new System.Drawing.Size(120, 16);
            this.ultraLabel1.TabIndex = 157;
            this.ultraLabel1.Tag = "";
            this.ultraLabel1.Text = "Create proj's w/stage:";
            this.ultraLabel1.Visible = false;
            this.ultraLabel1.WrapText = false;
            // 
            // tbxUser
            // 
            this.tbxUser.Anchor = System.Windows.Forms.AnchorStyles.Top;
            appearance10.BackGradientStyle = Infragistics.Win.GradientStyle.None;
            this.tbxUser.Appearance = appearance10;
            this.tbxUser.Location = new System.Drawing.Point(201, 56);
            this.tbxUser.Name = "tbxUser";
            this.tbxUser.Size = new System.Drawing.Size(74, 21);
            this.tbxUser.TabIndex = 154;
            this.tbxUser.Visible = false;
            // 
            // ultraLabel16
            // 
            this.ultraLabel16.Font = new System.Drawing.Font("Tahoma", 11F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraLabel16.Location = new System.Drawing.Point(3, 12);
            this.ultraLabel16.Name = "ultraLabel16";
            this.ultraLabel16.Size = new System.Drawing.Size(250, 45);
            this.ultraLabel16.TabIndex = 151;
            this.ultraLabel16.Tag = "";
            this.ultraLabel16.Text = "Primary tech scheduled/prime labor for this service (required): ";
            this.ultraLabel16.Visible = false;
            // 
            // ultraLabel3
            // 
            this.ultraLabel3.Location = new System.Drawing.Point(3, 56);
            this.ultraLabel3.Name = "ultraLabel3";
            this.ultraLabel3.Size = new System.Drawing.Size(168, 18);
            this.ultraLabel3.TabIndex = 155;
            this.ultraLabel3.Tag = "";
            this.ultraLabel3.Text = "(If blank, no project created.)";
            this.ultraLabel3.Visible = false;
            this.ultraLabel3.WrapText = false;
            // 
            // chbClientNotify
            // 
            this.chbClientNotify.Location = new System.Drawing.Point(-67, -120);
            this.chbClientNotify.Name = "chbClientNotify";
            this.chbClientNotify.Size = new System.Drawing.Size(67, 120);
            this.chbClientNotify.TabIndex = 148;
            // 
            // tbxNotes
            // 
            this.tbxNotes.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tbxNotes.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbxNotes.Location = new System.Drawing.Point(0, 28);
            this.tbxNotes.Multiline = true;
            this.tbxNotes.Name = "tbxNotes";
            this.tbxNotes.ReadOnly = true;
            this.tbxNotes.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.tbxNotes.Size = new System.Drawing.Size(276, 74);
            this.tbxNotes.TabIndex = 147;
            this.tbxNotes.Enter += new System.EventHandler(this.NameBox_Enter);
            this.tbxNotes.Leave += new System.EventHandler(this.NameBox_Leave);
            // 
            // btnNotes
            // 
            this.btnNotes.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            appearance8.TextHAlignAsString = "Left";
            this.btnNotes.Appearance = appearance8;
            this.btnNotes.ButtonStyle = Infragistics.Win.UIElementButtonStyle.PopupBorderless;
            this.btnNotes.Location = new System.Drawing.Point(0, 0);
            this.btnNotes.Name = "btnNotes";
            this.btnNotes.Size = new System.Drawing.Size(276, 24);
            this.btnNotes.TabIndex = 146;
            this.btnNotes.Tag = "";
            this.btnNotes.Text = "Workorder No&tes";
            this.btnNotes.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnNotes.WrapText = false;
            this.btnNotes.Click += new System.EventHandler(this.CategoryEdit_Click);
            // 
            // optionsPanel
            // 
            this.optionsPanel.Controls.Add(this.clientInfoPanel);
            this.optionsPanel.Controls.Add(this.customerInfoPanel);
            this.optionsPanel.Controls.Add(this.clientButtonPanel);
            this.optionsPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.optionsPanel.Location = new System.Drawing.Point(0, 111);
            this.optionsPanel.Name = "optionsPanel";
            this.optionsPanel.Size = new System.Drawing.Size(1016, 65);
            this.optionsPanel.TabIndex = 2;
            this.optionsPanel.Visible = false;
            this.optionsPanel.SizeChanged += new System.EventHandler(this.ServiceSubForm_FormShown);
            // 
            // clientInfoPanel
            // 
            this.clientInfoPanel.BackColor = System.Drawing.SystemColors.Control;
            this.clientInfoPanel.Controls.Add(this.chbPartsOnOrder);
            this.clientInfoPanel.Controls.Add(this.chbLaborScheduled);
            this.clientInfoPanel.Controls.Add(this.chbBillable);
            this.clientInfoPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.clientInfoPanel.Location = new System.Drawing.Point(586, 0);
            this.clientInfoPanel.Name = "clientInfoPanel";
            this.clientInfoPanel.Size = new System.Drawing.Size(430, 65);
            this.clientInfoPanel.TabIndex = 2;
            // 
            // chbPartsOnOrder
            // 
            this.chbPartsOnOrder.BackColor = System.Drawing.SystemColors.Control;
            this.chbPartsOnOrder.BackColorInternal = System.Drawing.SystemColors.Control;
            this.chbPartsOnOrder.Checked = true;
            this.chbPartsOnOrder.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chbPartsOnOrder.Location = new System.Drawing.Point(0, 22);
            this.chbPartsOnOrder.Name = "chbPartsOnOrder";
            this.chbPartsOnOrder.Size = new System.Drawing.Size(154, 18);
            this.chbPartsOnOrder.TabIndex = 155;
            this.chbPartsOnOrder.TabStop = false;
            this.chbPartsOnOrder.Tag = "";
            this.chbPartsOnOrder.Text = "Parts to be ordered";
            this.chbPartsOnOrder.Visible = false;
            this.chbPartsOnOrder.CheckedChanged += new System.EventHandler(this._ctrl_ButtonInvoicedByUser_CheckedChanged);
            // 
            // chbLaborScheduled
            // 
            this.chbLaborScheduled.Checked = true;
            this.chbLaborScheduled.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chbLaborScheduled.Location = new System.Drawing.Point(0, 23);
            this.chbLaborScheduled.Name = "chbLaborScheduled";
            this.chbLaborScheduled.Size = new System.Drawing.Size(154, 18);
            this.chbLaborScheduled.TabIndex = 154;
            this.chbLaborScheduled.TabStop = false;
            this.chbLaborScheduled.Tag = "";
            this.chbLaborScheduled.Text = "Labor scheduled";
            this.chbLaborScheduled.CheckedChanged += new System.EventHandler(this._ctrl_ButtonClosedByUser_ValueChanged);
            // 
            // chbBillable
            // 
            this.chbBillable.Checked = true;
            this.chbBillable.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chbBillable.Location = new System.Drawing.Point(0, 0);
            this.chbBillable.Name = "chbBillable";
            this.chbBillable.Size = new System.Drawing.Size(154, 18);
            this.chbBillable.TabIndex = 153;
            this.chbBillable.Tag = "";
            this.chbBillable.Text = "Customer chargable";
            this.chbBillable.CheckedChanged += new System.EventHandler(this._ctrl_Chk_ServiceCompleted_CheckedChanged);
            // 
            // customerInfoPanel
            // 
            this.customerInfoPanel.BackColor = System.Drawing.SystemColors.Control;
            this.customerInfoPanel.Controls.Add(this.ultraLabel23);
            this.customerInfoPanel.Controls.Add(this.dtpRequestedSD);
            this.customerInfoPanel.Controls.Add(this.tbxRequested);
            this.customerInfoPanel.Controls.Add(this.ultraLabel24);
            this.customerInfoPanel.Dock = System.Windows.Forms.DockStyle.Left;
            this.customerInfoPanel.Location = new System.Drawing.Point(278, 0);
            this.customerInfoPanel.Name = "customerInfoPanel";
            this.customerInfoPanel.Size = new System.Drawing.Size(308, 65);
            this.customerInfoPanel.TabIndex = 1;
            // 
            // ultraLabel23
            // 
            this.ultraLabel23.Location = new System.Drawing.Point(3, 32);
            this.ultraLabel23.Name = "ultraLabel23";
            this.ultraLabel23.Size = new System.Drawing.Size(211, 18);
            this.ultraLabel23.TabIndex = 146;
            this.ultraLabel23.Tag = "";
            this.ultraLabel23.Text = "PM scheduled completion:";
            this.ultraLabel23.WrapText = false;
            // 
            // dtpRequestedSD
            // 
            this.dtpRequestedSD.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.dtpRequestedSD.DateTime = new System.DateTime(2009, 10, 19, 0, 0, 0, 0);
            this.dtpRequestedSD.GZEnabled = true;
            this.dtpRequestedSD.GZReadOnly = false;
            this.dtpRequestedSD.Location = new System.Drawing.Point(243, 32);
            this.dtpRequestedSD.Name = "dtpRequestedSD";
            this.dtpRequestedSD.Size = new System.Drawing.Size(67, 21);
            this.dtpRequestedSD.TabIndex = 145;
            this.dtpRequestedSD.Value = new System.DateTime(2009, 10, 19, 0, 0, 0, 0);
            // 
            // tbxRequested
            // 
            this.tbxRequested.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.tbxRequested.Location = new System.Drawing.Point(240, 0);
            this.tbxRequested.Name = "tbxRequested";
            this.tbxRequested.Size = new System.Drawing.Size(67, 21);
            this.tbxRequested.TabIndex = 0;
            // 
            // ultraLabel24
            // 
            this.ultraLabel24.Location = new System.Drawing.Point(0, 0);
            this.ultraLabel24.Name = "ultraLabel24";
            this.ultraLabel24.Size = new System.Drawing.Size(221, 18);
            this.ultraLabel24.TabIndex = 143;
            this.ultraLabel24.Tag = "";
            this.ultraLabel24.Text = "Date requested by customer:";
            this.ultraLabel24.WrapText = false;
            // 
            // clientButtonPanel
            // 
            this.clientButtonPanel.BackColor = System.Drawing.SystemColors.Control;
            this.clientButtonPanel.Controls.Add(this.ultraCombo3);
            this.clientButtonPanel.Controls.Add(this.btnClient);
            this.clientButtonPanel.Dock = System.Windows.Forms.DockStyle.Left;
            this.clientButtonPanel.Location = new System.Drawing.Point(0, 0);
            this.clientButtonPanel.Name = "clientButtonPanel";
            this.clientButtonPanel.Size = new System.Drawing.Size(278, 65);
            this.clientButtonPanel.TabIndex = 0;
            // 
            // ultraCombo3
            // 
            this.ultraCombo3.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.ultraCombo3.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
            this.ultraCombo3.Location = new System.Drawing.Point(173, 0);
            this.ultraCombo3.Name = "ultraCombo3";
            this.ultraCombo3.Size = new System.Drawing.Size(105, 21);
            this.ultraCombo3.TabIndex = 0;
            // 
            // btnClient
            // 
            appearance7.TextHAlignAsString = "Left";
            this.btnClient.Appearance = appearance7;
            this.btnClient.Location = new System.Drawing.Point(0, 0);
            this.btnClient.Name = "btnClient";
            this.btnClient.Size = new System.Drawing.Size(106, 24);
            this.btnClient.TabIndex = 1;
            this.btnClient.Tag = "";
            this.btnClient.Text = "Customer &list";
            this.btnClient.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnClient.WrapText = false;
            this.btnClient.Click += new System.EventHandler(this.ClientInfo_Click);
            // 
            // groupBoxQuoteStages
            // 
            this.groupBoxQuoteStages.Controls.Add(this.dataGrid);
            this.groupBoxQuoteStages.Dock = System.Windows.Forms.DockStyle.Top;
            this.groupBoxQuoteStages.Location = new System.Drawing.Point(0, 176);
            this.groupBoxQuoteStages.Name = "groupBoxQuoteStages";
            this.groupBoxQuoteStages.Size = new System.Drawing.Size(1016, 100);
            this.groupBoxQuoteStages.TabIndex = 5;
            // 
            // dataGrid
            // 
            this.dataGrid.Cursor = System.Windows.Forms.Cursors.Hand;
            appearance12.FontData.BoldAsString = "False";
            appearance12.TextHAlignAsString = "Left";
            this.dataGrid.DisplayLayout.CaptionAppearance = appearance12;
            this.dataGrid.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single;
            this.dataGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dataGrid.Location = new System.Drawing.Point(0, 0);
            this.dataGrid.Name = "dataGrid";
            this.dataGrid.Size = new System.Drawing.Size(1016, 100);
            this.dataGrid.TabIndex = 0;
            this.dataGrid.Text = "Quote stages for this project phase";
            this.dataGrid.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.ny_InitializeRow);
            this.dataGrid.AfterRowResize += new Infragistics.Win.UltraWinGrid.RowEventHandler(this.OnMainNoteRowResize);
            this.dataGrid.BeforeRowActivate += new Infragistics.Win.UltraWinGrid.RowEventHandler(this.ny_AfterRowActivate);
            this.dataGrid.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.ny_ClickCell);
            this.dataGrid.BeforeAutoSizeEdit += new Infragistics.Win.UltraWinGrid.CancelableAutoSizeEditEventHandler(this.ny_CancelAutoSizeEdit);
            this.dataGrid.BeforeRowInsert += new Infragistics.Win.UltraWinGrid.BeforeRowInsertEventHandler(this.ny_BeforeRowInsert);
            this.dataGrid.BeforeRowsDeleted += new Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventHandler(this.ny_BeforeRowsDeleted);
            this.dataGrid.MouseEnterElement += new Infragistics.Win.UIElementEventHandler(this.ny_MouseEnterElement);
            this.dataGrid.Enter += new System.EventHandler(this.DisplayToolbar);
            this.dataGrid.MouseDown += new System.Windows.Forms.MouseEventHandler(this.ny_MouseDown);
            // 
            // mainPanel
            // 
            this.mainPanel.Controls.Add(this.groupBoxWorkorderHistory);
            this.mainPanel.Controls.Add(this.dataGrid1);
            this.mainPanel.Controls.Add(this.dataGrid2);
            this.mainPanel.Controls.Add(this.groupBoxQuoteStages);
            this.mainPanel.Controls.Add(this.optionsPanel);
            this.mainPanel.Controls.Add(this.clientPanel);
            this.mainPanel.Cursor = System.Windows.Forms.Cursors.Default;
            this.mainPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.mainPanel.Location = new System.Drawing.Point(0, 0);
            this.mainPanel.Name = "mainPanel";
            this.mainPanel.Size = new System.Drawing.Size(1016, 885);
            this.mainPanel.TabIndex = 0;
            // 
            // groupBoxWorkorderHistory
            // 
            this.groupBoxWorkorderHistory.Controls.Add(this.ultraGrid7);
            this.groupBoxWorkorderHistory.Controls.Add(this.ultraPanel2);
            this.groupBoxWorkorderHistory.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBoxWorkorderHistory.Location = new System.Drawing.Point(0, 446);
            this.groupBoxWorkorderHistory.Name = "groupBoxWorkorderHistory";
            this.groupBoxWorkorderHistory.Size = new System.Drawing.Size(1016, 439);
            this.groupBoxWorkorderHistory.TabIndex = 18;
            // 
            // ultraGrid7
            // 
            this.ultraGrid7.Cursor = System.Windows.Forms.Cursors.Default;
            appearance4.FontData.BoldAsString = "False";
            appearance4.TextHAlignAsString = "Left";
            this.ultraGrid7.DisplayLayout.CaptionAppearance = appearance4;
            this.ultraGrid7.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.ultraGrid7.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraGrid7.Location = new System.Drawing.Point(0, 20);
            this.ultraGrid7.Name = "ultraGrid7";
            this.ultraGrid7.Size = new System.Drawing.Size(1016, 419);
            this.ultraGrid7.TabIndex = 2;
            this.ultraGrid7.Text = "Service history";
            this.ultraGrid7.AfterCellUpdate += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.LaborChanged);
            this.ultraGrid7.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this._uWorkItems_InitializeLayout);
            this.ultraGrid7.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this._uWorkItems_InitializeRow);
            this.ultraGrid7.AfterRowsDeleted += new System.EventHandler(this.LaborChanged);
            this.ultraGrid7.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.OnHistoryNoteClickCellButton);
            this.ultraGrid7.BeforeRowInsert += new Infragistics.Win.UltraWinGrid.BeforeRowInsertEventHandler(this._uWorkItems_BeforeRowInsert);
            this.ultraGrid7.MouseEnterElement += new Infragistics.Win.UIElementEventHandler(this._uWorkItems_MouseEnterElement);
            this.ultraGrid7.Enter += new System.EventHandler(this.DisplayDetailsToolbar);
            // 
            // ultraPanel2
            // 
            this.ultraPanel2.Controls.Add(this.lbltest);
            this.ultraPanel2.Controls.Add(this.btnHistoryRefresh);
            this.ultraPanel2.Controls.Add(this.btnHistoryNew);
            this.ultraPanel2.Dock = System.Windows.Forms.DockStyle.Top;
            this.ultraPanel2.Location = new System.Drawing.Point(0, 0);
            this.ultraPanel2.Name = "ultraPanel2";
            this.ultraPanel2.Size = new System.Drawing.Size(1016, 20);
            this.ultraPanel2.TabIndex = 7;
            // 
            // lbltest
            // 
            this.lbltest.AutoSize = true;
            this.lbltest.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lbltest.Location = new System.Drawing.Point(44, 4);
            this.lbltest.Name = "lbltest";
            this.lbltest.Size = new System.Drawing.Size(177, 13);
            this.lbltest.TabIndex = 4;
            this.lbltest.Text = "Service history";
            // 
            // btnHistoryRefresh
            // 
            this.btnHistoryRefresh.FlatAppearance.BorderSize = 0;
            this.btnHistoryRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnHistoryRefresh.Image = global::GarroNex.Properties.Resources.Refresh16;
            this.btnHistoryRefresh.Location = new System.Drawing.Point(22, 0);
            this.btnHistoryRefresh.Name = "btnHistoryRefresh";
            this.btnHistoryRefresh.Size = new System.Drawing.Size(17, 17);
            this.btnHistoryRefresh.TabIndex = 6;
            this.btnHistoryRefresh.UseVisualStyleBackColor = true;
            this.btnHistoryRefresh.Click += new System.EventHandler(this._cmbPartToAdd_TextChanged);
            // 
            // btnHistoryNew
            // 
            this.btnHistoryNew.FlatAppearance.BorderSize = 0;
            this.btnHistoryNew.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnHistoryNew.Image = global::GarroNex.Properties.Resources.New16;
            this.btnHistoryNew.Location = new System.Drawing.Point(0, 0);
            this.btnHistoryNew.Name = "btnHistoryNew";
            this.btnHistoryNew.Size = new System.Drawing.Size(17, 17);
            this.btnHistoryNew.TabIndex = 5;
            this.btnHistoryNew.UseVisualStyleBackColor = true;
            this.btnHistoryNew.Click += new System.EventHandler(this.CreateNewPart);
            // 
            // dataGrid1
            // 
            this.dataGrid1.Cursor = System.Windows.Forms.Cursors.Default;
            appearance15.FontData.BoldAsString = "False";
            appearance15.TextHAlignAsString = "Left";
            this.dataGrid1.DisplayLayout.CaptionAppearance = appearance15;
            this.dataGrid1.Dock = System.Windows.Forms.DockStyle.Top;
            this.dataGrid1.Location = new System.Drawing.Point(0, 360);
            this.dataGrid1.Name = "dataGrid1";
            this.dataGrid1.Size = new System.Drawing.Size(1016, 86);
            this.dataGrid1.TabIndex = 17;
            this.dataGrid1.Text = "Parts";
            this.dataGrid1.AfterCellUpdate += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.gridParts_AfterCellUpdate);
            this.dataGrid1.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this._uSubItem_InitializeLayout);
            this.dataGrid1.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.gridParts_InitializeRow);
            this.dataGrid1.BeforeRowActivate += new Infragistics.Win.UltraWinGrid.RowEventHandler(this.OnPartBeforeRowActivate);
            this.dataGrid1.BeforeAutoSizeEdit += new Infragistics.Win.UltraWinGrid.CancelableAutoSizeEditEventHandler(this._uWorkItems_CellDataResizing);
            this.dataGrid1.MouseEnterElement += new Infragistics.Win.UIElementEventHandler(this.gridParts_MouseEnterElement);
            this.dataGrid1.Enter += new System.EventHandler(this.DisplayOtherDataToolbar);
            // 
            // dataGrid2
            // 
            this.dataGrid2.Cursor = System.Windows.Forms.Cursors.Default;
            appearance11.FontData.BoldAsString = "False";
            appearance11.TextHAlignAsString = "Left";
            this.dataGrid2.DisplayLayout.CaptionAppearance = appearance11;
            this.dataGrid2.Dock = System.Windows.Forms.DockStyle.Top;
            this.dataGrid2.Location = new System.Drawing.Point(0, 276);
            this.dataGrid2.Name = "dataGrid2";
            this.dataGrid2.Size = new System.Drawing.Size(1016, 84);
            this.dataGrid2.TabIndex = 16;
            this.dataGrid2.Text = "Scheduled labor";
            this.dataGrid2.AfterCellUpdate += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.PartChanged);
            this.dataGrid2.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.gridScheduledUsers_InitializeLayout);
            this.dataGrid2.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.gridScheduledUsers_InitializeRow);
            this.dataGrid2.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this._ctrl_Btn_DeleteLaborItem_Clicked);
            this.dataGrid2.MouseEnterElement += new Infragistics.Win.UIElementEventHandler(this.gridScheduledUsers_MouseEnterElement);
            this.dataGrid2.Enter += new System.EventHandler(this.DisplayOtherDataToolbar);
            // 
            // errorProvider
            // 
            this.errorProvider.ContainerControl = this;
            // 
            // ultraToolTipManager
            // 
            this.ultraToolTipManager.ContainingControl = this;
            this.ultraToolTipManager.DisplayStyle = Infragistics.Win.ToolTipDisplayStyle.Office2007;
            // 
            // leftDockArea
            // 
            this.leftDockArea.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.leftDockArea.BackColor = System.Drawing.SystemColors.Control;
            this.leftDockArea.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this.leftDockArea.ForeColor = System.Drawing.SystemColors.ControlText;
            this.leftDockArea.Location = new System.Drawing.Point(0, 0);
            this.leftDockArea.Name = "leftDockArea";
            this.leftDockArea.Size = new System.Drawing.Size(0, 885);
            this.leftDockArea.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // ultraToolbarsManager1
            // 
            this.ultraToolbarsManager1.DesignerFlags = 1;
            this.ultraToolbarsManager1.DockWithinContainer = this;
            this.ultraToolbarsManager1.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.ultraToolbarsManager1.HideToolbars = true;
            this.ultraToolbarsManager1.ShowFullMenusDelay = 500;
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 2;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool1,
            buttonTool1,
            buttonTool2,
            buttonTool3,
            buttonTool4,
            buttonTool5,
            buttonTool6,
            buttonTool7,
            buttonTool8});
            ultraToolbar1.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar1.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar1.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar1.Text = "Main";
            ultraToolbar2.DockedColumn = 0;
            ultraToolbar2.DockedRow = 1;
            buttonTool12.InstanceProps.RecentlyUsed = false;
            ultraToolbar2.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool9,
            buttonTool10,
            buttonTool11,
            buttonTool12});
            ultraToolbar2.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar2.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar2.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar2.Text = "Types";
            ultraToolbar3.DockedColumn = 1;
            ultraToolbar3.DockedRow = 1;
            ultraToolbar3.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool13});
            ultraToolbar3.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar3.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar3.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar3.Text = "Window";
            ultraToolbar4.DockedColumn = 2;
            ultraToolbar4.DockedRow = 1;
            ultraToolbar4.FloatingSize = new System.Drawing.Size(135, 38);
            ultraToolbar4.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool14});
            ultraToolbar4.Text = "PrintToolbar";
            ultraToolbar5.DockedColumn = 1;
            ultraToolbar5.DockedRow = 0;
            ultraToolbar5.FloatingSize = new System.Drawing.Size(97, 20);
            ultraToolbar5.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool15});
            ultraToolbar5.Text = "DateToolbar";
            ultraToolbar6.DockedColumn = 0;
            ultraToolbar6.DockedRow = 0;
            ultraToolbar6.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool16});
            ultraToolbar6.Text = "LaborToolbar";
            this.ultraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1,
            ultraToolbar2,
            ultraToolbar3,
            ultraToolbar4,
            ultraToolbar5,
            ultraToolbar6});
            this.ultraToolbarsManager1.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            buttonTool17.SharedPropsInternal.AccessibleDescription = "Save and exit the service form";
            appearance19.Image = global::GarroNex.Properties.Resources.SaveExit32;
            buttonTool17.SharedPropsInternal.AppearancesLarge.Appearance = appearance19;
            appearance20.Image = global::GarroNex.Properties.Resources.SaveExit16;
            buttonTool17.SharedPropsInternal.AppearancesSmall.Appearance = appearance20;
            buttonTool17.SharedPropsInternal.Caption = "ToolSaveExit";
            appearance21.Image = global::GarroNex.Properties.Resources.RecordHistory32;
            buttonTool18.SharedPropsInternal.AppearancesLarge.Appearance = appearance21;
            appearance22.Image = global::GarroNex.Properties.Resources.RecordHistory16;
            buttonTool18.SharedPropsInternal.AppearancesSmall.Appearance = appearance22;
            buttonTool18.SharedPropsInternal.Caption = "ToolHistory";
            buttonTool19.SharedPropsInternal.Caption = "ToolAddWoNotes";
            buttonTool19.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool20.SharedPropsInternal.Caption = "ToolAddWoWorkorderItem";
            buttonTool20.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            appearance23.Image = global::GarroNex.Properties.Resources.ClientNotes32;
            buttonTool21.SharedPropsInternal.AppearancesLarge.Appearance = appearance23;
            appearance24.Image = global::GarroNex.Properties.Resources.ClientNotes16;
            buttonTool21.SharedPropsInternal.AppearancesSmall.Appearance = appearance24;
            buttonTool21.SharedPropsInternal.Caption = "ToolClientNotes";
            appearance25.Image = global::GarroNex.Properties.Resources.Delete32;
            buttonTool22.SharedPropsInternal.AppearancesLarge.Appearance = appearance25;
            appearance26.Image = global::GarroNex.Properties.Resources.Delete16;
            buttonTool22.SharedPropsInternal.AppearancesSmall.Appearance = appearance26;
            buttonTool22.SharedPropsInternal.Caption = "ToolDeleteSelectedItem";
            buttonTool23.SharedPropsInternal.Caption = "ToolOptions";
            buttonTool23.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            appearance27.Image = global::GarroNex.Properties.Resources.PartToUsed32;
            buttonTool24.SharedPropsInternal.AppearancesLarge.Appearance = appearance27;
            appearance28.Image = global::GarroNex.Properties.Resources.PartToUsed16;
            buttonTool24.SharedPropsInternal.AppearancesSmall.Appearance = appearance28;
            buttonTool24.SharedPropsInternal.Caption = "ToolWoWorkorderItemPtU";
            buttonTool24.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
            appearance29.Image = global::GarroNex.Properties.Resources.WorkorderTypes32;
            buttonTool25.SharedPropsInternal.AppearancesLarge.Appearance = appearance29;
            appearance30.Image = global::GarroNex.Properties.Resources.WorkorderTypes16;
            buttonTool25.SharedPropsInternal.AppearancesSmall.Appearance = appearance30;
            buttonTool25.SharedPropsInternal.Caption = "ToolWorkorderTypes";
            appearance31.Image = global::GarroNex.Properties.Resources.WorkorderStatuses32;
            buttonTool26.SharedPropsInternal.AppearancesLarge.Appearance = appearance31;
            appearance32.Image = global::GarroNex.Properties.Resources.WorkorderStatuses16;
            buttonTool26.SharedPropsInternal.AppearancesSmall.Appearance = appearance32;
            buttonTool26.SharedPropsInternal.Caption = "ToolWoStatus";
            appearance33.Image = global::GarroNex.Properties.Resources.Priorities32;
            buttonTool27.SharedPropsInternal.AppearancesLarge.Appearance = appearance33;
            appearance34.Image = global::GarroNex.Properties.Resources.Priorities16;
            buttonTool27.SharedPropsInternal.AppearancesSmall.Appearance = appearance34;
            buttonTool27.SharedPropsInternal.Caption = "ToolPriorityManager";
            appearance35.Image = global::GarroNex.Properties.Resources.Rates32;
            buttonTool28.SharedPropsInternal.AppearancesLarge.Appearance = appearance35;
            appearance36.Image = global::GarroNex.Properties.Resources.Rates16;
            buttonTool28.SharedPropsInternal.AppearancesSmall.Appearance = appearance36;
            buttonTool28.SharedPropsInternal.Caption = "ToolRateManager";
            appearance37.Image = global::GarroNex.Properties.Resources.ConvertScheduledUserToLabor32;
            buttonTool29.SharedPropsInternal.AppearancesLarge.Appearance = appearance37;
            appearance38.Image = global::GarroNex.Properties.Resources.ConvertScheduledUserToLabor16;
            buttonTool29.SharedPropsInternal.AppearancesSmall.Appearance = appearance38;
            buttonTool29.SharedPropsInternal.Caption = "ToolAddUserToWob";
            appearance39.Image = global::GarroNex.Properties.Resources.Print32;
            popupMenuTool2.SharedPropsInternal.AppearancesLarge.Appearance = appearance39;
            appearance40.Image = global::GarroNex.Properties.Resources.Print16;
            popupMenuTool2.SharedPropsInternal.AppearancesSmall.Appearance = appearance40;
            popupMenuTool2.SharedPropsInternal.Caption = "ToolPrint";
            popupMenuTool2.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.DefaultForToolType;
            popupMenuTool2.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            listTool1});
            listTool2.DisplayCheckmark = false;
            listTool2.SharedPropsInternal.Caption = "ToolReportSelection";
            appearance41.Image = global::GarroNex.Properties.Resources.FollowUp32;
            buttonTool30.SharedPropsInternal.AppearancesLarge.Appearance = appearance41;
            appearance42.Image = global::GarroNex.Properties.Resources.FollowUp16;
            buttonTool30.SharedPropsInternal.AppearancesSmall.Appearance = appearance42;
            buttonTool30.SharedPropsInternal.Caption = "ToolFollowup";
            buttonTool30.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.DefaultForToolType;
            this.ultraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool17,
            buttonTool18,
            buttonTool19,
            buttonTool20,
            buttonTool21,
            buttonTool22,
            buttonTool23,
            buttonTool24,
            buttonTool25,
            buttonTool26,
            buttonTool27,
            buttonTool28,
            buttonTool29,
            popupMenuTool2,
            listTool2,
            buttonTool30});
            this.ultraToolbarsManager1.UseLargeImagesOnToolbar = true;
            this.ultraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.toolbarsManager_ToolClick);
            // 
            // rightDockArea
            // 
            this.rightDockArea.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.rightDockArea.BackColor = System.Drawing.SystemColors.Control;
            this.rightDockArea.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this.rightDockArea.ForeColor = System.Drawing.SystemColors.ControlText;
            this.rightDockArea.Location = new System.Drawing.Point(1016, 0);
            this.rightDockArea.Name = "rightDockArea";
            this.rightDockArea.Size = new System.Drawing.Size(0, 885);
            this.rightDockArea.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // topDockArea
            // 
            this.topDockArea.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.topDockArea.BackColor = System.Drawing.SystemColors.Control;
            this.topDockArea.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this.topDockArea.ForeColor = System.Drawing.SystemColors.ControlText;
            this.topDockArea.Location = new System.Drawing.Point(0, 0);
            this.topDockArea.Name = "topDockArea";
            this.topDockArea.Size = new System.Drawing.Size(1016, 0);
            this.topDockArea.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // bottomDockArea
            // 
            this.bottomDockArea.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.bottomDockArea.BackColor = System.Drawing.SystemColors.Control;
            this.bottomDockArea.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this.bottomDockArea.ForeColor = System.Drawing.SystemColors.ControlText;
            this.bottomDockArea.Location = new System.Drawing.Point(0, 885);
            this.bottomDockArea.Name = "bottomDockArea";
            this.bottomDockArea.Size = new System.Drawing.Size(1016, 0);
            this.bottomDockArea.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // WorkorderFormLite
            // 
            this.AllowDrop = true;
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.AutoScroll = true;
            this.ClientSize = new System.Drawing.Size(1016, 885);
            this.Controls.Add(this.mainPanel);
            this.Controls.Add(this.leftDockArea);
            this.Controls.Add(this.rightDockArea);
            this.Controls.Add(this.topDockArea);
            this.Controls.Add(this.bottomDockArea);
            this.helpProvider.SetHelpKeyword(this, "");
            this.helpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.MinimumSize = new System.Drawing.Size(614, 591);
            this.Name = "WorkorderFormLite";
            this.helpProvider.SetShowHelp(this, true);
            this.Closing += new System.ComponentModel.CancelEventHandler(this.WorkorderFormLite_Closing);
            this.Load += new System.EventHandler(this.WorkorderFormLite_Load);
            this.SizeChanged += new System.EventHandler(this.WorkorderFormLite_Resize);
            this.DragDrop += new System.Windows.Forms.DragEventHandler(this.DocumentDragDrop);
            this.DragEnter += new System.Windows.Forms.DragEventHandler(this.DocumentDragEnter);
            this.clientPanel.ResumeLayout(false);
            this.routeAndDatePanel.ResumeLayout(false);
            this.routeAndDatePanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.tbxServiceRoutePrefix)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxCustomertag)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxServiceRoute)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chbReportServiceRoute)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dtpCompletion)).EndInit();
            this.datePanel.ResumeLayout(false);
            this.datePanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCombo4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxSecondaryUser)).EndInit();
            this.primaryUserPanel.ResumeLayout(false);
            this.primaryUserPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCombo2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxUser)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxNotes)).EndInit();
            this.optionsPanel.ResumeLayout(false);
            this.clientInfoPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.chbPartsOnOrder)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chbLaborScheduled)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chbBillable)).EndInit();
            this.customerInfoPanel.ResumeLayout(false);
            this.customerInfoPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dtpRequestedSD)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxRequested)).EndInit();
            this.clientButtonPanel.ResumeLayout(false);
            this.clientButtonPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCombo3)).EndInit();
            this.groupBoxQuoteStages.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dataGrid)).EndInit();
            this.mainPanel.ResumeLayout(false);
            this.groupBoxWorkorderHistory.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGrid7)).EndInit();
            this.ultraPanel2.ResumeLayout(false);
            this.ultraPanel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGrid1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGrid2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).EndInit();
            this.ResumeLayout(false);

		}

		private System.Windows.Forms.Panel mainPanel;
		private System.Windows.Forms.Panel clientPanel;
		private System.Windows.Forms.Panel routeAndDatePanel;
		private GARRATO.WinForm.Controls.GZDateTimePicker dtpCompletion;
		private System.Windows.Forms.Panel datePanel;
		private GARRATO.WinForm.Controls.GZUltraComboEditor ultraCombo4;
		private Infragistics.Win.Misc.UltraButton btnSecondaryUser;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor tbxSecondaryUser;
		private Infragistics.Win.Misc.UltraLabel ultraLabel13;
		private System.Windows.Forms.Panel primaryUserPanel;
		private GARRATO.WinForm.Controls.GZUltraComboEditor ultraCombo2;
		private Infragistics.Win.Misc.UltraLabel ultraLabel1;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor tbxUser;
		private Infragistics.Win.Misc.UltraLabel ultraLabel16;
		private Infragistics.Win.Misc.UltraLabel ultraLabel3;
		private System.Windows.Forms.CheckBox chbClientNotify;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor tbxNotes;
		private Infragistics.Win.Misc.UltraButton btnNotes;
		private System.Windows.Forms.Panel optionsPanel;
		private System.Windows.Forms.Panel clientButtonPanel;
		private System.Windows.Forms.Panel clientInfoPanel;
		private System.Windows.Forms.Panel customerInfoPanel;
		private GARRATO.WinForm.Controls.GZUltraComboEditor ultraCombo3;
		private Infragistics.Win.Misc.UltraButton btnClient;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor chbLaborScheduled;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor chbPartsOnOrder;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor tbxRequested;
		private Infragistics.Win.Misc.UltraLabel ultraLabel24;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor chbBillable;
		private Infragistics.Win.Misc.UltraLabel ultraLabel23;
		private GARRATO.WinForm.Controls.GZDateTimePicker dtpRequestedSD;
		private System.Windows.Forms.Panel groupBoxQuoteStages;
		private Infragistics.Win.UltraWinGrid.UltraGrid dataGrid;
		private System.Windows.Forms.Panel ultraPanel2;
		private System.Windows.Forms.Panel groupBoxWorkorderHistory;
		private Infragistics.Win.UltraWinGrid.UltraGrid ultraGrid7;
		private System.Windows.Forms.Label lbltest;
		private System.Windows.Forms.Button btnHistoryNew;
		private System.Windows.Forms.Button btnHistoryRefresh;
		private Infragistics.Win.UltraWinGrid.UltraGrid dataGrid1;
		private Infragistics.Win.UltraWinGrid.UltraGrid dataGrid2;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor tbxCustomertag;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor tbxServiceRoute;
		private Infragistics.Win.Misc.UltraLabel ultraLabel2;
		private Infragistics.Win.Misc.UltraLabel ultraLabel14;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor chbReportServiceRoute;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor tbxServiceRoutePrefix;
		private Infragistics.Win.Misc.UltraLabel ultraLabel15;
		private System.Windows.Forms.ErrorProvider errorProvider;
		private System.Windows.Forms.HelpProvider helpProvider;
		private Infragistics.Win.UltraWinToolTip.UltraToolTipManager ultraToolTipManager;

		//DOCK AREAS
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea leftDockArea;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea rightDockArea;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea topDockArea;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea bottomDockArea;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager1;
	}
}
