/*
 * A Windows Forms editor for one security group: a name field plus a grid of the group's
 * per-object user rights, each with an editable security level. The caller sets
 * SecurityGroupToEdit before showing the form. Load checks the current user's right level, binds
 * the name and the Rights list, and shapes the grid and toolbar. Every save, delete, duplicate and
 * close path runs through SaveRecord. The Closing handler calls SaveRecord with PromptToSave
 * unless m_AcceptClose was already set by a path that finished its own save or discard.
 * ChangesMade reports whether anything was saved or deleted.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using CSLA;
using Infragistics.Win.UltraWinToolbars;
using GARRATO.GarroNex.BLL;
using Infragistics.Win.UltraWinGrid;
using System.Diagnostics;
using GARRATO.Profile;
namespace GarroNex
{
	/// <summary>
	/// Form holding the business object in bizSecurityGroup, shared by the load, save, grid and
	/// toolbar code.
	/// </summary>
	public class SecurityGroupInfoForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.CheckBox chkIsModuleAccessGroup;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtName;
		private Infragistics.Win.Misc.UltraLabel lblName;
		private System.Windows.Forms.ErrorProvider errProvider;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager mainMenu;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _InfoForm_Toolbars_Dock_Area_Left;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _InfoForm_Toolbars_Dock_Area_Right;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _InfoForm_Toolbars_Dock_Area_Top;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _InfoForm_Toolbars_Dock_Area_Bottom;
		private System.Windows.Forms.Panel pnlFields;
		private Infragistics.Win.UltraWinGrid.UltraGrid UltraGrid1;
		private System.Windows.Forms.HelpProvider hpHelp;
		private System.ComponentModel.IContainer components;
		/// <summary>
		/// Set just before Close by paths that already saved, deleted or chose to discard, so the
		/// Closing handler skips its save prompt.
		/// </summary>
		private bool m_AcceptClose = false;
		private GARRATO.GarroNex.BLL.SecurityGroup bizSecurityGroup;

		/// <summary>
		/// Builds the controls, the toolbar and its tools, and wires the ToolClick, InitializeRow,
		/// AfterExitEditMode, Load and Closing handlers. Toolbar_Main holds instances whose keys
		/// match the tools registered in mainMenu.Tools, and ToolClick dispatches on those keys.
		/// The SecurityLevel combo starts with an empty value list that setupTB fills.
		/// </summary>
		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
			Infragistics.Win.UltraWinToolbars.UltraToolbar Toolbar_Main = new Infragistics.Win.UltraWinToolbars.UltraToolbar(("Toolbar_Main"));
			Infragistics.Win.UltraWinToolbars.ButtonTool btnSave = new Infragistics.Win.UltraWinToolbars.ButtonTool(("Save"));
			Infragistics.Win.UltraWinToolbars.ButtonTool btnRecordHistory = new Infragistics.Win.UltraWinToolbars.ButtonTool(("RecordHistory"));
			Infragistics.Win.UltraWinToolbars.ButtonTool btnSaveNew = new Infragistics.Win.UltraWinToolbars.ButtonTool(("SaveNew"));
			Infragistics.Win.UltraWinToolbars.ButtonTool btnSaveOnly = new Infragistics.Win.UltraWinToolbars.ButtonTool(("SaveOnly"));
			Infragistics.Win.UltraWinToolbars.ComboBoxTool cbSecurityLevel = new Infragistics.Win.UltraWinToolbars.ComboBoxTool(("SecurityLevel"));
			Infragistics.Win.UltraWinToolbars.ButtonTool btnSecurityLevelApplyToAll = new Infragistics.Win.UltraWinToolbars.ButtonTool(("SecurityLevelApplyToAll"));
			Infragistics.Win.UltraWinToolbars.ButtonTool btnDelete = new Infragistics.Win.UltraWinToolbars.ButtonTool(("Delete"));
			Infragistics.Win.UltraWinToolbars.ButtonTool btnClose = new Infragistics.Win.UltraWinToolbars.ButtonTool(("Close"));
			Infragistics.Win.UltraWinToolbars.ButtonTool btnDuplicate = new Infragistics.Win.UltraWinToolbars.ButtonTool(("Duplicate"));
			Infragistics.Win.UltraWinToolbars.ButtonTool btnSaveExit = new Infragistics.Win.UltraWinToolbars.ButtonTool(("Save"));
			Infragistics.Win.Appearance btnSaveExit_LargeAppearance = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance btnSaveExit_SmallAppearance = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool toolRecordHistory = new Infragistics.Win.UltraWinToolbars.ButtonTool(("RecordHistory"));
			Infragistics.Win.Appearance toolRecordHistory_LargeAppearance = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance toolRecordHistory_SmallAppearance = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool toolSaveOnly = new Infragistics.Win.UltraWinToolbars.ButtonTool(("SaveOnly"));
			Infragistics.Win.UltraWinToolbars.ButtonTool toolSaveNew = new Infragistics.Win.UltraWinToolbars.ButtonTool(("SaveNew"));
			Infragistics.Win.Appearance toolSaveNew_LargeAppearance = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance toolSaveNew_SmallAppearance = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool toolClose = new Infragistics.Win.UltraWinToolbars.ButtonTool(("Close"));
			Infragistics.Win.UltraWinToolbars.ButtonTool toolDelete = new Infragistics.Win.UltraWinToolbars.ButtonTool(("Delete"));
			Infragistics.Win.Appearance toolDelete_LargeAppearance = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance toolDelete_SmallAppearance = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ComboBoxTool toolSecurityLevel = new Infragistics.Win.UltraWinToolbars.ComboBoxTool(("SecurityLevel"));
			Infragistics.Win.ValueList toolSecurityLevel_ValueList = new Infragistics.Win.ValueList(0);
			Infragistics.Win.UltraWinToolbars.ButtonTool toolSecurityLevelApplyToAll = new Infragistics.Win.UltraWinToolbars.ButtonTool(("SecurityLevelApplyToAll"));
			Infragistics.Win.Appearance toolSecurityLevelApplyToAll_LargeAppearance = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance toolSecurityLevelApplyToAll_SmallAppearance = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool toolDuplicate = new Infragistics.Win.UltraWinToolbars.ButtonTool(("Duplicate"));
			Infragistics.Win.Appearance toolDuplicate_LargeAppearance = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance toolDuplicate_SmallAppearance = new Infragistics.Win.Appearance();
			this.chkIsModuleAccessGroup = new System.Windows.Forms.CheckBox();
			this.pnlFields = new System.Windows.Forms.Panel();
			this.lblName = new Infragistics.Win.Misc.UltraLabel();
			this.txtName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.errProvider = new System.Windows.Forms.ErrorProvider(this.components);
			this._InfoForm_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.mainMenu = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this._InfoForm_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._InfoForm_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._InfoForm_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.UltraGrid1 = new Infragistics.Win.UltraWinGrid.UltraGrid();
			this.hpHelp = new System.Windows.Forms.HelpProvider();
			this.pnlFields.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.txtName)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.errProvider)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.mainMenu)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.UltraGrid1)).BeginInit();
			this.SuspendLayout();
			this.chkIsModuleAccessGroup.Location = new System.Drawing.Point(-336, 28);
			this.chkIsModuleAccessGroup.Name = ("chkIsModuleAccessGroup");
			this.chkIsModuleAccessGroup.Size = new System.Drawing.Size(193, 27);
			this.chkIsModuleAccessGroup.TabIndex = 5;
			this.pnlFields.Controls.Add(this.lblName);
			this.pnlFields.Controls.Add(this.txtName);
			this.pnlFields.Dock = System.Windows.Forms.DockStyle.Top;
			this.pnlFields.Location = new System.Drawing.Point(0,43);
			this.pnlFields.Name = ("pnlFields");
			this.pnlFields.Size = new System.Drawing.Size(632,64);
			this.pnlFields.TabIndex = 96;
			this.lblName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
			this.lblName.Location = new System.Drawing.Point(10,9);
			this.lblName.Name = ("lblName");
			this.lblName.Size = new System.Drawing.Size(613,19);
			this.lblName.TabIndex = 92;
			this.lblName.Tag = ("");
			this.lblName.Text = ("Name:              *");
			this.txtName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
			this.txtName.Location = new System.Drawing.Point(10,28);
			this.txtName.Name = ("txtName");
			this.txtName.Size = new System.Drawing.Size(594,24);
			this.txtName.TabIndex = 0;
			this.txtName.AfterExitEditMode += new System.EventHandler(txtName_AfterExitEditMode);
			this.errProvider.ContainerControl = this;
			this._InfoForm_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._InfoForm_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
			this._InfoForm_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this._InfoForm_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
			this._InfoForm_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0,43);
			this._InfoForm_Toolbars_Dock_Area_Left.Name = ("_InfoForm_Toolbars_Dock_Area_Left");
			this._InfoForm_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0,258);
			this._InfoForm_Toolbars_Dock_Area_Left.ToolbarsManager = this.mainMenu;
			this.mainMenu.DesignerFlags = 1;
			this.mainMenu.DockWithinContainer = this;
			this.mainMenu.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
			this.mainMenu.ShowFullMenusDelay = 500;
			Toolbar_Main.DockedColumn = 0;
			Toolbar_Main.DockedRow = 0;
			Toolbar_Main.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[]{btnSave, btnRecordHistory, btnSaveNew, btnSaveOnly, cbSecurityLevel, btnSecurityLevelApplyToAll, btnDelete, btnClose, btnDuplicate});
			Toolbar_Main.Text = ("Toolbar_Main");
			this.mainMenu.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[]{Toolbar_Main});
			this.mainMenu.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			this.mainMenu.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			this.mainMenu.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			btnSaveExit.SharedPropsInternal.AccessibleDescription = ("Exit without saving");
			btnSaveExit_LargeAppearance.Image = global::GarroNex.Properties.Resources.SaveExit32;
			btnSaveExit.SharedPropsInternal.AppearancesLarge.Appearance = btnSaveExit_LargeAppearance;
			btnSaveExit_SmallAppearance.Image = global::GarroNex.Properties.Resources.SaveExit16;
			btnSaveExit.SharedPropsInternal.AppearancesSmall.Appearance = btnSaveExit_SmallAppearance;
			btnSaveExit.SharedPropsInternal.Caption = ("Save");
			toolRecordHistory_LargeAppearance.Image = global::GarroNex.Properties.Resources.RecordHistory32;
			toolRecordHistory.SharedPropsInternal.AppearancesLarge.Appearance = toolRecordHistory_LargeAppearance;
			toolRecordHistory_SmallAppearance.Image = global::GarroNex.Properties.Resources.RecordHistory16;
			toolRecordHistory.SharedPropsInternal.AppearancesSmall.Appearance = toolRecordHistory_SmallAppearance;
			toolRecordHistory.SharedPropsInternal.Caption = ("RecordHistory");
			toolSaveOnly.SharedPropsInternal.Caption = ("SaveOnly");
			toolSaveOnly.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
			toolSaveNew_LargeAppearance.Image = global::GarroNex.Properties.Resources.SaveNew32;
			toolSaveNew.SharedPropsInternal.AppearancesLarge.Appearance = toolSaveNew_LargeAppearance;
			toolSaveNew_SmallAppearance.Image = global::GarroNex.Properties.Resources.SaveNew16;
			toolSaveNew.SharedPropsInternal.AppearancesSmall.Appearance = toolSaveNew_SmallAppearance;
			toolSaveNew.SharedPropsInternal.Caption = ("SaveNew");
			toolClose.SharedPropsInternal.Caption = ("Close");
			toolClose.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
			toolDelete_LargeAppearance.Image = global::GarroNex.Properties.Resources.Delete32;
			toolDelete.SharedPropsInternal.AppearancesLarge.Appearance = toolDelete_LargeAppearance;
			toolDelete_SmallAppearance.Image = global::GarroNex.Properties.Resources.Delete16;
			toolDelete.SharedPropsInternal.AppearancesSmall.Appearance = toolDelete_SmallAppearance;
			toolDelete.SharedPropsInternal.Caption = ("Delete");
			toolSecurityLevel.SharedPropsInternal.Caption = ("SecurityLevel");
			toolSecurityLevel.ValueList = toolSecurityLevel_ValueList;
			toolSecurityLevelApplyToAll_LargeAppearance.Image = global::GarroNex.Properties.Resources.SetSecurityLevelToSameLevel32;
			toolSecurityLevelApplyToAll.SharedPropsInternal.AppearancesLarge.Appearance = toolSecurityLevelApplyToAll_LargeAppearance;
			toolSecurityLevelApplyToAll_SmallAppearance.Image = global::GarroNex.Properties.Resources.SetSecurityLevelToSameLevel16;
			toolSecurityLevelApplyToAll.SharedPropsInternal.AppearancesSmall.Appearance = toolSecurityLevelApplyToAll_SmallAppearance;
			toolSecurityLevelApplyToAll.SharedPropsInternal.Caption = ("SecurityLevelApplyToAll");
			toolDuplicate_LargeAppearance.Image = global::GarroNex.Properties.Resources.Duplicate32;
			toolDuplicate.SharedPropsInternal.AppearancesLarge.Appearance = toolDuplicate_LargeAppearance;
			toolDuplicate_SmallAppearance.Image = global::GarroNex.Properties.Resources.Duplicate16;
			toolDuplicate.SharedPropsInternal.AppearancesSmall.Appearance = toolDuplicate_SmallAppearance;
			toolDuplicate.SharedPropsInternal.Caption = ("Duplicate");
			this.mainMenu.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[]{btnSaveExit, toolRecordHistory, toolSaveOnly, toolSaveNew, toolClose, toolDelete, toolSecurityLevel, toolSecurityLevelApplyToAll, toolDuplicate});
			this.mainMenu.UseLargeImagesOnToolbar = true;
			this.mainMenu.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.mainMenu_ToolClick);
			this._InfoForm_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._InfoForm_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
			this._InfoForm_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this._InfoForm_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
			this._InfoForm_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(632,43);
			this._InfoForm_Toolbars_Dock_Area_Right.Name = ("_InfoForm_Toolbars_Dock_Area_Right");
			this._InfoForm_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0,258);
			this._InfoForm_Toolbars_Dock_Area_Right.ToolbarsManager = this.mainMenu;
			this._InfoForm_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._InfoForm_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
			this._InfoForm_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this._InfoForm_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
			this._InfoForm_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0,0);
			this._InfoForm_Toolbars_Dock_Area_Top.Name = ("_InfoForm_Toolbars_Dock_Area_Top");
			this._InfoForm_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(632,43);
			this._InfoForm_Toolbars_Dock_Area_Top.ToolbarsManager = this.mainMenu;
			this._InfoForm_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._InfoForm_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
			this._InfoForm_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this._InfoForm_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
			this._InfoForm_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0,301);
			this._InfoForm_Toolbars_Dock_Area_Bottom.Name = ("_InfoForm_Toolbars_Dock_Area_Bottom");
			this._InfoForm_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(632,0);
			this._InfoForm_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.mainMenu;
			this.UltraGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.UltraGrid1.Location = new System.Drawing.Point(0,107);
			this.UltraGrid1.Name = ("UltraGrid1");
			this.UltraGrid1.Size = new System.Drawing.Size(632,194);
			this.UltraGrid1.TabIndex = 101;
			this.UltraGrid1.Tag = ("");
			this.UltraGrid1.Text = ("Assigned user security rights");
			this.UltraGrid1.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.UltraGrid1_InitializeRow);
			this.AutoScaleBaseSize = new System.Drawing.Size(6,15);
			this.ClientSize = new System.Drawing.Size(632,301);
			this.Controls.Add(this.UltraGrid1);
			this.Controls.Add(this.pnlFields);
			this.Controls.Add(this.chkIsModuleAccessGroup);
			this.Controls.Add(this._InfoForm_Toolbars_Dock_Area_Left);
			this.Controls.Add(this._InfoForm_Toolbars_Dock_Area_Right);
			this.Controls.Add(this._InfoForm_Toolbars_Dock_Area_Bottom);
			this.Controls.Add(this._InfoForm_Toolbars_Dock_Area_Top);
			this.hpHelp.SetHelpKeyword(this, "");
			this.hpHelp.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
			this.Name = ("SecurityGroupInfoForm");
			this.hpHelp.SetShowHelp(this, true);
			this.ShowInTaskbar = false;
			this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
			this.Closing += new System.ComponentModel.CancelEventHandler(this.SecurityGroupInfoForm_Closing);
			this.Load += new System.EventHandler(this.SecurityGroupInfoForm_Load);
			this.pnlFields.ResumeLayout(false);
			this.pnlFields.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.txtName)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.errProvider)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.mainMenu)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.UltraGrid1)).EndInit();
			this.ResumeLayout(false);
		}
		#region Dispose fn
		/// <summary>
		/// Releases the designer container, which owns errProvider and mainMenu, before the base
		/// form cleanup.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#endregion
		/// <summary>
		/// Constructor
		/// </summary>
		public SecurityGroupInfoForm()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

		}



		#region Form load
		private void SecurityGroupInfoForm_Load(object sender, System.EventArgs e)
		{
				// The help page is this form's topic appended to the shared help base.
				hpHelp.HelpNamespace = Util.BaseHelpUrl + "SecurityGroup.htm";


			// The wait cursor stays on until setup ends and the cursor is reset further down.
			System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;


			//hide until done
			this.Visible = false;

			this.Icon = global::GarroNex.Properties.Resources.SecurityGroup16icon;

			//Check the rights of the current user
			if (AyaBizUtils.Right("Object.SecurityGroup") < 2)
			{
				// A right level below 2 means the user may not even view groups, so the form shows
				// the message and closes before any binding.
				DialogResult dr = MessageBox.Show(String.Format(Util._ControlText.GetLocalizedText(@"You do not have sufficient rights to view {0} data."), Util._ControlText.GetLocalizedText(@"User Security Group")));
				Close();
				return;
			}


			// setupGrid reads band columns such as SecurityGroupID, Right and SecurityLevel, which
			// exist only once Rights is bound, so bindData must come first.
			bindData();//Bind form to data etc.
			setupGrid();


            
			// Restores saved form and toolbar customizations, which are saved again in the Closing
			// handler.
			Util.LoadFormCustomization("SecurityGroupInfoForm", this, mainMenu, false);


			// These three tools are only enabled here. Whether they are visible is decided later
			// in enableDisableControls.
			mainMenu.Tools["SecurityLevel"].SharedProps.Enabled = true;
			mainMenu.Tools["SecurityLevelApplyToAll"].SharedProps.Enabled = true;
			mainMenu.Tools["Delete"].SharedProps.Enabled = true;

			//Insert menu for plugin if available for this object
			Util.PluginInsertMenu(mainMenu, new Util.PluginMenuOptionData(true, RootObjectTypes.SecurityGroup, this.SecurityGroupToEdit, null));

			// Applies the user's right level, which may hide the tools enabled just above.
			enableDisableControls();

			//Localize top level menu items and form caption 
			Util.LocalizeHelperInsertMenu(mainMenu, this);
			// Localizes the form's own text. setupTB then fills the level combo with localized
			// entries.
			Util.Localize(this);
			setupTB();

			System.Windows.Forms.Cursor.Current = Cursors.Default;
			// Re-checks the Duplicate tool on every idle pass. The Closing handler removes this
			// subscription.
			System.Windows.Forms.Application.Idle += new EventHandler(this.DoApplicationIdle);

		    //Refresh all cells that are sensitive to changes in other cells
            //so the display can be valid initially
			if (UltraGrid1.Rows.Count > 0)
			{
				// bindData turned InitializeRow off while binding, so each row is refreshed here
				// to fill its ObjectName cell.
				foreach (UltraGridRow r in UltraGrid1.Rows)
				{
					r.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.FireInitializeRow);
				}
			}
			
			// The caption starts as the group name. txtName_AfterExitEditMode keeps it in step
			// after edits.
			this.Text = bizSecurityGroup.Name;

			new EnterKeyHelper(this).Setup(EnterKeyHelper.EnterKeyActions.ShiftEnter);


			//Show the form
			this.Visible = true;
		}
		#endregion

		#region Form closing
		private void SecurityGroupInfoForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			//cancel the close if the save failed
			if (!m_AcceptClose)
			{
				// A false result from PromptToSave (Cancel pressed, or a broken-rules prompt
				// declined) keeps the form open, and the idle handler stays attached.
				if (!SaveRecord(RecordActionType.PromptToSave)) { e.Cancel = true; return; }
			}

			// Application.Idle is static, so without this the closed form would still be called on
			// every idle pass.
			System.Windows.Forms.Application.Idle -= new EventHandler(this.DoApplicationIdle);

			//Save the form customizations
			Util.SaveGridLayout("SecurityGroupInfoForm", "", "", UltraGrid1);
			// The grid layout and the form customizations are saved only when the close goes
			// ahead.
			Util.SaveFormCustomization("SecurityGroupInfoForm", this, mainMenu, false);

		}
		#endregion

        #region Menu
        #region Menu clicked
        /// <summary>
        /// Dispatches on tool key. Every save and delete goes through SaveRecord, whose return
        /// value is ignored here.
        /// </summary>
        private void mainMenu_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
	        string strTool = e.Tool.Key;
	        if (strTool == null) { return; }

	        switch (strTool)
	        {
		        case "Save": //yes save and quit
		        {
			        SaveRecord(RecordActionType.SaveAndExit);
			        break;
		        }

				case "RecordHistory":
                {
					// Shows the creator, modifier and created/modified stamps of the group in a
					// modal dialog.
					RecordHistoryForm frmRecordHistory = new RecordHistoryForm(bizSecurityGroup.Creator, bizSecurityGroup.Modifier, bizSecurityGroup.Created, bizSecurityGroup.Modified);
					DialogResult result = frmRecordHistory.ShowDialog();
					frmRecordHistory.Dispose();
			        break;
		        }

		        case "SaveOnly": //dont close
		        {
			        SaveRecord(RecordActionType.SaveOnly);
			        break;
		        }

		        case "SaveNew": //save and start a new record
		        {
			        SaveRecord(RecordActionType.SaveAndNew);
			        break;
		        }

		        case "Close": //just close...discard any changes
		        {
			        // Close still raises Closing, which prompts to save if the record is dirty.
			        // enableDisableControls keeps this tool hidden.
			        Close();
			        break;
		        }

		        case "Delete": //delete and quit
		        {
			        SaveRecord(RecordActionType.DeleteAndExit);
			        break;
		        }
				case "SecurityLevelApplyToAll":
                {
					Infragistics.Win.UltraWinToolbars.ComboBoxTool cbTool = ((Infragistics.Win.UltraWinToolbars.ComboBoxTool)(this.mainMenu.Tools["SecurityLevel"]));

					// setupTB selects index 0, but the user may clear the combo or type text that
					// matches no level: then there is no level to apply and nothing changes.
					if (!(cbTool.Value is SecurityLevelTypes)) break;
					SecurityLevelTypes slNewLevel = (SecurityLevelTypes)cbTool.Value;

					foreach (UserRight r in this.bizSecurityGroup.Rights)
					{
						r.SecurityLevel = slNewLevel;
					}

					// Levels are changed on the bound UserRight objects, so the grid is redrawn to
					// show them.
					UltraGrid1.Refresh();
                   break;
                }
				case "Duplicate":
                {
					//display info form for new security group based on current security group as basis
					SecurityGroupInfoForm frmSecurityGroupInfoForm = new SecurityGroupInfoForm();

					// The copy is edited in a new form while this form is hidden. When that modal
					// form returns, this one closes, and its own Closing prompt still applies if
					// it was dirty.
					frmSecurityGroupInfoForm.SecurityGroupToEdit = this.bizSecurityGroup.Duplicate();

					this.Visible = false;
					DialogResult result = frmSecurityGroupInfoForm.ShowDialog();
					frmSecurityGroupInfoForm.Dispose();
					this.Close();
						
                    break;
                }
			}



        }
        #endregion

        #region Enable/Disable menu items
		private void enabletoolduplicate()
		{
			Infragistics.Win.UltraWinToolbars.ButtonTool btnTool = null;

			btnTool = ((ButtonTool)(this.mainMenu.Tools["Duplicate"]));
			// Called on each idle pass, so the tool appears or disappears as CanDuplicate changes
			// during editing.
			btnTool.SharedProps.Visible = this.bizSecurityGroup.CanDuplicate;
		}
		private void DoApplicationIdle(object sender, EventArgs e)
		{
			enabletoolduplicate();
		}
        private void enableDisableControls()
        {
            // Right level 4 allows delete, and levels below 3 are view only. For example, level 3
            // allows edit and save with Delete hidden, and level 2 is view only.
            bool canDoAnything = AyaBizUtils.Right("Object.SecurityGroup") == 4;
            bool isViewOnly = AyaBizUtils.Right("Object.SecurityGroup") < 3;

            // The administrator group is always view only here, whatever the user's level.
            if (bizSecurityGroup.IsGarroNexAdministrator)
            {
                canDoAnything = false;
                isViewOnly = true;
            }

            this.mainMenu.Tools["Delete"].SharedProps.Visible = canDoAnything;
            this.mainMenu.Tools["Save"].SharedProps.Visible = !isViewOnly;
            this.mainMenu.Tools["SaveNew"].SharedProps.Visible = !isViewOnly;
            this.mainMenu.Tools["SaveOnly"].SharedProps.Visible = !isViewOnly;
            this.mainMenu.Tools["SecurityLevel"].SharedProps.Visible = !isViewOnly;
            this.mainMenu.Tools["SecurityLevelApplyToAll"].SharedProps.Visible = !isViewOnly;
            // Always hidden. The form closes through the window box, the Save tool or the
            // CloseForm hotkey.
            this.mainMenu.Tools["Close"].SharedProps.Visible = false;
            this.txtName.Enabled = !isViewOnly;

            if (isViewOnly)
            {
                // Locks every grid cell in view-only mode, even the SecurityLevel column that
                // setupGrid leaves editable.
                this.UltraGrid1.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            }
            else
            {
                this.UltraGrid1.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.True;
            }
        }
		#endregion

		#endregion

		#region Data binding
		private void bindData()
		{
			//Turn off row initialization for the grid while we do the databind
			this.UltraGrid1.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.InitializeRow, false);

			// The handler is attached to the broken-rules collection of the object bound at this
			// moment. After SaveOnly or CreateNew replaces the object, bindData runs again.
			this.bizSecurityGroup.GetBrokenRulesCollection().ListChanged += new System.ComponentModel.ListChangedEventHandler(BrokenRuleHandlerHandler);


			Util.BindField(txtName, "Text", this.bizSecurityGroup, "Name");
			Util.BindField(this.UltraGrid1, "DataSource", this.bizSecurityGroup, "Rights");

			// Called once by hand so errProvider shows the rules that are already broken before
			// any change.
			BrokenRuleHandlerHandler(null, null);

			// Turned back on so later rows and the Load refresh fill ObjectName.
			this.UltraGrid1.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.InitializeRow, true);
		}
		private void BrokenRuleHandlerHandler(object sender, System.ComponentModel.ListChangedEventArgs e)
		{

			Util.BrokenRuleFeedback(this, bizSecurityGroup, errProvider);

		}
		//have to do this to set the right info in case a new item was created
		public GARRATO.GarroNex.BLL.SecurityGroup SecurityGroupToEdit
		{
			// Must be set before the form loads, since Load binds and reads it straight away.
			get { return bizSecurityGroup; }
			set { this.bizSecurityGroup = value; }
		}

		private bool m_IsEdited = false;
		public bool ChangesMade
		{
			// True after any successful save or delete on this form, including a delete where no
			// fields were edited.
			get { return m_IsEdited; }
		}
		#endregion

		#region Save record and self validate
		//Save the record, return true if successful or user chooses no-save
		//Return false on Cancel or save failure
		private bool SaveRecord(RecordActionType action)
		{
			// Moves focus off txtName so an edit in progress leaves edit mode before IsSavable and
			// IsDirty are read.
			this.lblName.Focus();
            switch (action)
            {
                case RecordActionType.DeleteAndExit: //delete and exit

                    // This one group cannot be deleted. The message is shown and nothing else
                    // happens.
                    if(this.bizSecurityGroup.ID == new System.Guid("B7723A34-73A2-4cd3-8368-14484E335345"))//predefined group guid
                    {
						DialogResult drInUse = MessageBox.Show(String.Format(Util._ControlText.GetLocalizedText(@"You can't delete the {0} security group"), Util._ControlText.GetLocalizedText(@"User Security Group")));
                        return false;
                    }


                    if (Util.PromptForDelete() == System.Windows.Forms.DialogResult.Yes) //yet really delete this lil puppy
                    {
                        try
                        {
                            // A failed delete is reported and leaves the form open with the record
                            // unchanged.
                            GARRATO.GarroNex.BLL.SecurityGroup.DeleteItem(this.bizSecurityGroup.ID);
                        }
                        catch (Exception exc)
                        {
                            Util.ReportSQLError(exc);
                            return false;
                        }
                        // The flag is set before Close so that Closing does not offer to save a
                        // record that no longer exists.
                        m_AcceptClose = true;
                        Close();
						m_IsEdited = true;//In case
                        return true;
                    }
                    else { return false; }
                    
                case RecordActionType.SaveAndExit:
                    
                    // IsSavable means valid and changed. A clean record falls through to a plain
                    // close, and a dirty but invalid one gets the broken-rules prompt.
                    if (bizSecurityGroup.IsSavable == true) //in case nothing was done but open, close and save
                    {
                        bizSecurityGroup.ApplyEdit();				
                        this.bizSecurityGroup.Save();
                        m_AcceptClose = true;
						m_IsEdited = true;
                        Close();
                        return true;
                    }

                    if (this.bizSecurityGroup.IsDirty)
                    {
						// Yes discards the invalid changes and closes. Anything else keeps the
						// form open for correction.
						if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes)
						{
							m_AcceptClose = true;
							Close();
							return true;
						}
						else
						{
							return false;//to skip close
						}
                    }

                    m_AcceptClose = true;
                    Close();
                    return true;

                case RecordActionType.SaveAndNew:

                    // Same checks as SaveAndExit, but each accepted path replaces the record with
                    // a new one in place of closing.
                    if (bizSecurityGroup.IsSavable == true)
                    {
                        bizSecurityGroup.ApplyEdit();
                        this.bizSecurityGroup.Save();
                        CreateNew();
						m_IsEdited = true;
                        return true;
                    }

                    if (this.bizSecurityGroup.IsDirty)
                    {
						if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes)
						{
							CreateNew();
							return true;
						}
						else
						{
							return false;//to skip close
						}
                    }
					CreateNew();
                    return true;

                case RecordActionType.SaveOnly:
                    if (bizSecurityGroup.IsSavable == true)
                    {                        
                        bizSecurityGroup.ApplyEdit();
                        // Unlike the other save paths, the object returned by Save replaces the
                        // bound one and is rebound, because editing goes on in this form.
                        this.bizSecurityGroup = (GARRATO.GarroNex.BLL.SecurityGroup)this.bizSecurityGroup.Save();
                        bindData();
                        m_IsEdited = true;
                    }

	                // SaveOnly never blocks. An unsavable record is simply left as it is.
	                return true;
                case RecordActionType.PromptToSave: //no show all prompts and continue
                    
                    // A clean record needs no prompt and returns true at the end of this case.
                    if (this.bizSecurityGroup.IsDirty)
                    {
                        DialogResult drRes = Util.PromptForSave();
                        // Cancel is the only answer that stops the close. No falls through and
                        // closes without saving.
                        if (drRes == DialogResult.Cancel)
                        {
                            return false; //cancel the close
                        }

                        if (drRes == DialogResult.Yes)
                        {
                            if (bizSecurityGroup.IsSavable == true) //in case nothing was done but open, close and save
                            {
                                bizSecurityGroup.ApplyEdit();
                                this.bizSecurityGroup.Save();
								m_IsEdited = true;
                                return(true);
                            }

                            // Yes on an invalid record asks whether to drop the changes. Yes
                            // closes and No stays open.
                            if (this.bizSecurityGroup.IsDirty)      
                            {
								if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes)
                                {
                                    return true;
                                }

                                else
                                {
                                    return false;
                                }
                            }
                            return true;
                        }                        
                        		
                    }
					return true;
				default:
                    break;

			}
			// Reached only by actions with no case above.
			return false;

		}
		#endregion

		#region CreateNew
		private void CreateNew()
		{
			// Re-initialize the form for a new record               
			try
			{
				// A failed create shows the error and leaves the previous record bound.
				this.bizSecurityGroup = GARRATO.GarroNex.BLL.SecurityGroup.NewItem();
				this.bindData();

			}
			catch (Exception exc)
			{
				DialogResult res = System.Windows.Forms.MessageBox.Show(exc.Message + Environment.NewLine + exc.Source);

			}

		}
		#endregion

		#region Grid setup
		private void setupGrid()
		{			
			// Prepares band 0 for localization and applies any stored grid layout before the
			// columns are adjusted.
			Util.GridPreLocalize(@"Security>>Groups",UltraGrid1.DisplayLayout.Bands[0]);
			Util.FetchGridLayout("SecurityGroupInfoForm", "", this.UltraGrid1);


			//Hide the internal fields of the editable business object grid
			Util.GridHideEditableBizObjectInternalFields(this.UltraGrid1);

				UltraGrid1.DisplayLayout.Bands[0].Columns["SecurityGroupID"].Hidden = true;

			//Localize grid columns
			Util.LocalizeGrid(this.UltraGrid1);

			UltraGrid1.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortSingle;			
			// Rows come only from the group's Rights list, so the grid cannot add rows.
			UltraGrid1.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;

			//hide row selectors
			UltraGrid1.DisplayLayout.Bands[0].Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
			
			UltraGrid1.DisplayLayout.CaptionAppearance.TextHAlign = Infragistics.Win.HAlign.Left;

			// ObjectName may be absent from the bound rights, so it is added as an unbound column.
			// UltraGrid1_InitializeRow fills it for each row.
			if (UltraGrid1.DisplayLayout.Bands[0].Columns.Exists("ObjectName") == true)
            {
				UltraGrid1.DisplayLayout.Bands[0].Columns["ObjectName"].Header.Caption = Util._ControlText.GetLocalizedText(@"System Object");
            }
            else
            {
				UltraGrid1.DisplayLayout.Bands[0].Columns.Add("ObjectName",Util._ControlText.GetLocalizedText(@"System Object"));
            }

			//Basic setup
            UltraGrid1.DisplayLayout.Bands[0].Columns["ObjectName"].CellActivation = Activation.ActivateOnly;
            UltraGrid1.DisplayLayout.Bands[0].Columns["Right"].CellActivation = Activation.ActivateOnly;
            UltraGrid1.DisplayLayout.Bands[0].Columns["SecurityLevel"].CellActivation = Activation.AllowEdit;
             
            //Setup valuelist and convert the enum to a localized value
            Infragistics.Win.ValueList vlTemp = UltraGrid1.DisplayLayout.ValueLists.Add(@"System Right Level");

            // Maps each SecurityLevelTypes value to a localized label. setupTB builds the same
            // four entries for the toolbar combo.
            vlTemp.ValueListItems.Add(SecurityLevelTypes.NoAccess, Util._ControlText.GetLocalizedText(@"No Access"));
            vlTemp.ValueListItems.Add(SecurityLevelTypes.ReadOnly, Util._ControlText.GetLocalizedText(@"View Only"));
            vlTemp.ValueListItems.Add(SecurityLevelTypes.ReadWrite, Util._ControlText.GetLocalizedText(@"Edit"));
            vlTemp.ValueListItems.Add(SecurityLevelTypes.ReadWriteDelete, Util._ControlText.GetLocalizedText(@"Full Access"));

            UltraGrid1.DisplayLayout.Bands[0].Columns["SecurityLevel"].ValueList = UltraGrid1.DisplayLayout.ValueLists[@"System Right Level"];
            // DropDownValidate only accepts entries that match an item in the value list above.
            UltraGrid1.DisplayLayout.Bands[0].Columns["SecurityLevel"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
            UltraGrid1.DisplayLayout.Bands[0].Columns["SecurityLevel"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;

		}

        /// <summary>
        /// Derives the visible name from the row's Right string by removing the text "ObjectName"
        /// and localizing the rest.
        /// </summary>
        private void UltraGrid1_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
        {
            //Display the right string text so translation works.
            e.Row.Cells["ObjectName"].Value = Util._ControlText.GetLocalizedText(((string)(e.Row.Cells["Right"].Value)).Replace("ObjectName", "")); 
        }
        #endregion

        #region Toolbar setup
        private void setupTB()
		{
			//Populate the security level combo
			Infragistics.Win.UltraWinToolbars.ComboBoxTool cb = (Infragistics.Win.UltraWinToolbars.ComboBoxTool)this.mainMenu.Tools["SecurityLevel"];

			cb.AutoComplete = true;

			// Cleared first so that running this again does not add the four levels twice.
			cb.ValueList.ValueListItems.Clear();

			cb.ValueList.ValueListItems.Add(SecurityLevelTypes.NoAccess, Util._ControlText.GetLocalizedText(@"No Access"));
			cb.ValueList.ValueListItems.Add(SecurityLevelTypes.ReadOnly, Util._ControlText.GetLocalizedText(@"View Only"));
			cb.ValueList.ValueListItems.Add(SecurityLevelTypes.ReadWrite, Util._ControlText.GetLocalizedText(@"Edit"));
			cb.ValueList.ValueListItems.Add(SecurityLevelTypes.ReadWriteDelete, Util._ControlText.GetLocalizedText(@"Full Access"));

			// Preselects No Access, the first entry, so Apply To All has a level from the start.
			cb.SelectedIndex = 0;
		}
		#endregion

		#region TextChanged evt
		/// <summary>
		/// Runs once an edit ends, not on each keystroke.
		/// </summary>
		private void txtName_AfterExitEditMode(object sender, System.EventArgs e)
		{
		
			//Keep the form caption in sync with the name
			this.Text = this.txtName.Text;

		}
		#endregion

		#region Process keystroke wrapper
		 /// <summary>
		 /// Keys pressed without a modifier go straight to the base handling. With a modifier,
		 /// Util.HotKeys maps the key, and only CloseForm is handled here. Its Close still goes
		 /// through the Closing prompt.
		 /// </summary>
		 protected override bool ProcessCmdKey(ref System.Windows.Forms.Message msg, System.Windows.Forms.Keys keyData)
        {
         	//if there is no modifier, return without processing
            if ((int)System.Windows.Forms.Control.ModifierKeys == 0) return base.ProcessCmdKey(ref msg, keyData);

            HotKeyAction hka = Util.HotKeys(keyData);

            switch (hka)
        	{
                case HotKeyAction.CloseForm:
                    Close();
                    return true;                    
        	}
            
            return base.ProcessCmdKey(ref msg, keyData);

		}
        #endregion

    }
}
