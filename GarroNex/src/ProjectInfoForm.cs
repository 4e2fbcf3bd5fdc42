/*
 * Edits one Project business object in a window with a left panel of bound fields, an optional
 * custom-fields grid and a toolbar. The caller sets ProjectToEdit before the form loads. The Load
 * handler then checks the user's project right, fills the region and overseer lists, binds the
 * editors to the object, and hides or locks controls according to that right. Toolbar clicks and
 * closing the form both route through PerformRecordAction, which saves, deletes or prompts, and
 * its return value says whether the caller may go on. While the form is open, an application idle
 * handler keeps the caption and the documents tool image in step with the object.
 */
#region Using directives
using System;
using System.Windows.Forms;
using System.Drawing;
using GARRATO.GarroNex.BLL;

using CSLA;
using CSLA.Data;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.Misc;
using log4net;
#endregion

namespace GarroNex
    {
    public class ProjectInfoForm : System.Windows.Forms.Form
        {
        /// <summary>
        /// Bound to the object's NoPurge property in InitForm. It is added to the form itself
        /// rather than to _panelFields, and is locked with the other editors when the right is
        /// read-only.
        /// </summary>
        private System.Windows.Forms.CheckBox UnusedCheckBox;
        private System.Windows.Forms.ErrorProvider error;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor edName;
        /// <summary>
        /// Bound to the object's Active property in InitForm.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor _checkNotifyOnMention;
        private System.Windows.Forms.Panel _panelFields;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager _toolbarsManager;
        private System.Windows.Forms.Panel _panelClientGrid;
        private Infragistics.Win.UltraWinGrid.UltraGrid _clientGrid;
        /// <summary>
        /// Multiline notes editor bound to Notes; AcceptsReturn lets Enter insert a new line in the
        /// text.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraTextEditor ultraTextEditor1;
        private Infragistics.Win.Misc.UltraLabel ultraLabel1;
        private Infragistics.Win.Misc.UltraLabel ultraLabel2;
        private GARRATO.WinForm.Controls.GZUltraComboEditor edOverseer;
        private Infragistics.Win.Misc.UltraLabel ultraLabel3;
        private Infragistics.Win.Misc.UltraLabel ultraLabel4;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor edWeb;
        private Infragistics.Win.Misc.UltraLabel ultraLabel5;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _dockLeft;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _dockRight;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _dockBottom;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _dockTop;
        private GARRATO.WinForm.Controls.GZDateTimePicker edDateStarted;
        private GARRATO.WinForm.Controls.GZDateTimePicker edDateEnded;
        private Infragistics.Win.Misc.UltraLabel ultraLabel6;
        private System.Windows.Forms.HelpProvider _helpProvider;
        /// <summary>
        /// Region picker bound to RegionID. FillComboBoxes fills it, and it is refilled when it
        /// raises NeedMoreData.
        /// </summary>
        private GARRATO.WinForm.Controls.GZUltraComboEditor ultraComboEditor;
        private Infragistics.Win.Misc.UltraLabel ultraLabel7;
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Set to true just before a Close that follows a finished save, a delete or an accepted
        /// discard, so the Closing handler skips the save prompt. Nothing sets it back to false.
        /// </summary>
        private bool _bSaveChanges = false;
        /// <summary>
        /// Holds the result of the custom-fields grid setup in FormHasGrid. SizeChanged splits the
        /// width between the two panels only when it is true.
        /// </summary>
        private bool _hasClientGrid = false;


        /// <summary>
        /// The Project being edited. SaveOnly and SaveAndNew swap in another instance, after which
        /// InitForm rebinds the form to it.
        /// </summary>
        private GARRATO.GarroNex.BLL.Project m_object;
        /// <summary>
        /// Reported through ChangesMade. It is set once a save or delete has gone through, and is
        /// not set when the user only discards changes.
        /// </summary>
        bool _hasChanged = false;
        /// <summary>
        /// Starts at -1, which no Count can equal, so the first idle pass always sets the documents
        /// tool image.
        /// </summary>
        int _docsCount = -1; //Use for toolbar icon for docs

        /// <summary>
        /// Only builds the controls. ProjectToEdit must be set before the form is shown, because
        /// Load reads the object straight away.
        /// </summary>
        public ProjectInfoForm()
            {
            //
            // Required for Windows Form Designer support.
            //
            InitializeComponent();
            }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
            {
            // Disposes the designer container, which holds the error provider and toolbars manager
            // created with it.
            if (disposing)
                {
                if (components != null) 
					{
						components.Dispose();
					}
				}
			base.Dispose( disposing );
			}

		#region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
            {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar _toolbar_default = new Infragistics.Win.UltraWinToolbars.UltraToolbar("_toolbar_default");
            Infragistics.Win.UltraWinToolbars.ButtonTool editToolbarsTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("_tool_SaveExit");
            Infragistics.Win.UltraWinToolbars.ButtonTool editToolbarsTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("_tool_Docs");
            Infragistics.Win.UltraWinToolbars.ButtonTool editToolbarsTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("_tool_Wiki");
            Infragistics.Win.UltraWinToolbars.ButtonTool editToolbarsTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("_tool_RecordHistory");
            Infragistics.Win.UltraWinToolbars.ButtonTool editToolbarsTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("_tool_SaveAndNew");
            Infragistics.Win.UltraWinToolbars.ButtonTool editToolbarsTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("_tool_SaveOnly");
            Infragistics.Win.UltraWinToolbars.ButtonTool editToolbarsTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("_tool_Delete");
            Infragistics.Win.UltraWinToolbars.ButtonTool editToolbarsTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("_tool_Close");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("_tool_SaveExit");
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("_tool_Docs");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("_tool_RecordHistory");
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("_tool_SaveOnly");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("_tool_SaveAndNew");
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("_tool_Close");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("_tool_Delete");
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("_tool_Wiki");
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            this.UnusedCheckBox = new System.Windows.Forms.CheckBox();
            this._panelFields = new System.Windows.Forms.Panel();
            this.edDateEnded = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.edDateStarted = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.edWeb = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel5 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel3 = new Infragistics.Win.Misc.UltraLabel();
            this.edOverseer = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.edName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraTextEditor1 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this._checkNotifyOnMention = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ultraLabel4 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel6 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraComboEditor = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.ultraLabel7 = new Infragistics.Win.Misc.UltraLabel();
            this.error = new System.Windows.Forms.ErrorProvider(this.components);
            this._panelClientGrid = new System.Windows.Forms.Panel();
            this._clientGrid = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this._dockLeft = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._toolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this._dockRight = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._dockBottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._dockTop = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._helpProvider = new System.Windows.Forms.HelpProvider();
            this._panelFields.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edWeb)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edDateEnded)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edDateStarted)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edOverseer)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraTextEditor1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._checkNotifyOnMention)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraComboEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.error)).BeginInit();
            this._panelClientGrid.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._clientGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._toolbarsManager)).BeginInit();
            this.SuspendLayout();
            // 
            // UnusedCheckBox
            // 
            this.UnusedCheckBox.Location = new System.Drawing.Point(-336, 28);
            this.UnusedCheckBox.Name = "UnusedCheckBox";
            this.UnusedCheckBox.Size = new System.Drawing.Size(187, 27);
            this.UnusedCheckBox.TabIndex = 5;
            // 
            // _panelFields
            // 
            this._panelFields.Controls.Add(this.ultraComboEditor);
            this._panelFields.Controls.Add(this.ultraLabel7);
            this._panelFields.Controls.Add(this.ultraLabel1);
            this._panelFields.Controls.Add(this.edDateStarted);
            this._panelFields.Controls.Add(this.edDateEnded);
            this._panelFields.Controls.Add(this.edWeb);
            this._panelFields.Controls.Add(this.ultraLabel5);
            this._panelFields.Controls.Add(this.ultraLabel3);
            this._panelFields.Controls.Add(this.edOverseer);
            this._panelFields.Controls.Add(this.edName);
            this._panelFields.Controls.Add(this.ultraLabel2);
            this._panelFields.Controls.Add(this._checkNotifyOnMention);
            this._panelFields.Controls.Add(this.ultraLabel4);
            this._panelFields.Controls.Add(this.ultraLabel6);
            this._panelFields.Controls.Add(this.ultraTextEditor1);
            this._panelFields.Dock = System.Windows.Forms.DockStyle.Left;
            this._panelFields.Location = new System.Drawing.Point(0, 43);
            this._panelFields.Name = "_panelFields";
            this._panelFields.Size = new System.Drawing.Size(300, 483);
            this._panelFields.TabIndex = 0;
            // 
            // edDateEnded
            // 
            this.edDateEnded.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.edDateEnded.GZEnabled = true;
            this.edDateEnded.GZReadOnly = false;
            this.edDateEnded.Location = new System.Drawing.Point(10, 295);
            this.edDateEnded.Name = "edDateEnded";
            this.edDateEnded.Size = new System.Drawing.Size(276, 24);
            this.edDateEnded.TabIndex = 3;
            // 
            // edDateStarted
            // 
            this.edDateStarted.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.edDateStarted.GZEnabled = true;
            this.edDateStarted.GZReadOnly = false;
            this.edDateStarted.Location = new System.Drawing.Point(10, 351);
            this.edDateStarted.Name = "edDateStarted";
            this.edDateStarted.Size = new System.Drawing.Size(276, 24);
            this.edDateStarted.TabIndex = 4;
            // 
            // edWeb
            // 
            this.edWeb.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.edWeb.Location = new System.Drawing.Point(10, 173);
            this.edWeb.Name = "edWeb";
            this.edWeb.Size = new System.Drawing.Size(276, 24);
            this.edWeb.TabIndex = 1;
            // 
            // ultraLabel5
            // 
            this.ultraLabel5.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel5.Location = new System.Drawing.Point(10, 155);
            this.ultraLabel5.Name = "ultraLabel5";
            this.ultraLabel5.Size = new System.Drawing.Size(276, 18);
            this.ultraLabel5.TabIndex = 131;
            this.ultraLabel5.Tag = "";
            this.ultraLabel5.Text = "$Prompt_Web";
            // 
            // ultraLabel3
            // 
            this.ultraLabel3.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel3.Location = new System.Drawing.Point(10, 332);
            this.ultraLabel3.Name = "ultraLabel3";
            this.ultraLabel3.Size = new System.Drawing.Size(276, 19);
            this.ultraLabel3.TabIndex = 129;
            this.ultraLabel3.Tag = "";
            this.ultraLabel3.Text = "$Prompt_DateStarted";
            // 
            // edOverseer
            // 
            this.edOverseer.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.edOverseer.Location = new System.Drawing.Point(10, 232);
            this.edOverseer.Name = "edOverseer";
            this.edOverseer.Size = new System.Drawing.Size(276, 24);
            this.edOverseer.TabIndex = 2;
            // 
            // edName
            // 
            this.edName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.edName.Location = new System.Drawing.Point(10, 60);
            this.edName.Name = "edName";
            this.edName.Size = new System.Drawing.Size(276, 24);
            this.edName.TabIndex = 0;
            // 
            // ultraLabel2
            // 
            this.ultraLabel2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel2.Location = new System.Drawing.Point(10, 42);
            this.ultraLabel2.Name = "ultraLabel2";
            this.ultraLabel2.Size = new System.Drawing.Size(259, 18);
            this.ultraLabel2.TabIndex = 92;
            this.ultraLabel2.Tag = "";
            this.ultraLabel2.Text = "$Prompt_Name";
            // 
            // ultraLabel1
            // 
            this.ultraLabel1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel1.Location = new System.Drawing.Point(10, 213);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new System.Drawing.Size(276, 19);
            this.ultraLabel1.TabIndex = 3;
            this.ultraLabel1.Tag = "";
            this.ultraLabel1.Text = "$Prompt_Active";
            // 
            // ultraTextEditor1
            // 
            this.ultraTextEditor1.AcceptsReturn = true;
            this.ultraTextEditor1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraTextEditor1.Location = new System.Drawing.Point(10, 425);
            this.ultraTextEditor1.Multiline = true;
            this.ultraTextEditor1.Name = "ultraTextEditor1";
            this.ultraTextEditor1.Size = new System.Drawing.Size(276, 43);
            this.ultraTextEditor1.TabIndex = 5;
            // 
            // _checkNotifyOnMention
            // 
            this._checkNotifyOnMention.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this._checkNotifyOnMention.Checked = true;
            this._checkNotifyOnMention.CheckState = System.Windows.Forms.CheckState.Checked;
            this._checkNotifyOnMention.Location = new System.Drawing.Point(10, 9);
            this._checkNotifyOnMention.Name = "_checkNotifyOnMention";
            this._checkNotifyOnMention.Size = new System.Drawing.Size(259, 19);
            this._checkNotifyOnMention.TabIndex = 6;
            this._checkNotifyOnMention.Tag = "";
            this._checkNotifyOnMention.Text = "$Prompt_Active";
            // 
            // ultraLabel4
            // 
            this.ultraLabel4.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel4.Location = new System.Drawing.Point(10, 277);
            this.ultraLabel4.Name = "ultraLabel4";
            this.ultraLabel4.Size = new System.Drawing.Size(276, 18);
            this.ultraLabel4.TabIndex = 120;
            this.ultraLabel4.Tag = "";
            this.ultraLabel4.Text = "$Prompt_DateEnded";
            // 
            // ultraLabel6
            // 
            this.ultraLabel6.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel6.Location = new System.Drawing.Point(10, 406);
            this.ultraLabel6.Name = "ultraLabel6";
            this.ultraLabel6.Size = new System.Drawing.Size(276, 19);
            this.ultraLabel6.TabIndex = 127;
            this.ultraLabel6.Tag = "";
            this.ultraLabel6.Text = "$Prompt_Notes";
            // 
            // ultraComboEditor
            // 
            this.ultraComboEditor.AllowEmptySelection = false;
            this.ultraComboEditor.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraComboEditor.Location = new System.Drawing.Point(10, 113);
            this.ultraComboEditor.Name = "ultraComboEditor";
            this.ultraComboEditor.Size = new System.Drawing.Size(276, 24);
            this.ultraComboEditor.TabIndex = 141;
            this.ultraComboEditor.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.ultraComboEditor_NeedMoreData);
            // 
            // ultraLabel7
            // 
            this.ultraLabel7.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel7.Location = new System.Drawing.Point(10, 96);
            this.ultraLabel7.Name = "ultraLabel7";
            this.ultraLabel7.Size = new System.Drawing.Size(276, 18);
            this.ultraLabel7.TabIndex = 142;
            this.ultraLabel7.Tag = "";
            this.ultraLabel7.Text = "$Prompt_StdRegion";
            this.ultraLabel7.WrapText = false;
            // 
            // error
            // 
            this.error.ContainerControl = this;
            // 
            // _panelClientGrid
            // 
            this._panelClientGrid.Controls.Add(this._clientGrid);
            this._panelClientGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this._panelClientGrid.Location = new System.Drawing.Point(300, 43);
            this._panelClientGrid.Name = "_panelClientGrid";
            this._panelClientGrid.Size = new System.Drawing.Size(302, 483);
            this._panelClientGrid.TabIndex = 108;
            // 
            // _clientGrid
            // 
            this._clientGrid.Cursor = System.Windows.Forms.Cursors.Default;
            this._clientGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this._clientGrid.Location = new System.Drawing.Point(0, 0);
            this._clientGrid.Name = "_clientGrid";
            this._clientGrid.Size = new System.Drawing.Size(302, 483);
            this._clientGrid.TabIndex = 0;
            this._clientGrid.Tag = "";
            this._clientGrid.Text = "ultraGrid1";
            this._clientGrid.AfterCellUpdate += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.clientGrid_AfterCellUpdate);
            // 
            // _dockLeft
            // 
            this._dockLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._dockLeft.BackColor = System.Drawing.SystemColors.Control;
            this._dockLeft.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._dockLeft.ForeColor = System.Drawing.SystemColors.ControlText;
            this._dockLeft.Location = new System.Drawing.Point(0, 43);
            this._dockLeft.Name = "_dockLeft";
            this._dockLeft.Size = new System.Drawing.Size(0, 483);
            this._dockLeft.ToolbarsManager = this._toolbarsManager;
            // 
            // _toolbarsManager
            // 
            this._toolbarsManager.DesignerFlags = 1;
            this._toolbarsManager.DockWithinContainer = this;
            this._toolbarsManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this._toolbarsManager.ShowFullMenusDelay = 500;
            _toolbar_default.DockedColumn = 0;
            _toolbar_default.DockedRow = 0;
            _toolbar_default.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            editToolbarsTool1,
            editToolbarsTool2,
            editToolbarsTool3,
            editToolbarsTool4,
            editToolbarsTool5,
            editToolbarsTool6,
            editToolbarsTool7,
            editToolbarsTool8});
            _toolbar_default.Text = "_toolbar_default";
            this._toolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            _toolbar_default});
            this._toolbarsManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this._toolbarsManager.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            this._toolbarsManager.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            buttonTool1.SharedPropsInternal.AccessibleDescription = "Apply all changes made and exit.";
            appearance5.Image = global::A.B.SaveExit32;
            buttonTool1.SharedPropsInternal.AppearancesLarge.Appearance = appearance5;
            appearance11.Image = global::A.B.SaveExit16;
            buttonTool1.SharedPropsInternal.AppearancesSmall.Appearance = appearance11;
            buttonTool1.SharedPropsInternal.Caption = "_tool_SaveExit";
            appearance3.Image = global::A.B.Documents32;
            buttonTool2.SharedPropsInternal.AppearancesLarge.Appearance = appearance3;
            appearance12.Image = global::A.B.Documents16;
            buttonTool2.SharedPropsInternal.AppearancesSmall.Appearance = appearance12;
            buttonTool2.SharedPropsInternal.Caption = "_tool_Docs";
            appearance6.Image = global::A.B.RecordHistory32;
            buttonTool3.SharedPropsInternal.AppearancesLarge.Appearance = appearance6;
            appearance13.Image = global::A.B.RecordHistory16;
            buttonTool3.SharedPropsInternal.AppearancesSmall.Appearance = appearance13;
            buttonTool3.SharedPropsInternal.Caption = "_tool_RecordHistory";
            buttonTool4.SharedPropsInternal.Caption = "_tool_SaveOnly";
            buttonTool4.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
            appearance1.Image = global::A.B.SaveNew32;
            buttonTool5.SharedPropsInternal.AppearancesLarge.Appearance = appearance1;
            appearance10.Image = global::A.B.SaveNew16;
            buttonTool5.SharedPropsInternal.AppearancesSmall.Appearance = appearance10;
            buttonTool5.SharedPropsInternal.Caption = "_tool_SaveAndNew";
            buttonTool6.SharedPropsInternal.Caption = "_tool_Close";
            buttonTool6.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
            appearance7.Image = global::A.B.Delete32;
            buttonTool7.SharedPropsInternal.AppearancesLarge.Appearance = appearance7;
            appearance8.Image = global::A.B.Delete16;
            buttonTool7.SharedPropsInternal.AppearancesSmall.Appearance = appearance8;
            buttonTool7.SharedPropsInternal.Caption = "_tool_Delete";
            appearance2.Image = global::A.B.Wiki32;
            buttonTool8.SharedPropsInternal.AppearancesLarge.Appearance = appearance2;
            appearance9.Image = global::A.B.Wiki16;
            buttonTool8.SharedPropsInternal.AppearancesSmall.Appearance = appearance9;
            buttonTool8.SharedPropsInternal.Caption = "_tool_Wiki";
            this._toolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool1,
            buttonTool2,
            buttonTool3,
            buttonTool4,
            buttonTool5,
            buttonTool6,
            buttonTool7,
            buttonTool8});
            this._toolbarsManager.UseLargeImagesOnToolbar = true;
            this._toolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this._toolbarsManager_ToolClick);
            // 
            // _dockRight
            // 
            this._dockRight.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._dockRight.BackColor = System.Drawing.SystemColors.Control;
            this._dockRight.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._dockRight.ForeColor = System.Drawing.SystemColors.ControlText;
            this._dockRight.Location = new System.Drawing.Point(602, 43);
            this._dockRight.Name = "_dockRight";
            this._dockRight.Size = new System.Drawing.Size(0, 483);
            this._dockRight.ToolbarsManager = this._toolbarsManager;
            // 
            // _dockBottom
            // 
            this._dockBottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._dockBottom.BackColor = System.Drawing.SystemColors.Control;
            this._dockBottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._dockBottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._dockBottom.Location = new System.Drawing.Point(0, 526);
            this._dockBottom.Name = "_dockBottom";
            this._dockBottom.Size = new System.Drawing.Size(602, 0);
            this._dockBottom.ToolbarsManager = this._toolbarsManager;
            // 
            // _dockTop
            // 
            this._dockTop.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._dockTop.BackColor = System.Drawing.SystemColors.Control;
            this._dockTop.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._dockTop.ForeColor = System.Drawing.SystemColors.ControlText;
            this._dockTop.Location = new System.Drawing.Point(0, 0);
            this._dockTop.Name = "_dockTop";
            this._dockTop.Size = new System.Drawing.Size(602, 43);
            this._dockTop.ToolbarsManager = this._toolbarsManager;
            // 
            // ProjectInfoForm
            // 
            this.AllowDrop = true;
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(602, 526);
            this.Controls.Add(this._panelClientGrid);
            this.Controls.Add(this._panelFields);
            this.Controls.Add(this.UnusedCheckBox);
            this.Controls.Add(this._dockLeft);
            this.Controls.Add(this._dockRight);
            this.Controls.Add(this._dockBottom);
            this.Controls.Add(this._dockTop);
            this._helpProvider.SetHelpKeyword(this, "");
            this._helpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.MinimumSize = new System.Drawing.Size(614, 563);
            this.Name = "ProjectInfoForm";
            this._helpProvider.SetShowHelp(this, true);
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.Closing += new System.ComponentModel.CancelEventHandler(this.ProjectInfoForm_Closing);
            this.Load += new System.EventHandler(this.ProjectInfoForm_Load);
            this.SizeChanged += new System.EventHandler(this.ProjectInfoForm_SizeChanged);
            this.DragDrop += new System.Windows.Forms.DragEventHandler(this.ProjectInfoForm_DragDrop);
            this.DragEnter += new System.Windows.Forms.DragEventHandler(this.ProjectInfoForm_DragEnter);
            this._panelFields.ResumeLayout(false);
            this._panelFields.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edWeb)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edDateEnded)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edDateStarted)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edOverseer)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraTextEditor1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._checkNotifyOnMention)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraComboEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.error)).EndInit();
            this._panelClientGrid.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._clientGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._toolbarsManager)).EndInit();
            this.ResumeLayout(false);

            }
		#endregion


        private void ProjectInfoForm_Load(object sender, System.EventArgs e)
            {
            _helpProvider.HelpNamespace = Util.BaseHelpUrl + DocForms.ProjectInfoForm;
            Cursor.Current = Cursors.WaitCursor;
            // The form stays hidden while lists, bindings, customization and localization are
            // applied, and is shown again at the end of Load.
            this.Visible = false;
            this.Icon = global::A.B.Project16icon;
            //Check right and get out if no rights
            if (AyaBizUtils.Right(RootObjectTypes.Project) < 2)
                {
                // Shown when the project right is below 2: a message built from the localized
                // no-right text and the form name. The form then closes before the lists are
                // filled or the fields bound.
                MessageBox.Show(String.Format(Util._ControlText.GetLocalizedText("$Error_NoRight"), Util._ControlText.GetLocalizedText(DocForms.ProjectInfoForm)));
                Close();
                return;
                }
            // The lists are filled before InitForm binds their Value properties, so the bound
            // region and overseer IDs already have matching items.
            FillComboBoxes();
            InitForm();
            Util.LoadFormCustomization(DocForms.ProjectInfoForm, this, _toolbarsManager, false);
            Util.PluginInsertMenu(_toolbarsManager, new Util.PluginMenuOptionData(true, RootObjectTypes.Project, m_object, null));
            Util.LocalizeHelperInsertMenu(_toolbarsManager, this);
            Util.Localize(this);
            DisplayContextSensitiveUIStuff();
            Cursor.Current = Cursors.Default;
            new GarroNex.Util.AyaFocusManager(this).StartFocus(GarroNex.Util.AyaFocusManager.FocusProtocol.NameLocationBeginingAlpha);
            // Attached only after a successful load and detached in the Closing handler.
            Application.Idle += new EventHandler(this.OnApplicationIdle);
            this.Visible = true;
            }



        /// <summary>
        /// Setting e.Cancel keeps the form open when the user cancels the save prompt or declines
        /// to leave with broken rules.
        /// </summary>
        private void ProjectInfoForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
            {
            //-------
            // If Save changes has been clicked, assume that Save has been done, close the form
            if (_bSaveChanges == false)
                {
                //otherwise ask whether to save and stay open if cancelled
                if (!PerformRecordAction(RecordActionType.PromptToSave))
                    {
                    e.Cancel = true;
                    return;
                    }
                }
            // Removing the handler stops idle passes from touching the object once the form has
            // closed. Removing a handler that was never added, as after an early close in Load,
            // has no effect.
            Application.Idle -= new EventHandler(this.OnApplicationIdle);
            // Layout customization is saved only when the close goes ahead.
            Util.SaveFormCustomization(DocForms.ProjectInfoForm, this, _toolbarsManager, false);
            }

        private void ProjectInfoForm_SizeChanged(object sender, System.EventArgs e)
            {
            int leftWidth = 0;
            // Integer division runs before the multiply, so a 483-pixel display height gives 483 /
            // 3 = 161, times 2 = 322 for both panels.
            int leftAndBottomHeight = this.DisplayRectangle.Height / 3 * 2;
            if (_hasClientGrid == true)
                {
                // With the grid, each side gets half: a 602-pixel width gives 301.
                leftWidth = this.DisplayRectangle.Width / 2;
                }
            else
                {
                // Without the grid, the fields panel takes the whole width.
                leftWidth = this.DisplayRectangle.Width / 1;
                }

            _panelFields.Width = leftWidth;
            if (_hasClientGrid == true)
                _panelClientGrid.Width = leftWidth;
            _panelFields.Height = leftAndBottomHeight;
            _panelClientGrid.Height = leftAndBottomHeight;

            }


        /// <summary>
        /// ToolClick, call correct action for each tool
        /// </summary>
        private void _toolbarsManager_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
            {
            // The keys match the names given to the tools in InitializeComponent; a key not listed
            // here does nothing.
            string s = e.Tool.Key;
            switch (s)
                {
                case "_tool_SaveExit":
                    {
                    PerformRecordAction(RecordActionType.SaveAndExit);
                    break;
                    }
                case "_tool_Docs":
                    {
                    // Edits the object's own Docs collection in a modal dialog, and the idle
                    // handler then picks up any change in its count.
                    DocsForm fDocs = new DocsForm();
                    fDocs.DocsToEdit = m_object.Docs;
                    fDocs.RootObjectID = m_object.ID;
                    fDocs.ExactObjectType = fDocs.RootObjectType = RootObjectTypes.Project;
                    DialogResult dr = fDocs.ShowDialog();
                    break;
                    }
                case "_tool_RecordHistory":
                    {
                    // Shows the creator, modifier and timestamps of the loaded object; the dialog
                    // is disposed once it closes.
                    RecordHistoryForm fHistory = new RecordHistoryForm(m_object.Creator, m_object.Modifier, m_object.Created, m_object.Modified);
                    DialogResult dr = fHistory.ShowDialog();
                    fHistory.Dispose();
                    break;
                    }
                case "_tool_SaveOnly":
                    {
                    PerformRecordAction(RecordActionType.SaveOnly);
                    break;
                    }
                case "_tool_SaveAndNew":
                    {
                    PerformRecordAction(RecordActionType.SaveAndNew);
                    break;
                    }
                case "_tool_Close":
                    {
                    // DisplayContextSensitiveUIStuff hides this tool, but the case still closes
                    // through the normal Closing checks.
                    Close();
                    break;
                    }
                case "_tool_Delete":
                    {
                    PerformRecordAction(RecordActionType.DeleteAndExit);
                    break;
                    }
                case "_tool_Wiki":
                    {
                    Util.OpenWikiPage(RootObjectTypes.Project, m_object.ID, false);
                    break;
                    }
                }
            }


        /// <summary>
        /// Runs on each application idle pass. It copies the object's Name into the caption, then
        /// resets the docs tool image only when the count differs from the last pass, for example
        /// going from 0 to 1 after a drag drop.
        /// </summary>
        private void OnIdleShowDocsCount()
            {
            Text = m_object.Name;
            //Update the docs tool image if the number of attached docs changed
            if (_docsCount != m_object.Docs.Count)
                {
                _docsCount = m_object.Docs.Count;
                Util.AssignedDocsSetImage(_toolbarsManager, (_docsCount > 0));
                }
            }

        private void OnApplicationIdle(object Sender, EventArgs E)
            {
            OnIdleShowDocsCount();
            }

        /// <summary>
        /// Set button visibility and other screen customizations based on context
        /// </summary>
        private void DisplayContextSensitiveUIStuff()
            {

            // Right levels as the code reads them: 4 allows deletion, below 3 means read-only, and
            // Load has already closed the form below 2.
            bool bDeleteAllowed = (AyaBizUtils.Right(RootObjectTypes.Project) == 4);
            bool bNoEditAllowed = AyaBizUtils.Right(RootObjectTypes.Project) < 3;

            //Delete Tool
            _toolbarsManager.Tools[("_tool_Delete")].SharedProps.Visible = bDeleteAllowed;
            // Row deletion in the grid follows the same delete right as the toolbar tool.
            if (bDeleteAllowed)
                {
                _clientGrid.DisplayLayout.Override.AllowDelete = DefaultableBoolean.True;
                }
            else
                {
                _clientGrid.DisplayLayout.Override.AllowDelete = DefaultableBoolean.False;
                }

            //If not rights, don't allow edit
            if (bNoEditAllowed)
                {
                _clientGrid.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
                _clientGrid.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.False;
                }
            else
                {
                // Editable rights get a fixed add row at the top of the custom-fields grid.
                _clientGrid.DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnTop;
                _clientGrid.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.True;
                }


            _toolbarsManager.Tools[("_tool_SaveExit")].SharedProps.Visible = !bNoEditAllowed;
            _toolbarsManager.Tools[("_tool_SaveAndNew")].SharedProps.Visible = !bNoEditAllowed;
            _toolbarsManager.Tools[("_tool_SaveOnly")].SharedProps.Visible = !bNoEditAllowed;

            // The Close tool is always hidden; the form is closed through its window, a hot key,
            // the delete tool or the save tools.
            _toolbarsManager.Tools[("_tool_Close")].SharedProps.Visible = false;
            // The Wiki and Docs tools depend on the object and the Lite flag rather than on the
            // right.
            _toolbarsManager.Tools[("_tool_Wiki")].SharedProps.Visible = m_object.CanWiki;
            _toolbarsManager.Tools[("_tool_Docs")].SharedProps.Visible = !AyaBizUtils.Lite;







            //No edit allowed, lock stuff down (Dogma: Don't care if save tools are there or not)
            edName.Enabled = !bNoEditAllowed;
            // The region combo and the NoPurge checkbox are in this lock list, so they are
            // disabled at read-only rights.
            ultraComboEditor.Enabled = !bNoEditAllowed;
            UnusedCheckBox.Enabled = !bNoEditAllowed;
            ultraTextEditor1.Enabled = !bNoEditAllowed;
            edWeb.Enabled = !bNoEditAllowed;
            edOverseer.Enabled = !bNoEditAllowed;
            _checkNotifyOnMention.Enabled = !bNoEditAllowed;
            edDateEnded.Enabled = !bNoEditAllowed;
            edDateStarted.Enabled = !bNoEditAllowed;
            }

        /// <summary>
        /// Runs at load and again whenever m_object is replaced, so the grid, rule feedback and
        /// bindings follow the current object. Each call adds a ListChanged handler to the broken
        /// rules collection the object returns.
        /// </summary>
        private void InitForm()
            {
            FormHasGrid();

            //tie up binding errors to error provider
            m_object.GetBrokenRulesCollection().ListChanged += new System.ComponentModel.ListChangedEventHandler(OnBrokenRulesCollectionChanged);

            Util.BindField(edName, "Text", m_object, "Name");
            Util.BindField(ultraTextEditor1, "Text", m_object, "Notes");
            Util.BindField(edWeb, "Text", m_object, "Web");
            Util.BindField(edOverseer, "Value", m_object, "ProjectOverseerID");
            Util.BindField(ultraComboEditor, "Value", m_object, "RegionID");
            Util.BindField(_checkNotifyOnMention, "Checked", m_object, "Active");
            Util.BindField(edDateEnded, "Value", m_object, "DateCompleted");
            Util.BindField(edDateStarted, "Value", m_object, "DateStarted");
            Util.BindField(UnusedCheckBox, "Checked", m_object, "NoPurge");


            // Called once directly so rules already broken on the fresh binding show at once,
            // without waiting for the first change.
            OnBrokenRulesCollectionChanged(null, null);
            }




        /// <summary>
        /// Must be set before the form loads. After SaveOnly or SaveAndNew, it returns the saved or
        /// new object rather than the one passed in.
        /// </summary>
        public GARRATO.GarroNex.BLL.Project ProjectToEdit
            {
            get { return m_object; }
            set { m_object = value; }
            }

        /// <summary>
        /// True once a save or delete has succeeded during this form's life.
        /// </summary>
        public bool ChangesMade
            {
            get { return _hasChanged; }
            }



        //Dogma: Controller
        private bool PerformRecordAction(RecordActionType actToPerform)
            {
            // Returns true when the caller may go on, such as closing the form or carrying on
            // after a prompt. Returns false when the user stays on the record or a delete failed.
            this.ultraLabel6.Focus(); //required to commit any pending databinds


            switch (actToPerform)
                {

                // Deletes by ID. A database error is reported, and returning false keeps the form
                // open.
                case RecordActionType.DeleteAndExit:
                    DialogResult dr = Util.PromptForDelete();
                    if (dr == DialogResult.Yes)
                        {
                        try
                            {
                            GARRATO.GarroNex.BLL.Project.DeleteItem(m_object.ID);
                            }
                        catch (Exception ex)
                            {
                            Util.ReportSQLError(ex);
                            return false;
                            }
                        // Set before Close so the Closing handler does not ask to save the deleted
                        // record.
                        _bSaveChanges = true;
                        Close();
                        _hasChanged = true;
                        return true;
                        }
                    else
                        {
                        //They chose not to delete
                        return false;
                        }

                // Three outcomes: a savable object is saved and the form closes; an unchanged one
                // just closes; a dirty one with broken rules asks whether to leave without saving.
                case RecordActionType.SaveAndExit:

                    if (this.m_object.IsSavable)
                        {
                        //A=> Save and close, set _bSaveChanges true 
                        //so that on closing no dialog saying you've made changes is shown
                        this.m_object.ApplyEdit();
                        // ApplyEdit commits the object's edit state before Save writes it. The
                        // object Save returns is not kept here because the form closes.
                        this.m_object.Save();
                        _bSaveChanges = true;
                        _hasChanged = true;
                        Close();
                        return true;
                        }
                    if (this.m_object.IsDirty == false)
                        {
                        //Can't save but there's no changes
                        _bSaveChanges = true;
                        Close();
                        return true;
                        }
                    else
                        {
                        //Can't save and there's changes
                        //A=> broken rules so ask if they want to exit without saving
                        if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes)
                            {
                            //Exit without saving
                            _bSaveChanges = true;
                            Close();
                            return true;
                            }
                        else
                            {
                            //No I don't want to exit
                            }
                        return false;
                        }


                // Same three outcomes as SaveAndExit, but each path that goes on replaces m_object
                // through NewObject instead of closing.
                case RecordActionType.SaveAndNew:
                    //A=> Save and set up a new object for editing and show in GUI
                    if (this.m_object.IsSavable)
                        {
                        //Save and new
                        this.m_object.ApplyEdit();
                        this.m_object.Save();
                        //Make record ready for editing
                        NewObject();
                        _hasChanged = true;
                        return true;
                        }
                    if (this.m_object.IsDirty == false)
                        {
                        //Can't save and new but there's no changes
                        //make record ready for editing anyway
                        NewObject();
                        return true;
                        }
                    else
                        {
                        //Can't save and new and there's changes
                        //A=> broken rules so ask if they want to continue without saving
                        dr = Util.PromptForBrokenRulesCancelSave();
                        if (dr == DialogResult.Yes)
                            {
                            //Create new without saving
                            NewObject();
                            return true;
                            }
                        else
                            {
                            //No, go back to editing
                            }
                        return false;
                        }


                // An object that is not savable, whether unchanged or with broken rules, is left
                // alone and still reports true.
                case RecordActionType.SaveOnly:
                    //A=> Save, then refresh bindings
                    if (this.m_object.IsSavable == false)
                        {
                        //Can't save, just return
                        return true;
                        }
                    //Save and return
                    this.m_object.ApplyEdit();
                    // Keeps the instance returned by Save and rebinds the form to it with
                    // InitForm, so later edits go to that instance.
                    this.m_object = (GARRATO.GarroNex.BLL.Project)this.m_object.Save();
                    InitForm();
                    _hasChanged = true;
                    return true;



                // Used by the Closing handler. Cancel returns false; No returns true without
                // saving; Yes saves if it can, or else asks whether to leave with broken rules.
                case RecordActionType.PromptToSave:
                    //A=>  if changes made or dirty then: Ask if they want to save (Yes, No, Cancel)
                    if (this.m_object.IsDirty == true)
                        {
                        dr = Util.PromptForSave();
                        if (dr == DialogResult.Cancel)
                            {
                            //return false
                            return false;
                            }
                        if (dr == DialogResult.Yes)
                            {
                            if (this.m_object.IsSavable)
                                {
                                this.m_object.ApplyEdit();
                                this.m_object.Save();
                                _hasChanged = true;
                                return true;  //continue with next window function
                                }
                            if (this.m_object.IsDirty == true)
                                {
                                //Can't save and there's changes
                                //A=> broken rules so ask if they want to exit without saving
                                if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes)
                                    {
                                    return true;
                                    }
                                else
                                    {
                                    //No I don't want to exit
                                    }
                                return false;

                                }
                            }
                        //if dr=no then just continue on
                        }
                    // Also reached when the answer was No, or when the object was not dirty.
                    return true;  //no changes and continue processing

                // Any other action type is not handled and reports false.
                default:
                    return false;

                }





            }//end of PerformObjectAction


        /// <summary>
        /// Creates a NEW object and sets it up in the UI, used after save new
        /// </summary>
        private void NewObject()
            {
            // If NewItem throws, m_object keeps the old object and a message box shows the error
            // text and source. If InitForm throws, the new object is already in place.
            try
                {
                this.m_object = GARRATO.GarroNex.BLL.Project.NewItem();
                InitForm();
                }
            catch (Exception ex)
                {
                DialogResult dr = System.Windows.Forms.MessageBox.Show(ex.Message + "\n" + ex.Source);
                }
            }



        #region Combo managment

        private void FillComboBoxes()
            {

            // Region items are loaded with the object's current RegionID passed in, ahead of
            // binding.
            Util.FillGZComboBoxWithNameIDList("Region", ultraComboEditor, true, m_object.RegionID, true);

            GARRATO.GarroNex.BLL.UserPickList ul = GARRATO.GarroNex.BLL.UserPickList.GetList(true);
            foreach (GARRATO.GarroNex.BLL.UserPickList.UserPickListInfo item in ul)
                {
                // Active users are listed normally. An inactive user is listed, grayed out, only
                // when its ID equals this project's ProjectOverseerID, so an existing assignment
                // still shows; other inactive users are skipped.
                if (item.Active)
                    edOverseer.Items.Add(item.ID, item.Name);
                else if (item.ID == m_object.ProjectOverseerID)
                    {
                    Infragistics.Win.ValueListItem i = edOverseer.Items.Add(item.ID, item.Name);
                    i.Appearance.ForeColor = SystemColors.GrayText;
                    }
                }
            }

        private void ultraComboEditor_NeedMoreData()
            {
            // Reloads the region list with different flags and Guid.Empty in place of the current
            // RegionID.
            Util.FillGZComboBoxWithNameIDList("Region", ultraComboEditor, false, Guid.Empty, true);
            }




        private void FormHasGrid()
            {
            // The helper reports whether this form has custom fields to show; only then is the
            // grid filled from the object and its panel made visible.
            _hasClientGrid = Util.PrepareCustomFieldsGrid(DocForms.ProjectInfoForm, _clientGrid);
            if (_hasClientGrid == true)
                {
                _panelClientGrid.Visible = true;
                Util.GridFromCustomFields(m_object, _clientGrid);
                }
            else
                {
                _panelClientGrid.Visible = false;
                }
            }



        private void clientGrid_AfterCellUpdate(object sender, CellEventArgs e)
            {
            //Custom fields need to be saved into a string property to the object via this function
            Util.GridToCustomFields(m_object, _clientGrid);
            }
        #endregion region

        #region Drag drop events

        private void ProjectInfoForm_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
            {
            // Drag handling is passed to Util with the event arguments unchanged.
            Util.DragEnter(e);
            }
        private void ProjectInfoForm_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
            {
            // Dropped items go into the object's Docs collection under this project's ID, and the
            // idle handler then updates the docs tool image.
            Util.DragDrop(e, m_object.Docs, RootObjectTypes.Project, m_object.ID, RootObjectTypes.Project);
            }
        #endregion

        #region Event handlers
        //Dogma: Don't change any of these generated methods, call as appropriate with args

        /// <summary>
        /// Process key presses on the form in order to process shortcut keys for example to save
        /// </summary>
        protected override bool ProcessCmdKey(ref System.Windows.Forms.Message msg, System.Windows.Forms.Keys keyData)
            {
            // Keys pressed with no modifier held go straight to the default handling, without a
            // hot key lookup.
            Keys ModifierKeyPressed = Control.ModifierKeys;
            if (ModifierKeyPressed == Keys.None)
                {
                return base.ProcessCmdKey(ref msg, keyData);
                }

            HotKeyAction ha = Util.HotKeys(keyData);
            switch (ha)
                {
                // Close goes through the Closing handler, so unsaved changes are still prompted
                // for. Returning true marks the key as handled.
                case HotKeyAction.CloseForm:
                    {
                    Close();
                    return true;
                    }
                }
            return base.ProcessCmdKey(ref msg, keyData);
            }

        //Update controls for the broken rules collection
        private void OnBrokenRulesCollectionChanged(object sender, System.ComponentModel.ListChangedEventArgs e)
            {
            // Called on every change in the broken rules list, and once directly from InitForm,
            // with the form, the current object and the error provider.
            Util.BrokenRuleFeedback(this, m_object, error);
            }
        #endregion

        }
    }
