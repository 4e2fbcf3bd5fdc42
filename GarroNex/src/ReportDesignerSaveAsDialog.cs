/*
 * A Windows Forms dialog that collects a report file name and shows a read-only report code.
 * Values go in through SelectedName and ReportKey and come back out through SelectedName and
 * DialogResult. The stored name is the shared state: the setter, the editor's ValueChanged handler
 * and the Cancel button all write it. The idle handler reads it to enable OK, and Closing reads it
 * to force Cancel when it is empty. Form customization is loaded on Load and saved on Closing
 * under the same key.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

using GARRATO.GarroNex.BLL;

using Infragistics.Shared;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinToolbars;

using Infragistics.Win.Misc;

namespace GarroNex
{
	public class ReportDesignerSaveAsDialog : Form 
	{
		#region Controls
	
		private UltraTextEditor m_ctlFileName;
		private UltraLabel ctlFileNameCaption;
		private System.Windows.Forms.Panel panel1;
		private UltraToolbarsDockArea _ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Left;
		private UltraToolbarsDockArea _ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Right;
		private UltraToolbarsDockArea _ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Bottom;
		private UltraToolbarsDockArea _ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Top;
		private UltraLabel ctlReportKeyCaption;
		private UltraToolbarsManager m_objUltraToolbarsManager;
        private UltraTextEditor ctlReportKey;
		private System.ComponentModel.IContainer components;
		
		#endregion Controls

		public ReportDesignerSaveAsDialog()
		{
			// This call is required by the Windows Form Designer.
			InitializeComponent();
		}
		
		/// <summary>
		/// The toolbars manager was created with components, so disposing the container also
		/// releases it.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if ( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}


		
		#region Designer generated code
		/// <summary>
		/// Two tool instances exist for each of OK and Cancel. The _2 ones are registered with the
		/// manager and carry the images and captions, while the others are placed on the Actions
		/// toolbar.
		/// </summary>
		private void InitializeComponent() {
			this.components = new System.ComponentModel.Container();
			Infragistics.Win.UltraWinToolbars.UltraToolbar _upActionsToolbar = new Infragistics.Win.UltraWinToolbars.UltraToolbar("Actions");
			Infragistics.Win.UltraWinToolbars.ButtonTool _tlCancel = new Infragistics.Win.UltraWinToolbars.ButtonTool("Cancel");
			Infragistics.Win.UltraWinToolbars.ButtonTool _tlOK = new Infragistics.Win.UltraWinToolbars.ButtonTool("OK");
			Infragistics.Win.UltraWinToolbars.ButtonTool _tlOK_2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("OK");
			Infragistics.Win.Appearance _ReportDesignerSaveAsDialog_Toolbars_Appearance = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance _ReportDesignerSaveAsDialog_Toolbars_Appearance_2 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool _tlCancel_2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Cancel");
			Infragistics.Win.Appearance _ReportDesignerSaveAsDialog_Toolbars_Appearance_3 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance _ReportDesignerSaveAsDialog_Toolbars_Appearance_4 = new Infragistics.Win.Appearance();
			this.m_ctlFileName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.ctlFileNameCaption = new Infragistics.Win.Misc.UltraLabel();
			this.m_objUltraToolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this.panel1 = new System.Windows.Forms.Panel();
			this.ctlReportKey = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.ctlReportKeyCaption = new Infragistics.Win.Misc.UltraLabel();
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			((System.ComponentModel.ISupportInitialize)(this.m_ctlFileName)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.m_objUltraToolbarsManager)).BeginInit();
			this.panel1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.ctlReportKey)).BeginInit();
			this.SuspendLayout();
			// 
			// m_ctlFileName
			// 
			this.m_ctlFileName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right))));
			this.m_ctlFileName.Location = new System.Drawing.Point(0, 27);
			this.m_ctlFileName.Name = "m_ctlFileName";
			this.m_ctlFileName.Size = new System.Drawing.Size(427, 24);
			this.m_ctlFileName.TabIndex = 93;
			this.m_ctlFileName.ValueChanged += new System.EventHandler(this.FileName_ValueChanged);
			// 
			// ctlFileNameCaption
			// 
			this.ctlFileNameCaption.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right))));
			this.ctlFileNameCaption.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Dotted;
			this.ctlFileNameCaption.Location = new System.Drawing.Point(0, 8);
			this.ctlFileNameCaption.Name = "ctlFileNameCaption";
			this.ctlFileNameCaption.Size = new System.Drawing.Size(417, 19);
			this.ctlFileNameCaption.TabIndex = 94;
			this.ctlFileNameCaption.Tag = "";
			this.ctlFileNameCaption.Text = "File Name:";
			this.ctlFileNameCaption.WrapText = false;
			// 
			// m_objUltraToolbarsManager
			// 
			this.m_objUltraToolbarsManager.DesignerFlags = 1;
			this.m_objUltraToolbarsManager.DockWithinContainer = this;
			this.m_objUltraToolbarsManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
			this.m_objUltraToolbarsManager.ShowFullMenusDelay = 500;
			_upActionsToolbar.DockedColumn = 0;
			_upActionsToolbar.DockedRow = 0;
			_upActionsToolbar.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            _tlOK,
            _tlCancel});
			_upActionsToolbar.Text = "Actions";
			this.m_objUltraToolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            _upActionsToolbar});
			this.m_objUltraToolbarsManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			this.m_objUltraToolbarsManager.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			this.m_objUltraToolbarsManager.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			_ReportDesignerSaveAsDialog_Toolbars_Appearance.Image = global::GarroNex.Properties.Resources.Cancel32;
			_tlCancel_2.SharedPropsInternal.AppearancesLarge.Appearance = _ReportDesignerSaveAsDialog_Toolbars_Appearance;
			_ReportDesignerSaveAsDialog_Toolbars_Appearance_2.Image = global::GarroNex.Properties.Resources.Cancel16;
			_tlCancel_2.SharedPropsInternal.AppearancesSmall.Appearance = _ReportDesignerSaveAsDialog_Toolbars_Appearance_2;
			_tlCancel_2.SharedPropsInternal.Caption = "Cancel";
			_ReportDesignerSaveAsDialog_Toolbars_Appearance_3.Image = global::GarroNex.Properties.Resources.OK32;
			_tlOK_2.SharedPropsInternal.AppearancesLarge.Appearance = _ReportDesignerSaveAsDialog_Toolbars_Appearance_3;
			_ReportDesignerSaveAsDialog_Toolbars_Appearance_4.Image = global::GarroNex.Properties.Resources.OK16;
			_tlOK_2.SharedPropsInternal.AppearancesSmall.Appearance = _ReportDesignerSaveAsDialog_Toolbars_Appearance_4;
			_tlOK_2.SharedPropsInternal.Caption = "OK";
			this.m_objUltraToolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            _tlCancel_2,
            _tlOK_2});
			this.m_objUltraToolbarsManager.UseLargeImagesOnToolbar = true;
			this.m_objUltraToolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.ToolButtonOnOff_Click);
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.ctlReportKey);
			this.panel1.Controls.Add(this.ctlReportKeyCaption);
			this.panel1.Controls.Add(this.m_ctlFileName);
			this.panel1.Controls.Add(this.ctlFileNameCaption);
			this.panel1.Cursor = System.Windows.Forms.Cursors.Default;
			this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panel1.Location = new System.Drawing.Point(0, 43);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(427, 131);
			this.panel1.TabIndex = 0;
			// 
			// ctlReportKey
			// 
			this.ctlReportKey.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right))));
			this.ctlReportKey.Location = new System.Drawing.Point(0, 91);
			this.ctlReportKey.Name = "ctlReportKey";
			this.ctlReportKey.ReadOnly = true;
			this.ctlReportKey.Size = new System.Drawing.Size(427, 24);
			this.ctlReportKey.TabIndex = 95;
			// 
			// ctlReportKeyCaption
			// 
			this.ctlReportKeyCaption.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right))));
			this.ctlReportKeyCaption.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Dotted;
			this.ctlReportKeyCaption.Location = new System.Drawing.Point(0, 73);
			this.ctlReportKeyCaption.Name = "ctlReportKeyCaption";
			this.ctlReportKeyCaption.Size = new System.Drawing.Size(408, 18);
			this.ctlReportKeyCaption.TabIndex = 96;
			this.ctlReportKeyCaption.Tag = "";
			this.ctlReportKeyCaption.Text = "Default Report Code:";
			this.ctlReportKeyCaption.WrapText = false;
			// 
			// _ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Left
			// 
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 43);
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Left.Name = "_ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Left";
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 131);
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Left.ToolbarsManager = this.m_objUltraToolbarsManager;
			// 
			// _ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Right
			// 
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(427, 43);
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Right.Name = "_ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Right";
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 131);
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Right.ToolbarsManager = this.m_objUltraToolbarsManager;
			// 
			// _ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Bottom
			// 
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 174);
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Bottom.Name = "_ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Bottom";
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(427, 0);
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.m_objUltraToolbarsManager;
			// 
			// _ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Top
			// 
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Top.Name = "_ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Top";
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(427, 43);
			this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Top.ToolbarsManager = this.m_objUltraToolbarsManager;
			// 
			// ReportDesignerSaveAsDialog
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
			this.ClientSize = new System.Drawing.Size(427, 174);
			this.Controls.Add(this.panel1);
			this.Controls.Add(this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Left);
			this.Controls.Add(this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Right);
			this.Controls.Add(this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Bottom);
			this.Controls.Add(this._ReportDesignerSaveAsDialog_Toolbars_Dock_Area_Top);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "ReportDesignerSaveAsDialog";
			this.ShowInTaskbar = false;
			this.Text = "Save Report As";
			this.Closing += new System.ComponentModel.CancelEventHandler(this.ReportDesignerSaveAsDialog_Closing);
			this.Load += new System.EventHandler(this.ReportDesignerSaveAsDialog_Load);
			((System.ComponentModel.ISupportInitialize)(this.m_ctlFileName)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.m_objUltraToolbarsManager)).EndInit();
			this.panel1.ResumeLayout(false);
			this.panel1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.ctlReportKey)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// An empty string means no name has been chosen; it is never null after the ValueChanged
		/// handler runs.
		/// </summary>
		private string m_strFileName = "";
		public string SelectedName
		{
			get { return m_strFileName;}
			set 
			{ 
				m_strFileName = value;
				// Setting the editor text raises ValueChanged, which rewrites m_strFileName from
				// the editor.
				m_ctlFileName.Text = value;
			}
		}

	    /// <summary>
	    /// Write-only; the code is shown read-only and never read back.
	    /// </summary>
	    public string ReportKey
	    {
	        set
	        {
	            ctlReportKey.Text = value;
	        }
	    }

		#region Form Events
		private void ReportDesignerSaveAsDialog_Load(object sender, System.EventArgs e) 
		{
			// The key and manager here must match the SaveFormCustomization call in Closing, or
			// the saved layout would not be found again.
			Util.LoadFormCustomization("ReportDesignerSaveAsDialog", this, m_objUltraToolbarsManager, true);
			this.Icon = global::GarroNex.Properties.Resources.ReportTemplate16icon;
			
			Util.Localize(this);

			// Enable state for OK is recomputed on every idle pass rather than per keystroke, so
			// it also follows changes made through SelectedName.
			Application.Idle += new EventHandler(Application_Idle);
		}
		
		#endregion Form Events

		private void ReportDesignerSaveAsDialog_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// Unhook first; Idle is application-wide and would keep firing against this closed
			// form.
			Application.Idle -= new System.EventHandler(this.Application_Idle);

			// An empty name forces Cancel here, so closing by the title bar or setting OK without
			// a name still reports the dialog as cancelled to the caller.
			if (m_strFileName == "")
			{
				this.DialogResult = DialogResult.Cancel;
			}

			Util.SaveFormCustomization("ReportDesignerSaveAsDialog", this, m_objUltraToolbarsManager, true);
		}

		private void Application_Idle(object sender, EventArgs e)
		{
			// The "OK" key must match the ButtonTool key built in InitializeComponent. For
			// example, a name of "" disables OK and "Sales" enables it.
			m_objUltraToolbarsManager.Tools["OK"].SharedProps.Enabled = (m_strFileName != "");
		}



		private void FileName_ValueChanged(object sender, System.EventArgs e)
		{
			// A cleared editor yields a null Value; store "" so the empty-name checks in Idle and
			// Closing still match.
			if (m_ctlFileName.Value == null)
			{
				m_strFileName = "";
				return;
			}

			m_strFileName = m_ctlFileName.Value.ToString();
		}

		/// <summary>
		/// The switch dispatches on the tool key, and keys other than Cancel and OK are ignored.
		/// </summary>
		private void ToolButtonOnOff_Click(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{
			switch (e.Tool.Key)
			{
				case "Cancel":
					// Clearing the name makes the Closing handler keep Cancel and tells the caller
					// no name was chosen.
					m_strFileName = "";
					DialogResult = DialogResult.Cancel;
			        Close();
					break;
				case "OK":
					// Closing may still turn this into Cancel if the name is empty, although the
					// idle handler normally keeps OK disabled then.
					DialogResult = DialogResult.OK;
					Close();
					break;
			}
		} 
	}
}
