/*
 * Edits one LoanItem in a dialog built from Infragistics controls. The caller assigns the item
 * through LoanItemToEdit. Load then checks the user's right level, fills the region list, binds
 * the editors and the custom fields grid to the item, and applies right-based visibility before
 * showing the form. Toolbar clicks, the Close hotkey and the window close box all end in
 * Save_MySubordinateObject, either directly or through Closing with PromptToSave. m_CanCloseForm
 * tells Closing whether a prompt is still due. While the form is open, an Application.Idle handler
 * keeps the caption and the attachments image in step with the item, and ChangesMade reports
 * whether a save or delete succeeded.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win;
using Infragistics.Win.Misc;
using GARRATO.GarroNex.BLL;
using GARRATO.WinForm.Controls;

namespace GarroNex
{
	public class LoanItemInfoForm : System.Windows.Forms.Form
	{
        /// <summary>
        /// Bound to the item's IsLost property. Its designer location has a negative X, so it sits
        /// left of the visible client area while still taking part in binding.
        /// </summary>
        private System.Windows.Forms.CheckBox m_PartActiveCheckBox;
        private System.Windows.Forms.ErrorProvider partErrors;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor m_PartNotes;
        /// <summary>
        /// Captioned Tracked but bound to the item's Active property. It starts checked in the
        /// designer until binding sets it from the item.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucePartTrackedCheckBox;
		private System.Windows.Forms.Panel upperLeftPane;
        private System.Windows.Forms.Panel upperRightPane;
        /// <summary>
        /// Hosts the single document toolbar. Tools are looked up by key string both in ToolClick
        /// and in SetHelperObjects, so a renamed key must change in every place it is used.
        /// </summary>
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager tbrUpper;
        private System.Windows.Forms.Panel lowerLeftPane;
        /// <summary>
        /// Filled from the item's custom fields and written back on each cell update. Its pane is
        /// hidden when no custom fields are configured.
        /// </summary>
        private Infragistics.Win.UltraWinGrid.UltraGrid m_CustomFields;
        private Infragistics.Win.Misc.UltraLabel ultraLabel9;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor m_PartCode;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor m_PartDescription;
        private Infragistics.Win.Misc.UltraLabel ultraLabel10;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea1;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea2;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea3;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea4;
        private Infragistics.Win.Misc.UltraLabel ultraLabel3;
        /// <summary>
        /// Its HelpNamespace is set in Load, and SetShowHelp is turned on for the form in
        /// InitializeComponent.
        /// </summary>
        private System.Windows.Forms.HelpProvider aynaHelpProvider;
        private Infragistics.Win.UltraWinEditors.UltraCurrencyEditor ultraCurrencyEditor6;
        private Infragistics.Win.Misc.UltraLabel ultraLabel1;
        private Infragistics.Win.UltraWinEditors.UltraCurrencyEditor ultraCurrencyEditor5;
        private Infragistics.Win.Misc.UltraLabel ultraLabel4;
        private Infragistics.Win.UltraWinEditors.UltraCurrencyEditor ultraCurrencyEditor4;
        private Infragistics.Win.Misc.UltraLabel ultraLabel6;
        private Infragistics.Win.UltraWinEditors.UltraCurrencyEditor ultraCurrencyEditor3;
        private Infragistics.Win.Misc.UltraLabel ultraLabel5;
        private Infragistics.Win.UltraWinEditors.UltraCurrencyEditor ultraCurrencyEditor2;
        private Infragistics.Win.Misc.UltraLabel ultraLabel8;
        private Infragistics.Win.UltraWinEditors.UltraCurrencyEditor ultraCurrencyEditor1;
        private Infragistics.Win.Misc.UltraLabel ultraLabel7;
        /// <summary>
        /// Filled in two ways: with the item's current region in Load, and on demand through its
        /// NeedMoreData event.
        /// </summary>
        private GZUltraComboEditor m_PartRegion;
        private Infragistics.Win.Misc.UltraLabel ultraLabel12;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;

        /// <summary>
        /// Set to true just before a programmatic Close so LoanItemForm_Closing does not prompt
        /// again. Nothing resets it to false, so once it is set every later close also skips the
        /// prompt.
        /// </summary>
        private bool m_CanCloseForm;
        /// <summary>
        /// Result of preparing the custom fields grid. LoanItemForm_SizeChanged reads it to choose
        /// two or three columns.
        /// </summary>
        private bool m_customFieldsAreVisable;
        /// <summary>
        /// The object under edit. SaveOnly and NewLoanItem replace it, so handlers read the field
        /// at event time instead of keeping their own reference.
        /// </summary>
        private LoanItem m_LoanItem;
        private bool m_ChangesMade;
        /// <summary>
        /// Last docs count seen by RefreshMyObject.
        /// </summary>
        private int m_ArrayLengthDocs = -1;

		public LoanItemInfoForm()
		{
			// Builds only the controls. No item data is touched until Load, so LoanItemToEdit can
			// be set after construction.
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// components owns the toolbars manager and the error provider, which
			// InitializeComponent creates with it.
			if( disposing && components != null )
				components.Dispose();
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
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("Document Toolbar");
            Infragistics.Win.UltraWinToolbars.ButtonTool btnPrint = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnPrint");
            Infragistics.Win.UltraWinToolbars.ButtonTool btnCloseSaveAndExit = new Infragistics.Win.UltraWinToolbars.ButtonTool("CloseSaveAndExitButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool btnAttachments = new Infragistics.Win.UltraWinToolbars.ButtonTool("AttachmentsButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool btnShowWiki = new Infragistics.Win.UltraWinToolbars.ButtonTool("ShowWikiButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool btnRecordHistory = new Infragistics.Win.UltraWinToolbars.ButtonTool("RecordHistoryButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool btnSaveAndNew = new Infragistics.Win.UltraWinToolbars.ButtonTool("SaveAndNewButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool btnSaveOnly = new Infragistics.Win.UltraWinToolbars.ButtonTool("SaveOnlyButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool btnDeleteAndExit = new Infragistics.Win.UltraWinToolbars.ButtonTool("DeleteAndExitButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool btnClose = new Infragistics.Win.UltraWinToolbars.ButtonTool("CloseButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool rootCloseSaveAndExit = new Infragistics.Win.UltraWinToolbars.ButtonTool("CloseSaveAndExitButton");
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool rootAttachments = new Infragistics.Win.UltraWinToolbars.ButtonTool("AttachmentsButton");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool rootRecordHistory = new Infragistics.Win.UltraWinToolbars.ButtonTool("RecordHistoryButton");
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool rootSaveOnly = new Infragistics.Win.UltraWinToolbars.ButtonTool("SaveOnlyButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool rootSaveAndNew = new Infragistics.Win.UltraWinToolbars.ButtonTool("SaveAndNewButton");
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool rootClose = new Infragistics.Win.UltraWinToolbars.ButtonTool("CloseButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool rootDeleteAndExit = new Infragistics.Win.UltraWinToolbars.ButtonTool("DeleteAndExitButton");
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool rootPrint = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnPrint");
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool rootShowWiki = new Infragistics.Win.UltraWinToolbars.ButtonTool("ShowWikiButton");
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            this.m_PartActiveCheckBox = new System.Windows.Forms.CheckBox();
            this.tbrUpper = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.upperLeftPane = new System.Windows.Forms.Panel();
            this.m_PartRegion = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.ultraLabel12 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraCurrencyEditor6 = new Infragistics.Win.UltraWinEditors.UltraCurrencyEditor();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraCurrencyEditor5 = new Infragistics.Win.UltraWinEditors.UltraCurrencyEditor();
            this.ultraLabel4 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraCurrencyEditor4 = new Infragistics.Win.UltraWinEditors.UltraCurrencyEditor();
            this.ultraLabel6 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraCurrencyEditor3 = new Infragistics.Win.UltraWinEditors.UltraCurrencyEditor();
            this.ultraLabel5 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraCurrencyEditor2 = new Infragistics.Win.UltraWinEditors.UltraCurrencyEditor();
            this.ultraLabel8 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraCurrencyEditor1 = new Infragistics.Win.UltraWinEditors.UltraCurrencyEditor();
            this.ultraLabel7 = new Infragistics.Win.Misc.UltraLabel();
            this.m_PartDescription = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel10 = new Infragistics.Win.Misc.UltraLabel();
            this.m_PartCode = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel9 = new Infragistics.Win.Misc.UltraLabel();
            this.ucePartTrackedCheckBox = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ultraLabel3 = new Infragistics.Win.Misc.UltraLabel();
            this.m_PartNotes = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.partErrors = new System.Windows.Forms.ErrorProvider(this.components);
            this.upperRightPane = new System.Windows.Forms.Panel();
            this.lowerLeftPane = new System.Windows.Forms.Panel();
            this.m_CustomFields = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.ultraToolbarsDockArea1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsDockArea2 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsDockArea3 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsDockArea4 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.aynaHelpProvider = new System.Windows.Forms.HelpProvider();
            ((System.ComponentModel.ISupportInitialize)(this.tbrUpper)).BeginInit();
            this.upperLeftPane.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_PartRegion)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCurrencyEditor6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCurrencyEditor5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCurrencyEditor4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCurrencyEditor3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCurrencyEditor2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCurrencyEditor1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_PartDescription)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_PartCode)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucePartTrackedCheckBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_PartNotes)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.partErrors)).BeginInit();
            this.upperRightPane.SuspendLayout();
            this.lowerLeftPane.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_CustomFields)).BeginInit();
            this.SuspendLayout();
            // 
            // m_PartActiveCheckBox
            // 
            this.m_PartActiveCheckBox.Location = new System.Drawing.Point(-336, 28);
            this.m_PartActiveCheckBox.Name = "m_PartActiveCheckBox";
            this.m_PartActiveCheckBox.Size = new System.Drawing.Size(222, 27);
            this.m_PartActiveCheckBox.TabIndex = 5;
            // 
            // tbrUpper
            // 
            this.tbrUpper.DesignerFlags = 1;
            this.tbrUpper.DockWithinContainer = this;
            this.tbrUpper.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.tbrUpper.ShowFullMenusDelay = 500;
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            btnPrint,
            btnCloseSaveAndExit,
            btnAttachments,
            btnShowWiki,
            btnRecordHistory,
            btnSaveAndNew,
            btnSaveOnly,
            btnDeleteAndExit,
            btnClose});
            ultraToolbar1.Text = "Document Toolbar";
            this.tbrUpper.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
            this.tbrUpper.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.tbrUpper.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            this.tbrUpper.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            rootCloseSaveAndExit.SharedPropsInternal.AccessibleDescription = "Close item and save changes and exit";
            appearance1.Image = global::GarroNex.Properties.Resources.SaveExit32;
            rootCloseSaveAndExit.SharedPropsInternal.AppearancesLarge.Appearance = appearance1;
            appearance2.Image = global::GarroNex.Properties.Resources.SaveExit16;
            rootCloseSaveAndExit.SharedPropsInternal.AppearancesSmall.Appearance = appearance2;
            rootCloseSaveAndExit.SharedPropsInternal.Caption = "CloseSaveAndExitButton";
            appearance3.Image = global::GarroNex.Properties.Resources.Documents32;
            rootAttachments.SharedPropsInternal.AppearancesLarge.Appearance = appearance3;
            appearance4.Image = global::GarroNex.Properties.Resources.Documents16;
            rootAttachments.SharedPropsInternal.AppearancesSmall.Appearance = appearance4;
            rootAttachments.SharedPropsInternal.Caption = "AttachmentsButton";
            appearance5.Image = global::GarroNex.Properties.Resources.RecordHistory32;
            rootRecordHistory.SharedPropsInternal.AppearancesLarge.Appearance = appearance5;
            appearance6.Image = global::GarroNex.Properties.Resources.RecordHistory16;
            rootRecordHistory.SharedPropsInternal.AppearancesSmall.Appearance = appearance6;
            rootRecordHistory.SharedPropsInternal.Caption = "RecordHistoryButton";
            rootSaveOnly.SharedPropsInternal.Caption = "SaveOnlyButton";
            rootSaveOnly.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            appearance7.Image = global::GarroNex.Properties.Resources.SaveNew32;
            rootSaveAndNew.SharedPropsInternal.AppearancesLarge.Appearance = appearance7;
            appearance8.Image = global::GarroNex.Properties.Resources.SaveNew16;
            rootSaveAndNew.SharedPropsInternal.AppearancesSmall.Appearance = appearance8;
            rootSaveAndNew.SharedPropsInternal.Caption = "SaveAndNewButton";
            rootClose.SharedPropsInternal.Caption = "CloseButton";
            rootClose.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            appearance9.Image = global::GarroNex.Properties.Resources.Delete32;
            rootDeleteAndExit.SharedPropsInternal.AppearancesLarge.Appearance = appearance9;
            appearance10.Image = global::GarroNex.Properties.Resources.Delete16;
            rootDeleteAndExit.SharedPropsInternal.AppearancesSmall.Appearance = appearance10;
            rootDeleteAndExit.SharedPropsInternal.Caption = "DeleteAndExitButton";
            appearance11.Image = global::GarroNex.Properties.Resources.Print32;
            rootPrint.SharedPropsInternal.AppearancesLarge.Appearance = appearance11;
            appearance12.Image = global::GarroNex.Properties.Resources.Print16;
            rootPrint.SharedPropsInternal.AppearancesSmall.Appearance = appearance12;
            rootPrint.SharedPropsInternal.Caption = "btnPrint";
            appearance13.Image = global::GarroNex.Properties.Resources.Wiki32;
            rootShowWiki.SharedPropsInternal.AppearancesLarge.Appearance = appearance13;
            appearance14.Image = global::GarroNex.Properties.Resources.Wiki16;
            rootShowWiki.SharedPropsInternal.AppearancesSmall.Appearance = appearance14;
            rootShowWiki.SharedPropsInternal.Caption = "ShowWikiButton";
            this.tbrUpper.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            rootCloseSaveAndExit,
            rootAttachments,
            rootRecordHistory,
            rootSaveOnly,
            rootSaveAndNew,
            rootClose,
            rootDeleteAndExit,
            rootPrint,
            rootShowWiki});
            this.tbrUpper.UseLargeImagesOnToolbar = true;
            this.tbrUpper.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.UltraToolbarsManager1_ToolClick);
            // 
            // upperLeftPane
            // 
            this.upperLeftPane.Controls.Add(this.m_PartRegion);
            this.upperLeftPane.Controls.Add(this.ultraLabel12);
            this.upperLeftPane.Controls.Add(this.ultraCurrencyEditor6);
            this.upperLeftPane.Controls.Add(this.ultraLabel1);
            this.upperLeftPane.Controls.Add(this.ultraCurrencyEditor5);
            this.upperLeftPane.Controls.Add(this.ultraLabel4);
            this.upperLeftPane.Controls.Add(this.ultraCurrencyEditor4);
            this.upperLeftPane.Controls.Add(this.ultraLabel6);
            this.upperLeftPane.Controls.Add(this.ultraCurrencyEditor3);
            this.upperLeftPane.Controls.Add(this.ultraLabel5);
            this.upperLeftPane.Controls.Add(this.ultraCurrencyEditor2);
            this.upperLeftPane.Controls.Add(this.ultraLabel8);
            this.upperLeftPane.Controls.Add(this.ultraCurrencyEditor1);
            this.upperLeftPane.Controls.Add(this.ultraLabel7);
            this.upperLeftPane.Controls.Add(this.m_PartDescription);
            this.upperLeftPane.Controls.Add(this.ultraLabel10);
            this.upperLeftPane.Controls.Add(this.m_PartCode);
            this.upperLeftPane.Controls.Add(this.ultraLabel9);
            this.upperLeftPane.Controls.Add(this.ucePartTrackedCheckBox);
            this.upperLeftPane.Dock = System.Windows.Forms.DockStyle.Left;
            this.upperLeftPane.Location = new System.Drawing.Point(0, 43);
            this.upperLeftPane.Name = "upperLeftPane";
            this.upperLeftPane.Size = new System.Drawing.Size(300, 359);
            this.upperLeftPane.TabIndex = 0;
            // 
            // m_PartRegion
            // 
            this.m_PartRegion.AllowEmptySelection = false;
            this.m_PartRegion.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.m_PartRegion.Location = new System.Drawing.Point(191, 67);
            this.m_PartRegion.Name = "m_PartRegion";
            this.m_PartRegion.Size = new System.Drawing.Size(105, 24);
            this.m_PartRegion.TabIndex = 107;
            this.m_PartRegion.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.FillRegionDropDown);
            // 
            // ultraLabel12
            // 
            this.ultraLabel12.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel12.Location = new System.Drawing.Point(12, 67);
            this.ultraLabel12.Name = "ultraLabel12";
            this.ultraLabel12.Size = new System.Drawing.Size(132, 18);
            this.ultraLabel12.TabIndex = 108;
            this.ultraLabel12.Tag = "";
            this.ultraLabel12.Text = "Region";
            this.ultraLabel12.WrapText = false;
            // 
            // ultraCurrencyEditor6
            // 
            this.ultraCurrencyEditor6.Location = new System.Drawing.Point(191, 291);
            this.ultraCurrencyEditor6.Name = "ultraCurrencyEditor6";
            this.ultraCurrencyEditor6.Size = new System.Drawing.Size(105, 24);
            this.ultraCurrencyEditor6.TabIndex = 105;
            // 
            // ultraLabel1
            // 
            this.ultraLabel1.Location = new System.Drawing.Point(12, 291);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new System.Drawing.Size(92, 18);
            this.ultraLabel1.TabIndex = 106;
            this.ultraLabel1.Tag = "";
            this.ultraLabel1.Text = "Cost per 24Hr";
            this.ultraLabel1.WrapText = false;
            // 
            // ultraCurrencyEditor5
            // 
            this.ultraCurrencyEditor5.Location = new System.Drawing.Point(191, 258);
            this.ultraCurrencyEditor5.Name = "ultraCurrencyEditor5";
            this.ultraCurrencyEditor5.Size = new System.Drawing.Size(105, 24);
            this.ultraCurrencyEditor5.TabIndex = 103;
            // 
            // ultraLabel4
            // 
            this.ultraLabel4.Location = new System.Drawing.Point(12, 258);
            this.ultraLabel4.Name = "ultraLabel4";
            this.ultraLabel4.Size = new System.Drawing.Size(92, 19);
            this.ultraLabel4.TabIndex = 104;
            this.ultraLabel4.Tag = "";
            this.ultraLabel4.Text = "Cost per 24Hr";
            this.ultraLabel4.WrapText = false;
            // 
            // ultraCurrencyEditor4
            // 
            this.ultraCurrencyEditor4.Location = new System.Drawing.Point(191, 226);
            this.ultraCurrencyEditor4.Name = "ultraCurrencyEditor4";
            this.ultraCurrencyEditor4.Size = new System.Drawing.Size(105, 24);
            this.ultraCurrencyEditor4.TabIndex = 101;
            // 
            // ultraLabel6
            // 
            this.ultraLabel6.Location = new System.Drawing.Point(12, 226);
            this.ultraLabel6.Name = "ultraLabel6";
            this.ultraLabel6.Size = new System.Drawing.Size(92, 19);
            this.ultraLabel6.TabIndex = 102;
            this.ultraLabel6.Tag = "";
            this.ultraLabel6.Text = "Cost per 24Hr";
            this.ultraLabel6.WrapText = false;
            // 
            // ultraCurrencyEditor3
            // 
            this.ultraCurrencyEditor3.Location = new System.Drawing.Point(191, 194);
            this.ultraCurrencyEditor3.Name = "ultraCurrencyEditor3";
            this.ultraCurrencyEditor3.Size = new System.Drawing.Size(105, 24);
            this.ultraCurrencyEditor3.TabIndex = 99;
            // 
            // ultraLabel5
            // 
            this.ultraLabel5.Location = new System.Drawing.Point(12, 194);
            this.ultraLabel5.Name = "ultraLabel5";
            this.ultraLabel5.Size = new System.Drawing.Size(92, 18);
            this.ultraLabel5.TabIndex = 100;
            this.ultraLabel5.Tag = "";
            this.ultraLabel5.Text = "Cost per 24Hr";
            this.ultraLabel5.WrapText = false;
            // 
            // ultraCurrencyEditor2
            // 
            this.ultraCurrencyEditor2.Location = new System.Drawing.Point(192, 162);
            this.ultraCurrencyEditor2.Name = "ultraCurrencyEditor2";
            this.ultraCurrencyEditor2.Size = new System.Drawing.Size(106, 24);
            this.ultraCurrencyEditor2.TabIndex = 97;
            // 
            // ultraLabel8
            // 
            this.ultraLabel8.Location = new System.Drawing.Point(12, 162);
            this.ultraLabel8.Name = "ultraLabel8";
            this.ultraLabel8.Size = new System.Drawing.Size(94, 18);
            this.ultraLabel8.TabIndex = 98;
            this.ultraLabel8.Tag = "";
            this.ultraLabel8.Text = "Cost per 24Hr";
            this.ultraLabel8.WrapText = false;
            // 
            // ultraCurrencyEditor1
            // 
            this.ultraCurrencyEditor1.Location = new System.Drawing.Point(192, 129);
            this.ultraCurrencyEditor1.Name = "ultraCurrencyEditor1";
            this.ultraCurrencyEditor1.Size = new System.Drawing.Size(106, 24);
            this.ultraCurrencyEditor1.TabIndex = 95;
            // 
            // ultraLabel7
            // 
            this.ultraLabel7.Location = new System.Drawing.Point(12, 129);
            this.ultraLabel7.Name = "ultraLabel7";
            this.ultraLabel7.Size = new System.Drawing.Size(94, 19);
            this.ultraLabel7.TabIndex = 96;
            this.ultraLabel7.Tag = "";
            this.ultraLabel7.Text = "Cost per 24Hr";
            this.ultraLabel7.WrapText = false;
            // 
            // m_PartDescription
            // 
            this.m_PartDescription.Location = new System.Drawing.Point(192, 37);
            this.m_PartDescription.Name = "m_PartDescription";
            this.m_PartDescription.Size = new System.Drawing.Size(106, 24);
            this.m_PartDescription.TabIndex = 0;
            // 
            // ultraLabel10
            // 
            this.ultraLabel10.Location = new System.Drawing.Point(12, 37);
            this.ultraLabel10.Name = "ultraLabel10";
            this.ultraLabel10.Size = new System.Drawing.Size(94, 18);
            this.ultraLabel10.TabIndex = 94;
            this.ultraLabel10.Tag = "";
            this.ultraLabel10.Text = "Description";
            this.ultraLabel10.WrapText = false;
            // 
            // m_PartCode
            // 
            this.m_PartCode.Location = new System.Drawing.Point(192, 97);
            this.m_PartCode.Name = "m_PartCode";
            this.m_PartCode.Size = new System.Drawing.Size(106, 24);
            this.m_PartCode.TabIndex = 1;
            this.m_PartCode.AfterExitEditMode += new System.EventHandler(this.UCode_AfterExitEditMode);
            // 
            // ultraLabel9
            // 
            this.ultraLabel9.Location = new System.Drawing.Point(12, 97);
            this.ultraLabel9.Name = "ultraLabel9";
            this.ultraLabel9.Size = new System.Drawing.Size(94, 18);
            this.ultraLabel9.TabIndex = 92;
            this.ultraLabel9.Tag = "";
            this.ultraLabel9.Text = "Code";
            this.ultraLabel9.WrapText = false;
            // 
            // ucePartTrackedCheckBox
            // 
            this.ucePartTrackedCheckBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ucePartTrackedCheckBox.Checked = true;
            this.ucePartTrackedCheckBox.CheckState = System.Windows.Forms.CheckState.Checked;
            this.ucePartTrackedCheckBox.Location = new System.Drawing.Point(12, 9);
            this.ucePartTrackedCheckBox.Name = "ucePartTrackedCheckBox";
            this.ucePartTrackedCheckBox.Size = new System.Drawing.Size(247, 19);
            this.ucePartTrackedCheckBox.TabIndex = 2;
            this.ucePartTrackedCheckBox.Tag = "";
            this.ucePartTrackedCheckBox.Text = "Tracked";
            // 
            // ultraLabel3
            // 
            this.ultraLabel3.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel3.Location = new System.Drawing.Point(10, 9);
            this.ultraLabel3.Name = "ultraLabel3";
            this.ultraLabel3.Size = new System.Drawing.Size(279, 19);
            this.ultraLabel3.TabIndex = 8;
            this.ultraLabel3.Tag = "";
            this.ultraLabel3.Text = "Notes";
            // 
            // m_PartNotes
            // 
            this.m_PartNotes.AcceptsReturn = true;
            this.m_PartNotes.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_PartNotes.Location = new System.Drawing.Point(10, 28);
            this.m_PartNotes.Multiline = true;
            this.m_PartNotes.Name = "m_PartNotes";
            this.m_PartNotes.Size = new System.Drawing.Size(294, 325);
            this.m_PartNotes.TabIndex = 0;
            // 
            // partErrors
            // 
            this.partErrors.ContainerControl = this;
            // 
            // upperRightPane
            // 
            this.upperRightPane.Controls.Add(this.ultraLabel3);
            this.upperRightPane.Controls.Add(this.m_PartNotes);
            this.upperRightPane.Dock = System.Windows.Forms.DockStyle.Left;
            this.upperRightPane.Location = new System.Drawing.Point(300, 43);
            this.upperRightPane.Name = "upperRightPane";
            this.upperRightPane.Size = new System.Drawing.Size(320, 359);
            this.upperRightPane.TabIndex = 101;
            // 
            // lowerLeftPane
            // 
            this.lowerLeftPane.Controls.Add(this.m_CustomFields);
            this.lowerLeftPane.Dock = System.Windows.Forms.DockStyle.Right;
            this.lowerLeftPane.Location = new System.Drawing.Point(626, 43);
            this.lowerLeftPane.Name = "lowerLeftPane";
            this.lowerLeftPane.Size = new System.Drawing.Size(269, 359);
            this.lowerLeftPane.TabIndex = 108;
            // 
            // m_CustomFields
            // 
            this.m_CustomFields.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_CustomFields.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_CustomFields.Location = new System.Drawing.Point(0, 0);
            this.m_CustomFields.Name = "m_CustomFields";
            this.m_CustomFields.Size = new System.Drawing.Size(269, 359);
            this.m_CustomFields.TabIndex = 0;
            this.m_CustomFields.Tag = "";
            this.m_CustomFields.Text = "Custom Fields";
            this.m_CustomFields.AfterCellUpdate += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.UCustomFields_AfterCellUpdate);
            // 
            // ultraToolbarsDockArea1
            // 
            this.ultraToolbarsDockArea1.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea1.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea1.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this.ultraToolbarsDockArea1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea1.Location = new System.Drawing.Point(0, 43);
            this.ultraToolbarsDockArea1.Name = "ultraToolbarsDockArea1";
            this.ultraToolbarsDockArea1.Size = new System.Drawing.Size(0, 359);
            this.ultraToolbarsDockArea1.ToolbarsManager = this.tbrUpper;
            // 
            // ultraToolbarsDockArea2
            // 
            this.ultraToolbarsDockArea2.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea2.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea2.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this.ultraToolbarsDockArea2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea2.Location = new System.Drawing.Point(895, 43);
            this.ultraToolbarsDockArea2.Name = "ultraToolbarsDockArea2";
            this.ultraToolbarsDockArea2.Size = new System.Drawing.Size(0, 359);
            this.ultraToolbarsDockArea2.ToolbarsManager = this.tbrUpper;
            // 
            // ultraToolbarsDockArea3
            // 
            this.ultraToolbarsDockArea3.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea3.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea3.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this.ultraToolbarsDockArea3.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea3.Location = new System.Drawing.Point(0, 0);
            this.ultraToolbarsDockArea3.Name = "ultraToolbarsDockArea3";
            this.ultraToolbarsDockArea3.Size = new System.Drawing.Size(895, 43);
            this.ultraToolbarsDockArea3.ToolbarsManager = this.tbrUpper;
            // 
            // ultraToolbarsDockArea4
            // 
            this.ultraToolbarsDockArea4.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea4.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea4.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this.ultraToolbarsDockArea4.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea4.Location = new System.Drawing.Point(0, 402);
            this.ultraToolbarsDockArea4.Name = "ultraToolbarsDockArea4";
            this.ultraToolbarsDockArea4.Size = new System.Drawing.Size(895, 0);
            this.ultraToolbarsDockArea4.ToolbarsManager = this.tbrUpper;
            // 
            // LoanItemInfoForm
            // 
            this.AllowDrop = true;
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(895, 402);
            this.Controls.Add(this.lowerLeftPane);
            this.Controls.Add(this.upperRightPane);
            this.Controls.Add(this.upperLeftPane);
            this.Controls.Add(this.m_PartActiveCheckBox);
            this.Controls.Add(this.ultraToolbarsDockArea1);
            this.Controls.Add(this.ultraToolbarsDockArea2);
            this.Controls.Add(this.ultraToolbarsDockArea4);
            this.Controls.Add(this.ultraToolbarsDockArea3);
            this.aynaHelpProvider.SetHelpKeyword(this, "");
            this.aynaHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.Name = "LoanItemInfoForm";
            this.aynaHelpProvider.SetShowHelp(this, true);
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Closing += new System.ComponentModel.CancelEventHandler(this.LoanItemForm_Closing);
            this.Load += new System.EventHandler(this.LoanItemForm_Load);
            this.SizeChanged += new System.EventHandler(this.LoanItemForm_SizeChanged);
            this.DragDrop += new System.Windows.Forms.DragEventHandler(this.DRDocsForm_DragDrop);
            this.DragEnter += new System.Windows.Forms.DragEventHandler(this.DRDocsForm_DragEnter);
            ((System.ComponentModel.ISupportInitialize)(this.tbrUpper)).EndInit();
            this.upperLeftPane.ResumeLayout(false);
            this.upperLeftPane.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_PartRegion)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCurrencyEditor6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCurrencyEditor5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCurrencyEditor4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCurrencyEditor3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCurrencyEditor2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCurrencyEditor1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_PartDescription)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_PartCode)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucePartTrackedCheckBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_PartNotes)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.partErrors)).EndInit();
            this.upperRightPane.ResumeLayout(false);
            this.upperRightPane.PerformLayout();
            this.lowerLeftPane.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.m_CustomFields)).EndInit();
            this.ResumeLayout(false);
        }
		#endregion

		/// <summary>
		/// m_LoanItem must be assigned through LoanItemToEdit before the form is shown, because
		/// everything after the rights check dereferences it. The form stays hidden until the
		/// rights check, binding and localizing are done.
		/// </summary>
		private void LoanItemForm_Load(object sender, System.EventArgs e)
		{
			// F1 help for this form points at the loan item page under the shared help base URL.
			aynaHelpProvider.HelpNamespace = Util.BaseHelpUrl + "loanitem.htm";
			// The wait cursor covers the rights check, the region fill and binding. It is reset
			// just before the insert menu is shown.
			Cursor.Current = Cursors.WaitCursor;
			//
			//Visibility or enabled status
			this.Visible = false;//keep hidden while verify and set up
			//
			//Set the form icon
            this.Icon = global::GarroNex.Properties.Resources.Loan16icon;
			//
			//Bail if user rights won't allow access to this form
			if(AyaBizUtils.Right("Object.LoanItem")<2)
			{
                // The localized error text takes the localized object name as its format argument.
                System.Windows.Forms.DialogResult dlgResult = MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText("Error.Security.NotAuthorizedToRetrieve"), Util._ControlText.GetLocalizedText("O.LoanItem")));//you do not have the right to %1%
				// Returning right after Close skips all binding and setup, so nothing else in Load
				// runs for a user below right level 2.
				Close();
				return;
			}
			Util.LocalizeHelperInsertMenu(tbrUpper,this);
			
			// The region list is filled with the item's current RegionID before binding. This
			// gives the combo a matching entry when its Value is bound below.
			SelectOptionFromMyRegionDropDown();
			BindControlsToMySubordinateObject();
			Util.Localize(this);

			// Reads m_LoanItem.CanWiki and the current right level to show or hide tools and to
			// lock editors, so it runs after the item is bound.
			SetHelperObjects();
            // Plugins: Hook In Load
            Util.LoadFormCustomization("LoanItemForm", this, tbrUpper, false);
            // Plugins and insert menus receive the item after binding, so they see the same object
            // the controls edit.
            Util.PluginInsertMenu(tbrUpper, new Util.PluginMenuOptionData(true, RootObjectTypes.LoanItem, m_LoanItem, null));
 			Cursor.Current = Cursors.Default;
			// The insert menu is keyed to the ID of the item present at Load.
			Util.ShowAllInsertMenu(this.tbrUpper, new TypeAndID(RootObjectTypes.LoanItem,this.m_LoanItem.ID),this);			
			//set thin inner border around special user filled controls
			new FormMarker(this).Decorate(FormMarker.MarkWhat.Txt);
			// Hooked only after binding, so the first idle pass finds a bound item.
			// LoanItemForm_Closing removes it.
			Application.Idle+=new EventHandler(LoanItemForm_Idle);
            //Show the form
            this.Visible = true;
		}

		/// <summary>
		/// Runs on every close, including the Close() calls inside Save_MySubordinateObject. Those
		/// paths set m_CanCloseForm first so the user is not asked to save a second time. A false
		/// result from the prompt cancels the close.
		/// </summary>
		private void LoanItemForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			//Prompt for data save
			if(!m_CanCloseForm)
			{
				// PromptToSave returns false only when the user cancels the save prompt or refuses
				// to discard edits that break rules.
				if(!Save_MySubordinateObject(RecordActionType.PromptToSave))
				{
					// Cancelling leaves the form open with the edits intact, and the Idle handler
					// stays hooked.
					e.Cancel=true;
					return;
				}
			}
			// Application.Idle is a static event. Without this unhook, RefreshMyObject would keep
			// running against a closed form.
			Application.Idle-=new EventHandler(LoanItemForm_Idle);
			// Saved under the same key that Load passed to LoadFormCustomization.
			Util.SaveFormCustomization("LoanItemForm", this, tbrUpper, false);
		}

		/// <summary>
		/// Splits the client width into three columns when custom fields are visible and two
		/// otherwise. For example, a width of 900 gives 300 per pane, or 450 without custom fields.
		/// Height uses integer division before the multiply: 402 / 3 * 2 = 268.
		/// </summary>
		private void LoanItemForm_SizeChanged(object sender, EventArgs e)
		{
			int widthSize =0;
			int gap=16;//constant that seems to look good for border all the way around and between panes
			//
			//resize panel columns
			if(m_customFieldsAreVisable)
				widthSize  = this.DisplayRectangle.Width / 3;
			else
				widthSize = this.DisplayRectangle.Width / 2; //only 2 panels

            // Both left-docked panes always take the computed width. The right-docked custom
            // fields pane is resized only when it is visible.
            upperLeftPane.Width = widthSize;
            upperRightPane.Width = widthSize;
			if(m_customFieldsAreVisable)
				lowerLeftPane.Width = widthSize;
			//resize panel rows
            int panelHeight = this.DisplayRectangle.Height / 3 * 2;

            upperLeftPane.Height = panelHeight;
            upperRightPane.Height = panelHeight;
            // lowerLeftPane gets the new height even while it is hidden.
            lowerLeftPane.Height = panelHeight;
            //make control widths fit within pane width
            int labelWidth = upperLeftPane.Width / 3;
            int editorWidth = upperLeftPane.Width - labelWidth;
			editorWidth-=gap;
			int editorOffset = gap;
			//Panel 1 adjustable controls
			ultraLabel9.Width=labelWidth-editorOffset;//code
			// Editors move to the right edge of the label column. Their Top stays as set in the
			// designer.
			m_PartCode.Left=labelWidth;
			m_PartCode.Width=editorWidth;

			ultraLabel10.Width=labelWidth-editorOffset;//description
			m_PartDescription.Left=labelWidth;
			m_PartDescription.Width=editorWidth;

            ultraLabel12.Width = labelWidth - editorOffset;//region
            m_PartRegion.Left = labelWidth;
            m_PartRegion.Width = editorWidth;

			ultraLabel7.Width=labelWidth-editorOffset;
            ultraCurrencyEditor1.Left = labelWidth;
            ultraCurrencyEditor1.Width = editorWidth;

            ultraLabel8.Width = labelWidth-editorOffset;
            ultraCurrencyEditor2.Left = labelWidth;
            ultraCurrencyEditor2.Width = editorWidth;

            ultraLabel5.Width = labelWidth-editorOffset;
            ultraCurrencyEditor3.Left = labelWidth;
            ultraCurrencyEditor3.Width = editorWidth;

            ultraLabel6.Width = labelWidth - editorOffset;
            ultraCurrencyEditor4.Left = labelWidth;
            ultraCurrencyEditor4.Width = editorWidth;

            ultraLabel4.Width = labelWidth-editorOffset;
            ultraCurrencyEditor5.Left = labelWidth;
            ultraCurrencyEditor5.Width = editorWidth;

            ultraLabel1.Width = labelWidth-editorOffset;
            ultraCurrencyEditor6.Left = labelWidth;
            ultraCurrencyEditor6.Width = editorWidth;

			editorWidth -=8;
			//Panel 2 adjustable controls
			ultraLabel3.Width=labelWidth-editorOffset;
            
		}

        #region Toolbar Actions
        private void UltraToolbarsManager1_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
            // Dispatches on the tool Key, which matches the names given to the ButtonTools in
            // InitializeComponent.
            switch (e.Tool.Key)
            {
                case "CloseSaveAndExitButton":
                    // Nothing follows the switch, so return here has the same effect as break.
                    Save_MySubordinateObject(RecordActionType.SaveAndExit);
                    return;
                // Attachments edit m_LoanItem.Docs directly, and the toolbar image follows the
                // count on the next idle refresh.
                case "AttachmentsButton":
                    DocsForm d = new DocsForm();
                    d.DocsToEdit = m_LoanItem.Docs;
                    d.RootObjectID = m_LoanItem.ID;
                    d.ExactObjectType = d.RootObjectType = RootObjectTypes.LoanItem;
                    d.ShowDialog();
                    break;
                case "RecordHistoryButton":
                    // Shows the audit fields read from the item. The dialog is disposed once it
                    // closes.
                    RecordHistoryForm f = new RecordHistoryForm(m_LoanItem.Creator, m_LoanItem.Modifier, m_LoanItem.Created, m_LoanItem.Modified);
                    f.ShowDialog();
                    f.Dispose();
                    break;
                case "SaveOnlyButton":
                    Save_MySubordinateObject(RecordActionType.SaveOnly);
                    break;
                case "SaveAndNewButton":
                    Save_MySubordinateObject(RecordActionType.SaveAndNew);
                    break;
                case "CloseButton":
                    //Close operation cancels changes made - that that's OK, we're discarding it all.
                    Close();
                    break;
                case "btnToggleAssigned":
                    break;
                case "DeleteAndExitButton":
                    // The delete confirmation is asked inside Save_MySubordinateObject, not here.
                    Save_MySubordinateObject(RecordActionType.DeleteAndExit);
                    break;
                case "ShowWikiButton":
                    // Opens the wiki page keyed by the current item's ID.
                    Util.OpenWikiPage(RootObjectTypes.LoanItem, m_LoanItem.ID, false);
                    break;
                default:
                    break;
            }
        }
        #endregion

        /// <summary>
        /// Called on every Application.Idle, so it must stay cheap. The attachments image is only
        /// reset when the docs count changes. m_ArrayLengthDocs starts at -1, so the first pass
        /// always sets it, even with zero docs (-1 != 0 sets the "no docs" image).
        /// </summary>
        private void RefreshMyObject()
        {
            // The caption is rebuilt from Name and Serial on every idle pass, so it follows edits
            // to either and follows item replacement.
            this.Text = m_LoanItem.Name + " #" + m_LoanItem.Serial;
            int arrayLength = m_ArrayLengthDocs;
            if (arrayLength != m_LoanItem.Docs.Count)
            {
                m_ArrayLengthDocs = m_LoanItem.Docs.Count;
                // Passes only whether any docs exist. The image choice itself is made in Util.
                Util.AssignedDocsSetImage(this.tbrUpper, (m_ArrayLengthDocs > 0));
            }
        }

        private void LoanItemForm_Idle(object sender, EventArgs e)
        {
            RefreshMyObject();
        }
        /// <summary>
        /// Sets visibility and editability from the right level. It runs once from Load and is not
        /// repeated when SaveOnly or NewLoanItem swap the item.
        /// </summary>
        private void SetHelperObjects()
		{
			// Right levels as used here: 4 allows delete, 3 allows edit without delete, and
			// anything below 3 is read-only.
			bool fullRights = AyaBizUtils.Right("Object.LoanItem") == 4;
			bool readOnly = AyaBizUtils.Right("Object.LoanItem") < 3;
			//Hide/reveal user rights protected controls
			tbrUpper.Tools["DeleteAndExitButton"].SharedProps.Visible = fullRights;
			// Depends on the item rather than the right level, so it reflects the item that was
			// present at Load.
			tbrUpper.Tools["ShowWikiButton"].SharedProps.Visible = m_LoanItem.CanWiki;
			// Attachments are hidden in Lite mode whatever the user's rights.
			tbrUpper.Tools["AttachmentsButton"].SharedProps.Visible = !AyaBizUtils.Lite;
			// Row deletion in the custom fields grid follows the delete right.
			if(fullRights)
				this.m_CustomFields.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.True;
			else
				this.m_CustomFields.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
			// Below level 3 the grid accepts neither new rows nor edits. Otherwise a fixed add-row
			// sits on top.
			if(readOnly)
			{
				this.m_CustomFields.DisplayLayout.Override.AllowAddNew=AllowAddNew.No;
				this.m_CustomFields.DisplayLayout.Override.AllowUpdate =  Infragistics.Win.DefaultableBoolean.False;
			}
			else
			{
				this.m_CustomFields.DisplayLayout.Override.AllowAddNew=AllowAddNew.FixedAddRowOnTop;
				this.m_CustomFields.DisplayLayout.Override.AllowUpdate =Infragistics.Win.DefaultableBoolean.True;
			}
			//Tools and menu visibility
			tbrUpper.Tools["CloseSaveAndExitButton"].SharedProps.Visible=!readOnly;
			// Read-only users see none of the three save tools, so for them
			// Save_MySubordinateObject is reached only through Closing with PromptToSave.
			tbrUpper.Tools["SaveAndNewButton"].SharedProps.Visible=!readOnly;
			tbrUpper.Tools["SaveOnlyButton"].SharedProps.Visible=!readOnly;
			// The close button is never shown. Closing goes through the window close box or the
			// Close hotkey, and both pass through LoanItemForm_Closing.
			tbrUpper.Tools["CloseButton"].SharedProps.Visible=false;
			//general config controls
			m_PartCode.Enabled=!readOnly;
			m_PartDescription.Enabled=!readOnly;
			m_PartNotes.Enabled=!readOnly;
			ultraCurrencyEditor1.Enabled=!readOnly;
			ultraCurrencyEditor2.Enabled=!readOnly;
			ultraCurrencyEditor3.Enabled=!readOnly;
			ultraCurrencyEditor4.Enabled=!readOnly;
			ultraCurrencyEditor5.Enabled=!readOnly;
			ultraCurrencyEditor6.Enabled=!readOnly;
			ucePartTrackedCheckBox.Enabled=!readOnly;
		}

		/// <summary>
		/// Serves both as the broken-rules ListChanged handler and as a direct call with null
		/// arguments. The arguments are never read, so null is allowed.
		/// </summary>
		private void MyBrokenRulesChanged(object o, System.ComponentModel.ListChangedEventArgs arg)
		{
			//Do feedback
			Util.BrokenRuleFeedback(this, m_LoanItem, partErrors);
		}

		/// <summary>
		/// This method provides the means to bind all the controls on the form to the fields on the PPJ
		/// </summary>
		private void BindControlsToMySubordinateObject()
		{
			// The custom fields grid is prepared first because it sets m_customFieldsAreVisable,
			// which LoanItemForm_SizeChanged uses to choose two or three columns.
			UltraGridPopulateCustomFields();

			//setup error provider and broken rule handler
			m_LoanItem.GetBrokenRulesCollection().ListChanged+=new System.ComponentModel.ListChangedEventHandler(this.MyBrokenRulesChanged);		

			//Bind controls to their data
			Util.BindField(m_PartCode,"Text",m_LoanItem,"Code");
			Util.BindField(m_PartDescription,"Text",m_LoanItem,"Description");
			Util.BindField(m_PartNotes,"Text",m_LoanItem,"Notes");
			Util.BindField(ultraCurrencyEditor1,"Value",m_LoanItem,"OnHand");
			Util.BindField(ultraCurrencyEditor2,"Value",m_LoanItem,"Serial");
			Util.BindField(ultraCurrencyEditor3,"Value",m_LoanItem,"ModelNumber");
			Util.BindField(ultraCurrencyEditor4,"Value",m_LoanItem,"PartNumber");
			Util.BindField(ultraCurrencyEditor5,"Value",m_LoanItem,"Products");
			Util.BindField(ultraCurrencyEditor6,"Value",m_LoanItem,"Manufacturer");
			Util.BindField(m_PartRegion,"Value",m_LoanItem,"RegionID");
			Util.BindField(ucePartTrackedCheckBox,"Checked",m_LoanItem,"Active");
			// IsLost goes to the off-screen standard checkbox, while the visible Tracked editor
			// carries Active.
			Util.BindField(m_PartActiveCheckBox,"Checked",m_LoanItem,"IsLost");

			// Called once directly so the error provider reflects rules already broken on load,
			// before any list change fires.
			MyBrokenRulesChanged(null, null);			

		}

		/// <summary>
		/// The setter only stores the reference. Assigning after Load does not rebind the controls.
		/// </summary>
		public LoanItem LoanItemToEdit
		{
			get
			{
				return m_LoanItem;
			}
			set
			{
				m_LoanItem = value;
			}
		}

		/// <summary>
		/// True once any save or delete succeeds on this form, and never reset. For example,
		/// SaveAndNew followed by discarding the new item still reports true.
		/// </summary>
		public bool ChangesMade
		{
			get
			{
				return m_ChangesMade;
			}
		}

		/// <summary>
		/// Returns false when the requested action did not complete: delete declined or failed, or
		/// the user refused to discard broken-rule edits. LoanItemForm_Closing relies on this to
		/// cancel the close.
		/// </summary>
		private bool Save_MySubordinateObject(RecordActionType action)
		{
			//move focus off the editors so pending edits are committed
			ultraLabel10.Focus();
			switch(action)
			{
				case RecordActionType.DeleteAndExit:
					// A No answer returns false. When the call came from the toolbar, the form
					// simply stays open.
					if(Util.PromptForDelete()==DialogResult.Yes)
					{
						try
						{
							// Deletes by ID directly. Pending edits on m_LoanItem are not saved
							// first.
							LoanItem.DeleteItem(m_LoanItem.ID);
						}
						catch(Exception ex)
						{
							// The error is reported and false is returned, so the form stays open
							// and m_CanCloseForm is left unchanged.
							Util.ReportSQLError(ex);
							return false;
						}
						// Set before Close() so the Closing handler skips the save prompt for an
						// item that no longer exists.
						m_CanCloseForm=true;
						Close();
						m_ChangesMade=true;
						return true;
					}
					return false;
				case RecordActionType.SaveAndExit:
					// IsSavable is checked first, so a valid dirty item is saved without any
					// prompt.
					if(m_LoanItem.IsSavable)
					{
						// ApplyEdit comes before Save on every save path in this method.
						m_LoanItem.ApplyEdit();
						// The object returned by Save is discarded here, unlike SaveOnly, because
						// the form closes right after.
						m_LoanItem.Save();
						m_CanCloseForm=true;
						m_ChangesMade=true;
						Close();
						return true;
					}
					// The item is dirty but not savable, meaning broken rules. Leaving discards
					// the edits only if the user agrees.
					if(m_LoanItem.IsDirty)
					{
						if(Util.PromptForBrokenRulesCancelSave()==DialogResult.Yes)
						{
							m_CanCloseForm=true;
							Close();
							return true;
						}
						return false;
					}
					// Nothing changed, so the form closes without a prompt.
					m_CanCloseForm=true;
					Close();
					return true;
				case RecordActionType.SaveAndNew:
					if(m_LoanItem.IsSavable)
					{
						m_LoanItem.ApplyEdit();
						// The returned object is dropped because NewLoanItem replaces the item
						// anyway.
						m_LoanItem.Save();
						// The saved item is replaced and all controls are rebound to the fresh
						// object, so later edits never touch the saved one.
						NewLoanItem();
						m_ChangesMade=true;
						return true;
					}
					if(m_LoanItem.IsDirty)
					{
						if(Util.PromptForBrokenRulesCancelSave()==DialogResult.Yes)
						{
							NewLoanItem();
							return true;
						}
						return false;
					}
					// A clean item is replaced without a prompt, and ChangesMade keeps its value.
					NewLoanItem();
					return true;
				case RecordActionType.SaveOnly:
					if(m_LoanItem.IsSavable)
					{
						m_LoanItem.ApplyEdit();
						// Keeps the object returned by Save, so further edits and saves on this
						// form continue from the saved state.
						m_LoanItem=(LoanItem)m_LoanItem.Save();
						// Rebinding hooks MyBrokenRulesChanged on the new object's rules list and
						// reloads the custom fields grid from it.
						BindControlsToMySubordinateObject();
						m_ChangesMade=true;
						return true;
					}
					// An item that is not savable is left as is without a message, and the form
					// stays open.
					return true;
				case RecordActionType.PromptToSave:
					if(m_LoanItem.IsDirty)
					{
						// Yes saves. No falls through to return true, so the form closes without
						// saving. Cancel keeps the form open.
						DialogResult result=Util.PromptForSave();
						if(result==DialogResult.Cancel)
							return false;
						if(result==DialogResult.Yes)
						{
							if(m_LoanItem.IsSavable)
							{
								m_LoanItem.ApplyEdit();
								// m_CanCloseForm is not set here because this path is reached only
								// from inside Closing.
								m_LoanItem.Save();
								m_ChangesMade=true;
								return true;
							}
							// Only reached after the user chose Yes but the item has broken rules.
							// The close proceeds only if the user accepts losing the edits.
							if(m_LoanItem.IsDirty)
								return Util.PromptForBrokenRulesCancelSave()==DialogResult.Yes;
						}
					}
					return true;
			}
			// Reached only for a RecordActionType not handled above, which counts as not
			// completed.
			return false;
		}

		private void NewLoanItem()
		{
			try
			{
				// Replaces the edited object entirely. BindControlsToMySubordinateObject then
				// hooks the new item's broken-rules list and rebinds every field. Any failure is
				// shown to the user and the current binding stays in place.
				m_LoanItem=LoanItem.NewItem();
				BindControlsToMySubordinateObject();
			}
			catch(Exception ex)
			{
				// The raw exception message and source are shown, without localization.
				MessageBox.Show(ex.Message+"\r\n"+ex.Source);
			}
		}

		private void FillRegionDropDown()
		{
			// Differs from SelectOptionFromMyRegionDropDown only in passing false and Guid.Empty
			// instead of true and the item's RegionID.
			Util.FillGZComboBoxWithNameIDList("RegionList",m_PartRegion,false,Guid.Empty,true);
		}

		private void SelectOptionFromMyRegionDropDown()
		{
			// Called only from Load. After SaveOnly or NewLoanItem the list is not refilled for
			// the new item's region.
			Util.FillGZComboBoxWithNameIDList("RegionList",m_PartRegion,true,m_LoanItem.RegionID,true);
		}
		/**********************************************************************
		********* CustomField Handling for Custom Grid ************************
		**********************************************************************/
		private void UltraGridPopulateCustomFields()
		{
			// When no custom fields are configured the pane is hidden and the grid is never filled
			// from the item.
			m_customFieldsAreVisable=Util.PrepareCustomFieldsGrid("LoanItemCustomFields",m_CustomFields);
			// The flag feeds the column layout, but SizeChanged reads it only when the form
			// resizes.
			if(m_customFieldsAreVisable)
			{
				lowerLeftPane.Visible=true;
				Util.GridFromCustomFields(m_LoanItem,m_CustomFields);
			}
			else
				lowerLeftPane.Visible=false;
		}
		/// <summary>
		/// Every committed cell edit is copied straight back into the item, so the custom fields
		/// count toward IsDirty and saving like the bound editors do.
		/// </summary>
		private void UCustomFields_AfterCellUpdate(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
		{
			// Reads m_LoanItem at event time, so after SaveOnly or NewLoanItem the edits go to the
			// current item.
			Util.GridToCustomFields(m_LoanItem,m_CustomFields);
		}

        #region Drag and Drop
        private void DRDocsForm_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
        {
            // AllowDrop is turned on for the form in InitializeComponent, which is what lets this
            // handler and DragDrop fire.
            Util.DragEnter(e);
        }

        private void DRDocsForm_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
        {
            // Dropped files are added to the item's own Docs collection. The next idle pass in
            // RefreshMyObject then updates the attachments image.
            Util.DragDrop(e, m_LoanItem.Docs, RootObjectTypes.LoanItem, m_LoanItem.ID, RootObjectTypes.LoanItem);
        }
        #endregion

        #region Hot Keys
        /// <summary>
        /// Process hotkeys
        /// </summary>
        /// <param name="msg"></param>
        /// <param name="keyData"></param>
        /// <returns>true if the key was processed</returns>
        protected override bool ProcessCmdKey(ref System.Windows.Forms.Message msg, System.Windows.Forms.Keys keyData)
        {
            // Keys without modifiers go straight to normal processing, so typing in editors is
            // never taken as a hotkey.
            if (Control.ModifierKeys == Keys.None)
                return base.ProcessCmdKey(ref msg, keyData);

            // Util maps the key combination to an action. CloseForm goes through Closing, so
            // unsaved edits still get the save prompt unless m_CanCloseForm is already set.
            switch (Util.HotKeys(keyData))
            {
                case HotKeyAction.CloseForm:
                    Close();
                    return true;
                default:
                    return base.ProcessCmdKey(ref msg, keyData);
            }
        }
        #endregion

        /// <summary>
        /// The duplicate-code check runs only for new items and only warns. It does not block the
        /// save or clear the code.
        /// </summary>
        private void UCode_AfterExitEditMode(object sender, System.EventArgs e)
        {
            // IsNew gates the check, so changing the code of a stored item never queries for
            // duplicates.
            if (m_LoanItem.IsNew)
            {
                // Guid.Empty is passed as the first argument to Exists because a new item has no
                // stored record to exclude.
                if (LoanItem.Exists(Guid.Empty, m_PartCode.Text))
                    Util.PromptWithIconOKOnlyFromLocaleKey("LoanForItemCodeExists", MessageBoxIcon.Warning);
            }
        }
    }
}
