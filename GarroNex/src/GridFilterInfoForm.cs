/*
 * Edits one grid filter record in a dialog. The caller assigns the record through GridFilterToEdit
 * before showing the form, then reads ChangesMade and FilterDeleted afterwards. On load the form
 * checks the user's right level for the grid filter table, fills the security group combo, binds
 * the name and hidden flag, derives the availability boxes from the record's user and group IDs,
 * and enables controls by right level. Saving, deleting and close prompting all go through
 * PerformRecordAction, and bClosingHandled tells the Closing handler whether that work is already
 * done. The three availability boxes behave like radio buttons, and bSettingChecks keeps their
 * handlers quiet while code changes them.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using CSLA;
using CSLA.Core;
using Infragistics.Win.UltraWinGrid;
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
    public class GridFilterInfoForm : Form
    {      
        //Controls
        private System.Windows.Forms.CheckBox chkHidden;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor edName;
        private Infragistics.Win.Misc.UltraLabel lblName;
        private System.Windows.Forms.ErrorProvider errorProvider;
        private System.Windows.Forms.Panel pnlMain;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager toolbarManager;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaLeft;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaRight;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaTop;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaBottom;
        private Infragistics.Win.Misc.UltraLabel lblAvailability;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ckSecurityGroupOnly;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ckOnlyMe;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ckAllUsers;
        /// <summary>
        /// Each item's data value is a security group ID as a Guid, added by LoadSecurityGroupList.
        /// </summary>
        private GARRATO.WinForm.Controls.GZUltraComboEditor cbSecurityGroup;
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Secret switch, when this form is normally closed it will check for changes, 
        /// confirm with user if desired to do so and save the object if necessary and desired
        /// by user.  However there are programatic ways where the form may be closed and not want
        /// this prompting behavior (save dialogs, ect), in this case when a cancel is detected
        /// it sets this flag and the close is then treated as a straight code push close.
        /// </summary>
        private bool bClosingHandled = false;
        /// <summary>
        /// Must be set through GridFilterToEdit before the form loads. SaveOnly replaces it with
        /// the object returned by Save.
        /// </summary>
        private GARRATO.GarroNex.BLL.GridFilter mGridFilter;  //The editing object
        private bool mChangesMade = false;	     //set true if changes to the record need to be reflected in grid
        private bool mDeleted = false;        //set true if this record was deleted
        /// <summary>
        /// Starts true, so any ValueChanged the combo raises while LoadSecurityGroupList fills it
        /// returns early instead of writing to the record.
        /// </summary>
        private bool bSettingChecks=true;    //set while the availability check boxes are changed in code

        public GridFilterInfoForm()
        {
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                    components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Layout of the controls. chkHidden sits at a negative x, outside the client area, so it
        /// carries the bound IsHidden value without being seen. The toolbar buttons are keyed OK,
        /// History, Save, Delete and Close, and toolbarManager_ToolClick and
        /// PutPermissionsToEditControls look them up by those keys.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("AYADockableWindow");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("OK");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("History");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Save");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Delete");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Close");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("OK");
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("History");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Save");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Close");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Delete");
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            this.chkHidden = new System.Windows.Forms.CheckBox();
            this.toolbarManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.pnlMain = new System.Windows.Forms.Panel();
            this.cbSecurityGroup = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.ckSecurityGroupOnly = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ckOnlyMe = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ckAllUsers = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.lblAvailability = new Infragistics.Win.Misc.UltraLabel();
            this.edName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblName = new Infragistics.Win.Misc.UltraLabel();
            this.errorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this.dockAreaLeft = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.dockAreaRight = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.dockAreaTop = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.dockAreaBottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            ((System.ComponentModel.ISupportInitialize)(this.toolbarManager)).BeginInit();
            this.pnlMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbSecurityGroup)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ckSecurityGroupOnly)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ckOnlyMe)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ckAllUsers)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).BeginInit();
            this.SuspendLayout();
            // 
            // chkHidden
            // 
            this.chkHidden.Location = new System.Drawing.Point(-336, 28);
            this.chkHidden.Name = "zs";
            this.chkHidden.Size = new System.Drawing.Size(187, 27);
            this.chkHidden.TabIndex = 5;
            // 
            // toolbarManager
            // 
            this.toolbarManager.DesignerFlags = 1;
            this.toolbarManager.DockWithinContainer = this;
            this.toolbarManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.toolbarManager.ShowFullMenusDelay = 500;
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool1,
            buttonTool2,
            buttonTool3,
            buttonTool4,
            buttonTool5});
            ultraToolbar1.Settings.AllowDockBottom = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar1.Settings.AllowDockLeft = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar1.Settings.AllowDockRight = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar1.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar1.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar1.Text = "AYADockableWindow";
            this.toolbarManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
            this.toolbarManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.toolbarManager.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            this.toolbarManager.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            buttonTool6.SharedPropsInternal.AccessibleDescription = null;
            appearance1.Image = global::GarroNex.Properties.Resources.SaveExit32;
            buttonTool6.SharedPropsInternal.AppearancesLarge.Appearance = appearance1;
            appearance2.Image = global::GarroNex.Properties.Resources.SaveExit16;
            buttonTool6.SharedPropsInternal.AppearancesSmall.Appearance = appearance2;
            buttonTool6.SharedPropsInternal.Caption = "OK";
            appearance3.Image = global::GarroNex.Properties.Resources.RecordHistory32;
            buttonTool7.SharedPropsInternal.AppearancesLarge.Appearance = appearance3;
            appearance4.Image = global::GarroNex.Properties.Resources.RecordHistory16;
            buttonTool7.SharedPropsInternal.AppearancesSmall.Appearance = appearance4;
            buttonTool7.SharedPropsInternal.Caption = "History";
            buttonTool8.SharedPropsInternal.Caption = "Save";
            buttonTool8.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.Image;
            buttonTool9.SharedPropsInternal.Caption = "Close";
            buttonTool9.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.Image;
            appearance5.Image = global::GarroNex.Properties.Resources.Delete32;
            buttonTool10.SharedPropsInternal.AppearancesLarge.Appearance = appearance5;
            appearance6.Image = global::GarroNex.Properties.Resources.Delete16;
            buttonTool10.SharedPropsInternal.AppearancesSmall.Appearance = appearance6;
            buttonTool10.SharedPropsInternal.Caption = "Delete";
            this.toolbarManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool6,
            buttonTool7,
            buttonTool8,
            buttonTool9,
            buttonTool10});
            this.toolbarManager.UseLargeImagesOnToolbar = true;
            this.toolbarManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.toolbarManager_ToolClick);
            // 
            // pnlMain
            // 
            this.pnlMain.Controls.Add(this.cbSecurityGroup);
            this.pnlMain.Controls.Add(this.ckSecurityGroupOnly);
            this.pnlMain.Controls.Add(this.ckOnlyMe);
            this.pnlMain.Controls.Add(this.ckAllUsers);
            this.pnlMain.Controls.Add(this.lblAvailability);
            this.pnlMain.Controls.Add(this.edName);
            this.pnlMain.Controls.Add(this.lblName);
            this.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlMain.Location = new System.Drawing.Point(0, 43);
            this.pnlMain.Name = "zw";
            this.pnlMain.Size = new System.Drawing.Size(440, 223);
            this.pnlMain.TabIndex = 0;
            // 
            // cbSecurityGroup
            // 
            this.cbSecurityGroup.AllowEmptySelection = false;
            this.cbSecurityGroup.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.cbSecurityGroup.Location = new System.Drawing.Point(10, 203);
            this.cbSecurityGroup.Name = "zm_bsdml";
            this.cbSecurityGroup.Size = new System.Drawing.Size(399, 24);
            this.cbSecurityGroup.TabIndex = 97;
            this.cbSecurityGroup.ValueChanged += new System.EventHandler(this.cbSecurityGroup_ValueChanged);
            // 
            // ckSecurityGroupOnly
            // 
            this.ckSecurityGroupOnly.Location = new System.Drawing.Point(10, 173);
            this.ckSecurityGroupOnly.Name = "zm_rjp1m";
            this.ckSecurityGroupOnly.Size = new System.Drawing.Size(487, 23);
            this.ckSecurityGroupOnly.TabIndex = 96;
            this.ckSecurityGroupOnly.Text = "Show to selected group only";
            this.ckSecurityGroupOnly.CheckedChanged += new System.EventHandler(this.ckSecurityGroupOnly_CheckedChanged);
            // 
            // ckOnlyMe
            // 
            this.ckOnlyMe.Location = new System.Drawing.Point(10, 138);
            this.ckOnlyMe.Name = "zm_eekfq";
            this.ckOnlyMe.Size = new System.Drawing.Size(487, 24);
            this.ckOnlyMe.TabIndex = 95;
            this.ckOnlyMe.Text = "Show only to me";
            this.ckOnlyMe.CheckedChanged += new System.EventHandler(this.ckOnlyMe_CheckedChanged);
            // 
            // ckAllUsers
            // 
            this.ckAllUsers.Location = new System.Drawing.Point(10, 104);
            this.ckAllUsers.Name = "zm_zfbg0";
            this.ckAllUsers.Size = new System.Drawing.Size(487, 23);
            this.ckAllUsers.TabIndex = 94;
            this.ckAllUsers.Text = "Show to all App Manage users";
            this.ckAllUsers.CheckedChanged += new System.EventHandler(this.ckAllUsers_CheckedChanged);
            // 
            // lblAvailability
            // 
            this.lblAvailability.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.lblAvailability.Location = new System.Drawing.Point(10, 78);
            this.lblAvailability.Name = "fNote";
            this.lblAvailability.Size = new System.Drawing.Size(399, 19);
            this.lblAvailability.TabIndex = 93;
            this.lblAvailability.Tag = "";
            this.lblAvailability.Text = "Availability:";
            // 
            // edName
            // 
            this.edName.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.edName.Location = new System.Drawing.Point(10, 28);
            this.edName.Name = "fName";
            this.edName.Size = new System.Drawing.Size(399, 24);
            this.edName.TabIndex = 0;
            // 
            // lblName
            // 
            this.lblName.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.lblName.Location = new System.Drawing.Point(10, 9);
            this.lblName.Name = "ValueLabel1";
            this.lblName.Size = new System.Drawing.Size(399, 19);
            this.lblName.TabIndex = 92;
            this.lblName.Tag = "";
            this.lblName.Text = "Name:";
            // 
            // errorProvider
            // 
            this.errorProvider.ContainerControl = this;
            // 
            // dockAreaLeft
            // 
            this.dockAreaLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.dockAreaLeft.BackColor = System.Drawing.SystemColors.Control;
            this.dockAreaLeft.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this.dockAreaLeft.ForeColor = System.Drawing.SystemColors.ControlText;
            this.dockAreaLeft.Location = new System.Drawing.Point(0, 43);
            this.dockAreaLeft.Name = "_MainForm_Toolbars_Dock_Area_Left";
            this.dockAreaLeft.Size = new System.Drawing.Size(0, 223);
            this.dockAreaLeft.ToolbarsManager = this.toolbarManager;
            // 
            // dockAreaRight
            // 
            this.dockAreaRight.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.dockAreaRight.BackColor = System.Drawing.SystemColors.Control;
            this.dockAreaRight.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this.dockAreaRight.ForeColor = System.Drawing.SystemColors.ControlText;
            this.dockAreaRight.Location = new System.Drawing.Point(440, 43);
            this.dockAreaRight.Name = "_MainForm_Toolbars_Dock_Area_Right";
            this.dockAreaRight.Size = new System.Drawing.Size(0, 223);
            this.dockAreaRight.ToolbarsManager = this.toolbarManager;
            // 
            // dockAreaTop
            // 
            this.dockAreaTop.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.dockAreaTop.BackColor = System.Drawing.SystemColors.Control;
            this.dockAreaTop.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this.dockAreaTop.ForeColor = System.Drawing.SystemColors.ControlText;
            this.dockAreaTop.Location = new System.Drawing.Point(0, 0);
            this.dockAreaTop.Name = "_MainForm_Toolbars_Dock_Area_Top";
            this.dockAreaTop.Size = new System.Drawing.Size(440, 43);
            this.dockAreaTop.ToolbarsManager = this.toolbarManager;
            // 
            // dockAreaBottom
            // 
            this.dockAreaBottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.dockAreaBottom.BackColor = System.Drawing.SystemColors.Control;
            this.dockAreaBottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this.dockAreaBottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this.dockAreaBottom.Location = new System.Drawing.Point(0, 266);
            this.dockAreaBottom.Name = "_MainForm_Toolbars_Dock_Area_Bottom";
            this.dockAreaBottom.Size = new System.Drawing.Size(440, 0);
            this.dockAreaBottom.ToolbarsManager = this.toolbarManager;
            // 
            // GridFilterInfoForm
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(440, 266);
            this.Controls.Add(this.pnlMain);
            this.Controls.Add(this.chkHidden);
            this.Controls.Add(this.dockAreaLeft);
            this.Controls.Add(this.dockAreaRight);
            this.Controls.Add(this.dockAreaBottom);
            this.Controls.Add(this.dockAreaTop);
            this.Name = "GridFilterInfoForm";
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.Closing += new System.ComponentModel.CancelEventHandler(this.GridFilterInfoForm_Closing);
            this.Load += new System.EventHandler(this.GridFilterInfoForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this.toolbarManager)).EndInit();
            this.pnlMain.ResumeLayout(false);
            this.pnlMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbSecurityGroup)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ckSecurityGroupOnly)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ckOnlyMe)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ckAllUsers)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

        #region Form events

        private void GridFilterInfoForm_Load(object sender, EventArgs e)
        {
            // The form stays hidden while widgets are filled, customized and localized, and is
            // shown only at the end of the handler.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
            this.Visible = false;
        
            // A right level below 2 refuses the form. PutPermissionsToEditControls treats 2 as
            // read-only, 3 as editable without delete, and 4 as editable with delete.
            if (AyaBizUtils.Right(Globals.GridFilterTablename) < 2)
            {
                DialogResult result = MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText("NotPermittedAction"),
                        Util._ControlText.GetLocalizedText(Globals.GridFilterTablename)));

                // Closing still runs here, before any control has been bound to the record.
                Close();
                return;
            }

            //Load the widgets
            this.LoadSecurityGroupList();
            // Values are bound first, and permissions then change only the Enabled and Visible
            // states on top of them.
            this.FillControlsFromProperties();
            this.PutPermissionsToEditControls();
            Util.LoadFormCustomization(Globals.GridFilterTablename, this, toolbarManager, false);
            Util.PluginInsertMenu(toolbarManager, new Util.PluginMenuOptionData(true,
                RootObjectTypes.GridFilter,
                mGridFilter,
                null
                ));

            Util.Localize(this);
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
            //Watch this form for changes to primary property
            Application.Idle += new EventHandler(Form_ChangeMonitor);
            this.Visible = true;
        }

        private void GridFilterInfoForm_Closing(object sender, CancelEventArgs e)
        {
            //Only prompt/save if no cancel has been tripped
            if (bClosingHandled == false)
            {
                // A false result, such as Cancel at the save prompt, keeps the form open.
                if (!PerformRecordAction(RecordActionType.PromptToSave))
                {
                    e.Cancel = true;
                    return;
                }
            }

            //save form size etc prefs
            Application.Idle -= new EventHandler(Form_ChangeMonitor);
            Util.SaveFormCustomization(Globals.GridFilterTablename, this, toolbarManager, false);
        }

        /// <summary>
        /// The tool keys match the ButtonTool keys built in InitializeComponent. The results of
        /// PerformRecordAction are ignored here, because any close happens inside that method.
        /// </summary>
        private void toolbarManager_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
            switch (e.Tool.Key)
            {
                case "OK":
                    PerformRecordAction(RecordActionType.SaveAndExit);
                    break;

                case "History":
                    // Shows the creator, modifier and timestamps of the record in a modal dialog,
                    // which is disposed once it returns.
                    RecordHistoryForm How = new RecordHistoryForm(mGridFilter.Creator, mGridFilter.Modifier, mGridFilter.Created, mGridFilter.Modified);

                    DialogResult rest = How.ShowDialog();
                    How.Dispose();
                    break;

                case "Save":
                    PerformRecordAction(RecordActionType.SaveOnly);
                    break;

                // SaveAndNew has no branch of its own in PerformRecordAction, so it returns false
                // and does nothing.
                case AppStrings.ToolKEYNEW:
                    PerformRecordAction(RecordActionType.SaveAndNew);
                    break;

                case "Close":
                    // Goes through GridFilterInfoForm_Closing, which prompts to save if the record
                    // is dirty.
                    Close();
                    break;

                case "Delete":
                    PerformRecordAction(RecordActionType.DeleteAndExit);
                    break;
            }
        }
      
        #endregion

        #region Supporting routines
      
        private void SetFormTitle()
        {
            this.Text = mGridFilter.Name;
        }

        /// <summary>
        /// Keeps the form title in step with the name of the record.
        /// 
        /// This function is run at the Idle event so when the user stops
        /// typing or sets focus away, the change will be picked up.
        /// </summary>
        private void Form_ChangeMonitor(object sender, EventArgs e)
        {
            SetFormTitle();
        }

        private void PutPermissionsToEditControls()
        {
            // Right level 4 is needed for delete. Anything below 3 makes the form read-only, so
            // level 3 can save but cannot delete.
            bool bCanSave = (AyaBizUtils.Right(Globals.GridFilterTablename) == 4);
            bool bReadOnly = (AyaBizUtils.Right(Globals.GridFilterTablename) < 3);

            //set toolbar items
            toolbarManager.Tools["Delete"].SharedProps.Visible = bCanSave;
            toolbarManager.Tools["OK"].SharedProps.Visible = !bReadOnly;
            toolbarManager.Tools["Save"].SharedProps.Visible = !bReadOnly;
            // The Close tool is always hidden, so a user closes the form through the window frame
            // or the close hotkey, both of which trigger the Closing prompt.
            toolbarManager.Tools["Close"].SharedProps.Visible = false;

            //set individual controls read only property
            edName.Enabled = !bReadOnly;
            ckAllUsers.Enabled = !bReadOnly;
            ckOnlyMe.Enabled = !bReadOnly;
            ckSecurityGroupOnly.Enabled = !bReadOnly;
            cbSecurityGroup.Enabled = !bReadOnly;

            // In Lite mode the user cannot change availability. All-users shows its loaded state
            // disabled, and the other availability widgets are hidden.
            if (AyaBizUtils.Lite == true)
            {
                ckAllUsers.Enabled = false;
                ckOnlyMe.Visible = false;
                ckSecurityGroupOnly.Visible = false;
                cbSecurityGroup.Visible = false;
            }
        }

        /// <summary>
        /// Fills in widget values from property values
        /// </summary>
        private void FillControlsFromProperties()
        {
            //Make sure form controls show broken rules as they are found
            ((BindableCollectionBase)((BusinessBase)mGridFilter).GetBrokenRulesCollection()).ListChanged += new System.ComponentModel.ListChangedEventHandler(ListChangedHandler);
            // FillControlsFromProperties runs again after SaveOnly with the newly saved object, so
            // the bindings and the broken-rules subscription follow the current mGridFilter.
            Util.BindField(edName, "fName", mGridFilter, "Name");
            bSettingChecks = true;
            // For example, OnlyUserID set and OnlySecurityGroupID empty gives only-me checked and
            // all-users unchecked. Both IDs empty gives all-users alone.
            ckOnlyMe.Checked = !(mGridFilter.OnlyUserID == Guid.Empty);
            ckSecurityGroupOnly.Checked = !(mGridFilter.OnlySecurityGroupID == Guid.Empty);
            ckAllUsers.Checked = !ckOnlyMe.Checked && !ckSecurityGroupOnly.Checked;

            // With no group stored, the combo shows its first entry, so a later switch to
            // group-only has a value to read.
            if (mGridFilter.OnlySecurityGroupID != Guid.Empty)
                Util.ComboSelectGuid(cbSecurityGroup, mGridFilter.OnlySecurityGroupID);
            else
                cbSecurityGroup.SelectedIndex = 0;

            bSettingChecks = false;
            
            Util.BindField(chkHidden, "CheckBox1", mGridFilter, "IsHidden");
            // Shows broken rules that already exist right away, without waiting for the collection
            // to change.
            ListChangedHandler(null,null);
        }


        private void ListChangedHandler(object sender, System.ComponentModel.ListChangedEventArgs e)
        {
            // Util.BrokenRuleFeedback shows the current broken rules of the record on
            // errorProvider.
            Util.BrokenRuleFeedback(this, mGridFilter, errorProvider);
        }

        /// <summary>
        /// Pass in the editing object record
        /// </summary>
        public GARRATO.GarroNex.BLL.GridFilter GridFilterToEdit
        {
            // No check is made here; the Load handler uses whatever object was assigned.
            get { return mGridFilter; }	// get property value
            set { mGridFilter = value; }// set property value
        }

        /// <summary>
        /// Tells you if something was saved or deleted
        /// </summary>
        public bool ChangesMade
        {
            // True after any successful save or delete, including a save accepted at the close
            // prompt.
            get { return mChangesMade; }
        }
        /// <summary>
        /// if ChangesMade is true and this is true then was deleted
        /// </summary>
        public bool FilterDeleted
        {
            // Set only by DeleteAndExit, together with ChangesMade.
            get { return mDeleted; }
        }
        #endregion

        #region Menu record actions

        /// <summary>
        /// Do a variety of actions for a record instance
        /// </summary>
        private bool PerformRecordAction(RecordActionType action)
        {
            //Make sure focus is transferred if still in edit mode
            bool bFocus = lblName.Focus();

            // True means the action finished and a close may proceed; false means the form should
            // stay open. Moving focus to lblName first lets an editor still in edit mode push its
            // value into the binding before IsDirty and IsSavable are read.
            switch (action)
            {
                case RecordActionType.DeleteAndExit:
                    if (Util.PromptForDelete() == System.Windows.Forms.DialogResult.Yes)
                    {
                        try
                        {
                            // On failure the error is reported and the form stays open with its
                            // flags unchanged.
                            GARRATO.GarroNex.BLL.GridFilter.DeleteItem(mGridFilter.ID);
                        }
                        catch (Exception ex)
                        {
                            Util.ReportSQLError(ex);
                            return false;
                        }
                        // Set before Close so the Closing handler skips the save prompt for a
                        // record that has just been deleted.
                        bClosingHandled = true;
                        Close();
                        mDeleted = true;
                        mChangesMade = true;
                        return true;
                    }
                    else
                    {
                        return false;  //Cancel was allowed
                    }

                case RecordActionType.SaveAndExit:

                    // There are three outcomes. A savable record is saved and the form closed. A
                    // dirty record with broken rules closes only if the user agrees to drop the
                    // changes. A clean record just closes.
                    if (mGridFilter.IsSavable)
                    {
                        mGridFilter.ApplyEdit();
                        CSLA.BusinessBase temp = mGridFilter.Save();
                        bClosingHandled = true;
                        mChangesMade = true;
                        Close();
                        return true;
                    }
                    else if (mGridFilter.IsDirty)
                    {
                        DialogResult res = Util.PromptForBrokenRulesCancelSave();
                        if (res == System.Windows.Forms.DialogResult.Yes)
                        {
                            bClosingHandled = true;
                            Close();
                            return true;
                        }
                        else
                            return false;
                    }
                    else
                    {
                        bClosingHandled = true;
                        Close();
                        return true;
                    }
                case RecordActionType.SaveOnly:
                    // Saves without closing and rebinds to the returned object. A record that is
                    // not savable returns true without saving or warning.
                    if (mGridFilter.IsSavable)
                    {
                        mGridFilter.ApplyEdit();
                        mGridFilter = (GARRATO.GarroNex.BLL.GridFilter)mGridFilter.Save();
                        FillControlsFromProperties();
                        mChangesMade = true;
                        return true;
                    }
                    else
                    {
                        return true;
                    }
                // Cancel keeps the form open. No discards the edits and allows the close. Yes
                // saves if the record is valid, and otherwise asks whether to close anyway. A
                // clean record allows the close without a prompt.
                case RecordActionType.PromptToSave:
                    if (mGridFilter.IsDirty)
                    {
                        DialogResult res = Util.PromptForSave();
                        if (res == System.Windows.Forms.DialogResult.Cancel)
                        {
                            return false;
                        }
                        else
                        {
                            if (res == System.Windows.Forms.DialogResult.Yes)
                            {
                                if (mGridFilter.IsSavable)
                                {
                                    mGridFilter.ApplyEdit();
                                    CSLA.BusinessBase temp = mGridFilter.Save();
                                    mChangesMade = true;
                                    return true;
                                }
                                else if (mGridFilter.IsDirty)
                                {
                                    res = Util.PromptForBrokenRulesCancelSave();
                                    if (res == System.Windows.Forms.DialogResult.Yes)
                                        return true;
                                    else
                                        return false;
                                }
                            }
                        }
                    }
                    return true;
                case RecordActionType.SaveAndNew:
                    break;
            }
            return false;
        }

        #endregion

        private void LoadSecurityGroupList()
        {
            // Each key is converted to text and parsed into a Guid. The Guid constructor throws on
            // text that is not a Guid.
            GARRATO.GarroNex.BLL.GenericNVList nv = GARRATO.GarroNex.BLL.GenericNVList.GetList("aSecurityGroup", "aID", "aName", false, false, false);
            cbSecurityGroup.ClearList();

            // The additions are bracketed by the Util.ComboBeginUpdate and Util.ComboEndUpdate
            // calls around the loop.
            Util.ComboBeginUpdate(cbSecurityGroup);
            foreach (System.Collections.DictionaryEntry kvp in nv.BindableList)
                cbSecurityGroup.Items.Add(new System.Guid(kvp.Key.ToString()), kvp.Value.ToString());

            Util.ComboEndUpdate(cbSecurityGroup);


        }

        #region Summary Info
        /// <summary>
        ///  Keeps the availability check boxes mutually exclusive and writes the choice to the record
        /// </summary>
        private void SummaryRadioToPropertyHack(string sel)
        {
            // All three boxes are cleared and one is re-checked, with bSettingChecks muting their
            // handlers. Even unchecking a box routes here: if the user unchecks only-me, its
            // handler passes "aae" and the box is checked again, so a choice changes only by
            // checking another box.
            bSettingChecks = true;
            ckSecurityGroupOnly.Checked = false;
            ckOnlyMe.Checked = false;
            ckAllUsers.Checked = false;

            switch (sel)
            {
                case "aad":
                    ckSecurityGroupOnly.Checked = true;
                    mGridFilter.OnlyUserID = Guid.Empty;
                    // The group is read from the combo at the moment the box is checked; picking a
                    // different group afterwards is written by the combo's ValueChanged handler.
                    mGridFilter.OnlySecurityGroupID = (Guid)cbSecurityGroup.Value;
                    break;

                case "aae":
                    ckOnlyMe.Checked = true;
                    // The record is limited to the user running the current thread.
                    mGridFilter.OnlyUserID = User.CurrentThreadUserID;
                    mGridFilter.OnlySecurityGroupID = Guid.Empty;
                    break;

                case "aaf":
                    ckAllUsers.Checked = true;
                    mGridFilter.OnlyUserID = Guid.Empty;
                    mGridFilter.OnlySecurityGroupID = Guid.Empty;
                    break;
            }
            bSettingChecks = false;
        }

        private void ckSecurityGroupOnly_CheckedChanged(object sender, EventArgs e)
        {
            // Skips changes made by FillControlsFromProperties and SummaryRadioToPropertyHack, so
            // only user clicks reach the record.
            if (bSettingChecks)
                return;
            SummaryRadioToPropertyHack("aad");
        }

        private void cbSecurityGroup_ValueChanged(object sender, EventArgs e)
        {
            // Group changes are written only while group-only is checked and the combo holds a
            // Guid. When the box is later checked, SummaryRadioToPropertyHack reads the combo's
            // value at that moment instead.
            if (bSettingChecks || !ckSecurityGroupOnly.Checked || !(cbSecurityGroup.Value is Guid))
                return;
            mGridFilter.OnlySecurityGroupID = (Guid)cbSecurityGroup.Value;
        }

        private void ckOnlyMe_CheckedChanged(object sender, EventArgs e)
        {
            if (bSettingChecks)
                return;
            SummaryRadioToPropertyHack("aae");
        }

        private void ckAllUsers_CheckedChanged(object sender, EventArgs e)
        {
            if (bSettingChecks)
                return;
            SummaryRadioToPropertyHack("aaf");
        }

        #endregion


        /// <summary>
        /// Route all form src specific hotkeys to be intercepted here
        /// </summary>
        protected override bool ProcessCmdKey(ref System.Windows.Forms.Message msg, System.Windows.Forms.Keys keyData)
        {
            // Keys pressed without Ctrl, Alt or Shift get default handling, so only key
            // combinations with a modifier are looked up in Util.HotKeys.
            if (System.Windows.Forms.Control.ModifierKeys == System.Windows.Forms.Keys.None)
                return base.ProcessCmdKey(ref msg, keyData);

            switch (Util.HotKeys(keyData))
            {
                case HotKeyAction.CloseForm:
                    //Close this form;
                    Close();
                    return true;
                default:
                    return base.ProcessCmdKey(ref msg, keyData);
            }


        }



    }
}
