/*
 * Lets a user write one memo and send a copy of it to each chosen staff member. The caller sets
 * MemoToEdit before the form loads. On load the form checks the memo right and fills
 * activeContacts with active internal staff, ticking the row whose ID matches the memo's ToID. It
 * then binds subject and message to the memo and lists the ticked names. The address button passes
 * that same table to a selector and lists the names again afterwards. Saving commits the edited
 * memo, then creates and saves a separate new Memo for each ticked row, and any other close goes
 * through the save prompt first.
 */
using System;
using System.Drawing;
using System.Data;
using System.Windows.Forms;
using System.Text;
using GARRATO.WinForm.Controls;
using GARRATO.GarroNex.BLL;
using log4net;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinGrid;
using CSLA;


namespace GarroNex
{
    #region MemoComposerForm
    /// <summary>
    /// Composer window for a broadcast memo; after it closes, ChangesMade tells the caller whether
    /// any copies were saved.
    /// </summary>
    public class MemoComposerForm : System.Windows.Forms.Form
    {
        private System.Windows.Forms.CheckBox ReadConfirmation;
        private System.Windows.Forms.ErrorProvider errorProvider1;
        private System.Windows.Forms.Panel scrolzContainer;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarMgr;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _MemoComposerForm_Toolbars_Dock_Area_Left;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _MemoComposerForm_Toolbars_Dock_Area_Right;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _MemoComposerForm_Toolbars_Dock_Area_Top;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _MemoComposerForm_Toolbars_Dock_Area_Bottom;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtSubject;
        private Infragistics.Win.Misc.UltraLabel lblSubject;
        private Infragistics.Win.Misc.UltraLabel ultraLabel1;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtMessage;
        private Infragistics.Win.Misc.UltraButton btnAddrSelect;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtRecipients;
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Set just before DoRecordAction calls Close, so the Closing handler knows the save
        /// decision is already made and skips its own prompt.
        /// </summary>
        private bool closeFromSave = false;
        private GARRATO.GarroNex.BLL.Memo myMemo;
        /// <summary>
        /// Becomes true only after SaveBroadcast has run, and is read back through ChangesMade.
        /// </summary>
        private bool formChangesMade = false;
        /// <summary>
        /// Recipient table shared by SetupColumns (builds it), the selector dialog (ticks rows),
        /// SetupPickListItems (lists ticked names) and SaveBroadcast (one memo per ticked row).
        /// </summary>
        private DataTable activeContacts = new DataTable("ActiveContacts");


        /// <summary>
        /// myMemo stays null here, so MemoToEdit must be set before the form is shown, because Load
        /// reads the memo's ToID and binds to it without a null check.
        /// </summary>
        public MemoComposerForm()
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
				if (components != null)
				{
					// components owns the toolbar manager and the error provider, which
					// InitializeComponent creates with it.
					components.Dispose();
				}
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
			this.components = new System.ComponentModel.Container();
			Infragistics.Win.UltraWinToolbars.UltraToolbar _MemoComposerForm_Toolbars_Dock_Area_Top_Toolbar = new Infragistics.Win.UltraWinToolbars.UltraToolbar("tlToolbar");
			Infragistics.Win.UltraWinToolbars.ButtonTool ButtonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SaveAndExit");
			Infragistics.Win.UltraWinToolbars.ButtonTool _Edit = new Infragistics.Win.UltraWinToolbars.ButtonTool("SaveAndExit");
			Infragistics.Win.Appearance _Edit_Appearance = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance _Edit_Appearance1 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance _Edit_Appearance2 = new Infragistics.Win.Appearance();
			this.ReadConfirmation = new System.Windows.Forms.CheckBox();
			this.ultraToolbarMgr = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this.scrolzContainer = new System.Windows.Forms.Panel();
			this.txtRecipients = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.btnAddrSelect = new Infragistics.Win.Misc.UltraButton();
			this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
			this.txtMessage = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.lblSubject = new Infragistics.Win.Misc.UltraLabel();
			this.txtSubject = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
			this._MemoComposerForm_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._MemoComposerForm_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._MemoComposerForm_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._MemoComposerForm_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			((System.ComponentModel.ISupportInitialize)(this.ultraToolbarMgr)).BeginInit();
			this.scrolzContainer.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.txtRecipients)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.txtMessage)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.txtSubject)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
			this.SuspendLayout();
			// 
			// ReadConfirmation
			// 
			this.ReadConfirmation.Location = new System.Drawing.Point(-336, 28);
			this.ReadConfirmation.Name = "ReadConfirmation";
			this.ReadConfirmation.Size = new System.Drawing.Size(191, 27);
			this.ReadConfirmation.TabIndex = 5;
			// 
			// ultraToolbarMgr
			// 
			this.ultraToolbarMgr.DesignerFlags = 1;
			this.ultraToolbarMgr.DockWithinContainer = this;
			this.ultraToolbarMgr.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
			this.ultraToolbarMgr.ShowFullMenusDelay = 500;
			_MemoComposerForm_Toolbars_Dock_Area_Top_Toolbar.DockedColumn = 0;
			_MemoComposerForm_Toolbars_Dock_Area_Top_Toolbar.DockedRow = 0;
			_MemoComposerForm_Toolbars_Dock_Area_Top_Toolbar.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            ButtonTool1});
			_MemoComposerForm_Toolbars_Dock_Area_Top_Toolbar.Text = "tlToolbar";
			this.ultraToolbarMgr.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            _MemoComposerForm_Toolbars_Dock_Area_Top_Toolbar});
			this.ultraToolbarMgr.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			this.ultraToolbarMgr.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			this.ultraToolbarMgr.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			_Edit.SharedPropsInternal.AccessibleDescription = "Save and Exit";
			_Edit_Appearance.Image = global::GarroNex.Properties.Resources.SaveExit32;
			_Edit.SharedPropsInternal.AppearancesLarge.Appearance = _Edit_Appearance;
			_Edit_Appearance1.Image = global::GarroNex.Properties.Resources.SaveExit16;
			_Edit.SharedPropsInternal.AppearancesSmall.Appearance = _Edit_Appearance1;
			_Edit.SharedPropsInternal.Caption = "SaveAndExit";
			this.ultraToolbarMgr.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            _Edit});
			this.ultraToolbarMgr.UseLargeImagesOnToolbar = true;
			this.ultraToolbarMgr.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.ToolClickHandler);
			// 
			// scrolzContainer
			// 
			this.scrolzContainer.Controls.Add(this.txtRecipients);
			this.scrolzContainer.Controls.Add(this.btnAddrSelect);
			this.scrolzContainer.Controls.Add(this.ultraLabel1);
			this.scrolzContainer.Controls.Add(this.txtMessage);
			this.scrolzContainer.Controls.Add(this.lblSubject);
			this.scrolzContainer.Controls.Add(this.txtSubject);
			this.scrolzContainer.Dock = System.Windows.Forms.DockStyle.Fill;
			this.scrolzContainer.Location = new System.Drawing.Point(0, 43);
			this.scrolzContainer.Name = "scrolzContainer";
			this.scrolzContainer.Size = new System.Drawing.Size(600, 483);
			this.scrolzContainer.TabIndex = 96;
			// 
			// txtRecipients
			// 
			this.txtRecipients.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.txtRecipients.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.txtRecipients.Location = new System.Drawing.Point(10, 37);
			this.txtRecipients.Multiline = true;
			this.txtRecipients.Name = "txtRecipients";
			this.txtRecipients.ReadOnly = true;
			this.txtRecipients.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
			this.txtRecipients.Size = new System.Drawing.Size(580, 55);
			this.txtRecipients.TabIndex = 148;
			// 
			// btnAddrSelect
			// 
			_Edit_Appearance2.TextHAlignAsString = "Left";
			this.btnAddrSelect.Appearance = _Edit_Appearance2;
			this.btnAddrSelect.Location = new System.Drawing.Point(10, 9);
			this.btnAddrSelect.Name = "btnAddrSelect";
			this.btnAddrSelect.Size = new System.Drawing.Size(115, 24);
			this.btnAddrSelect.TabIndex = 95;
			this.btnAddrSelect.Tag = "";
			this.btnAddrSelect.Text = "Selected recipients:";
			this.btnAddrSelect.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
			this.btnAddrSelect.WrapText = false;
			this.btnAddrSelect.Click += new System.EventHandler(this.btnAddrSelect_Click);
			// 
			// ultraLabel1
			// 
			this.ultraLabel1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.ultraLabel1.Location = new System.Drawing.Point(10, 175);
			this.ultraLabel1.Name = "ultraLabel1";
			this.ultraLabel1.Size = new System.Drawing.Size(559, 19);
			this.ultraLabel1.TabIndex = 94;
			this.ultraLabel1.Tag = "";
			this.ultraLabel1.Text = "Message:";
			// 
			// txtMessage
			// 
			this.txtMessage.AcceptsReturn = true;
			this.txtMessage.AcceptsTab = true;
			this.txtMessage.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.txtMessage.Location = new System.Drawing.Point(10, 194);
			this.txtMessage.Multiline = true;
			this.txtMessage.Name = "txtMessage";
			this.txtMessage.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
			this.txtMessage.Size = new System.Drawing.Size(561, 268);
			this.txtMessage.TabIndex = 93;
			// 
			// lblSubject
			// 
			this.lblSubject.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.lblSubject.Location = new System.Drawing.Point(10, 129);
			this.lblSubject.Name = "lblSubject";
			this.lblSubject.Size = new System.Drawing.Size(559, 19);
			this.lblSubject.TabIndex = 92;
			this.lblSubject.Tag = "";
			this.lblSubject.Text = "Subject:";
			// 
			// txtSubject
			// 
			this.txtSubject.AcceptsTab = true;
			this.txtSubject.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.txtSubject.Location = new System.Drawing.Point(10, 148);
			this.txtSubject.Name = "txtSubject";
			this.txtSubject.Size = new System.Drawing.Size(561, 24);
			this.txtSubject.TabIndex = 0;
			// 
			// errorProvider1
			// 
			this.errorProvider1.ContainerControl = this;
			// 
			// _MemoComposerForm_Toolbars_Dock_Area_Left
			// 
			this._MemoComposerForm_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._MemoComposerForm_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
			this._MemoComposerForm_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this._MemoComposerForm_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
			this._MemoComposerForm_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 43);
			this._MemoComposerForm_Toolbars_Dock_Area_Left.Name = "_MemoComposerForm_Toolbars_Dock_Area_Left";
			this._MemoComposerForm_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 483);
			this._MemoComposerForm_Toolbars_Dock_Area_Left.ToolbarsManager = this.ultraToolbarMgr;
			// 
			// _MemoComposerForm_Toolbars_Dock_Area_Right
			// 
			this._MemoComposerForm_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._MemoComposerForm_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
			this._MemoComposerForm_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this._MemoComposerForm_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
			this._MemoComposerForm_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(600, 43);
			this._MemoComposerForm_Toolbars_Dock_Area_Right.Name = "_MemoComposerForm_Toolbars_Dock_Area_Right";
			this._MemoComposerForm_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 483);
			this._MemoComposerForm_Toolbars_Dock_Area_Right.ToolbarsManager = this.ultraToolbarMgr;
			// 
			// _MemoComposerForm_Toolbars_Dock_Area_Top
			// 
			this._MemoComposerForm_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._MemoComposerForm_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
			this._MemoComposerForm_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this._MemoComposerForm_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
			this._MemoComposerForm_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
			this._MemoComposerForm_Toolbars_Dock_Area_Top.Name = "_MemoComposerForm_Toolbars_Dock_Area_Top";
			this._MemoComposerForm_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(600, 43);
			this._MemoComposerForm_Toolbars_Dock_Area_Top.ToolbarsManager = this.ultraToolbarMgr;
			// 
			// _MemoComposerForm_Toolbars_Dock_Area_Bottom
			// 
			this._MemoComposerForm_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._MemoComposerForm_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
			this._MemoComposerForm_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this._MemoComposerForm_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
			this._MemoComposerForm_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 526);
			this._MemoComposerForm_Toolbars_Dock_Area_Bottom.Name = "_MemoComposerForm_Toolbars_Dock_Area_Bottom";
			this._MemoComposerForm_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(600, 0);
			this._MemoComposerForm_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.ultraToolbarMgr;
			// 
			// MemoComposerForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
			this.ClientSize = new System.Drawing.Size(600, 526);
			this.Controls.Add(this.scrolzContainer);
			this.Controls.Add(this.ReadConfirmation);
			this.Controls.Add(this._MemoComposerForm_Toolbars_Dock_Area_Left);
			this.Controls.Add(this._MemoComposerForm_Toolbars_Dock_Area_Right);
			this.Controls.Add(this._MemoComposerForm_Toolbars_Dock_Area_Bottom);
			this.Controls.Add(this._MemoComposerForm_Toolbars_Dock_Area_Top);
			this.MinimumSize = new System.Drawing.Size(374, 563);
			this.Name = "MemoComposerForm";
			this.ShowInTaskbar = false;
			this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
			this.Closing += new System.ComponentModel.CancelEventHandler(this.MemoComposerForm_Closing);
			this.Load += new System.EventHandler(this.MemoComposerForm_Load);
			((System.ComponentModel.ISupportInitialize)(this.ultraToolbarMgr)).EndInit();
			this.scrolzContainer.ResumeLayout(false);
			this.scrolzContainer.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.txtRecipients)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtMessage)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtSubject)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
			this.ResumeLayout(false);

        }
        #endregion


        #region Form Load, unload, toolbar handler etc
        private void MemoComposerForm_Load(object sender, System.EventArgs e)
        {
            // The form stays hidden under a wait cursor while the table, bindings and menus are
            // built, and becomes visible only at the end.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
            this.Visible = false;
            this.Icon = global::GarroNex.Properties.Resources.Memo16icon;
            int cnt = GARRATO.GarroNex.BLL.AyaBizUtils.Right("Object.Memo");
            // A right level below 2 for Object.Memo stops here: a message is shown and the form
            // closes before any data is set up.
            if (cnt < 2)
            {
                System.Windows.Forms.MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText("Sorry this list type not available yet"), Util._ControlText.GetLocalizedText("Memo")));
                this.Close();
                return;
            }
            // Order matters: the table must be filled before SetupPickListItems lists its ticked
            // names, and both steps read myMemo.
            SetupColumns();

            SetupPickListItems();

            SetupDataBindings();

            // Restores the saved layout under the same key that the Closing handler saves it
            // under.
            Util.LoadFormCustomization("MemoComposerForm", this, this.ultraToolbarMgr, false);

            //Add plugin menu stuff
            Util.PluginInsertMenu(ultraToolbarMgr, new Util.PluginMenuOptionData(true, GARRATO.GarroNex.BLL.RootObjectTypes.Memo, myMemo, null));
            Util.LocalizeHelperInsertMenu(this.ultraToolbarMgr, this);

            Util.Localize(this);
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
            GARRATO.WinForm.Controls.GARRATOUtil util = new GARRATO.WinForm.Controls.GARRATOUtil(this);
            int test = util.GetActiveMode(GARRATO.WinForm.Controls.GARRATOMode.Browse);
            // Idle is a static application event, so the handler is removed again in
            // MemoComposerForm_Closing.
            System.Windows.Forms.Application.Idle += new EventHandler(OnIdle);
            this.Visible = true;
        }
        
        private void MemoComposerForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // A close not started by DoRecordAction goes through the save prompt. If that prompt
            // returns false, the close is cancelled and nothing below runs.
            if(!closeFromSave)
            {
                if(!this.DoRecordAction(RecordActionType.PromptToSave))
		        {	
                    e.Cancel = true;
			        return;
		        }
            }
            //Save the form size
            System.Windows.Forms.Application.Idle -= new EventHandler(OnIdle);
            // Reached only when the close goes ahead; the Idle handler has just been detached, so
            // SetupTitle no longer runs for this form.
            Util.SaveFormCustomization("MemoComposerForm", this, this.ultraToolbarMgr, false);
        }

        private void ToolClickHandler(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {

            // Only the SaveAndExit tool is handled here; any other key, such as a tool added by
            // the plugin menu, gets no action in this switch.
            switch(e.Tool.Key)
            {
                case "SaveAndExit":
                    this.DoRecordAction(RecordActionType.SaveAndExit);
                    break;
            }
            return;
        }
        private void btnAddrSelect_Click(object sender, System.EventArgs e)
        {
            MemoToSelector frm = new MemoToSelector();
            // The selector gets this same table instance, not a copy, and writes its ticks into it
            // only on OK; the refresh runs either way.
            frm.SelectedRecipients = activeContacts;
            System.Windows.Forms.DialogResult r = frm.ShowDialog();
            SetupPickListItems();
        }
        #endregion

        #region DataBindings
        private void SetupTitle()
        {
            this.Text = myMemo.Subject;
        }

        /// <summary>
        /// Runs on every application idle, so the caption follows the Subject held by myMemo as
        /// edits reach it.
        /// </summary>
        private void OnIdle(object sender, System.EventArgs e)
        {
            SetupTitle();
        }



        private void SetupDataBindings()
        {
            // Any change to the memo's broken-rules list re-runs the error feedback; the direct
            // call below shows the initial state before any edit.
            myMemo.GetBrokenRulesCollection().ListChanged += new System.ComponentModel.ListChangedEventHandler(this.BrokenRuleFeedbackHandler);
            Util.BindField(txtSubject, "Text", myMemo, "Subject");
            Util.BindField(txtMessage, "Text", myMemo, "Message");
            BrokenRuleFeedbackHandler(null, null);
        }

        private void BrokenRuleFeedbackHandler(object sender, System.ComponentModel.ListChangedEventArgs e)
        {
            //Any object with set bindings gets this treatment:
            Util.BrokenRuleFeedback(this, myMemo, this.errorProvider1);
        }
        #endregion
        #region Public Properties
        public GARRATO.GarroNex.BLL.Memo MemoToEdit
        {
            get { return myMemo; }
            set { myMemo = value; }
        }

        public bool ChangesMade
        {
            get { return formChangesMade; }
        }
        #endregion

        #region Action method for each of the toolbar and context menu controls
        /// <summary>
        /// Returns true when the caller may go on to close, false to stay on the form. SaveAndExit
        /// calls Close itself, while PromptToSave only gives a decision to the Closing handler.
        /// </summary>
        private bool DoRecordAction(RecordActionType action)
        {
            //Whatever the form is set to do, shift focus to deal with any pending
            //changes. This deals with the problem with no event for ComboBox's when
            //they are typed into but not selected or entered
            this.lblSubject.Focus();
            DialogResult r;
            switch (action)
            {
                case RecordActionType.SaveAndExit:
                    // Savable memo: the copies are sent, and both flags are set before Close so
                    // the Closing handler skips its prompt.
                    if (myMemo.IsSavable)
                    {
                        SaveBroadcast();
                        closeFromSave = formChangesMade = true;
                        this.Close();
                        return true;
                    }
                    else if (myMemo.IsDirty)
                    {
                        // Dirty but not savable: Yes closes the form and drops the edits; any
                        // other answer keeps the form open.
                        r = Util.PromptForBrokenRulesCancelSave();
                        if (r == System.Windows.Forms.DialogResult.Yes)
                        {
                            closeFromSave = true;
                            this.Close();
                            return true;
                        }
                        return false;
                    }
                    else
                    {
                        // Nothing changed: the form closes without saving, and ChangesMade stays
                        // false.
                        closeFromSave = true;
                        this.Close();
                        return true;
                    }
                // SaveAndNew has no behaviour in this form and always returns false.
                case RecordActionType.SaveAndNew:
                    return false;
                case RecordActionType.PromptToSave:
                    // A clean memo returns true at once. For a dirty one, Cancel keeps the form
                    // open and No falls through to true, dropping the edits. Yes saves when
                    // possible, otherwise it asks whether to drop the edits despite broken rules.
                    if (myMemo.IsDirty)
                    {
                        r = Util.PromptForSave();
                        if (r == System.Windows.Forms.DialogResult.Cancel)
                        {
                            return false;
                        }
                        else if (r == System.Windows.Forms.DialogResult.Yes)
                        {
                            if (myMemo.IsSavable)
                            {
                                SaveBroadcast();
                                // Unlike SaveAndExit, closeFromSave is not set here, because the
                                // caller is already the Closing handler.
                                formChangesMade = true;
                                return true;
                            }
                            else if (myMemo.IsDirty)
                            {
                                r = Util.PromptForBrokenRulesCancelSave();
                                if (r == System.Windows.Forms.DialogResult.Yes)
                                {
                                    return true;
                                }
                                return false;
                            }
                        }
                    }
                    return true;
                default:
                    return false;
            }
        }
        #endregion

        //Function to save the broadcast memo
        private void SaveBroadcast()
        {
            // Commits the bound edits into myMemo. myMemo itself is not saved; it only supplies
            // the subject and message for the copies.
            myMemo.ApplyEdit();

            // Example: with three rows ticked, three new Memo objects are saved, each with its
            // row's ID as ToID and the same subject and message. With no rows ticked, nothing is
            // saved.
            foreach (DataRow dr in activeContacts.Rows)
            {
                if ((bool)dr["Selected"] == true)
                {
                    //Start the new memo to an user
                    GARRATO.GarroNex.BLL.Memo mem = GARRATO.GarroNex.BLL.Memo.NewItem();
                    mem.ToID = (System.Guid)dr["ID"];
                    mem.Subject = myMemo.Subject;
                    mem.Message = myMemo.Message;
                    mem.Save();
                }
            }
        }


        private void SetupColumns()
        {
            // Each row added below sets Selected to true or false, which the (bool) casts in
            // SaveBroadcast and SetupPickListItems rely on.
            DataColumn name = activeContacts.Columns.Add("Name", typeof(string));
            DataColumn utype = activeContacts.Columns.Add("UserType", typeof(UserTypes));
            DataColumn contr = activeContacts.Columns.Add("IsSubContractor", typeof(bool));
            DataColumn unid = activeContacts.Columns.Add("ID", typeof(System.Guid));
            DataColumn selected = activeContacts.Columns.Add("Selected", typeof(bool));
            UserPickList contacts = UserPickList.GetInternalStaffOnlyList(false);
            foreach (UserPickList.UserPickListInfo ci in contacts)
            {
                // Inactive users never enter the table, so they can't be picked as recipients.
                if (ci.Active == false)
                    continue;

                DataRow dr = activeContacts.NewRow();
                dr["Name"] = ci.Name;
                dr["UserType"] = ci.Type;
                dr["IsSubContractor"] = ci.SubContractor;
                dr["ID"] = ci.ID;
                // Ticks the memo's existing ToID if that user is in the list; if not, no row
                // starts ticked.
                if (myMemo.ToID == ci.ID) //Select the default recepient
                    dr["Selected"] = true;
                else
                    dr["Selected"] = false;
                activeContacts.Rows.Add(dr);
            }
        }

        //Function to set the textbox with the recipient names
        private void SetupPickListItems()
        {
            this.txtRecipients.Text = "";
            StringBuilder sb = new StringBuilder();
            // Each ticked name is followed by "; ", so ticked rows Ann and Bob give "Ann; Bob; ".
            // With nothing ticked, the box is left empty.
            foreach (DataRow dr in activeContacts.Rows)
            {
                if ((bool)dr["Selected"] == true)
                    sb.Append((string)dr["Name"] + "; ");
            }
            this.txtRecipients.Text = sb.ToString();            
        }   
    }
    #endregion
}
