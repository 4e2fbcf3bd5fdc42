/*
 * Edits one ScheduleMarker record in a dialog. The caller assigns the record through
 * ScheduleMarkerToEdit before the form loads. Load then checks the user's right, fills the source
 * combo, binds the editors and sets toolbar and field state for that right. Toolbar clicks, the
 * close hotkey and the Closing event all end in Process or Close, and Process first pulls the last
 * edits, the colour and the source choice into bRecord before it saves, deletes or starts a new
 * record. bRecord is the state every handler shares, and Save, Save and New and Duplicate replace
 * it and rebind the controls. bClosing lets a close started by Process skip the save prompt, and
 * bChangesMade tells the caller a save or delete happened even after the dirty flag is cleared.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Threading;
using System.Windows.Forms;
using System.Drawing;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win;
using Infragistics.Win.Misc;
using GARRATO.WinForm.Controls;
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
    /// <summary>
    /// A form to display a Scheduling Note
    /// </summary>
    public class ScheduleMarkerForm : System.Windows.Forms.Form
    {
        private Infragistics.Win.Misc.UltraLabel label6;
        private UltraColorPicker bgColorColorPicker;
        private Infragistics.Win.Misc.UltraLabel ultraLabel2;
        private Infragistics.Win.Misc.UltraLabel ultraLabel4;
        private UltraTextEditor noteTextBox;
        private Infragistics.Win.Misc.UltraLabel label2;
        private Infragistics.Win.Misc.UltraLabel ultraLabel1;
        private Panel panel1;
        private UltraToolbarsDockArea ultraToolbarsDockArea1;
        private UltraToolbarsDockArea ultraToolbarsDockArea2;
        private UltraToolbarsDockArea ultraToolbarsDockArea3;
        private UltraToolbarsDockArea ultraToolbarsDockArea4;
        private GARRATO.WinForm.Controls.GZDateTimePicker stopDate;
        private GARRATO.WinForm.Controls.GZDateTimePicker startDate;
        private CheckBox equipmentMoveCheckBox;
        /// <summary>
        /// Holds one TypeAndID value per selectable source. FillCombo fills it, and
        /// sourceObjectComboBox_ValueChanged copies the chosen item back into the record.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraComboEditor sourceObjectComboBox;
        private UltraLabel label7;
        /// <summary>
        /// The tool keys registered on this manager ("CTSave", "CTDelete", "CTDuplicate" and so on)
        /// are the same strings that ToolsToolClick switches on and that SetupForUserSecurityLevel
        /// and AdjustSaveToolbarButtonState look up by index. A renamed key must be changed in each
        /// of those places.
        /// </summary>
        private UltraToolbarsManager toolBarsManager;
        /// <summary>
        /// Receives the broken-rule markers through Util.BrokenRuleFeedback in
        /// BrokenRules_ListChanged.
        /// </summary>
        private System.Windows.Forms.ErrorProvider errorProvider1;
        private UltraTextEditor nameTextBox;
        private Button followObjectButton;
        private UltraCheckEditor checkEditor1;
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Set by the caller before Load. When true, the follow-object button stays hidden even for
        /// a record that follows another object. Only SetupForUserSecurityLevel reads it.
        /// </summary>
        public bool bHideFollowObjectButton=false;
        /// <summary>
        /// Process sets this to true just before it calls Close, so that the Closing handler skips
        /// its save prompt for a record that was already saved, discarded or deleted.
        /// </summary>
        private bool bClosing = false;
        /// <summary>
        /// The record being edited. It must be assigned before the form loads, because Load,
        /// FillCombo and SetupForUserSecurityLevel read its members directly.
        /// </summary>
        private ScheduleMarker bRecord;

        /// <summary>
        /// Set to true after a successful save or delete and never cleared, so it reports whether
        /// anything was written while the form was open.
        /// </summary>
        private bool bChangesMade = false;


        /// <summary>
        /// Builds the controls only. Data loading waits for the Load event, so ScheduleMarkerToEdit
        /// can be set between construction and showing.
        /// </summary>
        public ScheduleMarkerForm()
        {
            InitializeComponent();
        }
        /// <summary>
        ///     Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // components owns the toolbar manager and the error provider, because both were
            // created with it, so disposing it releases them along with the form.
            if (disposing)
            {
                if (components != null)
                {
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
            Infragistics.Win.UltraWinToolbars.UltraToolbar CommandBarTool = new Infragistics.Win.UltraWinToolbars.UltraToolbar("Tools");
            Infragistics.Win.UltraWinToolbars.ButtonTool SaveExitToolBarButton = new Infragistics.Win.UltraWinToolbars.ButtonTool("CTSaveExit");
            Infragistics.Win.UltraWinToolbars.ButtonTool RecordHistoryToolbarTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("CTRecordHistory");
            Infragistics.Win.UltraWinToolbars.ButtonTool CTSaveNew = new Infragistics.Win.UltraWinToolbars.ButtonTool("CTSaveNew");
            Infragistics.Win.UltraWinToolbars.ButtonTool CTSave = new Infragistics.Win.UltraWinToolbars.ButtonTool("CTSave");
            Infragistics.Win.UltraWinToolbars.ButtonTool CTDelete = new Infragistics.Win.UltraWinToolbars.ButtonTool("CTDelete");
            Infragistics.Win.UltraWinToolbars.ButtonTool CTDuplicate = new Infragistics.Win.UltraWinToolbars.ButtonTool("CTDuplicate");
            Infragistics.Win.UltraWinToolbars.ButtonTool CTCancel = new Infragistics.Win.UltraWinToolbars.ButtonTool("CTCancel");
            Infragistics.Win.UltraWinToolbars.ButtonTool SaveExitToolBarButton1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("CTSaveExit");
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool RecordHistoryToolbarTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("CTRecordHistory");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool CTSave1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("CTSave");
            Infragistics.Win.UltraWinToolbars.ButtonTool CTSaveNew1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("CTSaveNew");
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool CTCancel1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("CTCancel");
            Infragistics.Win.UltraWinToolbars.ButtonTool CTDelete1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("CTDelete");
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool CTDuplicateToolbarButton = new Infragistics.Win.UltraWinToolbars.ButtonTool("CTDuplicate");
            Infragistics.Win.UltraWinToolbars.ControlContainerTool CSViewToolBarButton = new Infragistics.Win.UltraWinToolbars.ControlContainerTool("LV_C");
            Infragistics.Win.UltraWinToolbars.ButtonTool CTDuplicateToolBarButton = new Infragistics.Win.UltraWinToolbars.ButtonTool("CTDuplicate");
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            this.label6 = new Infragistics.Win.Misc.UltraLabel();
            this.bgColorColorPicker = new Infragistics.Win.UltraWinEditors.UltraColorPicker();
            this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel4 = new Infragistics.Win.Misc.UltraLabel();
            this.noteTextBox = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.label2 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.toolBarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.panel1 = new System.Windows.Forms.Panel();
            this.checkEditor1 = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.followObjectButton = new System.Windows.Forms.Button();
            this.equipmentMoveCheckBox = new System.Windows.Forms.CheckBox();
            this.stopDate = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.startDate = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.sourceObjectComboBox = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.label7 = new Infragistics.Win.Misc.UltraLabel();
            this.nameTextBox = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraToolbarsDockArea1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsDockArea2 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsDockArea3 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsDockArea4 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.bgColorColorPicker)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.noteTextBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.toolBarsManager)).BeginInit();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.checkEditor1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.stopDate)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.startDate)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.sourceObjectComboBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.nameTextBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
            this.SuspendLayout();
            // 
            // label6
            // 
            this.label6.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.label6.Location = new System.Drawing.Point(3, 157);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(160, 18);
            this.label6.TabIndex = 59;
            this.label6.Tag = "";
            this.label6.Text = "CTColor";
            // 
            // bgColorColorPicker
            // 
            this.bgColorColorPicker.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.bgColorColorPicker.Location = new System.Drawing.Point(298, 157);
            this.bgColorColorPicker.Name = "bgColorColorPicker";
            this.bgColorColorPicker.Size = new System.Drawing.Size(163, 24);
            this.bgColorColorPicker.TabIndex = 4;
            this.bgColorColorPicker.Text = "154, 205, 50";
            // 
            // ultraLabel2
            // 
            this.ultraLabel2.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.ultraLabel2.Location = new System.Drawing.Point(3, 46);
            this.ultraLabel2.Name = "ultraLabel2";
            this.ultraLabel2.Size = new System.Drawing.Size(160, 19);
            this.ultraLabel2.TabIndex = 66;
            this.ultraLabel2.Tag = "";
            this.ultraLabel2.Text = "CTName";
            // 
            // ultraLabel4
            // 
            this.ultraLabel4.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel4.Location = new System.Drawing.Point(3, 275);
            this.ultraLabel4.Name = "ultraLabel4";
            this.ultraLabel4.Size = new System.Drawing.Size(477, 18);
            this.ultraLabel4.TabIndex = 69;
            this.ultraLabel4.Tag = ""; 
            this.ultraLabel4.Text = "CTNote";
            // 
            // noteTextBox
            // 
            this.noteTextBox.AcceptsReturn = true;
            this.noteTextBox.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.noteTextBox.Location = new System.Drawing.Point(3, 300);
            this.noteTextBox.Multiline = true;
            this.noteTextBox.Name = "noteTextBox";
            this.noteTextBox.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.noteTextBox.Size = new System.Drawing.Size(458, 223);
            this.noteTextBox.TabIndex = 5;
            // 
            // label2
            // 
            this.label2.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.label2.Location = new System.Drawing.Point(3, 120);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(160, 18);
            this.label2.TabIndex = 71;
            this.label2.Tag = "";
            this.label2.Text = "CTTimeStop";
            // 
            // ultraLabel1
            // 
            this.ultraLabel1.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.ultraLabel1.Location = new System.Drawing.Point(3, 83);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new System.Drawing.Size(160, 19);
            this.ultraLabel1.TabIndex = 70;
            this.ultraLabel1.Tag = "";
            this.ultraLabel1.Text = "CTTimeStart";
            // 
            // toolBarsManager
            // 
            this.toolBarsManager.DesignerFlags = 1;
            this.toolBarsManager.DockWithinContainer = this;
            this.toolBarsManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.toolBarsManager.SettingsKey = "ScheduleMarkerForm";
            this.toolBarsManager.ShowFullMenusDelay = 500;
            CommandBarTool.DockedColumn = 0;
            CommandBarTool.DockedRow = 0;
            CommandBarTool.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            SaveExitToolBarButton,
            RecordHistoryToolbarTool,
            CTSaveNew,
            CTSave,
            CTDelete,
            CTDuplicate,
            CTCancel});
            CommandBarTool.Text = "Tools";
            this.toolBarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            CommandBarTool});
            this.toolBarsManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.toolBarsManager.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            this.toolBarsManager.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            // 
            // SaveExitToolBarButton
            // 
            SaveExitToolBarButton1.SharedPropsInternal.AccessibleDescription = "Toolbar";
            appearance1.Image = global::GarroNex.Properties.Resources.SaveExit32;
            SaveExitToolBarButton1.SharedPropsInternal.AppearancesLarge.Appearance = appearance1;
            appearance2.Image = global::GarroNex.Properties.Resources.SaveExit16;
            SaveExitToolBarButton1.SharedPropsInternal.AppearancesSmall.Appearance = appearance2;
            SaveExitToolBarButton1.SharedPropsInternal.Caption = "CTSaveExit";
            // 
            // RecordHistoryToolbarTool
            // 
            appearance3.Image = global::GarroNex.Properties.Resources.RecordHistory32;
            RecordHistoryToolbarTool1.SharedPropsInternal.AppearancesLarge.Appearance = appearance3;
            appearance4.Image = global::GarroNex.Properties.Resources.RecordHistory16;
            RecordHistoryToolbarTool1.SharedPropsInternal.AppearancesSmall.Appearance = appearance4;
            RecordHistoryToolbarTool1.SharedPropsInternal.Caption = "CTRecordHistory";
            // 
            // ToolbarTool
            // 
            CTSave1.SharedPropsInternal.Caption = "CTSave";
            CTSave1.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            appearance5.Image = global::GarroNex.Properties.Resources.SaveNew32;
            CTSaveNew1.SharedPropsInternal.AppearancesLarge.Appearance = appearance5;
            appearance6.Image = global::GarroNex.Properties.Resources.SaveNew16;
            CTSaveNew1.SharedPropsInternal.AppearancesSmall.Appearance = appearance6;
            CTSaveNew1.SharedPropsInternal.Caption = "CTSaveNew"; 
            CTCancel1.SharedPropsInternal.Caption = "CTCancel";
            CTCancel1.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            appearance7.Image = global::GarroNex.Properties.Resources.Delete32;
            CTDelete1.SharedPropsInternal.AppearancesLarge.Appearance = appearance7;
            appearance8.Image = global::GarroNex.Properties.Resources.Delete16;
            CTDelete1.SharedPropsInternal.AppearancesSmall.Appearance = appearance8;
            CTDelete1.SharedPropsInternal.Caption = "CTDelete";
            // 
            CTDuplicateToolbarButton.SharedPropsInternal.Caption = "CTDuplicate";
            CTDuplicateToolbarButton.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;

            // 
            // CSViewToolBarButton
            // 
            CSViewToolBarButton.SharedPropsInternal.Caption = "LV_C";
            // 
            // CTDuplicateToolBarButton
            // 
            appearance9.Image = global::GarroNex.Properties.Resources.Duplicate32;
            CTDuplicateToolBarButton.SharedPropsInternal.AppearancesLarge.Appearance = appearance9;
            appearance10.Image = global::GarroNex.Properties.Resources.Duplicate16;
            CTDuplicateToolBarButton.SharedPropsInternal.AppearancesSmall.Appearance = appearance10;
            CTDuplicateToolBarButton.SharedPropsInternal.Caption = "CTDuplicate";
            // 
            // toolBarsManager
            // 
            this.toolBarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            SaveExitToolBarButton1,
            RecordHistoryToolbarTool1,
            CTSave1,
            CTSaveNew1,
            CTCancel1,
            CTDelete1,
            CSViewToolBarButton,
            CTDuplicateToolBarButton});

            this.toolBarsManager.UseLargeImagesOnToolbar = true;
            this.toolBarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.ToolsToolClick);
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.checkEditor1);
            this.panel1.Controls.Add(this.followObjectButton);
            this.panel1.Controls.Add(this.equipmentMoveCheckBox);
            this.panel1.Controls.Add(this.stopDate);
            this.panel1.Controls.Add(this.startDate);
            this.panel1.Controls.Add(this.sourceObjectComboBox);
            this.panel1.Controls.Add(this.label7);
            this.panel1.Controls.Add(this.label2);
            this.panel1.Controls.Add(this.ultraLabel1);
            this.panel1.Controls.Add(this.ultraLabel4);
            this.panel1.Controls.Add(this.noteTextBox);
            this.panel1.Controls.Add(this.nameTextBox);
            this.panel1.Controls.Add(this.ultraLabel2);
            this.panel1.Controls.Add(this.label6);
            this.panel1.Controls.Add(this.bgColorColorPicker);
            this.panel1.Cursor = System.Windows.Forms.Cursors.Default;
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 43);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(480, 523);
            this.panel1.TabIndex = 0;
            // 
            // checkEditor1
            // 
            this.checkEditor1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.checkEditor1.Location = new System.Drawing.Point(3, 196);
            this.checkEditor1.Name = "checkEditor1";
            this.checkEditor1.Size = new System.Drawing.Size(279, 24);
            this.checkEditor1.TabIndex = 84;
            this.checkEditor1.Text = "CTIsOutOfOffice";
            // 
            // followObjectButton
            // 
            this.followObjectButton.Location = new System.Drawing.Point(3, 240);
            this.followObjectButton.Name = "followObjectButton";
            this.followObjectButton.Size = new System.Drawing.Size(350, 27);
            this.followObjectButton.TabIndex = 83;
            this.followObjectButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.followObjectButton.UseVisualStyleBackColor = true;
            this.followObjectButton.Visible = false;
            this.followObjectButton.Click += new System.EventHandler(followObjectButton_Click);
            // 
            // equipmentMoveCheckBox
            // 
            this.equipmentMoveCheckBox.Location = new System.Drawing.Point(-346, 111);
            this.equipmentMoveCheckBox.Name = "equipmentMoveCheckBox";
            this.equipmentMoveCheckBox.Size = new System.Drawing.Size(141, 27);
            this.equipmentMoveCheckBox.TabIndex = 82;
            // 
            // stopDate
            // 
            this.stopDate.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.stopDate.GZEnabled = true;
            this.stopDate.GZReadOnly = false;
            this.stopDate.Location = new System.Drawing.Point(298, 120);
            this.stopDate.Name = "stopDate";
            this.stopDate.Size = new System.Drawing.Size(163, 24);
            this.stopDate.TabIndex = 3;
            // 
            // startDate
            // 
            this.startDate.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.startDate.GZEnabled = true;
            this.startDate.GZReadOnly = false;
            this.startDate.Location = new System.Drawing.Point(298, 83);
            this.startDate.Name = "startDate";
            this.startDate.Size = new System.Drawing.Size(163, 24);
            this.startDate.TabIndex = 2;
            this.startDate.ValueChanged += new System.EventHandler(this.startDate_ValueChanged);
            // 
            // sourceObjectComboBox
            // 
            this.sourceObjectComboBox.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.sourceObjectComboBox.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
            this.sourceObjectComboBox.LimitToList = true;
            this.sourceObjectComboBox.Location = new System.Drawing.Point(298, 9);
            this.sourceObjectComboBox.Name = "sourceObjectComboBox";
            this.sourceObjectComboBox.Size = new System.Drawing.Size(163, 24);
            this.sourceObjectComboBox.TabIndex = 0;
            this.sourceObjectComboBox.ValueChanged += new System.EventHandler(this.sourceObjectComboBox_ValueChanged);
            // 
            // label7
            // 
            this.label7.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.label7.Location = new System.Drawing.Point(3, 9);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(160, 19);
            this.label7.TabIndex = 77;
            this.label7.Tag = "";
            this.label7.Text = "CTObject";
            // 
            // nameTextBox
            // 
            this.nameTextBox.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.nameTextBox.Location = new System.Drawing.Point(298, 46);
            this.nameTextBox.Name = "nameTextBox";
            this.nameTextBox.Size = new System.Drawing.Size(163, 24);
            this.nameTextBox.TabIndex = 1;
            // 
            // ultraToolbarsDockArea1
            // 
            this.ultraToolbarsDockArea1.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea1.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea1.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this.ultraToolbarsDockArea1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea1.Location = new System.Drawing.Point(0, 43);
            this.ultraToolbarsDockArea1.Name = "_ScheduleMarkerForm_Toolbars_Dock_Area_Left";
            this.ultraToolbarsDockArea1.Size = new System.Drawing.Size(0, 523);
            this.ultraToolbarsDockArea1.ToolbarsManager = this.toolBarsManager;
            // 
            // ultraToolbarsDockArea2
            // 
            this.ultraToolbarsDockArea2.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea2.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea2.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this.ultraToolbarsDockArea2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea2.Location = new System.Drawing.Point(480, 43);
            this.ultraToolbarsDockArea2.Name = "_ScheduleMarkerForm_Toolbars_Dock_Area_Right";
            this.ultraToolbarsDockArea2.Size = new System.Drawing.Size(0, 523);
            this.ultraToolbarsDockArea2.ToolbarsManager = this.toolBarsManager;
            // 
            // ultraToolbarsDockArea3
            // 
            this.ultraToolbarsDockArea3.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea3.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea3.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this.ultraToolbarsDockArea3.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea3.Location = new System.Drawing.Point(0, 0);
            this.ultraToolbarsDockArea3.Name = "_ScheduleMarkerForm_Toolbars_Dock_Area_Top";
            this.ultraToolbarsDockArea3.Size = new System.Drawing.Size(480, 43);
            this.ultraToolbarsDockArea3.ToolbarsManager = this.toolBarsManager;
            // 
            // ultraToolbarsDockArea4
            // 
            this.ultraToolbarsDockArea4.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea4.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea4.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this.ultraToolbarsDockArea4.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea4.Location = new System.Drawing.Point(0, 566);
            this.ultraToolbarsDockArea4.Name = "_ScheduleMarkerForm_Toolbars_Dock_Area_Bottom";
            this.ultraToolbarsDockArea4.Size = new System.Drawing.Size(480, 0);
            this.ultraToolbarsDockArea4.ToolbarsManager = this.toolBarsManager;
            // 
            // errorProvider1
            // 
            this.errorProvider1.ContainerControl = this;
            // 
            // ScheduleMarkerForm
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(480, 566);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.ultraToolbarsDockArea1);
            this.Controls.Add(this.ultraToolbarsDockArea2);
            this.Controls.Add(this.ultraToolbarsDockArea4);
            this.Controls.Add(this.ultraToolbarsDockArea3);
            this.MinimumSize = new System.Drawing.Size(408, 415);
            this.Name = "ScheduleMarkerForm";
            this.ShowInTaskbar = false;
            this.Tag = "";
            this.Text = "CTSchedulingNotes";
            this.Closing += new System.ComponentModel.CancelEventHandler(this.ScheduleMarkerForm_Closing);
            this.Load += new System.EventHandler(this.ScheduleMarkerForm_Load);
            this.SizeChanged += new System.EventHandler(this.ScheduleMarkerForm_SizeChanged);
            ((System.ComponentModel.ISupportInitialize)(this.bgColorColorPicker)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.noteTextBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.toolBarsManager)).EndInit();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.checkEditor1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.stopDate)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.startDate)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.sourceObjectComboBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.nameTextBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
        //------------------------------------------------------------------
        /// <summary>
        /// Handles the Load event of the form.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void ScheduleMarkerForm_Load(object sender, System.EventArgs e)
        {
            // The wait cursor and the hidden form cover the combo fill, binding and localization,
            // so the user does not see the controls change. Visible is set back to true at the end
            // of a successful load.
            Cursor.Current = Cursors.WaitCursor;
            this.Visible = false;

            this.Icon = global::GarroNex.Properties.Resources.ScheduleMarker16icon;


            //Check basic rights and if all get out now
            if (AyaBizUtils.Right("Object.ScheduleMarker") < (int)SecurityLevelTypes.ReadOnly)
            {
                // A user below read-only right sees a localized no-access message, and the form
                // closes before any data is loaded. The Closing handler still runs but skips its
                // prompt, because the right is not above read-only.
                MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText("CSNoAccessFormatString"), Util._ControlText.GetLocalizedText("CTSchedulingNote")));
                this.Close();
                return;
            }

            //Fill the source object list
            FillCombo();

            //Data binds
            this.BindControls();

            //Load saved form parameters with security parameters
            Util.LoadFormCustomization("ScheduleMarkerForm", this, this.toolBarsManager, false);

            //Add any appropriate editable plugin script functions to the toolsmenu
            Util.PluginInsertMenu(this.toolBarsManager, new Util.PluginMenuOptionData(true, RootObjectTypes.ScheduleMarker, bRecord, null));

            //Help localization menu insert
            Util.LocalizeHelperInsertMenu(toolBarsManager, this);

            //Language localization index item
            Util.Localize(this);

            Cursor.Current = Cursors.Default;

            //SCROLL WHEEL AWARE, enhance form and controls with mouse scroll wheel handling 
            new MouseWheelHandler(this).Apply(MouseWheelHandler.ScrollRule.Standard);
            //////////////////////////////////////////////////////////////////////

            //Set up toolbar buttons and fields for the user's security level
            SetupForUserSecurityLevel();

            //If follow type is set then it's most likely an apoointment, change the title accordingly
            if (bRecord.FollowID != System.Guid.Empty)
            {
                // Runs after Util.Localize, so for a record with a non-empty FollowID this title
                // replaces the one set during localization.
                this.Text = Util._ControlText.GetLocalizedText("CTScheduleMarkerFollowingAppointmentText");
            }

            // Register for Idle events so we can enable/disable the duplicate button
            // as the object's dirty status changes.
            Application.Idle += new EventHandler(ScheduleMarkerForm_Idle);
            //Set the visible flag true so window properly updates
            this.Visible = true;
        }
        //------------------------------------------------------------------
        /// <summary>
        /// Cleans up event handlers
        /// </summary>
        private void ScheduleMarkerForm_Closing(object sender, CancelEventArgs e)
        {
            //record saved flag tells us the record
            //was saved by the toolbar button or 
            //deleted so don't prompt.
            if (!bClosing)
            {
                // A user with only read-only right is closed without any prompt, since they could
                // not have saved. With PromptToSave, Process returns false when the user cancels
                // the save prompt or declines to discard an invalid record.
                if (AyaBizUtils.Right("Object.ScheduleMarker") > (int)SecurityLevelTypes.ReadOnly)
                {
                    //The side effect here is if the object isn't valid etc
                    //then the user will be prompted and given the opportunity to
                    //cancel the close operation.
                    if (!this.Process((RecordActionType.PromptToSave)))
                    {
                        // Returning before the lines below keeps the Idle handler attached and the
                        // form customization unsaved while the form stays open.
                        e.Cancel = true;
                        return;
                    }
                }
            }
            //remove the event handler
            Application.Idle -= new EventHandler(ScheduleMarkerForm_Idle);

            //Save form params
            Util.SaveFormCustomization("ScheduleMarkerForm", this, this.toolBarsManager, false);
        }
        //------------------------------------------------------------------
        /// <summary>
        /// Resize ourselves nicely by 3:1
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ScheduleMarkerForm_SizeChanged(object sender, EventArgs e)
        {
            // Splits the client width into a one-third label column and a two-thirds editor
            // column. For example, a DisplayRectangle width of 480 gives thirdWidth 160 and labels
            // 144 wide. The editors then start at x=160 with width 480 - 160 - 16 = 304.
            int thirdWidth = this.DisplayRectangle.Width / 3;
            int thirdWidth2 = this.DisplayRectangle.Width - thirdWidth;
            thirdWidth2 -= 16;
            int nudge = 16;

            // Each row follows the same layout: the label width is thirdWidth - nudge, and the
            // editor is moved to thirdWidth and stretched to thirdWidth2. The note box, the
            // checkbox and the follow button are left to their anchors and fixed positions.
            label7.Width = thirdWidth - nudge;
            sourceObjectComboBox.Left = thirdWidth;
            sourceObjectComboBox.Width = thirdWidth2;

            ultraLabel2.Width = thirdWidth - nudge;
            nameTextBox.Left = thirdWidth;
            nameTextBox.Width = thirdWidth2;

            ultraLabel1.Width = thirdWidth - nudge;
            startDate.Left = thirdWidth;
            startDate.Width = thirdWidth2;

            label2.Width = thirdWidth - nudge;
            stopDate.Left = thirdWidth;
            stopDate.Width = thirdWidth2;

            label6.Width = thirdWidth - nudge;
            bgColorColorPicker.Left = thirdWidth;
            bgColorColorPicker.Width = thirdWidth2;
        }
        //------------------------------------------------------------------
        /// <summary>
        /// Handles the ToolClick event of the buttonsManager control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="Infragistics.Win.UltraWinToolbars.ToolClickEventArgs"/> instance containing the event data.</param>
        private void ToolsToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
            // Any key not matched below falls through the switch and does nothing here.
            string key = e.Tool.Key;
            switch (key)
            {
                case "CTSaveExit":
                    {
                        // The three save actions and Delete go through Process, which decides on
                        // its own whether the form closes. Their return values are not used here.
                        this.Process(RecordActionType.SaveAndExit);
                    }
                    break;
                case "CTRecordHistory":
                    {
                        // Shows the creator, modifier and timestamps of the current record. The
                        // dialog is disposed as soon as it closes, and its result is not used.
                        RecordHistoryForm rhf = new RecordHistoryForm(bRecord.Creator, bRecord.Modifier, bRecord.Created, bRecord.Modified);
                        DialogResult dr = rhf.ShowDialog();
                        rhf.Dispose();
                    }
                    break;
                case "CTSave":
                    {
                        this.Process(RecordActionType.SaveOnly);
                    }
                    break;
                case "CTSaveNew":
                    {
                        this.Process(RecordActionType.SaveAndNew);
                    }
                    break;
                case "CTCancel":
                    {
                        // Cancel only closes the form. The Closing handler then offers to save if
                        // the record is dirty and the user's right is above read-only.
                        this.Close();
                    }
                    break;
                case "CTDelete":
                    {
                        // Process asks for the delete confirmation itself before deleting.
                        this.Process(RecordActionType.DeleteAndExit);
                    }
                    break;
                case "CTDuplicate":
                    {
                        // Copies colour, dates, source, source type, name and notes into a
                        // brand-new record, then rebinds. The ID, FollowID and history fields are
                        // not copied, so the result is a separate new record. The button is only
                        // enabled while the current record has no unsaved edits.
                        ScheduleMarker tempsm = bRecord;
                        // Errors from creating or filling the copy are shown in a message box
                        // rather than thrown out of the toolbar event.
                        try
                        {
                            bRecord = ScheduleMarker.NewItem();
                            bRecord.ARGB = tempsm.ARGB;
                            bRecord.StartDate = tempsm.StartDate;
                            bRecord.StopDate = tempsm.StopDate;
                            bRecord.SourceID = tempsm.SourceID;
                            bRecord.ScheduleMarkerSourceType = tempsm.ScheduleMarkerSourceType;
                            bRecord.Name = tempsm.Name;
                            bRecord.Notes = tempsm.Notes;
                            this.BindControls();
                        }
                        catch (Exception ex)
                        {
                            DialogResult msg = MessageBox.Show(ex.Message +
                                Environment.NewLine + ex.Source);
                        }
                        break;
                    }
            }//switch
        }
        //------------------------------------------------------------------
        /// <summary>
        /// Enable/disable the Duplicate button as the object's dirty status
        /// changes.  This method is an Idle-time event handler so it executes
        /// after the user has stopped interacting with the form.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ScheduleMarkerForm_Idle(object sender, EventArgs e)
        {
            // Registered in Load and removed in Closing. It runs each time the application's
            // message queue empties, so it repeats very often and does little work.
            this.AdjustSaveToolbarButtonState();
        }
        //------------------------------------------------------------------
        /// <summary>
        /// Adjust states of toolbar buttons based on whether or not
        /// the record has unsaved changes.
        /// </summary>
        private void AdjustSaveToolbarButtonState()
        {
            // Duplicate is enabled only while the record has no unsaved edits, for example right
            // after a Save.
            toolBarsManager.Tools["CTDuplicate"].SharedProps.Enabled = !bRecord.IsDirty;
        }

        //------------------------------------------------------------------
        /// <summary>
        /// Based on user security level setting display such that only authorized
        /// activities are found
        /// </summary>
        private void SetupForUserSecurityLevel()
        {
            int right = AyaBizUtils.Right("Object.ScheduleMarker");

            SecurityLevelTypes sLevel = (SecurityLevelTypes)right;

            // deny is true for any right below ReadWrite. Such a user can view the record but has
            // every editor disabled and every save button hidden.
            bool deny = (int)sLevel < (int)SecurityLevelTypes.ReadWrite;

            //Delete button
            toolBarsManager.Tools["CTDelete"].SharedProps.Visible = (right == (int)SecurityLevelTypes.ReadWriteDelete);
            //Save and exit button
            toolBarsManager.Tools["CTSaveExit"].SharedProps.Visible = !deny;
            // Save and New is also hidden when FollowID is set, and Duplicate below follows the
            // same rule. A record that follows another object can therefore only be saved or saved
            // and closed.
            toolBarsManager.Tools["CTSaveNew"].SharedProps.Visible = !deny && bRecord.FollowID == System.Guid.Empty;

            toolBarsManager.Tools["CTDuplicate"].SharedProps.Visible = !deny && bRecord.FollowID == System.Guid.Empty;

            toolBarsManager.Tools["CTSave"].SharedProps.Visible = !deny;

            //Cancel button (close) is always visible
            toolBarsManager.Tools["CTCancel"].SharedProps.Visible = true;

            //Set fields non editable
            nameTextBox.Enabled = !deny;
            // The editors, the source combo, the colour picker, the date pickers and the checkbox
            // are all enabled or disabled together by deny.
            noteTextBox.Enabled = !deny;
            sourceObjectComboBox.Enabled = !deny;
            bgColorColorPicker.Enabled = !deny;
            startDate.Enabled = !deny;
            stopDate.Enabled = !deny;

            checkEditor1.Enabled = !deny;

            // The follow button shows only when the record follows another object and the caller
            // has not asked to hide it. Its caption is the followed record's name, looked up by
            // FollowType and FollowID.
            bool bTemp = (!bHideFollowObjectButton && bRecord.FollowID != System.Guid.Empty);
            followObjectButton.Visible = bTemp;
            if(bTemp)
            {
                followObjectButton.Text = NameFetcher.GetItem(new TypeAndID(bRecord.FollowType, bRecord.FollowID)).RecordName;
            }
            //If in lite version can't tie to anything else
            if (AyaBizUtils.Lite)
            {
                // In Lite mode the source cannot be changed. This overrides the enabled state set
                // above, even for read-write users.
                sourceObjectComboBox.Enabled = false;
            }
        }

        //------------------------------------------------------------------
        /// <summary>
        /// Take advantage of new CSLA 3 data binding code 
        /// </summary>
        private void BindControls()
        {
            ((CSLA.Core.BindableCollectionBase)bRecord.GetBrokenRulesCollection()).ListChanged += new ListChangedEventHandler(BrokenRules_ListChanged);

            //ARGB
            bgColorColorPicker.Color = Color.FromArgb(bRecord.ARGB);

            //Name
            Util.BindField(nameTextBox, "Text", bRecord, "Name");

            //Note
            Util.BindField(noteTextBox, "Text", bRecord, "Notes");

            //StartDate
            Util.BindField(startDate, "Value", bRecord, "StartDate");

            //StopDate
            Util.BindField(stopDate, "Value", bRecord, "StopDate");

            // Called once directly so the error provider shows rules already broken on the newly
            // bound record before any change raises ListChanged. The colour is copied into the
            // picker once rather than bound, so Process writes it back into ARGB before each
            // action.
            BrokenRules_ListChanged(null, null);
        }
        //------------------------------------------------------------------
        /// <summary>
        /// Set visual error state of broken rules as necessary.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void BrokenRules_ListChanged(object sender, System.ComponentModel.ListChangedEventArgs e)
        {
            // Runs on every change to the record's broken-rules list, and once from BindControls
            // with null arguments, which is why sender and e are not read.
            Util.BrokenRuleFeedback(this, bRecord, errorProvider1);
        }
        //------------------------------------------------------------------
        /// <summary>
        /// Get or Set the scheduleMarker to be edited.
        /// Use prior to loading the form.
        /// </summary>
        /// <value></value>
        public ScheduleMarker ScheduleMarkerToEdit
        {
            get { return bRecord; }
            // Only stores the reference and does not rebind. Assigning a record after Load leaves
            // the controls bound to the earlier one.
            set { bRecord = value; }
        }
        //------------------------------------------------------------------
        /// <summary>
        /// Indicates whether changes were made to the data
        /// Note that this can't be inferred just by examining and discoursing
        /// current state because the dirty bit is reset after Save()
        /// </summary>
        /// <value></value>
        public bool ChangesMade
        {
            get { return bChangesMade; }
        }
        //------------------------------------------------------------------
        /// <summary>
        /// Performs specified action and shuts down the form if required
        /// Note: All exit cases MUST return false if they don't end up closing the form
        /// Note: No exit case should ask for confirmation, it's done by the caller before calling process with the required confirmation already done, if possible
        /// </summary>
        /// <param name="act">Action to take</param>
        /// <returns></returns>
        private bool Process(RecordActionType act)
        {
            //trigger lost focus event so any field changes are picked up
            bool bLostFocus;
            // Moving focus away from the current editor lets its binding push any pending value
            // into bRecord before IsDirty or IsSavable is read below. The returned flag is not
            // used.
            bLostFocus = this.label7.Focus();

            //pick up any change to the source object
            sourceObjectComboBox_ValueChanged(null, null);

            //Set the object field values from the form just in case in the handler above they don't set correctly or saved early due to dirty field to false
            bRecord.ARGB = bgColorColorPicker.Color.ToArgb();

            // Each case returns true when the action went ahead (saved, deleted, moved on to a new
            // record, or allowed to close) and false when it was stopped. The Closing handler
            // relies on this to cancel the close.
            switch (act)
            {
                case RecordActionType.DeleteAndExit:
                    {
                        // Any answer other than Yes returns false and leaves both the form and the
                        // record as they were.
                        DialogResult dr = Util.PromptForDelete();
                        if (dr == DialogResult.Yes)
                        {
                            try
                            {
                                ScheduleMarker.DeleteItem(bRecord.ID);
                            }
                            catch (Exception ex)
                            {
                                // A failed delete is reported, and the form stays open with the
                                // record unchanged.
                                Util.ReportSQLError(ex);
                                return false;
                            }
                            //Set closing flag to true so closing even doesn't cause save
                            bClosing = true;
                            this.Close();
                            this.bChangesMade = true;
                            return true;
                        }
                        return false;
                    }
                case RecordActionType.SaveAndExit:
                    {
                        // In CSLA, IsSavable means the record is both valid and dirty. ApplyEdit
                        // commits the pending edit level before Save writes the record.
                        if (bRecord.IsSavable)
                        {
                            bRecord.ApplyEdit();
                            bRecord.Save();
                            // Set before Close so the Closing handler does not prompt a second
                            // time.
                            bClosing = true;
                            bChangesMade = true;
                            this.Close();
                            return true;
                        }
                        else
                        {
                            //if it's not valid and it's dirty then ask if that's cool and if so exit cancel
                            if (bRecord.IsDirty)
                            {
                                //Ask if user wants to jump ship and leave any changes on the floor
                                DialogResult ir = Util.PromptForBrokenRulesCancelSave();
                                // Yes discards the invalid edits and closes. Any other answer
                                // keeps the form open and returns false.
                                if (ir == DialogResult.Yes)
                                {
                                    bClosing = true;
                                    this.Close();
                                    return true;
                                }
                                return false;
                            }
                            else
                            {
                                //Object isn't dirty and isn't savable
                                //close without saving
                                bClosing = true;
                                // There is nothing to save and nothing was changed, so the form
                                // closes silently.
                                this.Close();
                                return true;
                            }
                        }


                    }
                case RecordActionType.SaveAndNew:
                    {
                        if (bRecord.IsSavable)
                        {
                            bRecord.ApplyEdit();
                            bRecord.Save();
                            // newItem replaces bRecord with a blank record and rebinds, leaving
                            // the form open for the next entry. The instance returned by Save is
                            // not kept.
                            newItem();
                            bChangesMade = true;
                            return true;
                        }
                        else
                        {
                            //if it's dirty then ask if that's cool and if so move on to a new item
                            if (bRecord.IsDirty)
                            {
                                //Ask if user wants to jump ship and leave any changes on the floor
                                DialogResult ir = Util.PromptForBrokenRulesCancelSave();
                                // Yes drops the invalid edits and starts a blank record. Any other
                                // answer keeps the current record on screen and returns false.
                                if (ir == DialogResult.Yes)
                                {
                                    newItem();
                                    return true;
                                }
                                return false;
                            }
                            else
                            {
                                //just started a new item already and didn't mod anything
                                //so just move on ... no need to tell this to the user
                                //cause they don't know the object exists as it's not saved
                                newItem();
                                return true;
                            }
                        }
                    }
                case RecordActionType.SaveOnly:
                    {
                        if (bRecord.IsSavable)
                        {
                            bRecord.ApplyEdit();
                            // Save returns the saved instance. It replaces bRecord and is rebound
                            // so that later edits and saves go to it.
                            bRecord = (ScheduleMarker)bRecord.Save();
                            BindControls();
                            bChangesMade = true;
                            return true;
                        }
                        // Returns true even when nothing was saved, for example for an unchanged
                        // or invalid record. Broken rules stay visible through the error provider.
                        return true;
                    }
                case RecordActionType.PromptToSave:
                    {
                        // A record without unsaved edits needs no prompt and lets the close go
                        // ahead.
                        if (bRecord.IsDirty)
                        {
                            DialogResult dr = Util.PromptForSave();
                            // Cancel on the save prompt keeps the form open. No falls through to
                            // the final return true, so the form closes without saving.
                            if (dr == DialogResult.Cancel) return false;
                            if (dr == DialogResult.Yes)
                            {
                                if (bRecord.IsSavable)
                                {
                                    //if valid save it and bail with true
                                    bRecord.ApplyEdit();
                                    // No rebind is needed here because the form is about to close.
                                    bRecord.Save();
                                    bChangesMade = true;
                                    return true;
                                }
                                else
                                {
                                    //if it's dirty then ask if that's cool and if so let close happen which is what this routine exists for
                                    if (bRecord.IsDirty)
                                    {
                                        // Reached only for a dirty record that is not savable,
                                        // that is, one with broken rules. Yes lets the close go
                                        // ahead and drops the edits.
                                        DialogResult ir = Util.PromptForBrokenRulesCancelSave();
                                        if (ir == DialogResult.Yes)
                                        {
                                            return true;
                                        }
                                        return false;
                                    }
                                }
                            }
                        }
                        return true;
                    }
            }//sw
            // Reached only for an action value that has no case above.
            return false;
        }
        //------------------------------------------------------------------
        /// <summary>
        /// Handle making a new item
        /// </summary>
        private void newItem()
        {
            try
            {
                // If NewItem throws, bRecord keeps its previous value and the exception message
                // and source are shown.
                bRecord = ScheduleMarker.NewItem();
                BindControls();
            }
            catch (Exception exx)
            {
                DialogResult msg = MessageBox.Show(exx.Message +
                                                    Environment.NewLine + exx.Source);
            }
        }
        //------------------------------------------------------------------
        /// <summary>
        /// Handle changes to the source object property such as to adjust enumerated source type and to default default colors uses
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void sourceObjectComboBox_ValueChanged(object sender, System.EventArgs e)
        {
            // A null selection leaves the record's source unchanged. This includes the
            // null-argument call from Process when nothing has been picked.
            if (sourceObjectComboBox.SelectedItem == null) return;

            // Each item's DataValue is a TypeAndID built in FillCombo.
            TypeAndID t = (TypeAndID)sourceObjectComboBox.SelectedItem.DataValue;

            // The source type is recomputed only when the ID actually differs. The call Process
            // makes before every action therefore writes nothing when the selection already
            // matches the record.
            if (bRecord.SourceID != t.ID)
            {
                bRecord.SourceID = t.ID;

                // Global maps to Global, Region to Regional, and User, ScheduleableUserGroup and
                // DispatchZone to their same-named source types. Any other type updates SourceID
                // but leaves the previous source type in place.
                switch (t.RootObjectType)
                {
                    case RootObjectTypes.Global:
                        {
                            bRecord.ScheduleMarkerSourceType = ScheduleMarkerSourceTypes.Global;
                            break;
                        }
                    case RootObjectTypes.Region:
                        {
                            bRecord.ScheduleMarkerSourceType = ScheduleMarkerSourceTypes.Regional;
                            break;
                        }
                    case RootObjectTypes.User:
                        {
                            bRecord.ScheduleMarkerSourceType = ScheduleMarkerSourceTypes.User;
                            break;
                        }
                    case RootObjectTypes.ScheduleableUserGroup:
                        {
                            bRecord.ScheduleMarkerSourceType = ScheduleMarkerSourceTypes.ScheduleableUserGroup;
                            break;
                        }
                    case RootObjectTypes.DispatchZone:
                        {
                            bRecord.ScheduleMarkerSourceType = ScheduleMarkerSourceTypes.DispatchZone;
                            break;
                        }
                    default:
                        {
                            //Should never happen
                            break;
                        }//case else
                }
            }//if the combo isn't set to the same thing as the object
        }
        //------------------------------------------------------------------
        /// <summary>
        /// Binds the list to the combo list
        /// </summary>
        private void FillCombo()
        {
           //First item is always wide area
           if (bRecord.FollowID == System.Guid.Empty)
            {
                // Global and region entries are offered only for records that do not follow
                // another object. The global entry uses
                // ScheduleMarker.ScheduleMarkerGlobalSourceID as its ID.
                sourceObjectComboBox.Items.Add(new TypeAndID(RootObjectTypes.Global, ScheduleMarker.ScheduleMarkerGlobalSourceID), Util._ControlText.GetLocalizedText("CTGlobal"));

                //Fill with company marker list first
                GenericNVList gnv = GenericNVList.GetList("aRegion", "aID", "aName", true, false, false);
                for (int i = 0; i < gnv.Count; i++)
                {
                    // Each region row is a DictionaryEntry whose key is the region ID as text and
                    // whose value is the name. The key is parsed into a Guid, and the label is
                    // prefixed with the localized company text.
                    sourceObjectComboBox.Items.Add(new TypeAndID(RootObjectTypes.Region, new Guid(((System.Collections.DictionaryEntry)gnv.BindableList[i]).Key.ToString())), Util._ControlText.GetLocalizedText("CTCompany") + ": " + ((System.Collections.DictionaryEntry)gnv.BindableList[i]).Value.ToString());
                }
            }

            //Fill With users, they go ...
            UserListScheduleable uls = UserListScheduleable.GetList();
            // Users are offered whether or not the record follows another object. Only active
            // users are listed in this pass.
            foreach (UserListScheduleable.UserListScheduleableInfo u in uls)
            {
                if (u.Active)
                {
                    sourceObjectComboBox.Items.Add(new TypeAndID(RootObjectTypes.User, u.ID), Util._ControlText.GetLocalizedText("CTUser") + ": " + u.Name(Util.GlobalSettings.DefaultScheduleableUserNameDisplayFormat));
                }
            }
            //...if it's not selected then add it
            if (this.bRecord.ScheduleMarkerSourceType == ScheduleMarkerSourceTypes.User)
            {
                // An inactive user who is the current source is appended in grey text, so the
                // existing choice still appears and can be saved again. The loop stops at the
                // first matching ID.
                foreach (UserListScheduleable.UserListScheduleableInfo u in uls)
                {
                    if (u.ID == this.bRecord.SourceID)
                    {
                        if (!u.Active)
                        {
                            //but if it's selected and it's inactive add it as a disabled item
                            ValueListItem vli = sourceObjectComboBox.Items.Add(new TypeAndID(RootObjectTypes.User, u.ID), Util._ControlText.GetLocalizedText("CTUser") + ": " + u.Name(Util.GlobalSettings.DefaultScheduleableUserNameDisplayFormat));
                            vli.Appearance.ForeColor = SystemColors.GrayText;
                        }
                        break;
                    }
                }
            }

            if (bRecord.FollowID == System.Guid.Empty)
            {
                //Fill With Dispatch Zones
                DispatchZonePickList dzpl = DispatchZonePickList.GetList(true);
                // Dispatch zones and scheduleable user groups follow the same pattern: active
                // entries first, then the current source added in grey if it is inactive.
                foreach (DispatchZonePickList.DispatchZonePickListInfo dz in dzpl)
                {
                    if (dz.Active)
                    {
                        sourceObjectComboBox.Items.Add(new TypeAndID(RootObjectTypes.DispatchZone, dz.ID), Util._ControlText.GetLocalizedText("CTDispatchZone") + ": " + dz.Name);
                    }
                }
                //if it's not in the enabled list then add it in grayed mode so it's available to be saved (never remove from the currently assigned)
                if (this.bRecord.ScheduleMarkerSourceType == ScheduleMarkerSourceTypes.DispatchZone)
                {
                    foreach (DispatchZonePickList.DispatchZonePickListInfo dz in dzpl)
                    {
                        if (dz.ID == this.bRecord.SourceID)
                        {
                            if (!dz.Active)
                            {
                                //but if it's selected and it's inactive add it as a disabled item
                                ValueListItem vli = sourceObjectComboBox.Items.Add(new TypeAndID(RootObjectTypes.DispatchZone, dz.ID), Util._ControlText.GetLocalizedText("CTDispatchZone") + ": " + dz.Name);
                                vli.Appearance.ForeColor = SystemColors.GrayText;
                            }
                            break;
                        }
                    }
                }


                //Fill with scheduleable user groups
                ScheduleableUserGroupPickList ugpl = ScheduleableUserGroupPickList.GetList();
                foreach (ScheduleableUserGroupPickList.ScheduleableUserGroupPickListInfo ug in ugpl)
                {
                    if (ug.Active)
                    {
                        sourceObjectComboBox.Items.Add(new TypeAndID(RootObjectTypes.ScheduleableUserGroup, ug.ID), Util._ControlText.GetLocalizedText("CTScheduleableUserGroup") + ": " + ug.Name);
                    }
                }
                //if it's not in the enabled list then add it in grayed mode so it's available to be saved (never remove from the currently assigned
                if (this.bRecord.ScheduleMarkerSourceType == ScheduleMarkerSourceTypes.ScheduleableUserGroup)
                {
                    // Same grey-item step as for dispatch zones, here for an inactive user group
                    // that is the current source.
                    foreach (ScheduleableUserGroupPickList.ScheduleableUserGroupPickListInfo ug in ugpl)
                    {
                        if (ug.ID == this.bRecord.SourceID)
                        {
                            if (!ug.Active)
                            {
                                //but if it's selected and it's inactive add it as a disabled item
                                ValueListItem vli = sourceObjectComboBox.Items.Add(new TypeAndID(RootObjectTypes.ScheduleableUserGroup, ug.ID), Util._ControlText.GetLocalizedText("CTScheduleableUserGroup") + ": " + ug.Name);
                                vli.Appearance.ForeColor = SystemColors.GrayText;
                            }
                            break;
                        }
                    }
                }
            }

            //Select the current source object
            foreach (ValueListItem vli in sourceObjectComboBox.Items)
            {
                // Matched by ID only, and the first match wins. Setting SelectedItem raises
                // ValueChanged, whose handler finds the ID unchanged and writes nothing. If no
                // item matches, the combo is left with no selection.
                if (((TypeAndID)vli.DataValue).ID == bRecord.SourceID)
                {
                    sourceObjectComboBox.SelectedItem = vli;
                    break;
                }
            }
        }
        //------------------------------------------------------------------
        /// <summary>
        /// Start date changed; nothing to do here, the broken rule system
        /// handles a stop date earlier than the start date
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void startDate_ValueChanged(object sender, System.EventArgs e)
        {
        }
        //------------------------------------------------------------------
        protected override bool ProcessCmdKey(ref System.Windows.Forms.Message msg, System.Windows.Forms.Keys keyData)
        {
            //No modifier down, pass the key on to the base handling
            if (Control.ModifierKeys == System.Windows.Forms.Keys.None)
                return base.ProcessCmdKey(ref msg, keyData);

            //A modifier is down, check for a hotkey
            HotKeyAction action = Util.HotKeys(keyData);
            // Util.HotKeys maps the key combination to an action. Only CloseForm is handled here,
            // and it goes through Close so the usual save prompt in the Closing handler still
            // runs.
            if (action == HotKeyAction.CloseForm)
            {
                this.Close();
                // Returning true marks the key as handled, so it is not processed further.
                return true;
            }
            return base.ProcessCmdKey(ref msg, keyData);

        }
        //------------------------------------------------------------------
        /// <summary>
        /// Opens the assigned object form for the appointment
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void followObjectButton_Click(object sender, System.EventArgs e)
        {
            // Opens the followed object's own editor by FollowType and FollowID. The returned flag
            // is not used.
            bool bTemp = Util.EditRecord(bRecord.FollowType, bRecord.FollowID);

        }
    }
}
