/*
 * Edits one UnitModel record in a form with two field panels and an optional custom-fields grid.
 * Form_Load checks the user's right, fills the two combos, binds every control to the object in u,
 * then applies customization, localization and rights. Toolbar clicks and the closing event all go
 * through SaveChanges with a RecordActionType, which saves, deletes, prompts or replaces u and
 * rebinds. The fields u, closing, _isDirty, useRightPanel and lastDocCount carry state between
 * these handlers. While the form is open, an Application.Idle handler keeps the title, dependent
 * controls and the Documents image in step with u.
 */
using System;
using Infragistics.Win.Misc;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using Infragistics.Win;
using System.Drawing;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinGrid;
using System.ComponentModel;
using System.Collections.Generic;
using Infragistics.Win.UltraWinToolbars;
using GARRATO.WinForm.Controls;

namespace GarroNex
{
	/// <summary>
	/// Summary description for UnitModelInfoForm.
	/// </summary>
	public class UnitModelInfoForm : System.Windows.Forms.Form
	{
		/// <summary>
		/// Checkbox placed at X = -336, outside the visible client area and in no panel; BindRecord
		/// binds its Checked to the object's IsDirty.
		/// </summary>
		private System.Windows.Forms.CheckBox picoMagic;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtName;
		private Infragistics.Win.Misc.UltraLabel lblName;
		private System.Windows.Forms.ErrorProvider errorProvider1;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkIsLocked;
		private System.Windows.Forms.Panel middlePanel;
		private System.Windows.Forms.Panel leftPanel;
		private UltraToolbarsManager uTbMgr;
		private Panel rightPanel;
        private Infragistics.Win.UltraWinGrid.UltraGrid uGrid;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkDefaultMarkup;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkStockLevelOn;
        private Infragistics.Win.Misc.UltraLabel lblStockLevelOn;
        private Infragistics.Win.Misc.UltraLabel lblAYABUY;
        private Infragistics.Win.Misc.UltraLabel ultraLabel2;
        private Infragistics.Win.Misc.UltraLabel ultraLabel3;
        private Infragistics.Win.Misc.UltraLabel ultraLabel4;
        private Infragistics.Win.Misc.UltraLabel ultraLabel12;
        private GARRATO.WinForm.Controls.GZUltraComboEditor uCmbUnitModelCategory;
        private Infragistics.Win.Misc.UltraLabel ultraLabel18;
        private Infragistics.Win.Misc.UltraLabel ultraLabel10;
        private GARRATO.WinForm.Controls.GZUltraComboEditor uCmbVendor;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtManufacturer;
        private GARRATO.WinForm.Controls.GZDateTimePicker uDttmUnitDiscontinued;
        private GARRATO.WinForm.Controls.GZDateTimePicker uDttmUnitAvailable;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtManufacturerCode;
        private UltraToolbarsDockArea uTop;
        private UltraToolbarsDockArea uBottom;
        private UltraToolbarsDockArea uRight;
        private UltraToolbarsDockArea uLeft;
        private UltraButton btnVendor;
        private UltraButton btnUnitModelCategory;
        private UltraTextEditor txtHTMLString;
        private UltraTextEditor txtNotes;
        private UltraTextEditor txtLocation;
        private UltraLabel ultraLabel8;
        private HelpProvider helpProvider;
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// SaveChanges sets this before it calls Close so Window_Closing skips its PromptToSave
        /// pass; while it is false, any close from the toolbar, a hotkey or the window frame
        /// prompts first.
        /// </summary>
        private bool closing = false;
        /// <summary>
        /// Starts at -1 so the first idle pass differs from any real Docs.Count (0 or more) and
        /// sets the Documents image once.
        /// </summary>
        int lastDocCount = -1;
        /// <summary>
        /// Set by HandleCustomFieldsGrid; Form_Resize gives each panel a third of the width when it
        /// is true and half when it is false.
        /// </summary>
        private bool useRightPanel = false;
        /// <summary>
        /// Becomes true after a successful save or delete and is never reset here, so ChangesMade
        /// reports that something was written during this session, not that unsaved edits exist.
        /// </summary>
        private bool _isDirty = false;

        //-------------------------------------------------------------------- 
        /// <summary>
        /// Constructor
        /// </summary>
        public UnitModelInfoForm()
        {
            // Wires all handlers, including Load, so UnitModelToEdit must be set before the form
            // is shown because Form_Load binds u straight away.
            InitializeComponent();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // components is the container that uTbMgr and errorProvider1 were built with in
            // InitializeComponent, so disposing it releases them as well.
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
        /// Required method for Designer support
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("UnitModelToolbar");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool(AyaCommonUXStrings.Reports);
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool(AyaCommonUXStrings.SaveExit);
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool(AyaCommonUXStrings.Documents);
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool(AyaCommonUXStrings.Wiki);
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool(AyaCommonUXStrings.RecordHistory);
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool(AyaCommonUXStrings.SaveNew);
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool(AyaCommonUXStrings.Save);
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool(AyaCommonUXStrings.Delete);
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool(AyaCommonUXStrings.Close);
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool(AyaCommonUXStrings.SaveExit);
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool(AyaCommonUXStrings.Documents);
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool(AyaCommonUXStrings.RecordHistory);
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool(AyaCommonUXStrings.Save);
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool(AyaCommonUXStrings.SaveNew);
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool14 = new Infragistics.Win.UltraWinToolbars.ButtonTool(AyaCommonUXStrings.Close);
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool15 = new Infragistics.Win.UltraWinToolbars.ButtonTool(AyaCommonUXStrings.Delete);
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ListTool listTool1 = new Infragistics.Win.UltraWinToolbars.ListTool(AyaCommonUXStrings.Running);
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool(AyaCommonUXStrings.Reports);
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ListTool listTool2 = new Infragistics.Win.UltraWinToolbars.ListTool(AyaCommonUXStrings.Running);
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool16 = new Infragistics.Win.UltraWinToolbars.ButtonTool(AyaCommonUXStrings.Wiki);
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            this.picoMagic = new System.Windows.Forms.CheckBox();
            this.uTbMgr = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.middlePanel = new System.Windows.Forms.Panel();
            this.txtLocation = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel8 = new Infragistics.Win.Misc.UltraLabel();
            this.txtNotes = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.btnVendor = new Infragistics.Win.Misc.UltraButton();
            this.btnUnitModelCategory = new Infragistics.Win.Misc.UltraButton();
            this.uCmbUnitModelCategory = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.txtManufacturer = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel3 = new Infragistics.Win.Misc.UltraLabel();
            this.txtName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblName = new Infragistics.Win.Misc.UltraLabel();
            this.chkIsLocked = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.uCmbVendor = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.lblAYABUY = new Infragistics.Win.Misc.UltraLabel();
            this.lblStockLevelOn = new Infragistics.Win.Misc.UltraLabel();
            this.txtManufacturerCode = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.chkStockLevelOn = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            this.leftPanel = new System.Windows.Forms.Panel();
            this.txtHTMLString = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.uDttmUnitAvailable = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.uDttmUnitDiscontinued = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.ultraLabel18 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel10 = new Infragistics.Win.Misc.UltraLabel();
            this.chkDefaultMarkup = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.rightPanel = new System.Windows.Forms.Panel();
            this.uGrid = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.uLeft = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.uRight = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.uTop = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.uBottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.helpProvider = new System.Windows.Forms.HelpProvider();
            ((System.ComponentModel.ISupportInitialize)(this.uTbMgr)).BeginInit();
            this.middlePanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtLocation)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtNotes)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uCmbUnitModelCategory)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtManufacturer)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkIsLocked)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uCmbVendor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtManufacturerCode)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkStockLevelOn)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
            this.leftPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtHTMLString)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uDttmUnitAvailable)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uDttmUnitDiscontinued)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkDefaultMarkup)).BeginInit();
            this.rightPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uGrid)).BeginInit();
            this.SuspendLayout();
            // 
            // picoMagic
            // 
            this.picoMagic.Location = new System.Drawing.Point(-336, 28);
            this.picoMagic.Name = "picoMagic";
            this.picoMagic.Size = new System.Drawing.Size(184, 27);
            this.picoMagic.TabIndex = 5;
            // 
            // uTbMgr
            // 
            this.uTbMgr.DesignerFlags = 1;
            this.uTbMgr.DockWithinContainer = this;
            this.uTbMgr.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.uTbMgr.ShowFullMenusDelay = 500;
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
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
            ultraToolbar1.Text = "UnitModelToolbar";
            this.uTbMgr.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
            this.uTbMgr.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.uTbMgr.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            this.uTbMgr.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            buttonTool9.SharedPropsInternal.AccessibleDescription = "Save and close";
            appearance1.Image = GarroNex.Properties.Resources.SaveExit32;
            buttonTool9.SharedPropsInternal.AppearancesLarge.Appearance = appearance1;
            appearance2.Image = GarroNex.Properties.Resources.SaveExit16;
            buttonTool9.SharedPropsInternal.AppearancesSmall.Appearance = appearance2;
            buttonTool9.SharedPropsInternal.Caption = AyaCommonUXStrings.SaveExit;
            appearance3.Image = GarroNex.Properties.Resources.Documents32;
            buttonTool10.SharedPropsInternal.AppearancesLarge.Appearance = appearance3;
            appearance4.Image = GarroNex.Properties.Resources.Documents16;
            buttonTool10.SharedPropsInternal.AppearancesSmall.Appearance = appearance4;
            buttonTool10.SharedPropsInternal.Caption = AyaCommonUXStrings.Documents;
            appearance5.Image = GarroNex.Properties.Resources.RecordHistory32;
            buttonTool11.SharedPropsInternal.AppearancesLarge.Appearance = appearance5;
            appearance6.Image = GarroNex.Properties.Resources.RecordHistory16;
            buttonTool11.SharedPropsInternal.AppearancesSmall.Appearance = appearance6;
            buttonTool11.SharedPropsInternal.Caption = AyaCommonUXStrings.RecordHistory;
            buttonTool12.SharedPropsInternal.Caption = AyaCommonUXStrings.Save;
            buttonTool12.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            appearance7.Image = GarroNex.Properties.Resources.SaveNew32;
            buttonTool13.SharedPropsInternal.AppearancesLarge.Appearance = appearance7;
            appearance8.Image = GarroNex.Properties.Resources.SaveNew16;
            buttonTool13.SharedPropsInternal.AppearancesSmall.Appearance = appearance8;
            buttonTool13.SharedPropsInternal.Caption = AyaCommonUXStrings.SaveNew;
            buttonTool14.SharedPropsInternal.Caption = AyaCommonUXStrings.Close;
            buttonTool14.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            appearance9.Image = GarroNex.Properties.Resources.Delete32;
            buttonTool15.SharedPropsInternal.AppearancesLarge.Appearance = appearance9;
            appearance10.Image = GarroNex.Properties.Resources.Delete16;
            buttonTool15.SharedPropsInternal.AppearancesSmall.Appearance = appearance10;
            buttonTool15.SharedPropsInternal.Caption = AyaCommonUXStrings.Delete;
            appearance11.Image = GarroNex.Properties.Resources.Print32;
            popupMenuTool2.SharedPropsInternal.AppearancesLarge.Appearance = appearance11;
            appearance12.Image = GarroNex.Properties.Resources.Print16;
            popupMenuTool2.SharedPropsInternal.AppearancesSmall.Appearance = appearance12;
            popupMenuTool2.SharedPropsInternal.Caption = AyaCommonUXStrings.Reports;
            popupMenuTool2.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            popupMenuTool2.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            listTool2});
            appearance13.Image = GarroNex.Properties.Resources.Wiki32;
            buttonTool16.SharedPropsInternal.AppearancesLarge.Appearance = appearance13;
            appearance14.Image = GarroNex.Properties.Resources.Wiki16;
            buttonTool16.SharedPropsInternal.AppearancesSmall.Appearance = appearance14;
            buttonTool16.SharedPropsInternal.Caption = AyaCommonUXStrings.Wiki;
            this.uTbMgr.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool9,
            buttonTool10,
            buttonTool11,
            buttonTool12,
            buttonTool13,
            buttonTool14,
            buttonTool15,
            listTool1,
            popupMenuTool2,
            buttonTool16});
            this.uTbMgr.UseLargeImagesOnToolbar = true;
            this.uTbMgr.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.uTbMgr_ToolClick);
            // 
            // middlePanel
            // 
            this.middlePanel.Controls.Add(this.txtLocation);
            this.middlePanel.Controls.Add(this.ultraLabel8);
            this.middlePanel.Controls.Add(this.txtNotes);
            this.middlePanel.Controls.Add(this.btnVendor);
            this.middlePanel.Controls.Add(this.btnUnitModelCategory);
            this.middlePanel.Controls.Add(this.uCmbUnitModelCategory);
            this.middlePanel.Controls.Add(this.txtManufacturer);
            this.middlePanel.Controls.Add(this.ultraLabel3);
            this.middlePanel.Controls.Add(this.txtName);
            this.middlePanel.Controls.Add(this.lblName);
            this.middlePanel.Controls.Add(this.chkIsLocked);
            this.middlePanel.Controls.Add(this.uCmbVendor);
            this.middlePanel.Controls.Add(this.lblAYABUY);
            this.middlePanel.Dock = System.Windows.Forms.DockStyle.Left;
            this.middlePanel.Location = new System.Drawing.Point(0, 43);
            this.middlePanel.Name = "middlePanel";
            this.middlePanel.Size = new System.Drawing.Size(300, 382);
            this.middlePanel.TabIndex = 0;
            // 
            // txtLocation
            // 
            this.txtLocation.Location = new System.Drawing.Point(192, 194);
            this.txtLocation.Name = "txtLocation";
            this.txtLocation.Size = new System.Drawing.Size(102, 24);
            this.txtLocation.TabIndex = 6;
            // 
            // ultraLabel8
            // 
            this.ultraLabel8.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel8.Location = new System.Drawing.Point(10, 194);
            this.ultraLabel8.Name = "ultraLabel8";
            this.ultraLabel8.Size = new System.Drawing.Size(158, 24);
            this.ultraLabel8.TabIndex = 125;
            this.ultraLabel8.Tag = "";
            this.ultraLabel8.Text = "Location";
            this.ultraLabel8.WrapText = false;
            // 
            // txtNotes
            // 
            this.txtNotes.AcceptsReturn = true;
            this.txtNotes.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.txtNotes.Location = new System.Drawing.Point(10, 249);
            this.txtNotes.Multiline = true;
            this.txtNotes.Name = "txtNotes";
            this.txtNotes.Size = new System.Drawing.Size(284, 120);
            this.txtNotes.TabIndex = 7;
            // 
            // btnVendor
            // 
            appearance15.TextHAlignAsString = "Left";
            this.btnVendor.Appearance = appearance15;
            this.btnVendor.Location = new System.Drawing.Point(10, 157);
            this.btnVendor.Name = "btnVendor";
            this.btnVendor.Size = new System.Drawing.Size(158, 24);
            this.btnVendor.TabIndex = 5;
            this.btnVendor.Tag = "";
            this.btnVendor.Text = "Vendor";
            this.btnVendor.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnVendor.WrapText = false;
            this.btnVendor.Click += new System.EventHandler(this.btnVendor_Click);
            // 
            // btnUnitModelCategory
            // 
            appearance16.TextHAlignAsString = "Left";
            this.btnUnitModelCategory.Appearance = appearance16;
            this.btnUnitModelCategory.Location = new System.Drawing.Point(10, 120);
            this.btnUnitModelCategory.Name = "btnUnitModelCategory";
            this.btnUnitModelCategory.Size = new System.Drawing.Size(158, 24);
            this.btnUnitModelCategory.TabIndex = 3;
            this.btnUnitModelCategory.Tag = "";
            this.btnUnitModelCategory.Text = "Category";
            this.btnUnitModelCategory.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnUnitModelCategory.WrapText = false;
            this.btnUnitModelCategory.Click += new System.EventHandler(this.btnUnitModelCategory_Click);
            // 
            // uCmbUnitModelCategory
            // 
            this.uCmbUnitModelCategory.Location = new System.Drawing.Point(192, 120);
            this.uCmbUnitModelCategory.Name = "uCmbUnitModelCategory";
            this.uCmbUnitModelCategory.Size = new System.Drawing.Size(106, 24);
            this.uCmbUnitModelCategory.TabIndex = 2;
            this.uCmbUnitModelCategory.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.ClearListBoxes);
            // 
            // txtManufacturer
            // 
            this.txtManufacturer.Location = new System.Drawing.Point(192, 83);
            this.txtManufacturer.Name = "txtManufacturer";
            this.txtManufacturer.Size = new System.Drawing.Size(106, 24);
            this.txtManufacturer.TabIndex = 1;
            // 
            // ultraLabel3
            // 
            this.ultraLabel3.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel3.Location = new System.Drawing.Point(10, 83);
            this.ultraLabel3.Name = "ultraLabel3";
            this.ultraLabel3.Size = new System.Drawing.Size(158, 24);
            this.ultraLabel3.TabIndex = 94;
            this.ultraLabel3.Tag = "";
            this.ultraLabel3.Text = "Manufacturer";
            this.ultraLabel3.WrapText = false;
            // 
            // txtName
            // 
            this.txtName.Location = new System.Drawing.Point(192, 46);
            this.txtName.Name = "txtName";
            this.txtName.Size = new System.Drawing.Size(106, 24);
            this.txtName.TabIndex = 0;
            // 
            // lblName
            // 
            this.lblName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblName.Location = new System.Drawing.Point(10, 46);
            this.lblName.Name = "lblName";
            this.lblName.Size = new System.Drawing.Size(158, 24);
            this.lblName.TabIndex = 92;
            this.lblName.Tag = "";
            this.lblName.Text = "Name";
            this.lblName.WrapText = false;
            // 
            // chkIsLocked
            // 
            this.chkIsLocked.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.chkIsLocked.Checked = true;
            this.chkIsLocked.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkIsLocked.Location = new System.Drawing.Point(10, 18);
            this.chkIsLocked.Name = "chkIsLocked";
            this.chkIsLocked.Size = new System.Drawing.Size(259, 19);
            this.chkIsLocked.TabIndex = 8;
            this.chkIsLocked.Tag = "";
            this.chkIsLocked.Text = "Locked";
            // 
            // uCmbVendor
            // 
            this.uCmbVendor.Location = new System.Drawing.Point(192, 157);
            this.uCmbVendor.Name = "uCmbVendor";
            this.uCmbVendor.Size = new System.Drawing.Size(106, 24);
            this.uCmbVendor.TabIndex = 4;
            this.uCmbVendor.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.ClearVendorListBoxes);
            // 
            // lblAYABUY
            // 
            this.lblAYABUY.Location = new System.Drawing.Point(10, 231);
            this.lblAYABUY.Name = "lblAYABUY";
            this.lblAYABUY.Size = new System.Drawing.Size(249, 18);
            this.lblAYABUY.TabIndex = 124;
            this.lblAYABUY.Tag = "";
            this.lblAYABUY.Text = "Notes";
            // 
            // lblStockLevelOn
            // 
            this.lblStockLevelOn.Location = new System.Drawing.Point(10, 231);
            this.lblStockLevelOn.Name = "lblStockLevelOn";
            this.lblStockLevelOn.Size = new System.Drawing.Size(288, 18);
            this.lblStockLevelOn.TabIndex = 124;
            this.lblStockLevelOn.Tag = "";
            this.lblStockLevelOn.Text = "HTML string";
            // 
            // txtManufacturerCode
            // 
            this.txtManufacturerCode.Location = new System.Drawing.Point(192, 194);
            this.txtManufacturerCode.Name = "txtManufacturerCode";
            this.txtManufacturerCode.Size = new System.Drawing.Size(106, 24);
            this.txtManufacturerCode.TabIndex = 4;
            // 
            // chkStockLevelOn
            // 
            this.chkStockLevelOn.Location = new System.Drawing.Point(10, 157);
            this.chkStockLevelOn.Name = "chkStockLevelOn";
            this.chkStockLevelOn.Size = new System.Drawing.Size(288, 18);
            this.chkStockLevelOn.TabIndex = 3;
            this.chkStockLevelOn.Tag = "";
            this.chkStockLevelOn.Text = "Stock level on";
            // 
            // ultraLabel2
            // 
            this.ultraLabel2.Location = new System.Drawing.Point(10, 194);
            this.ultraLabel2.Name = "ultraLabel2";
            this.ultraLabel2.Size = new System.Drawing.Size(168, 24);
            this.ultraLabel2.TabIndex = 125;
            this.ultraLabel2.Tag = "";
            this.ultraLabel2.Text = "Manufacturer code";
            this.ultraLabel2.WrapText = false;
            // 
            // errorProvider1
            // 
            this.errorProvider1.ContainerControl = this;
            // 
            // leftPanel
            // 
            this.leftPanel.Controls.Add(this.txtHTMLString);
            this.leftPanel.Controls.Add(this.uDttmUnitAvailable);
            this.leftPanel.Controls.Add(this.uDttmUnitDiscontinued);
            this.leftPanel.Controls.Add(this.ultraLabel18);
            this.leftPanel.Controls.Add(this.ultraLabel10);
            this.leftPanel.Controls.Add(this.chkDefaultMarkup);
            this.leftPanel.Controls.Add(this.chkStockLevelOn);
            this.leftPanel.Controls.Add(this.txtManufacturerCode);
            this.leftPanel.Controls.Add(this.ultraLabel2);
            this.leftPanel.Controls.Add(this.lblStockLevelOn);
            this.leftPanel.Dock = System.Windows.Forms.DockStyle.Left;
            this.leftPanel.Location = new System.Drawing.Point(300, 43);
            this.leftPanel.Name = "leftPanel";
            this.leftPanel.Size = new System.Drawing.Size(312, 382);
            this.leftPanel.TabIndex = 101;
            // 
            // txtHTMLString
            // 
            this.txtHTMLString.AcceptsReturn = true;
            this.txtHTMLString.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.txtHTMLString.Location = new System.Drawing.Point(6, 249);
            this.txtHTMLString.Multiline = true;
            this.txtHTMLString.Name = "txtHTMLString";
            this.txtHTMLString.Size = new System.Drawing.Size(292, 120);
            this.txtHTMLString.TabIndex = 5;
            // 
            // uDttmUnitAvailable
            // 
            this.uDttmUnitAvailable.GZEnabled = true;
            this.uDttmUnitAvailable.GZReadOnly = false;
            this.uDttmUnitAvailable.Location = new System.Drawing.Point(192, 46);
            this.uDttmUnitAvailable.Name = "uDttmUnitAvailable";
            this.uDttmUnitAvailable.Size = new System.Drawing.Size(106, 24);
            this.uDttmUnitAvailable.TabIndex = 0;
            // 
            // uDttmUnitDiscontinued
            // 
            this.uDttmUnitDiscontinued.GZEnabled = true;
            this.uDttmUnitDiscontinued.GZReadOnly = false;
            this.uDttmUnitDiscontinued.Location = new System.Drawing.Point(192, 120);
            this.uDttmUnitDiscontinued.Name = "uDttmUnitDiscontinued";
            this.uDttmUnitDiscontinued.Size = new System.Drawing.Size(106, 24);
            this.uDttmUnitDiscontinued.TabIndex = 2;
            // 
            // ultraLabel18
            // 
            this.ultraLabel18.Location = new System.Drawing.Point(10, 46);
            this.ultraLabel18.Name = "ultraLabel18";
            this.ultraLabel18.Size = new System.Drawing.Size(168, 24);
            this.ultraLabel18.TabIndex = 127;
            this.ultraLabel18.Tag = "";
            this.ultraLabel18.Text = "Available";
            this.ultraLabel18.WrapText = false;
            // 
            // ultraLabel10
            // 
            this.ultraLabel10.Location = new System.Drawing.Point(10, 120);
            this.ultraLabel10.Name = "ultraLabel10";
            this.ultraLabel10.Size = new System.Drawing.Size(168, 24);
            this.ultraLabel10.TabIndex = 125;
            this.ultraLabel10.Tag = "";
            this.ultraLabel10.Text = "Discontinued";
            this.ultraLabel10.WrapText = false;
            // 
            // chkDefaultMarkup
            // 
            this.chkDefaultMarkup.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.chkDefaultMarkup.Location = new System.Drawing.Point(10, 83);
            this.chkDefaultMarkup.Name = "chkDefaultMarkup";
            this.chkDefaultMarkup.Size = new System.Drawing.Size(288, 19);
            this.chkDefaultMarkup.TabIndex = 1;
            this.chkDefaultMarkup.Tag = "";
            this.chkDefaultMarkup.Text = "Default markup";
            // 
            // rightPanel
            // 
            this.rightPanel.Controls.Add(this.uGrid);
            this.rightPanel.Dock = System.Windows.Forms.DockStyle.Right;
            this.rightPanel.Location = new System.Drawing.Point(609, 43);
            this.rightPanel.Name = "rightPanel";
            this.rightPanel.Size = new System.Drawing.Size(269, 382);
            this.rightPanel.TabIndex = 108;
            // 
            // uGrid
            // 
            this.uGrid.Cursor = System.Windows.Forms.Cursors.Default;
            this.uGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.uGrid.Location = new System.Drawing.Point(0, 0);
            this.uGrid.Name = "uGrid";
            this.uGrid.Size = new System.Drawing.Size(269, 382);
            this.uGrid.TabIndex = 0;
            this.uGrid.Tag = "";
            this.uGrid.Text = "Custom fields";
            this.uGrid.AfterCellUpdate += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.uGrid_AfterCellUpdate);
            // 
            // uLeft
            // 
            this.uLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.uLeft.BackColor = System.Drawing.SystemColors.Control;
            this.uLeft.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this.uLeft.ForeColor = System.Drawing.SystemColors.ControlText;
            this.uLeft.Location = new System.Drawing.Point(0, 43);
            this.uLeft.Name = "uLeft";
            this.uLeft.Size = new System.Drawing.Size(0, 382);
            this.uLeft.ToolbarsManager = this.uTbMgr;
            // 
            // uRight
            // 
            this.uRight.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.uRight.BackColor = System.Drawing.SystemColors.Control;
            this.uRight.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this.uRight.ForeColor = System.Drawing.SystemColors.ControlText;
            this.uRight.Location = new System.Drawing.Point(878, 43);
            this.uRight.Name = "uRight";
            this.uRight.Size = new System.Drawing.Size(0, 382);
            this.uRight.ToolbarsManager = this.uTbMgr;
            // 
            // uTop
            // 
            this.uTop.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.uTop.BackColor = System.Drawing.SystemColors.Control;
            this.uTop.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this.uTop.ForeColor = System.Drawing.SystemColors.ControlText;
            this.uTop.Location = new System.Drawing.Point(0, 0);
            this.uTop.Name = "uTop";
            this.uTop.Size = new System.Drawing.Size(878, 43);
            this.uTop.ToolbarsManager = this.uTbMgr;
            // 
            // uBottom
            // 
            this.uBottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.uBottom.BackColor = System.Drawing.SystemColors.Control;
            this.uBottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this.uBottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this.uBottom.Location = new System.Drawing.Point(0, 425);
            this.uBottom.Name = "uBottom";
            this.uBottom.Size = new System.Drawing.Size(878, 0);
            this.uBottom.ToolbarsManager = this.uTbMgr;
            // 
            // UnitModelInfoForm
            // 
            this.AllowDrop = true;
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(878, 425);
            this.Controls.Add(this.rightPanel);
            this.Controls.Add(this.leftPanel);
            this.Controls.Add(this.middlePanel);
            this.Controls.Add(this.picoMagic);
            this.Controls.Add(this.uLeft);
            this.Controls.Add(this.uRight);
            this.Controls.Add(this.uBottom);
            this.Controls.Add(this.uTop);
            this.helpProvider.SetHelpKeyword(this, "");
            this.helpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.MinimumSize = new System.Drawing.Size(614, 462);
            this.Name = "UnitModelInfoForm";
            this.helpProvider.SetShowHelp(this, true);
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.Closing += new System.ComponentModel.CancelEventHandler(this.Window_Closing);
            this.Load += new System.EventHandler(this.Form_Load);
            this.SizeChanged += new System.EventHandler(this.Form_Resize);
            this.DragDrop += new System.Windows.Forms.DragEventHandler(this.Form_DragDrop);
            this.DragEnter += new System.Windows.Forms.DragEventHandler(this.Form_DragEnter);
            ((System.ComponentModel.ISupportInitialize)(this.uTbMgr)).EndInit();
            this.middlePanel.ResumeLayout(false);
            this.middlePanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtLocation)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtNotes)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uCmbUnitModelCategory)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtManufacturer)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkIsLocked)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uCmbVendor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtManufacturerCode)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkStockLevelOn)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
            this.leftPanel.ResumeLayout(false);
            this.leftPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtHTMLString)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uDttmUnitAvailable)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uDttmUnitDiscontinued)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkDefaultMarkup)).EndInit();
            this.rightPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.uGrid)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion

        #region Business object handling code.
        /// <summary>
		/// Get bus object.
		/// </summary>
		private UnitModel u;
		/// <summary>
		///  Object to edit. If a new instance of UnitModel
		///  has been set, then a new object will be created 
		///  for editing instead.
		/// </summary>
		public UnitModel UnitModelToEdit
		{
			get
			{
				return u; 
			}
			set
			{ 
				// Only stores the reference; nothing rebinds here, so setting a new object after
				// Form_Load has run leaves the controls on the old one.
				u = value; 
			}
		}

		/// <summary>
		/// Has the contents of the form been changed?
		/// </summary>
		public bool ChangesMade
		{
			// Reads _isDirty, not u.IsDirty, so callers learn whether anything was saved or
			// deleted rather than whether edits are pending.
			get{return _isDirty;}
		}

		/// <summary>
		/// Bind the record to the form controls
		/// </summary>
		private void BindRecord()
		{
			// Runs first so the right panel's visibility and useRightPanel are settled before
			// fields are bound.
			HandleCustomFieldsGrid();
			// Subscribes on every call, including the rebind after SaveOnly or PromptToSave, where
			// u is the object returned by Save.
			u.GetBrokenRulesCollection().ListChanged += new ListChangedEventHandler(BrokenRules_ListChanged);
			// Each call pairs a control property with a UnitModel property given by name, so
			// renaming a property on the object breaks the link by string, not at compile time.
			Util.BindField(txtName, "Text", u, "Name");
			Util.BindField(txtManufacturer, "Text", u, "Manufacturer");
			Util.BindField(txtNotes, "Text", u, "Notes");
			Util.BindField(txtHTMLString, "Text", u, "HTMLString");
			Util.BindField(txtManufacturerCode, "Text", u, "ManufacturerCode");
			Util.BindField(txtLocation, "Text", u, "Location");
			Util.BindField(uCmbUnitModelCategory, "Value", u, "UnitModelCategoryID");
			Util.BindField(uCmbVendor, "Value", u, "VendorID");
			Util.BindField(chkIsLocked, "Checked", u, "IsLocked");
			Util.BindField(chkStockLevelOn, "Checked", u, "StockLevelOn");
			Util.BindField(chkDefaultMarkup, "Checked", u, "DefaultMarkup");
			Util.BindField(uDttmUnitAvailable, "Value", u, "IntroducedDate");
			Util.BindField(uDttmUnitDiscontinued, "Value", u, "DiscontinuedDate");
			// Keeps the off-screen picoMagic checkbox tracking IsDirty.
			Util.BindField(picoMagic, "Checked", u, "IsDirty");
			// Calling the handler directly with null arguments shows the rules already broken at
			// bind time instead of waiting for the first change.
			BrokenRules_ListChanged(null, null);
		}

		/// <summary>
		/// Broken rules changed, update the error feedback
		/// </summary>
		private void BrokenRules_ListChanged(object sender, ListChangedEventArgs e)
		{
			// sender and e are not used, which is why BindRecord can pass nulls.
			Util.BrokenRuleFeedback(this, u, errorProvider1);
		}

		/// <summary>
		/// Returns true when the requested action went ahead, including closing or moving on
		/// without saving, and false when the user cancelled or an error stopped it. Window_Closing
		/// cancels the close on false from PromptToSave.
		/// </summary>
		private bool SaveChanges(RecordActionType saveExitMode)
		{
			DialogResult dr;//for prompting user
			// Moving focus away from the active editor makes it push its value through binding
			// before IsSavable and IsDirty are read.
			this.lblAYABUY.Focus();//ensures any pending edits are committed by forcing move of focus
			switch(saveExitMode)
			{
				//-------------------------------------------------------------------- 
				case RecordActionType.DeleteAndExit:
				{
					// The record is removed only after the user confirms the delete.
					if(Util.PromptForDelete() == DialogResult.Yes)
					{

						try
						{
							//delete the object
							UnitModel.DeleteItem(u.ID);
						}
						catch(Exception ex)
						{
							// On failure the error is reported, the form stays open and false is
							// returned.
							Util.ReportSQLError(ex);
							return false;
						}
						// Set before Close, or Window_Closing would run PromptToSave against the
						// deleted record.
						closing=true;//disable dirty check on close
						
						//Exit the form
						this.Close(); 
						// Set after Close returns; a caller reads ChangesMade once the form has
						// closed, so the value is in place by then.
						_isDirty=true;//needed to notify panel browser form later.
						return true;
					}
					return false;
				}
				//-------------------------------------------------------------------- 
				case RecordActionType.SaveAndExit:
				{
					// ApplyEdit commits the pending edit before Save; the form then closes without
					// rebinding the returned object.
					if(u.IsSavable)
					{
						u.ApplyEdit();
					
						//save the changes made.
						GARRATO.GarroNex.BLL.UnitModel uSaved;
						uSaved=(GARRATO.GarroNex.BLL.UnitModel)u.Save();
						closing=true;//disable dirty check on close
						_isDirty=true;//prevent prompting
						//Exit the form
						this.Close(); 
						return true;
					}
					else
					{
						// A record that cannot be saved either has broken rules plus edits, so the
						// user is asked to discard them, or was never changed, so the form just
						// closes.
						if(u.IsDirty)
						{
							if(Util.PromptForBrokenRulesCancelSave()==DialogResult.Yes)
							{
								//exit the form 
								//even though problems exist
								//because user doesn't want to save changes
								closing=true;//disable dirty check on close
								this.Close(); 
								return true;
							}								
							return false;
						}
						// Nothing would be lost, so the close needs no prompt.
						closing=true;//prevent prompting
						//Exit the form if not dirty
						//because it was never
						//changed by the user
						this.Close(); 
						return true;
					}
				}
				//-------------------------------------------------------------------- 
				case RecordActionType.SaveAndNew:
				{
					// Same IsSavable and IsDirty split as SaveAndExit, but instead of closing, a
					// fresh record is loaded.
					if(u.IsSavable)
					{
						u.ApplyEdit();
					
						//save the changes made.
						u.Save();
						// LoadNewItem replaces u and rebinds, so the form no longer holds the
						// instance that was just saved.
						LoadNewItem();//load a new record
						_isDirty=true;
						return true;
					}
					else if(u.IsDirty)
					{
						//go ahead and load new record
						//even with broken rules on old one
						//because changes will be discarded
						if(Util.PromptForBrokenRulesCancelSave()==DialogResult.Yes)
						{
							// The broken edits are discarded by loading a new record over them.
							LoadNewItem();//load a new record
							return true;
						}								
						return false;
					}
					else
					{
						//no lost changes
						//just saved ones
						LoadNewItem();//load a new record
					}
					return true;
				}
				//-------------------------------------------------------------------- 
				case RecordActionType.SaveOnly:
				{

					// A record that cannot be saved is left as it is and true is still returned;
					// the error provider keeps showing the broken rules.
					if(u.IsSavable)
					{
						u.ApplyEdit();
					
						//save the changes made.
						u=(GARRATO.GarroNex.BLL.UnitModel)u.Save();
						// u now holds the object returned by Save, so the controls must be rebound
						// or they would still point at the old instance.
						BindRecord();//refresh screen with new data
						_isDirty=true;
					}
					return true;
				}
				//-------------------------------------------------------------------- 
				case RecordActionType.PromptToSave:
				{
					//switch off new save (ignore) / save / cancel
					if(u.IsDirty)
					{
						// Three answers: Cancel stops the action, Yes saves, and No falls through
						// to true so the caller continues without saving.
						dr = Util.PromptForSave();
						if(dr==DialogResult.Cancel)
						{
							// Window_Closing turns this false into e.Cancel, which keeps the form
							// open.
							return false;
						}
						if(dr==DialogResult.Yes)
						{
							if(u.IsSavable)
							{
								u.ApplyEdit();
								GARRATO.GarroNex.BLL.UnitModel uSaved;
								uSaved=(GARRATO.GarroNex.BLL.UnitModel)u.Save();
								// Same replace-and-rebind as SaveOnly, so the form can stay open
								// and usable when the prompt comes from the Running report tool.
								u=uSaved;
								BindRecord();//refresh screen with new data
								_isDirty=true;
								return true;
							}
							else if(u.IsDirty)
							{   //if not savable and dirty, aka not savable, then
								//prompt to exit/cancel and either return true or false
								//to exit or cancel
								if(Util.PromptForBrokenRulesCancelSave()==DialogResult.Yes)
								{
									//exit the form
									return true;
								}
								// The user chose not to discard unsaved, invalid edits, so the
								// action is stopped.
								return false;
							}
						}
					}
					//if dr==no then user doesn't care about saving changes or exit without saving
					//presumably
					return true;
				}
				// Unhandled action types do nothing and report failure.
				default:
				{
					return false;
				}
			}

		}
		/// <summary>
		/// Load a new object for recording.
		/// </summary>
		private void LoadNewItem()
		{
			// If NewItem throws, u keeps its previous object; if BindRecord throws, u already
			// holds the new one.
			try
			{
				u = UnitModel.NewItem();
				BindRecord();
			}
			
			catch(Exception e)
			{
				DialogResult dr;
				// The message text joins the exception message and source with a single space.
				dr = MessageBox.Show(e.Message + " " + e.Source);
			}
		}
		/// <summary>
		/// Load the list boxes. 
		/// </summary>
		private void LoadListBoxes()
		{
			//fill linked combos.
			Util.FillGZComboBoxWithNameIDList("spUnitModelCategoriesGetNameIDList",uCmbUnitModelCategory,true,u.UnitModelCategoryID,false);
			// Both fills pass the record's current IDs, so u must already be set; Form_Load
			// therefore calls this before BindRecord.
			Util.FillGZComboBoxWithNameIDList("spVendorsGetNameIDList",uCmbVendor,true,u.VendorID,false);
		}
		/// <summary>
		/// Reload the full unit model category list when more data is needed.
		/// </summary>
		private void ClearListBoxes()
		{
			// Refills the category combo on its NeedMoreData event, passing false and Guid.Empty
			// in place of the current record's ID.
			Util.FillGZComboBoxWithNameIDList("spUnitModelCategoriesGetNameIDList",uCmbUnitModelCategory,false,Guid.Empty,false);
		}
		/// <summary>
		/// Reload the full vendor list when more data is needed.
		/// </summary>
		private void ClearVendorListBoxes()
		{
			// Same refill as ClearListBoxes, for the vendor combo and its stored procedure.
			Util.FillGZComboBoxWithNameIDList("spVendorsGetNameIDList",uCmbVendor,false,Guid.Empty,false);
		}
        //-------------------------------------------------------------------- 
        #region Custom Fields functionality
        /// <summary>
        /// Prepare the custom fields grid
        /// </summary>
        private void HandleCustomFieldsGrid()
        {
            // The helper's return value decides whether the custom-fields grid and its panel are
            // used at all.
            useRightPanel = Util.PrepareCustomFieldsGrid("UnitModelCustomFieldLabels", uGrid);

            if(useRightPanel)
            {
                rightPanel.Visible = true;
                // The grid is filled from u only when it is shown, so a hidden grid never pulls
                // values from the record.
                Util.GridFromCustomFields(this.u, uGrid);
            }
            else
            {
                rightPanel.Visible = false;
            }
        }

       

        /// <summary>
        /// User changed something notify the blob it's dirty now
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void uGrid_AfterCellUpdate(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
        {
            // Every cell edit copies the whole grid back into u, which keeps the record's custom
            // fields current before any save.
            Util.GridToCustomFields(this.u, uGrid);
        }
        #endregion
        #endregion
        //-------------------------------------------------------------------- 


        //-------------------------------------------------------------------- 
        #region Window Event Handlers
        /// <summary>
        /// FORM LOAD
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Form_Load(object sender, System.EventArgs e)
        {
            //HELP
            helpProvider.HelpNamespace = Util.BaseHelpUrl + "/gigs/fg_unitmodel.htm";

			// Hiding the form until loading finishes keeps half-built layouts from being drawn;
			// Visible is set back to true at the end.
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
			Visible = false;//avoids intermediate drawing perception but makes it seem to popup more quickly also fixes combo box showing in wrong size sometimes
			//Populate icon
			Icon = GarroNex.Properties.Resources.UnitModel16icon;
			// Rights below 2 block the form completely; the return stops binding from running on a
			// form that is closing. EnableControls then treats 2 as read-only, 3 as editable and 4
			// as also allowed to delete.
			if(AyaBizUtils.Right("Object.UnitModel")<2)
			{ MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText("Error.Security.NotAuthorized"),Util._ControlText.GetLocalizedText("Unit model object"))); Close(); return;}
			// Combos must hold their lists before BindRecord sets their Value.
			LoadListBoxes();//do first obviously since the record binding cannot occur without this already loaded!
			BindRecord();

			//Load toolbar customizations, can't do this until the forms controls are loaded
            //since must do dynamic toolbar shift if form controls are rearranged so that
            //any subsequent new controls will be in an appropriate dockarea which doesn't
            //fit with the original allocation scheme anymore
            Util.LoadFormCustomization("UnitModelInfoForm", this, uTbMgr, false);

			//Add in any plugins and localization helper
			Util.PluginInsertMenu(uTbMgr,new Util.PluginMenuOptionData(true, RootObjectTypes.UnitModel,u,null));
			// Plugin and localization menu items are added before Localize runs, so their captions
			// are translated too.
			Util.LocalizeHelperInsertMenu(uTbMgr,this);
			//Localize everything
			Util.Localize(this);//must be BEFORE security per field in tag of control or it overrides that
			// Runs after Localize so the rights-based states it sets are not overwritten.
			EnableControls();

			//Check for access to reports
			if(AyaBizUtils.Right("Object.Report")<2)
			{
				// Without report rights the Reports menu is hidden and its list is never filled.
				uTbMgr.Tools[AyaCommonUXStrings.Reports].SharedProps.Visible=false;
			}
			else
			{
                uTbMgr.Tools[AyaCommonUXStrings.Reports].SharedProps.Visible = true;
                // The Running list tool is filled with the summary and detailed report choices for
                // unit models.
                Util.ReportFillList(uTbMgr.Tools[AyaCommonUXStrings.Running], GARRATO.GarroNex.BLL.UnitModelList.ReportKey, GARRATO.GarroNex.BLL.UnitModelList.DetailedReportKey);
			}


			System.Windows.Forms.Cursor.Current = Cursors.Default;
			Util.EnsureFormVisible(this);
			// Hooked only after loading succeeds; Window_Closing removes it, so the idle handler
			// never touches u on a closed form.
			Application.Idle+=new EventHandler(Form_Idle);
			Visible =true;
		}

		/// <summary>
		/// CLOSING EVENT.
		/// If the form has been edited but not saved, then prompt user
		/// to save changes. If they cancel the prompt, abort exit.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			//Prompt to save if dirty, unless already handled by delete/save exit
			if(!closing && ! this.SaveChanges(RecordActionType.PromptToSave))
			{
				// Cancelling leaves the idle hook and saved layout untouched, because the form
				// stays open.
				e.Cancel = true;
				return;
			}

            // A new delegate for the same method removes the subscription made in Form_Load.
            Application.Idle -= new System.EventHandler(Form_Idle);

            // Layout and toolbar state are saved only when the close actually goes ahead.
            Util.SaveFormCustomization("UnitModelInfoForm", this, uTbMgr, false);

		}
		/// <summary>
		/// RESIZE OF FORM
		/// Calculate width and height to combos/textboxes based on 1/3 of width
        /// and 2/3 of current height.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void Form_Resize(object sender, System.EventArgs e)
		{
            // Example with an 878 by 425 client area: height 425 / 3 = 141, times 2 = 282.
            int newHeight = 0;
            
            //Set the height to 2/3 of available height

            int middleTotalHeight = base.DisplayRectangle.Height;

            newHeight = (middleTotalHeight / 3)*2;

            //Set width
            int newWidth = 0;
            // Width 878 with the grid shown gives 878 / 3 = 292 per panel; without it, 878 / 2 =
            // 439 for the two field panels.
            if(useRightPanel)
            {
                    newWidth = base.DisplayRectangle.Width/3;
            }else{
                newWidth = base.DisplayRectangle.Width/2;
                
            }

			this.middlePanel.Width=newWidth;
			this.leftPanel.Width=newWidth;
            if(useRightPanel)
            {
                this.rightPanel.Width = newWidth;
            }

            leftPanel.Height = newHeight;
			middlePanel.Height = newHeight;
            // The right panel's height is set even when it is hidden, so it is already sized if it
            // is shown later.
            rightPanel.Height = newHeight;

			//////////////////////////////////////////////////////// 
            //Calculate panel control positioning
            int leftwidth = middlePanel.Width / 3;
			int rightWidth = middlePanel.Width - leftwidth;
			rightWidth -= 16; //leave a little room for padding/looks
			int easyPad = 16; //padding to keep it off the edge

			this.lblName.Width = leftwidth - easyPad;
			this.txtName.Left = leftwidth;
			this.txtName.Width = rightWidth;

			this.ultraLabel3.Width = leftwidth - easyPad;
			this.txtManufacturer.Left = leftwidth;
			this.txtManufacturer.Width = rightWidth;

			this.btnUnitModelCategory.Width = leftwidth - easyPad;
			this.uCmbUnitModelCategory.Left = leftwidth;
			this.uCmbUnitModelCategory.Width = rightWidth;

			this.btnVendor.Width = leftwidth - easyPad;
			this.uCmbVendor.Left = leftwidth;
			this.uCmbVendor.Width = rightWidth;

			this.ultraLabel8.Width = leftwidth - easyPad;
			this.txtLocation.Left = leftwidth;
			this.txtLocation.Width = rightWidth;

            // The second panel's editors lose 8 more pixels and move 8 right: width 171 at X 105
            // in the example above.
            rightWidth -= 8;

			this.ultraLabel18.Width = leftwidth - easyPad;
			this.uDttmUnitAvailable.Left = leftwidth + 8;
			this.uDttmUnitAvailable.Width = rightWidth;

			this.ultraLabel10.Width = leftwidth - easyPad;
            this.uDttmUnitDiscontinued.Left = leftwidth + 8; 
            this.uDttmUnitDiscontinued.Width = rightWidth;

            this.ultraLabel2.Width = leftwidth - easyPad;
			this.txtManufacturerCode.Left = leftwidth + 8;
            this.txtManufacturerCode.Width = rightWidth;
		}

		/// <summary>
		/// Handle menu
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void uTbMgr_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{
            // Keys are the same AyaCommonUXStrings values the tools were created with in
            // InitializeComponent.
            switch (e.Tool.Key)
            {
                case AyaCommonUXStrings.SaveExit:
                    // The return value is not needed here because SaveChanges closes the form
                    // itself when it succeeds.
                    this.SaveChanges(RecordActionType.SaveAndExit);
                    break;
                case AyaCommonUXStrings.Documents:
                    DocsForm docsForm = new DocsForm();
                    docsForm.DocsToEdit = u.Docs;
                    docsForm.RootObjectID = u.ID;
                    // The chained assignment sets both RootObjectType and ExactObjectType to
                    // UnitModel.
                    docsForm.ExactObjectType = docsForm.RootObjectType = RootObjectTypes.UnitModel;
                    docsForm.ShowDialog();
                    break;
                case AyaCommonUXStrings.RecordHistory:
                    RecordHistoryForm history = new RecordHistoryForm(u.Creator, u.Modifier, u.Created, u.Modified);
                    history.ShowDialog();
                    history.Dispose();
                    break;
                case AyaCommonUXStrings.Save:
                    this.SaveChanges(RecordActionType.SaveOnly);
                    break;
                case AyaCommonUXStrings.SaveNew:
                    this.SaveChanges(RecordActionType.SaveAndNew);
                    break;
                case AyaCommonUXStrings.Close:
                    // Goes through Window_Closing with closing false, so pending edits are
                    // prompted for.
                    this.Close();
                    break;
                case AyaCommonUXStrings.Delete:
                    this.SaveChanges(RecordActionType.DeleteAndExit);
                    break;
                case AyaCommonUXStrings.Running:
                    // Offers to save pending edits first; the report code below runs whatever the
                    // answer was.
                    bool b = this.SaveChanges(RecordActionType.PromptToSave);
                    if (Util.ReportHandleToolClickIsSummary(e.Tool))
                    {
                        // A summary report is built from a one-item list holding only this
                        // record's ID.
                        GARRATO.GarroNex.BLL.UnitModelList idList = GARRATO.GarroNex.BLL.UnitModelList.GetListForSingleItem(u.ID);
                        Util.ReportHandleToolClick(e.Tool, GARRATO.GarroNex.BLL.UnitModelList.ReportKey, idList);
                    }
                    // The list of reports is rebuilt after every run.
                    Util.ReportFillList(uTbMgr.Tools[AyaCommonUXStrings.Running], GARRATO.GarroNex.BLL.UnitModelList.ReportKey, GARRATO.GarroNex.BLL.UnitModelList.DetailedReportKey);
                    break;
                case AyaCommonUXStrings.Wiki:
                    // Opens the wiki page for this record by type and ID.
                    Util.OpenWikiPage(RootObjectTypes.UnitModel, u.ID, false);
                    break;
            }

		}
		#endregion 

		//-------------------------------------------------------------------- 
		#region Other event handlers

        //--------------------------------------------------------------------
        /// <summary>
        /// Brings up the manage list dialog for unit model categories
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnUnitModelCategory_Click(object sender, System.EventArgs e)
        {
            GenericListForm gf = new GenericListForm();
            // All categories are loaded, and the current combo value is handed over as the
            // preselected record.
            UnitModelCategories cats = UnitModelCategories.GetItems();
            gf.SelectedRecordID = this.uCmbUnitModelCategory.Value;
            gf.GridDataSource = (IBindingList)cats;

            DialogResult dr = gf.ShowDialog();
            // Only when the dialog changed something are the combo and the record refreshed.
            if (gf.ChangesMade)
            {
                // Clearing the ID first keeps the bound combo from holding a value that may
                // disappear during the refill; the dialog's selection is then applied to the
                // refreshed list.
                u.UnitModelCategoryID = Guid.Empty;
                Util.FillGZComboBoxWithNameIDList("spUnitModelCategoriesGetNameIDList", uCmbUnitModelCategory, false, Guid.Empty, false);
                u.UnitModelCategoryID = (Guid)gf.SelectedRecordID;

            }
        }
        //--------------------------------------------------------------------
        /// <summary>
        /// Brings up the selected vendor for editing, or a new vendor
        /// if none is selected
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnVendor_Click(object sender, System.EventArgs e)
        {
            VendorInfoForm vIF = new VendorInfoForm(VendorTypes.Manufacturer);
            // A null or empty combo value means no vendor is chosen, so a new vendor is opened
            // instead, but only for users whose vendor right is 3 or more.
            if (uCmbVendor.Value != null && (Guid)uCmbVendor.Value != Guid.Empty)
            {
                vIF.VendorToEdit = Vendor.GetItem((Guid)uCmbVendor.Value);
            }
            else
            {
                //no rights to create a new vendor
                if(AyaBizUtils.Right("Object.Vendor") < 3) return;
                vIF.VendorToEdit = Vendor.NewItem();

            }
            // The child form is hidden before ShowDialog.
            vIF.Visible = false;
            DialogResult dr = vIF.ShowDialog();
            if (vIF.ChangesMade)
            {
                u.VendorID = Guid.Empty;
                Util.FillGZComboBoxWithNameIDList("spVendorsGetNameIDList", uCmbVendor, false, Guid.Empty, false);
                // Taking the ID from the edited vendor also covers a newly created one, which has
                // no entry in the combo until the refill above.
                u.VendorID = vIF.VendorToEdit.ID;
            }
        }
        //--------------------------------------------------------------------
		#endregion
		//-------------------------------------------------------------------- 

		//-------------------------------------------------------------------- 
		#region Code to handle stuff happening after the form is idle

		/// <summary>
		/// Set the visibility and enabled state of tools and controls
		/// according to the user's rights
		/// </summary>
		private void EnableControls()
		{
			// Right 4 also shows Delete; a right below 3 hides all three save tools and disables
			// every editor.
			bool fullRights = AyaBizUtils.Right("Object.UnitModel") == 4;
			bool readOnly = AyaBizUtils.Right("Object.UnitModel") < 3;

			uTbMgr.Tools[AyaCommonUXStrings.Delete].SharedProps.Visible = fullRights;
			uTbMgr.Tools[AyaCommonUXStrings.SaveExit].SharedProps.Visible = !readOnly;
			uTbMgr.Tools[AyaCommonUXStrings.SaveNew].SharedProps.Visible = !readOnly;
			uTbMgr.Tools[AyaCommonUXStrings.Save].SharedProps.Visible = !readOnly;
			// Close is always hidden; the frame, the hotkey and SaveAndExit still close the form.
			uTbMgr.Tools[AyaCommonUXStrings.Close].SharedProps.Visible = false;
			uTbMgr.Tools[AyaCommonUXStrings.Wiki].SharedProps.Visible = u.CanWiki;
			// Documents is hidden in the Lite edition.
			uTbMgr.Tools[AyaCommonUXStrings.Documents].SharedProps.Visible = !AyaBizUtils.Lite;

			txtName.Enabled = !readOnly;
			txtManufacturer.Enabled = !readOnly;
			txtNotes.Enabled = !readOnly;
			txtManufacturerCode.Enabled = !readOnly;
			txtHTMLString.Enabled = !readOnly;
			txtLocation.Enabled = !readOnly;
			uCmbUnitModelCategory.Enabled = !readOnly;
			uCmbVendor.Enabled = !readOnly;
			chkIsLocked.Enabled = !readOnly;
			chkStockLevelOn.Enabled = !readOnly;
			chkDefaultMarkup.Enabled = !readOnly;
			uDttmUnitAvailable.Enabled = !readOnly;
			uDttmUnitDiscontinued.Enabled = !readOnly;
			btnUnitModelCategory.Enabled = !readOnly;
			// Disabled buttons keep normal text color, so in read-only mode they still read as
			// field labels.
			btnUnitModelCategory.Appearance.ForeColorDisabled = SystemColors.ControlText;
			btnVendor.Enabled = !readOnly;
			btnVendor.Appearance.ForeColorDisabled = SystemColors.ControlText;
		}

		/// <summary>
		/// Update the title, dependent control states and the
		/// documents image while the form is idle
		/// </summary>
		private void HandleIdleUpdates()
		{
			// The title follows the name on every idle pass, so it changes as the user types.
			this.Text = u.Name;

			// Only editing users get these dependent toggles; for read-only rights they would
			// otherwise re-enable controls that EnableControls disabled.
			if(AyaBizUtils.Right("Object.UnitModel") > 2)
			{
				// With stock level on, manufacturer code and its label are disabled; with it off,
				// both are enabled.
				if(chkStockLevelOn.Checked)
				{
					txtManufacturerCode.Enabled = false;
					ultraLabel2.Enabled = false;
				}
				else
				{
					txtManufacturerCode.Enabled = true;
					ultraLabel2.Enabled = true;
				}

				// The discontinued date and its label are enabled only while the default markup
				// box is checked.
				if(chkDefaultMarkup.Checked)
				{
					uDttmUnitDiscontinued.Enabled = true;
					ultraLabel10.Enabled = true;
				}
				else
				{
					uDttmUnitDiscontinued.Enabled = false;
					ultraLabel10.Enabled = false;
				}
			}

            //update doc count at the end menu
            if(lastDocCount!=u.Docs.Count)
            {
                // The image is updated only when the count changes, not on every idle pass.
                lastDocCount = u.Docs.Count;
                Util.AssignedDocsSetImage(uTbMgr,lastDocCount>0);
            }
		}

		/// <summary>
		/// Form idle
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void Form_Idle(object sender, System.EventArgs e)
		{
			// Called each time the application goes idle for as long as Form_Load's subscription
			// remains.
			HandleIdleUpdates();
		}

     #endregion 

        //Event handler for drag and drop onto form
        private void Form_DragEnter(object sender, DragEventArgs e)
        {
            // Util.DragEnter decides whether the dragged data is accepted.
            Util.DragEnter(e);
        }
        private void Form_DragDrop(object sender, DragEventArgs e)
        {
            // Dropped items are attached to u.Docs under this record's ID and type.
            Util.DragDrop(e, u.Docs, RootObjectTypes.UnitModel, u.ID, RootObjectTypes.UnitModel); 
        }

        /// <summary>
        /// Without a modifier key, the key is processed normally; otherwise Util.HotKeys maps the
        /// combination to an action.
        /// </summary>
        protected override bool ProcessCmdKey(ref System.Windows.Forms.Message msg, System.Windows.Forms.Keys keyData)
        {
            //check if any key is being processed, if not process normally
            if (System.Windows.Forms.Control.ModifierKeys == System.Windows.Forms.Keys.None)  return base.ProcessCmdKey(ref msg, keyData);
            // Only CloseForm is handled here; every other action falls through to normal
            // processing.
            HotKeyAction act = Util.HotKeys(keyData);
            switch (act)
            {
                case HotKeyAction.CloseForm:
                    Close();
                    // Returning true marks the key as consumed so no other control processes it.
                    return true;//key was "consumed" so other processing doesn't process it
            }
            //others just fall through to normal processing
            return base.ProcessCmdKey(ref msg, keyData);
            
        }
	}
}
