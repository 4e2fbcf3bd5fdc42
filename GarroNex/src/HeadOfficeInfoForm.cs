/*
 * Provides a Windows Forms editor for a single HeadOffice business object, which the caller hands
 * over through HeadOfficeToEdit before the form is shown. On load the form checks the user's
 * rights and fills the lookup combos. It then binds the editors and custom-fields grid to the
 * record, restores layout and localizes the text. From then on an Application.Idle handler keeps
 * the address boxes, title and documents icon in step with the record. Toolbar, button and hotkey
 * actions are routed through PromptToSave, which saves, deletes or starts a new record and sets
 * m_bClosing so the closing handler knows whether it still has to ask. Saving or creating a record
 * replaces m_HeadOfficeToEdit and reruns initBindings, so every handler works on whichever
 * instance is current.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinToolbars;
using GARRATO.GarroNex.BLL;


namespace GarroNex
{
	/// <summary>
	/// OnLoad_form reads m_HeadOfficeToEdit immediately, through fillComboBoxes, so
	/// HeadOfficeToEdit must be set before the form is shown.
	/// </summary>
	public class HeadOfficeInfoForm : System.Windows.Forms.Form
	{
		/// <summary>
		/// Only creates the controls and wires their event handlers; no record data is touched
		/// until OnLoad_form runs.
		/// </summary>
		public HeadOfficeInfoForm()
		{
			//Required by windows form designer
			InitializeComponent();
		}

		#region Form overrides
			/// <summary>
			/// Clean up any resources being used.
			/// </summary>
			protected override void Dispose(bool disposing)
			{
				// disposing is true only for an explicit Dispose call, the only case where the
				// managed components in the container are released here.
				if (disposing)
				{
					// The container holds the toolbar managers and the error provider created with
					// it in InitializeComponent.
					if (components != null) components.Dispose();
				}
				// The base call disposes the child controls and the form's window.
				base.Dispose(disposing);
			}
		#endregion

        /// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar Toolbar_PrimaryEditor = new Infragistics.Win.UltraWinToolbars.UltraToolbar("Toolbar_PrimaryEditor");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool PrintButton = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("PrintButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarButtonSaveAndExit = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarButtonSaveAndExit");
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarButtonDocuments = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarButtonDocuments");
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarButtonWiki = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarButtonWiki");
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarButtonTimestamp = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarButtonTimestamp");
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarButtonFollowUp = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarButtonFollowUp");
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarButtonSaveAndNew = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarButtonSaveAndNew");
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarButtonSave = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarButtonSave");
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarButtonDelete = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarButtonDelete");
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarButtonClose = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarButtonClose");
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarButtonSaveAndExit1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarButtonSaveAndExit");
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarButtonDocuments1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarButtonDocuments");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarButtonTimestamp1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarButtonTimestamp");
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarButtonSave1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarButtonSave");
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarButtonSaveAndNew1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarButtonSaveAndNew");
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarButtonClose1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarButtonClose");
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarButtonDelete1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarButtonDelete");
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ListTool ReportsGenericButtonList = new Infragistics.Win.UltraWinToolbars.ListTool("ReportsGenericButtonList");
            Infragistics.Win.UltraWinToolbars.ListToolItem valueListItem1 = new Infragistics.Win.UltraWinToolbars.ListToolItem();
            Infragistics.Win.UltraWinToolbars.PopupMenuTool PrintButton1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("PrintButton");
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ListTool ReportsGenericButtonList1 = new Infragistics.Win.UltraWinToolbars.ListTool("ReportsGenericButtonList");
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarButtonFollowUp1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarButtonFollowUp");
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarButtonWiki1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarButtonWiki");
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.OptionSet PrimaryEditorToggleControlsOptions = new Infragistics.Win.UltraWinToolbars.OptionSet("PrimaryEditorToggleControlsOptions");
            Infragistics.Win.UltraWinToolbars.OptionSet showPanelOptions = new Infragistics.Win.UltraWinToolbars.OptionSet("showPanelOptions");
            Infragistics.Win.UltraWinToolbars.UltraToolbar dockable_popup_toolbar = new Infragistics.Win.UltraWinToolbars.UltraToolbar("dockable_popup_toolbar");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool toolsMenu = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("toolsMenu");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool showPanelPopup = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("showPanelPopup");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool showPanelPopup1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("showPanelPopup");
            Infragistics.Win.UltraWinToolbars.StateButtonTool viewEditPanelButton = new Infragistics.Win.UltraWinToolbars.StateButtonTool("viewEditPanelButton", "PrimaryEditorToggleControlsOptions");
            Infragistics.Win.UltraWinToolbars.StateButtonTool viewGridPanelButton = new Infragistics.Win.UltraWinToolbars.StateButtonTool("viewGridPanelButton", "PrimaryEditorToggleControlsOptions");
            Infragistics.Win.UltraWinToolbars.StateButtonTool viewGridPanelButton1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("viewGridPanelButton", "PrimaryEditorToggleControlsOptions");
            Infragistics.Win.UltraWinToolbars.StateButtonTool viewEditPanelButton1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("viewEditPanelButton", "PrimaryEditorToggleControlsOptions");
            Infragistics.Win.UltraWinToolbars.StateButtonTool rightPanelButton = new Infragistics.Win.UltraWinToolbars.StateButtonTool("rightPanelButton", "showPanelOptions");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool toolsMenu1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("toolsMenu");
            Infragistics.Win.UltraWinToolbars.StateButtonTool rightPanelButton1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("rightPanelButton", "showPanelOptions");
            Infragistics.Win.UltraWinToolbars.StateButtonTool bottomPanelButton = new Infragistics.Win.UltraWinToolbars.StateButtonTool("bottomPanelButton", "showPanelOptions");
            Infragistics.Win.UltraWinToolbars.StateButtonTool bottomPanelButton1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("bottomPanelButton", "showPanelOptions");
            Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
            this.cb_lite = new System.Windows.Forms.CheckBox();
            this.PrimaryEditorToolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.primaryEditorPanel = new System.Windows.Forms.Panel();
            this.ebce_billNumber = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lbcap_billNumber = new Infragistics.Win.Misc.UltraLabel();
            this.ebce_purchase_order = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lbcap_purchase_order = new Infragistics.Win.Misc.UltraLabel();
            this.ebce_authorization_code = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lbcap_authorization_code = new Infragistics.Win.Misc.UltraLabel();
            this.ebce_authorization_code2 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lbcap_authorization_code2 = new Infragistics.Win.Misc.UltraLabel();
            this.ebce_reference = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lbcap_reference = new Infragistics.Win.Misc.UltraLabel();
            this.ebce_tarloc = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lbcap_tarloc = new Infragistics.Win.Misc.UltraLabel();
            this.ebce_email = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lbcap_email = new Infragistics.Win.Misc.UltraLabel();
            this.btn_webaddress = new Infragistics.Win.Misc.UltraButton();
            this.ebce_mailtoaddress = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.btn_togo = new Infragistics.Win.Misc.UltraDropDownButton();
            this.dockablePopupToolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.ebce_gotoaddress = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ebce_webaddress = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ebce_to = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lbcap_branch_for = new Infragistics.Win.Misc.UltraLabel();
            this.ebce_name = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lbcap_name = new Infragistics.Win.Misc.UltraLabel();
            this.cbce_active = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.cmbe_clientgroup = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.btn_clientgroup = new Infragistics.Win.Misc.UltraButton();
            this.cmbe_region = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.lbcap_region = new Infragistics.Win.Misc.UltraLabel();
            this.m_ErrProv = new System.Windows.Forms.ErrorProvider(this.components);
            this.primaryEditor_editarea = new System.Windows.Forms.Panel();
            this.btn_notes = new Infragistics.Win.Misc.UltraDropDownButton();
            this.ebce_technotes = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.btn_servicebank = new Infragistics.Win.Misc.UltraButton();
            this.btn_contract = new Infragistics.Win.Misc.UltraButton();
            this.cmbe_contract = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.dtpe_contract_expires = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.lbcap_contract_expires = new Infragistics.Win.Misc.UltraLabel();
            this.cbce_uses_banking = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ebce_notes = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.primaryEditor_gridarea = new System.Windows.Forms.Panel();
            this.primaryEditor_grid = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.PrimaryEditorToolbarsDockAreaLeft = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.PrimaryEditorToolbarsDockAreaRight = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.PrimaryEditorToolbarsDockAreaTop = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.PrimaryEditorToolbarsDockAreaBottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.helpProvider = new System.Windows.Forms.HelpProvider();
            this.DockAreaTop = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.DockAreaBottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.DockAreaLeft = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.DockAreaRight = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.DockableToolbarsDockAreaTop = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.DockableToolbarsDockAreaBottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.DockableToolbarsDockAreaLeft = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.DockableToolbarsDockAreaRight = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            ((System.ComponentModel.ISupportInitialize)(this.PrimaryEditorToolbarsManager)).BeginInit();
            this.primaryEditorPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_billNumber)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_purchase_order)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_authorization_code)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_authorization_code2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_reference)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_tarloc)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_email)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_mailtoaddress)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dockablePopupToolbarsManager)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_gotoaddress)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_webaddress)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_to)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_name)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbce_active)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbe_clientgroup)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbe_region)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_ErrProv)).BeginInit();
            this.primaryEditor_editarea.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_technotes)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbe_contract)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dtpe_contract_expires)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbce_uses_banking)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_notes)).BeginInit();
            this.primaryEditor_gridarea.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.primaryEditor_grid)).BeginInit();
            this.SuspendLayout();
            // 
            // cb_lite
            // 
            this.cb_lite.Location = new System.Drawing.Point(-336, 28);
            this.cb_lite.Name = "cb_lite";
            this.cb_lite.Size = new System.Drawing.Size(200, 27);
            this.cb_lite.TabIndex = 5;
            // 
            // PrimaryEditorToolbarsManager
            // 
            this.PrimaryEditorToolbarsManager.DesignerFlags = 1;
            this.PrimaryEditorToolbarsManager.DockWithinContainer = this;
            this.PrimaryEditorToolbarsManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.PrimaryEditorToolbarsManager.MenuSettings.IsSideStripVisible = Infragistics.Win.DefaultableBoolean.False;
            this.PrimaryEditorToolbarsManager.MiniToolbar.ToolRowCount = 1;
            this.PrimaryEditorToolbarsManager.ShowFullMenusDelay = 500;
            Toolbar_PrimaryEditor.DockedColumn = 0;
            Toolbar_PrimaryEditor.DockedRow = 0;
            Toolbar_PrimaryEditor.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            PrintButton,
            ToolbarButtonSaveAndExit,
            ToolbarButtonDocuments,
            ToolbarButtonWiki,
            ToolbarButtonTimestamp,
            ToolbarButtonFollowUp,
            ToolbarButtonSaveAndNew,
            ToolbarButtonSave,
            ToolbarButtonDelete,
            ToolbarButtonClose});
            Toolbar_PrimaryEditor.Text = "Toolbar_PrimaryEditor";
            this.PrimaryEditorToolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            Toolbar_PrimaryEditor});
            this.PrimaryEditorToolbarsManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.PrimaryEditorToolbarsManager.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            this.PrimaryEditorToolbarsManager.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            ToolbarButtonSaveAndExit1.SharedPropsInternal.AccessibleDescription = "Save";
            appearance1.Image = global::GarroNex.Properties.Resources.SaveExit32;
            ToolbarButtonSaveAndExit1.SharedPropsInternal.AppearancesLarge.Appearance = appearance1;
            appearance2.Image = global::GarroNex.Properties.Resources.SaveExit16;
            ToolbarButtonSaveAndExit1.SharedPropsInternal.AppearancesSmall.Appearance = appearance2;
            ToolbarButtonSaveAndExit1.SharedPropsInternal.Caption = "ToolbarButtonSaveAndExit";
            appearance3.Image = global::GarroNex.Properties.Resources.Documents32;
            ToolbarButtonDocuments1.SharedPropsInternal.AppearancesLarge.Appearance = appearance3;
            appearance4.Image = global::GarroNex.Properties.Resources.Documents16;
            ToolbarButtonDocuments1.SharedPropsInternal.AppearancesSmall.Appearance = appearance4;
            ToolbarButtonDocuments1.SharedPropsInternal.Caption = "ToolbarButtonDocuments";
            appearance5.Image = global::GarroNex.Properties.Resources.RecordHistory32;
            ToolbarButtonTimestamp1.SharedPropsInternal.AppearancesLarge.Appearance = appearance5;
            appearance6.Image = global::GarroNex.Properties.Resources.RecordHistory16;
            ToolbarButtonTimestamp1.SharedPropsInternal.AppearancesSmall.Appearance = appearance6;
            ToolbarButtonTimestamp1.SharedPropsInternal.Caption = "ToolbarButtonTimestamp";
            ToolbarButtonSave1.SharedPropsInternal.Caption = "ToolbarButtonSave";
            ToolbarButtonSave1.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            appearance7.Image = global::GarroNex.Properties.Resources.SaveNew32;
            ToolbarButtonSaveAndNew1.SharedPropsInternal.AppearancesLarge.Appearance = appearance7;
            appearance8.Image = global::GarroNex.Properties.Resources.SaveNew16;
            ToolbarButtonSaveAndNew1.SharedPropsInternal.AppearancesSmall.Appearance = appearance8;
            ToolbarButtonSaveAndNew1.SharedPropsInternal.Caption = "ToolbarButtonSaveAndNew";
            ToolbarButtonClose1.SharedPropsInternal.Caption = "ToolbarButtonClose";
            ToolbarButtonClose1.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            appearance9.Image = global::GarroNex.Properties.Resources.Delete32;
            ToolbarButtonDelete1.SharedPropsInternal.AppearancesLarge.Appearance = appearance9;
            appearance10.Image = global::GarroNex.Properties.Resources.Delete16;
            ToolbarButtonDelete1.SharedPropsInternal.AppearancesSmall.Appearance = appearance10;
            ToolbarButtonDelete1.SharedPropsInternal.Caption = "ToolbarButtonDelete";
            ReportsGenericButtonList.DisplayCheckmark = false;
            valueListItem1.Text = "noitems";
            ReportsGenericButtonList.ListToolItemsInternal.Add(valueListItem1);
            appearance11.Image = global::GarroNex.Properties.Resources.Print32;
            PrintButton1.SharedPropsInternal.AppearancesLarge.Appearance = appearance11;
            appearance12.Image = global::GarroNex.Properties.Resources.Print16;
            PrintButton1.SharedPropsInternal.AppearancesSmall.Appearance = appearance12;
            PrintButton1.SharedPropsInternal.Caption = "PrintButton";
            PrintButton1.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            PrintButton1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            ReportsGenericButtonList1});
            appearance13.Image = global::GarroNex.Properties.Resources.FollowUp32;
            ToolbarButtonFollowUp1.SharedPropsInternal.AppearancesLarge.Appearance = appearance13;
            appearance14.Image = global::GarroNex.Properties.Resources.FollowUp16;
            ToolbarButtonFollowUp1.SharedPropsInternal.AppearancesSmall.Appearance = appearance14;
            ToolbarButtonFollowUp1.SharedPropsInternal.Caption = "ToolbarButtonFollowUp";
            ToolbarButtonFollowUp1.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            appearance15.Image = global::GarroNex.Properties.Resources.Wiki32;
            ToolbarButtonWiki1.SharedPropsInternal.AppearancesLarge.Appearance = appearance15;
            appearance16.Image = global::GarroNex.Properties.Resources.Wiki16;
            ToolbarButtonWiki1.SharedPropsInternal.AppearancesSmall.Appearance = appearance16;
            ToolbarButtonWiki1.SharedPropsInternal.Caption = "ToolbarButtonWiki";
            this.PrimaryEditorToolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            ToolbarButtonSaveAndExit1,
            ToolbarButtonDocuments1,
            ToolbarButtonTimestamp1,
            ToolbarButtonSave1,
            ToolbarButtonSaveAndNew1,
            ToolbarButtonClose1,
            ToolbarButtonDelete1,
            ReportsGenericButtonList,
            PrintButton1,
            ToolbarButtonFollowUp1,
            ToolbarButtonWiki1});
            this.PrimaryEditorToolbarsManager.UseLargeImagesOnToolbar = true;
            this.PrimaryEditorToolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.PrimaryEditorToolbarsManager_ToolClick);
            // 
            // primaryEditorPanel
            // 
            this.primaryEditorPanel.Controls.Add(this.ebce_billNumber);
            this.primaryEditorPanel.Controls.Add(this.lbcap_billNumber);
            this.primaryEditorPanel.Controls.Add(this.ebce_purchase_order);
            this.primaryEditorPanel.Controls.Add(this.lbcap_purchase_order);
            this.primaryEditorPanel.Controls.Add(this.ebce_authorization_code);
            this.primaryEditorPanel.Controls.Add(this.lbcap_authorization_code);
            this.primaryEditorPanel.Controls.Add(this.ebce_authorization_code2);
            this.primaryEditorPanel.Controls.Add(this.lbcap_authorization_code2);
            this.primaryEditorPanel.Controls.Add(this.ebce_reference);
            this.primaryEditorPanel.Controls.Add(this.lbcap_reference);
            this.primaryEditorPanel.Controls.Add(this.ebce_tarloc);
            this.primaryEditorPanel.Controls.Add(this.lbcap_tarloc);
            this.primaryEditorPanel.Controls.Add(this.ebce_email);
            this.primaryEditorPanel.Controls.Add(this.lbcap_email);
            this.primaryEditorPanel.Controls.Add(this.ebce_mailtoaddress);
            this.primaryEditorPanel.Controls.Add(this.btn_togo);
            this.primaryEditorPanel.Controls.Add(this.ebce_gotoaddress);
            this.primaryEditorPanel.Controls.Add(this.ebce_webaddress);
            this.primaryEditorPanel.Controls.Add(this.ebce_to);
            this.primaryEditorPanel.Controls.Add(this.lbcap_branch_for);
            this.primaryEditorPanel.Controls.Add(this.ebce_name);
            this.primaryEditorPanel.Controls.Add(this.lbcap_name);
            this.primaryEditorPanel.Controls.Add(this.cbce_active);
            this.primaryEditorPanel.Controls.Add(this.cmbe_clientgroup);
            this.primaryEditorPanel.Controls.Add(this.cmbe_region);
            this.primaryEditorPanel.Controls.Add(this.lbcap_region);
            this.primaryEditorPanel.Controls.Add(this.btn_webaddress);
            this.primaryEditorPanel.Controls.Add(this.btn_clientgroup);
            this.primaryEditorPanel.Dock = System.Windows.Forms.DockStyle.Left;
            this.primaryEditorPanel.Location = new System.Drawing.Point(0, 86);
            this.primaryEditorPanel.Name = "primaryEditorPanel";
            this.primaryEditorPanel.Size = new System.Drawing.Size(317, 513);
            this.primaryEditorPanel.TabIndex = 0;
            // 
            // ebce_billNumber
            // 
            this.ebce_billNumber.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.ebce_billNumber.Location = new System.Drawing.Point(212, 239);
            this.ebce_billNumber.Name = "ebce_billNumber";
            this.ebce_billNumber.Size = new System.Drawing.Size(96, 24);
            this.ebce_billNumber.TabIndex = 149;
            // 
            // lbcap_billNumber
            // 
            this.lbcap_billNumber.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.lbcap_billNumber.Location = new System.Drawing.Point(10, 245);
            this.lbcap_billNumber.Name = "lbcap_billNumber";
            this.lbcap_billNumber.Size = new System.Drawing.Size(158, 18);
            this.lbcap_billNumber.TabIndex = 150;
            this.lbcap_billNumber.Tag = "";
            this.lbcap_billNumber.Text = "ATetBillAsPo Caption";
            this.lbcap_billNumber.WrapText = false;
            // 
            // ebce_purchase_order
            // 
            this.ebce_purchase_order.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.ebce_purchase_order.Location = new System.Drawing.Point(212, 372);
            this.ebce_purchase_order.Name = "ebce_purchase_order";
            this.ebce_purchase_order.Size = new System.Drawing.Size(96, 24);
            this.ebce_purchase_order.TabIndex = 147;
            // 
            // lbcap_purchase_order
            // 
            this.lbcap_purchase_order.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.lbcap_purchase_order.Location = new System.Drawing.Point(10, 377);
            this.lbcap_purchase_order.Name = "lbcap_purchase_order";
            this.lbcap_purchase_order.Size = new System.Drawing.Size(158, 19);
            this.lbcap_purchase_order.TabIndex = 148;
            this.lbcap_purchase_order.Tag = "";
            this.lbcap_purchase_order.Text = "ATetPurchaseReq Caption";
            this.lbcap_purchase_order.WrapText = false;
            // 
            // ebce_authorization_code
            // 
            this.ebce_authorization_code.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.ebce_authorization_code.Location = new System.Drawing.Point(212, 345);
            this.ebce_authorization_code.Name = "ebce_authorization_code";
            this.ebce_authorization_code.Size = new System.Drawing.Size(96, 24);
            this.ebce_authorization_code.TabIndex = 145;
            // 
            // lbcap_authorization_code
            // 
            this.lbcap_authorization_code.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.lbcap_authorization_code.Location = new System.Drawing.Point(10, 351);
            this.lbcap_authorization_code.Name = "lbcap_authorization_code";
            this.lbcap_authorization_code.Size = new System.Drawing.Size(158, 18);
            this.lbcap_authorization_code.TabIndex = 146;
            this.lbcap_authorization_code.Tag = "";
            this.lbcap_authorization_code.Text = "ATetAuthorization Caption";
            this.lbcap_authorization_code.WrapText = false;
            // 
            // ebce_authorization_code2
            // 
            this.ebce_authorization_code2.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.ebce_authorization_code2.Location = new System.Drawing.Point(212, 318);
            this.ebce_authorization_code2.Name = "ebce_authorization_code2";
            this.ebce_authorization_code2.Size = new System.Drawing.Size(96, 24);
            this.ebce_authorization_code2.TabIndex = 143;
            // 
            // lbcap_authorization_code2
            // 
            this.lbcap_authorization_code2.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.lbcap_authorization_code2.Location = new System.Drawing.Point(10, 321);
            this.lbcap_authorization_code2.Name = "lbcap_authorization_code2";
            this.lbcap_authorization_code2.Size = new System.Drawing.Size(158, 22);
            this.lbcap_authorization_code2.TabIndex = 144;
            this.lbcap_authorization_code2.Tag = "";
            this.lbcap_authorization_code2.Text = "ATetAuthorization2 Caption";
            this.lbcap_authorization_code2.WrapText = false;
            // 
            // ebce_reference
            // 
            this.ebce_reference.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.ebce_reference.Location = new System.Drawing.Point(212, 292);
            this.ebce_reference.Name = "ebce_reference";
            this.ebce_reference.Size = new System.Drawing.Size(96, 24);
            this.ebce_reference.TabIndex = 141;
            // 
            // lbcap_reference
            // 
            this.lbcap_reference.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.lbcap_reference.Location = new System.Drawing.Point(10, 298);
            this.lbcap_reference.Name = "lbcap_reference";
            this.lbcap_reference.Size = new System.Drawing.Size(158, 18);
            this.lbcap_reference.TabIndex = 142;
            this.lbcap_reference.Tag = "";
            this.lbcap_reference.Text = "ATetReference Caption";
            this.lbcap_reference.WrapText = false;
            // 
            // ebce_tarloc
            // 
            this.ebce_tarloc.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.ebce_tarloc.Location = new System.Drawing.Point(212, 265);
            this.ebce_tarloc.Name = "ebce_tarloc";
            this.ebce_tarloc.Size = new System.Drawing.Size(96, 24);
            this.ebce_tarloc.TabIndex = 139;
            // 
            // lbcap_tarloc
            // 
            this.lbcap_tarloc.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.lbcap_tarloc.Location = new System.Drawing.Point(10, 271);
            this.lbcap_tarloc.Name = "lbcap_tarloc";
            this.lbcap_tarloc.Size = new System.Drawing.Size(158, 19);
            this.lbcap_tarloc.TabIndex = 140;
            this.lbcap_tarloc.Tag = "";
            this.lbcap_tarloc.Text = "ATetTAR Caption";
            this.lbcap_tarloc.WrapText = false;
            // 
            // ebce_email
            // 
            this.ebce_email.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.ebce_email.Location = new System.Drawing.Point(212, 212);
            this.ebce_email.Name = "ebce_email";
            this.ebce_email.Size = new System.Drawing.Size(96, 24);
            this.ebce_email.TabIndex = 137;
            // 
            // lbcap_email
            // 
            this.lbcap_email.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.lbcap_email.Location = new System.Drawing.Point(10, 218);
            this.lbcap_email.Name = "lbcap_email";
            this.lbcap_email.Size = new System.Drawing.Size(158, 19);
            this.lbcap_email.TabIndex = 138;
            this.lbcap_email.Tag = "";
            this.lbcap_email.Text = "ATetEmail Caption";
            this.lbcap_email.WrapText = false;
            // 
            // btn_webaddress
            // 
            appearance17.TextHAlignAsString = "Center";
            this.btn_webaddress.Appearance = appearance17;
            this.btn_webaddress.Location = new System.Drawing.Point(10, 102);
            this.btn_webaddress.Name = "btn_webaddress";
            this.btn_webaddress.Size = new System.Drawing.Size(110, 24);
            this.btn_webaddress.TabIndex = 4;
            this.btn_webaddress.Tag = "";
            this.btn_webaddress.Text = "ATbtnWebAddress Text";
            this.btn_webaddress.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btn_webaddress.WrapText = false;
            this.btn_webaddress.Click += new System.EventHandler(this.btn_webaddress_Click);
            // 
            // ebce_mailtoaddress
            // 
            this.ebce_mailtoaddress.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ebce_mailtoaddress.Location = new System.Drawing.Point(10, 453);
            this.ebce_mailtoaddress.Multiline = true;
            this.ebce_mailtoaddress.Name = "ebce_mailtoaddress";
            this.ebce_mailtoaddress.ReadOnly = true;
            this.ebce_mailtoaddress.Size = new System.Drawing.Size(298, 53);
            this.ebce_mailtoaddress.TabIndex = 11;
            // 
            // btn_togo
            // 
            this.btn_togo.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
            appearance18.TextHAlignAsString = "Center";
            this.btn_togo.Appearance = appearance18;
            this.btn_togo.Location = new System.Drawing.Point(10, 419);
            this.btn_togo.Name = "btn_togo";
            this.btn_togo.PopupItemKey = "showPanelPopup";
            this.btn_togo.PopupItemProvider = this.dockablePopupToolbarsManager;
            this.btn_togo.RightAlignPopup = Infragistics.Win.DefaultableBoolean.True;
            this.btn_togo.Size = new System.Drawing.Size(298, 28);
            this.btn_togo.TabIndex = 8;
            this.btn_togo.Tag = "";
            this.btn_togo.Text = "viewGridPanelButton";
            this.btn_togo.WrapText = false;
            this.btn_togo.Click += new System.EventHandler(this.btn_togo_Click);
            // 
            // dockablePopupToolbarsManager
            // 
            this.dockablePopupToolbarsManager.DesignerFlags = 1;
            this.dockablePopupToolbarsManager.DockWithinContainer = this.primaryEditorPanel;
            this.dockablePopupToolbarsManager.OptionSets.Add(PrimaryEditorToggleControlsOptions);
            this.dockablePopupToolbarsManager.OptionSets.Add(showPanelOptions);
            this.dockablePopupToolbarsManager.ShowFullMenusDelay = 500;
            dockable_popup_toolbar.DockedColumn = 0;
            dockable_popup_toolbar.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Floating;
            dockable_popup_toolbar.DockedRow = 0;
            dockable_popup_toolbar.FloatingLocation = new System.Drawing.Point(877, 189);
            dockable_popup_toolbar.FloatingSize = new System.Drawing.Size(122, 42);
            dockable_popup_toolbar.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            toolsMenu,
            showPanelPopup});
            dockable_popup_toolbar.Text = "dockable_popup_toolbar";
            dockable_popup_toolbar.Visible = false;
            this.dockablePopupToolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            dockable_popup_toolbar});
            showPanelPopup1.SharedPropsInternal.Caption = "showPanelPopup";
            viewEditPanelButton.Checked = true;
            viewEditPanelButton.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
            viewGridPanelButton.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
            showPanelPopup1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            viewEditPanelButton,
            viewGridPanelButton});
            viewGridPanelButton1.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
            viewGridPanelButton1.OptionSetKey = "PrimaryEditorToggleControlsOptions";
            viewGridPanelButton1.SharedPropsInternal.Caption = "viewEditPanelButton";
            viewEditPanelButton1.Checked = true;
            viewEditPanelButton1.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
            viewEditPanelButton1.OptionSetKey = "PrimaryEditorToggleControlsOptions";
            viewEditPanelButton1.SharedPropsInternal.Caption = "viewGridPanelButton";
            rightPanelButton.Checked = true;
            rightPanelButton.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
            rightPanelButton.OptionSetKey = "showPanelOptions";
            rightPanelButton.SharedPropsInternal.Caption = "rightPanelButton";
            toolsMenu1.SharedPropsInternal.Caption = "toolsMenu";
            rightPanelButton1.Checked = true;
            rightPanelButton1.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
            bottomPanelButton.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
            toolsMenu1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            rightPanelButton1,
            bottomPanelButton});
            bottomPanelButton1.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
            bottomPanelButton1.OptionSetKey = "showPanelOptions";
            bottomPanelButton1.SharedPropsInternal.Caption = "bottomPanelButton";
            this.dockablePopupToolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            showPanelPopup1,
            viewGridPanelButton1,
            viewEditPanelButton1,
            rightPanelButton,
            toolsMenu1,
            bottomPanelButton1});
            this.dockablePopupToolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.dockablePopupToolbarsManager_ToolClick);
            // 
            // ebce_gotoaddress
            // 
            this.ebce_gotoaddress.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ebce_gotoaddress.Location = new System.Drawing.Point(10, 453);
            this.ebce_gotoaddress.Multiline = true;
            this.ebce_gotoaddress.Name = "ebce_gotoaddress";
            this.ebce_gotoaddress.ReadOnly = true;
            this.ebce_gotoaddress.Size = new System.Drawing.Size(298, 53);
            this.ebce_gotoaddress.TabIndex = 12;
            this.ebce_gotoaddress.Visible = false;
            // 
            // ebce_webaddress
            // 
            this.ebce_webaddress.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.ebce_webaddress.Location = new System.Drawing.Point(210, 102);
            this.ebce_webaddress.Name = "ebce_webaddress";
            this.ebce_webaddress.Size = new System.Drawing.Size(96, 24);
            this.ebce_webaddress.TabIndex = 3;
            // 
            // ebce_to
            // 
            this.ebce_to.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.ebce_to.Location = new System.Drawing.Point(210, 65);
            this.ebce_to.Name = "ebce_to";
            this.ebce_to.Size = new System.Drawing.Size(96, 24);
            this.ebce_to.TabIndex = 2;
            // 
            // lbcap_branch_for
            // 
            this.lbcap_branch_for.Location = new System.Drawing.Point(10, 65);
            this.lbcap_branch_for.Name = "lbcap_branch_for";
            this.lbcap_branch_for.Size = new System.Drawing.Size(153, 18);
            this.lbcap_branch_for.TabIndex = 94;
            this.lbcap_branch_for.Tag = "";
            this.lbcap_branch_for.Text = "ATlblBranchFor Text";
            this.lbcap_branch_for.WrapText = false;
            // 
            // ebce_name
            // 
            this.ebce_name.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.ebce_name.Location = new System.Drawing.Point(210, 29);
            this.ebce_name.Name = "ebce_name";
            this.ebce_name.Size = new System.Drawing.Size(96, 24);
            this.ebce_name.TabIndex = 0;
            // 
            // lbcap_name
            // 
            this.lbcap_name.Location = new System.Drawing.Point(10, 37);
            this.lbcap_name.Name = "lbcap_name";
            this.lbcap_name.Size = new System.Drawing.Size(158, 18);
            this.lbcap_name.TabIndex = 92;
            this.lbcap_name.Tag = "";
            this.lbcap_name.Text = "ATetCompanyHQ Caption";
            this.lbcap_name.WrapText = false;
            // 
            // cbce_active
            // 
            this.cbce_active.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
            this.cbce_active.Checked = true;
            this.cbce_active.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbce_active.Location = new System.Drawing.Point(10, 9);
            this.cbce_active.Name = "cbce_active";
            this.cbce_active.Size = new System.Drawing.Size(158, 19);
            this.cbce_active.TabIndex = 1;
            this.cbce_active.Tag = "";
            this.cbce_active.Text = "ATetActive";
            // 
            // cmbe_clientgroup
            // 
            this.cmbe_clientgroup.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cmbe_clientgroup.Location = new System.Drawing.Point(210, 175);
            this.cmbe_clientgroup.Name = "cmbe_clientgroup";
            this.cmbe_clientgroup.Size = new System.Drawing.Size(96, 24);
            this.cmbe_clientgroup.TabIndex = 6;
            this.cmbe_clientgroup.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.OnFillClientGroupList);
            // 
            // btn_clientgroup
            // 
            appearance19.TextHAlignAsString = "Center";
            this.btn_clientgroup.Appearance = appearance19;
            this.btn_clientgroup.Location = new System.Drawing.Point(10, 175);
            this.btn_clientgroup.Name = "btn_clientgroup";
            this.btn_clientgroup.Size = new System.Drawing.Size(110, 25);
            this.btn_clientgroup.TabIndex = 7;
            this.btn_clientgroup.Tag = "";
            this.btn_clientgroup.Text = "ATbtnClientGroup Text";
            this.btn_clientgroup.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btn_clientgroup.WrapText = false;
            this.btn_clientgroup.Click += new System.EventHandler(this.btn_clientgroup_Click);
            // 
            // cmbe_region
            // 
            this.cmbe_region.AllowEmptySelection = false;
            this.cmbe_region.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cmbe_region.Location = new System.Drawing.Point(210, 138);
            this.cmbe_region.Name = "cmbe_region";
            this.cmbe_region.Size = new System.Drawing.Size(96, 24);
            this.cmbe_region.TabIndex = 5;
            this.cmbe_region.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.OnFillRegionList);
            // 
            // lbcap_region
            // 
            this.lbcap_region.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.lbcap_region.Location = new System.Drawing.Point(10, 148);
            this.lbcap_region.Name = "lbcap_region";
            this.lbcap_region.Size = new System.Drawing.Size(110, 18);
            this.lbcap_region.TabIndex = 132;
            this.lbcap_region.Tag = "";
            this.lbcap_region.Text = "ATetRegion Caption";
            this.lbcap_region.WrapText = false;
            // 
            // m_ErrProv
            // 
            this.m_ErrProv.ContainerControl = this;
            // 
            // primaryEditor_editarea
            // 
            this.primaryEditor_editarea.Controls.Add(this.btn_notes);
            this.primaryEditor_editarea.Controls.Add(this.ebce_technotes);
            this.primaryEditor_editarea.Controls.Add(this.btn_servicebank);
            this.primaryEditor_editarea.Controls.Add(this.btn_contract);
            this.primaryEditor_editarea.Controls.Add(this.cmbe_contract);
            this.primaryEditor_editarea.Controls.Add(this.dtpe_contract_expires);
            this.primaryEditor_editarea.Controls.Add(this.lbcap_contract_expires);
            this.primaryEditor_editarea.Controls.Add(this.cbce_uses_banking);
            this.primaryEditor_editarea.Controls.Add(this.ebce_notes);
            this.primaryEditor_editarea.Dock = System.Windows.Forms.DockStyle.Left;
            this.primaryEditor_editarea.Location = new System.Drawing.Point(317, 86);
            this.primaryEditor_editarea.Name = "primaryEditor_editarea";
            this.primaryEditor_editarea.Size = new System.Drawing.Size(300, 513);
            this.primaryEditor_editarea.TabIndex = 101;
            // 
            // btn_notes
            // 
            this.btn_notes.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
            appearance20.TextHAlignAsString = "Center";
            this.btn_notes.Appearance = appearance20;
            this.btn_notes.Location = new System.Drawing.Point(12, 181);
            this.btn_notes.Name = "btn_notes";
            this.btn_notes.PopupItemKey = "toolsMenu";
            this.btn_notes.PopupItemProvider = this.dockablePopupToolbarsManager;
            this.btn_notes.RightAlignPopup = Infragistics.Win.DefaultableBoolean.True;
            this.btn_notes.Size = new System.Drawing.Size(271, 28);
            this.btn_notes.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly;
            this.btn_notes.TabIndex = 177;
            this.btn_notes.Tag = "";
            this.btn_notes.Text = "rightPanelButton";
            this.btn_notes.WrapText = false;
            // 
            // ebce_technotes
            // 
            this.ebce_technotes.AcceptsReturn = true;
            this.ebce_technotes.AcceptsTab = true;
            this.ebce_technotes.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ebce_technotes.Location = new System.Drawing.Point(10, 218);
            this.ebce_technotes.Multiline = true;
            this.ebce_technotes.Name = "ebce_technotes";
            this.ebce_technotes.Size = new System.Drawing.Size(273, 288);
            this.ebce_technotes.TabIndex = 176;
            this.ebce_technotes.Visible = false;
            // 
            // btn_servicebank
            // 
            this.btn_servicebank.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
            this.btn_servicebank.Location = new System.Drawing.Point(10, 138);
            this.btn_servicebank.Name = "btn_servicebank";
            this.btn_servicebank.Size = new System.Drawing.Size(273, 27);
            this.btn_servicebank.TabIndex = 4;
            this.btn_servicebank.Tag = "";
            this.btn_servicebank.Text = "ATbtnServiceBank Text";
            this.btn_servicebank.WrapText = false;
            this.btn_servicebank.Click += new System.EventHandler(this.btn_servicebank_Click);
            // 
            // btn_contract
            // 
            appearance21.TextHAlignAsString = "Center";
            this.btn_contract.Appearance = appearance21;
            this.btn_contract.Location = new System.Drawing.Point(10, 28);
            this.btn_contract.Name = "btn_contract";
            this.btn_contract.Size = new System.Drawing.Size(168, 24);
            this.btn_contract.TabIndex = 1;
            this.btn_contract.Tag = "";
            this.btn_contract.Text = "ATetContract Caption";
            this.btn_contract.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btn_contract.WrapText = false;
            this.btn_contract.Click += new System.EventHandler(this.btn_contract_Click);
            // 
            // cmbe_contract
            // 
            this.cmbe_contract.Location = new System.Drawing.Point(192, 28);
            this.cmbe_contract.Name = "cmbe_contract";
            this.cmbe_contract.Size = new System.Drawing.Size(91, 24);
            this.cmbe_contract.TabIndex = 0;
            this.cmbe_contract.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.OnFillContractList);
            // 
            // dtpe_contract_expires
            // 
            this.dtpe_contract_expires.GZEnabled = true;
            this.dtpe_contract_expires.GZReadOnly = false;
            this.dtpe_contract_expires.Location = new System.Drawing.Point(192, 65);
            this.dtpe_contract_expires.Name = "dtpe_contract_expires";
            this.dtpe_contract_expires.Size = new System.Drawing.Size(91, 24);
            this.dtpe_contract_expires.TabIndex = 2;
            // 
            // lbcap_contract_expires
            // 
            this.lbcap_contract_expires.Location = new System.Drawing.Point(10, 74);
            this.lbcap_contract_expires.Name = "lbcap_contract_expires";
            this.lbcap_contract_expires.Size = new System.Drawing.Size(134, 18);
            this.lbcap_contract_expires.TabIndex = 3;
            this.lbcap_contract_expires.Tag = "";
            this.lbcap_contract_expires.Text = "ATetContractExpires Caption";
            this.lbcap_contract_expires.WrapText = false;
            // 
            // cbce_uses_banking
            // 
            this.cbce_uses_banking.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
            this.cbce_uses_banking.Location = new System.Drawing.Point(10, 111);
            this.cbce_uses_banking.Name = "cbce_uses_banking";
            this.cbce_uses_banking.Size = new System.Drawing.Size(273, 18);
            this.cbce_uses_banking.TabIndex = 3;
            this.cbce_uses_banking.Tag = "";
            this.cbce_uses_banking.Text = "ATbtnServiceBank Text";
            // 
            // ebce_notes
            // 
            this.ebce_notes.AcceptsReturn = true;
            this.ebce_notes.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ebce_notes.Location = new System.Drawing.Point(10, 218);
            this.ebce_notes.Multiline = true;
            this.ebce_notes.Name = "ebce_notes";
            this.ebce_notes.Size = new System.Drawing.Size(273, 291);
            this.ebce_notes.TabIndex = 5;
            // 
            // primaryEditor_gridarea
            // 
            this.primaryEditor_gridarea.Controls.Add(this.primaryEditor_grid);
            this.primaryEditor_gridarea.Dock = System.Windows.Forms.DockStyle.Right;
            this.primaryEditor_gridarea.Location = new System.Drawing.Point(616, 86);
            this.primaryEditor_gridarea.Name = "primaryEditor_gridarea";
            this.primaryEditor_gridarea.Size = new System.Drawing.Size(269, 513);
            this.primaryEditor_gridarea.TabIndex = 108;
            // 
            // primaryEditor_grid
            // 
            this.primaryEditor_grid.Cursor = System.Windows.Forms.Cursors.Default;
            this.primaryEditor_grid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.primaryEditor_grid.Location = new System.Drawing.Point(0, 0);
            this.primaryEditor_grid.Name = "primaryEditor_grid";
            this.primaryEditor_grid.Size = new System.Drawing.Size(269, 513);
            this.primaryEditor_grid.TabIndex = 0;
            this.primaryEditor_grid.Tag = "";
            this.primaryEditor_grid.Text = "ATgridCustomFields Caption";
            this.primaryEditor_grid.AfterCellUpdate += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.OnAfterCellUpdate_grid);
            // 
            // PrimaryEditorToolbarsDockAreaLeft
            // 
            this.PrimaryEditorToolbarsDockAreaLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.PrimaryEditorToolbarsDockAreaLeft.BackColor = System.Drawing.SystemColors.Control;
            this.PrimaryEditorToolbarsDockAreaLeft.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this.PrimaryEditorToolbarsDockAreaLeft.ForeColor = System.Drawing.SystemColors.ControlText;
            this.PrimaryEditorToolbarsDockAreaLeft.Location = new System.Drawing.Point(0, 86);
            this.PrimaryEditorToolbarsDockAreaLeft.Name = "PrimaryEditor_DockArea_Left";
            this.PrimaryEditorToolbarsDockAreaLeft.Size = new System.Drawing.Size(0, 513);
            this.PrimaryEditorToolbarsDockAreaLeft.ToolbarsManager = this.PrimaryEditorToolbarsManager;
            // 
            // PrimaryEditorToolbarsDockAreaRight
            // 
            this.PrimaryEditorToolbarsDockAreaRight.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.PrimaryEditorToolbarsDockAreaRight.BackColor = System.Drawing.SystemColors.Control;
            this.PrimaryEditorToolbarsDockAreaRight.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this.PrimaryEditorToolbarsDockAreaRight.ForeColor = System.Drawing.SystemColors.ControlText;
            this.PrimaryEditorToolbarsDockAreaRight.Location = new System.Drawing.Point(885, 86);
            this.PrimaryEditorToolbarsDockAreaRight.Name = "PrimaryEditor_DockArea_Right";
            this.PrimaryEditorToolbarsDockAreaRight.Size = new System.Drawing.Size(0, 513);
            this.PrimaryEditorToolbarsDockAreaRight.ToolbarsManager = this.PrimaryEditorToolbarsManager;
            // 
            // PrimaryEditorToolbarsDockAreaTop
            // 
            this.PrimaryEditorToolbarsDockAreaTop.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.PrimaryEditorToolbarsDockAreaTop.BackColor = System.Drawing.SystemColors.Control;
            this.PrimaryEditorToolbarsDockAreaTop.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this.PrimaryEditorToolbarsDockAreaTop.ForeColor = System.Drawing.SystemColors.ControlText;
            this.PrimaryEditorToolbarsDockAreaTop.Location = new System.Drawing.Point(0, 0);
            this.PrimaryEditorToolbarsDockAreaTop.Name = "PrimaryEditor_DockArea_Top";
            this.PrimaryEditorToolbarsDockAreaTop.Size = new System.Drawing.Size(885, 43);
            this.PrimaryEditorToolbarsDockAreaTop.ToolbarsManager = this.PrimaryEditorToolbarsManager;
            // 
            // PrimaryEditorToolbarsDockAreaBottom
            // 
            this.PrimaryEditorToolbarsDockAreaBottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.PrimaryEditorToolbarsDockAreaBottom.BackColor = System.Drawing.SystemColors.Control;
            this.PrimaryEditorToolbarsDockAreaBottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this.PrimaryEditorToolbarsDockAreaBottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this.PrimaryEditorToolbarsDockAreaBottom.Location = new System.Drawing.Point(0, 599);
            this.PrimaryEditorToolbarsDockAreaBottom.Name = "PrimaryEditor_DockArea_Bottom";
            this.PrimaryEditorToolbarsDockAreaBottom.Size = new System.Drawing.Size(885, 0);
            this.PrimaryEditorToolbarsDockAreaBottom.ToolbarsManager = this.PrimaryEditorToolbarsManager;
            // 
            // DockAreaTop
            // 
            this.DockAreaTop.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.DockAreaTop.BackColor = System.Drawing.SystemColors.Control;
            this.DockAreaTop.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this.DockAreaTop.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DockAreaTop.Location = new System.Drawing.Point(0, 43);
            this.DockAreaTop.Name = "DockArea_Top";
            this.DockAreaTop.Size = new System.Drawing.Size(885, 43);
            this.DockAreaTop.ToolbarsManager = this.PrimaryEditorToolbarsManager;
            // 
            // DockAreaBottom
            // 
            this.DockAreaBottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.DockAreaBottom.BackColor = System.Drawing.SystemColors.Control;
            this.DockAreaBottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this.DockAreaBottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DockAreaBottom.Location = new System.Drawing.Point(0, 599);
            this.DockAreaBottom.Name = "DockArea_Bottom";
            this.DockAreaBottom.Size = new System.Drawing.Size(885, 0);
            this.DockAreaBottom.ToolbarsManager = this.PrimaryEditorToolbarsManager;
            // 
            // DockAreaLeft
            // 
            this.DockAreaLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.DockAreaLeft.BackColor = System.Drawing.SystemColors.Control;
            this.DockAreaLeft.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this.DockAreaLeft.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DockAreaLeft.Location = new System.Drawing.Point(0, 86);
            this.DockAreaLeft.Name = "DockArea_Left";
            this.DockAreaLeft.Size = new System.Drawing.Size(0, 513);
            this.DockAreaLeft.ToolbarsManager = this.PrimaryEditorToolbarsManager;
            // 
            // DockAreaRight
            // 
            this.DockAreaRight.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.DockAreaRight.BackColor = System.Drawing.SystemColors.Control;
            this.DockAreaRight.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this.DockAreaRight.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DockAreaRight.Location = new System.Drawing.Point(885, 86);
            this.DockAreaRight.Name = "DockArea_Right";
            this.DockAreaRight.Size = new System.Drawing.Size(0, 513);
            this.DockAreaRight.ToolbarsManager = this.PrimaryEditorToolbarsManager;
            // 
            // DockableToolbarsDockAreaTop
            // 
            this.DockableToolbarsDockAreaTop.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.DockableToolbarsDockAreaTop.BackColor = System.Drawing.SystemColors.Control;
            this.DockableToolbarsDockAreaTop.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this.DockableToolbarsDockAreaTop.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DockableToolbarsDockAreaTop.Location = new System.Drawing.Point(0, 86);
            this.DockableToolbarsDockAreaTop.Name = "DockableToolbars_DockArea_Top";
            this.DockableToolbarsDockAreaTop.Size = new System.Drawing.Size(885, 0);
            this.DockableToolbarsDockAreaTop.ToolbarsManager = this.dockablePopupToolbarsManager;
            // 
            // DockableToolbarsDockAreaBottom
            // 
            this.DockableToolbarsDockAreaBottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.DockableToolbarsDockAreaBottom.BackColor = System.Drawing.SystemColors.Control;
            this.DockableToolbarsDockAreaBottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this.DockableToolbarsDockAreaBottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DockableToolbarsDockAreaBottom.Location = new System.Drawing.Point(0, 599);
            this.DockableToolbarsDockAreaBottom.Name = "DockableToolbars_DockArea_Bottom";
            this.DockableToolbarsDockAreaBottom.Size = new System.Drawing.Size(885, 0);
            this.DockableToolbarsDockAreaBottom.ToolbarsManager = this.dockablePopupToolbarsManager;
            // 
            // DockableToolbarsDockAreaLeft
            // 
            this.DockableToolbarsDockAreaLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.DockableToolbarsDockAreaLeft.BackColor = System.Drawing.SystemColors.Control;
            this.DockableToolbarsDockAreaLeft.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this.DockableToolbarsDockAreaLeft.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DockableToolbarsDockAreaLeft.Location = new System.Drawing.Point(0, 86);
            this.DockableToolbarsDockAreaLeft.Name = "DockableToolbars_DockArea_Left";
            this.DockableToolbarsDockAreaLeft.Size = new System.Drawing.Size(0, 513);
            this.DockableToolbarsDockAreaLeft.ToolbarsManager = this.dockablePopupToolbarsManager;
            // 
            // DockableToolbarsDockAreaRight
            // 
            this.DockableToolbarsDockAreaRight.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.DockableToolbarsDockAreaRight.BackColor = System.Drawing.SystemColors.Control;
            this.DockableToolbarsDockAreaRight.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this.DockableToolbarsDockAreaRight.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DockableToolbarsDockAreaRight.Location = new System.Drawing.Point(885, 86);
            this.DockableToolbarsDockAreaRight.Name = "DockableToolbars_DockArea_Right";
            this.DockableToolbarsDockAreaRight.Size = new System.Drawing.Size(0, 513);
            this.DockableToolbarsDockAreaRight.ToolbarsManager = this.dockablePopupToolbarsManager;
            // 
            // HeadOfficeInfoForm
            // 
            this.AllowDrop = true;
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(885, 599);
            this.Controls.Add(this.primaryEditor_gridarea);
            this.Controls.Add(this.primaryEditor_editarea);
            this.Controls.Add(this.primaryEditorPanel);
            this.Controls.Add(this.cb_lite);
            this.Controls.Add(this.DockableToolbarsDockAreaLeft);
            this.Controls.Add(this.DockableToolbarsDockAreaRight);
            this.Controls.Add(this.DockAreaLeft);
            this.Controls.Add(this.DockAreaRight);
            this.Controls.Add(this.PrimaryEditorToolbarsDockAreaLeft);
            this.Controls.Add(this.PrimaryEditorToolbarsDockAreaRight);
            this.Controls.Add(this.DockableToolbarsDockAreaBottom);
            this.Controls.Add(this.DockAreaBottom);
            this.Controls.Add(this.PrimaryEditorToolbarsDockAreaBottom);
            this.Controls.Add(this.DockableToolbarsDockAreaTop);
            this.Controls.Add(this.DockAreaTop);
            this.Controls.Add(this.PrimaryEditorToolbarsDockAreaTop);
            this.helpProvider.SetHelpKeyword(this, "");
            this.helpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.MinimumSize = new System.Drawing.Size(614, 563);
            this.Name = "HeadOfficeInfoForm";
            this.helpProvider.SetShowHelp(this, true);
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.Closing += new System.ComponentModel.CancelEventHandler(this.OnClosing_form);
            this.Load += new System.EventHandler(this.OnLoad_form);
            this.SizeChanged += new System.EventHandler(this.primaryEditorPanel_resizeEventhandler);
            this.DragDrop += new System.Windows.Forms.DragEventHandler(this.eblbl_dragaddrop_DragDrop);
            this.DragEnter += new System.Windows.Forms.DragEventHandler(this.eblbl_dragaddrop_DragEnter);
            ((System.ComponentModel.ISupportInitialize)(this.PrimaryEditorToolbarsManager)).EndInit();
            this.primaryEditorPanel.ResumeLayout(false);
            this.primaryEditorPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_billNumber)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_purchase_order)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_authorization_code)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_authorization_code2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_reference)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_tarloc)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_email)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_mailtoaddress)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dockablePopupToolbarsManager)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_gotoaddress)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_webaddress)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_to)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_name)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbce_active)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbe_clientgroup)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbe_region)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_ErrProv)).EndInit();
            this.primaryEditor_editarea.ResumeLayout(false);
            this.primaryEditor_editarea.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_technotes)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbe_contract)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dtpe_contract_expires)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbce_uses_banking)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ebce_notes)).EndInit();
            this.primaryEditor_gridarea.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.primaryEditor_grid)).EndInit();
			this.ResumeLayout(false);
		}






		#region Form closing events and data members
        /// <summary>
        /// Placed at a negative x so it falls outside the visible client area.
        /// </summary>
        private System.Windows.Forms.CheckBox cb_lite;
        /// <summary>
        /// The drop-down that opens showPanelPopup; PromptToSave also moves focus to it to commit
        /// any edit in progress.
        /// </summary>
        private Infragistics.Win.Misc.UltraDropDownButton btn_togo;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor ebce_webaddress;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor ebce_to;
        private Infragistics.Win.Misc.UltraLabel lbcap_branch_for;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor ebce_name;
        private Infragistics.Win.Misc.UltraLabel lbcap_name;
        /// <summary>
        /// Shows the record's broken rules next to the controls, refreshed through
        /// OnErrChanged_object.
        /// </summary>
        private System.Windows.Forms.ErrorProvider m_ErrProv;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor ebce_notes;
        /// <summary>
        /// Filled on load with the record's current region and refilled whenever the combo raises
        /// NeedMoreData.
        /// </summary>
        private GARRATO.WinForm.Controls.GZUltraComboEditor cmbe_region;
        /// <summary>
        /// Refilled after the client group list form reports changes, before the selected ID is set
        /// again.
        /// </summary>
        private GARRATO.WinForm.Controls.GZUltraComboEditor cmbe_clientgroup;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbce_active;
        /// <summary>
        /// Left column holding the identity, address and billing fields; its width is set by the
        /// resize handler.
        /// </summary>
        private System.Windows.Forms.Panel primaryEditorPanel;
        /// <summary>
        /// Middle column holding the contract, banking and notes controls.
        /// </summary>
        private System.Windows.Forms.Panel primaryEditor_editarea;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager PrimaryEditorToolbarsManager;
        /// <summary>
        /// Shares its location and size with ebce_mailtoaddress; the popup tool clicks keep exactly
        /// one of the two visible.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraTextEditor ebce_gotoaddress;
        /// <summary>
        /// Visible by default, while ebce_gotoaddress starts hidden.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraTextEditor ebce_mailtoaddress;
        private System.Windows.Forms.Panel primaryEditor_gridarea;
        /// <summary>
        /// Custom fields grid; initAuthorization sets its add, update and delete rights.
        /// </summary>
        private Infragistics.Win.UltraWinGrid.UltraGrid primaryEditor_grid;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea PrimaryEditorToolbarsDockAreaLeft;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea PrimaryEditorToolbarsDockAreaRight;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea PrimaryEditorToolbarsDockAreaTop;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea PrimaryEditorToolbarsDockAreaBottom;
        private Infragistics.Win.Misc.UltraButton btn_clientgroup;
        private Infragistics.Win.Misc.UltraButton btn_webaddress;
        private Infragistics.Win.Misc.UltraLabel lbcap_region;
        private Infragistics.Win.Misc.UltraButton btn_contract;
        /// <summary>
        /// Its Value is a Guid, or null, that btn_contract_Click checks before opening a contract.
        /// </summary>
        private GARRATO.WinForm.Controls.GZUltraComboEditor cmbe_contract;
        private GARRATO.WinForm.Controls.GZDateTimePicker dtpe_contract_expires;
        private Infragistics.Win.Misc.UltraLabel lbcap_contract_expires;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbce_uses_banking;
        private Infragistics.Win.Misc.UltraButton btn_servicebank;
        private System.Windows.Forms.HelpProvider helpProvider;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor ebce_billNumber;
        private Infragistics.Win.Misc.UltraLabel lbcap_billNumber;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor ebce_purchase_order;
        private Infragistics.Win.Misc.UltraLabel lbcap_purchase_order;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor ebce_authorization_code;
        private Infragistics.Win.Misc.UltraLabel lbcap_authorization_code;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor ebce_authorization_code2;
        private Infragistics.Win.Misc.UltraLabel lbcap_authorization_code2;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor ebce_reference;
        private Infragistics.Win.Misc.UltraLabel lbcap_reference;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor ebce_tarloc;
        private Infragistics.Win.Misc.UltraLabel lbcap_tarloc;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor ebce_email;
        private Infragistics.Win.Misc.UltraLabel lbcap_email;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor ebce_technotes;
        private Infragistics.Win.Misc.UltraDropDownButton btn_notes;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea DockAreaLeft;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea DockAreaRight;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea DockAreaTop;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea DockAreaBottom;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea DockableToolbarsDockAreaLeft;
        /// <summary>
        /// Docks within primaryEditorPanel and keeps its one toolbar hidden; it exists to supply
        /// the popup menus for btn_togo and btn_notes.
        /// </summary>
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager dockablePopupToolbarsManager;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea DockableToolbarsDockAreaRight;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea DockableToolbarsDockAreaTop;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea DockableToolbarsDockAreaBottom;
        /// <summary>
        /// Owns the components created with it, which Dispose releases.
        /// </summary>
        private System.ComponentModel.IContainer components;
		/// <summary>
		/// Set just before a programmatic Close so OnClosing_form does not ask to save again.
		/// </summary>
		bool m_bClosing = false;
		/// <summary>
		/// True when custom fields exist for head offices; set on every initBindings call and read
		/// by the resize handler.
		/// </summary>
		bool m_bLoadingCWS = false;
		/// <summary>
		/// The record being edited; SaveOnly, PromptToSave and NewRecord replace it with a new
		/// instance.
		/// </summary>
		GARRATO.GarroNex.BLL.HeadOffice m_HeadOfficeToEdit;
		//See property ChangesMade below:
		bool m_bChangesMade = false;
        /// <summary>
        /// -1 never matches a real count, so the first status refresh always sets the documents
        /// image.
        /// </summary>
        int m_intAssignedDocsCount = -1;
		#endregion

		#region Form Events
		/// <summary>
		/// The order matters: rights are checked before anything is loaded, and combos are filled
		/// before binding so bound IDs find their entries. initAuthorization runs after binding
		/// because it reads the record's CanWiki, and the Idle handler is attached last.
		/// </summary>
		private void OnLoad_form(object sender, System.EventArgs e)
		{
			//Help 
			this.helpProvider.HelpNamespace = Util.BaseHelpUrl + "/GarroNex_User_Guide.htm#Planning/Head-office_business_information.htm";

			//Form decorations
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor; 
			// Kept hidden while bindings, customization and localization run; shown again at the
			// end of load.
			this.Visible = false;
			//same icon as mainform
			this.Icon = global::GarroNex.Properties.Resources.HeadOffice16icon;

            //Check to make sure we're allowed to view this record
            if (AyaBizUtils.Right("Object.HeadOffice") < 2)
            {
                // The denial text is built by inserting the localized object caption into the
                // localized access-denied format string.
                System.Windows.Forms.DialogResult dr = MessageBox.Show(String.Format(Util._ControlText.GetLocalizedText("AccessDeniedMessage"), Util._ControlText.GetLocalizedText("ATtPlanningHeaderOffice Caption")));
                this.Close();
                // Returning here also skips attaching the Idle handler, so the status refresh
                // never starts for a denied record.
                return;
            }

            //fill the combobox lists
            fillComboBoxes();

            //initialize data bindings
            initBindings();
            //load us up
            Util.LoadFormCustomization("HeadOfficeInfoForm", this, this.PrimaryEditorToolbarsManager, false);

            //PLUGIN MENU & LOCALIZE HELPER MENU INSERTION
            Util.PluginInsertMenu(PrimaryEditorToolbarsManager, new Util.PluginMenuOptionData(true, RootObjectTypes.HeadOffice,
                m_HeadOfficeToEdit, null));
            // Adds the localize helper entries to the same toolbar manager that received the
            // plugin menu.
            Util.LocalizeHelperInsertMenu(PrimaryEditorToolbarsManager,this);
			
			//localize
			Util.Localize(this);
            // The popup manager's tools get their own localize call, separate from the form's.
            Util.Localize(this.dockablePopupToolbarsManager);
			
			//Restore cursor
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;

            // Report rights below 2 hide printing entirely; otherwise the report list is filled
            // for both summary and detailed reports.
            if (AyaBizUtils.Right("Object.Report") < 2)
                PrimaryEditorToolbarsManager.Tools["PrintButton"].SharedProps.Visible = false;
            else
            {
                // Both report keys are passed, so the list offers summary and detailed reports
                // together.
                PrimaryEditorToolbarsManager.Tools["PrintButton"].SharedProps.Visible = true;
                Util.ReportFillList(PrimaryEditorToolbarsManager.Tools["ReportsGenericButtonList"], HeadOfficeList.ReportKey, HeadOfficeListDetailed.ReportKey);
            }
            int iCanWork = AyaBizUtils.Right(RootObjectTypes.Workorder);

            //based on authorization we display information as read only or editable
            initAuthorization();

            //set the status bar
            Application.Idle += new EventHandler(primaryEditor_statusBarEventhandler);
            // Shows the form again after the load steps above, which ran while it was hidden.
            this.Visible = true;
		}

        /// <summary>
        /// Runs for every close path: window button, hotkey, toolbar Close and the Close calls
        /// inside PromptToSave.
        /// </summary>
        private void OnClosing_form(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Close paths that already saved, discarded or deleted set m_bClosing first, so the
            // save prompt is shown only when the user closes the form directly.
            if (!m_bClosing)
            {
                // PromptToSave returns false when the user cancels or keeps the form open because
                // of broken rules.
                if (!PromptToSave(RecordActionType.PromptToSave))
                {
                    e.Cancel = true;
                    // Returning early leaves both the Idle handler and the saved customization
                    // untouched while the form stays open.
                    return;
                }
            }

            //save our size and state
            Application.Idle -= new EventHandler(primaryEditor_statusBarEventhandler);
            // Stores size and toolbar state under the same key OnLoad_form uses to restore them.
            Util.SaveFormCustomization("HeadOfficeInfoForm", this, this.PrimaryEditorToolbarsManager, false);
        }

        /// <summary>
        /// Divides the form into columns: thirds when the custom fields grid is shown, halves
        /// otherwise. For example, an 885-pixel width with the grid gives 295 per panel, editors
        /// start at 98 and are 181 wide, and labels are 82 wide.
        /// </summary>
        private void primaryEditorPanel_resizeEventhandler(object sender, System.EventArgs e)
        {
            // Two-column example: a width of 885 gives 442 per panel, editors at left 147 and 279
            // wide, labels 131 wide, and contract editors at 155 and 271 wide.
            int width = 0;
            int editwidth;
            int labelwidth;
            int padding;
            int heightof3;

            // DisplayRectangle excludes the form border, so the split uses the usable client area.
            System.Drawing.Rectangle formrect = this.DisplayRectangle;
            // Integer division rounds down first; for example a height of 513 gives 171 * 2 = 342.
            heightof3 = ((formrect.Height / 3) * 2);    // two-thirds the height of the form
            // three columns when the custom fields grid is shown, otherwise two
            if (m_bLoadingCWS)
                width = (formrect.Width / 3);
            else
                width = (this.DisplayRectangle.Width / 2);

            // Both left panels always get the same column width.
            primaryEditorPanel.Width = width;
            primaryEditor_editarea.Width = width;

            // Without the grid its panel width is left alone because the panel is hidden.
            if (m_bLoadingCWS == true)
                primaryEditor_gridarea.Width = width;

            // setup the editor heights
            primaryEditorPanel.Height = heightof3;
            // The same two-thirds height is given to all three panels.
            primaryEditor_editarea.Height = heightof3;
            primaryEditor_gridarea.Height = heightof3;

            // editwidth is the label column: it is the left edge of every editor, and each label
            // or label-like button is this width less padding.
            editwidth = primaryEditorPanel.Width / 3;
            // The editor width is what is left of the panel after the label column and a 16-pixel
            // right margin.
            labelwidth = primaryEditorPanel.Width - editwidth;
            labelwidth = labelwidth - 16;
            // Gap kept between a label and its editor.
            padding = 16;

            // Each label and editor pair below repeats the same three assignments so every row
            // lines up.
            lbcap_name.Width = editwidth - padding;
            ebce_name.Left = editwidth;
            ebce_name.Width = labelwidth;

            lbcap_branch_for.Width = editwidth - padding;
            ebce_to.Left = editwidth;
            ebce_to.Width = labelwidth;

            // The web address button takes a label's place in its row.
            btn_webaddress.Width = editwidth - padding;
            ebce_webaddress.Left = editwidth;
            ebce_webaddress.Width = labelwidth;

            lbcap_region.Width = editwidth - padding;
            cmbe_region.Left = editwidth;
            cmbe_region.Width = labelwidth;

            // The client group button likewise stands in for a label.
            btn_clientgroup.Width = editwidth - padding;
            cmbe_clientgroup.Left = editwidth;
            cmbe_clientgroup.Width = labelwidth;

            lbcap_email.Width = editwidth - padding;
            ebce_email.Left = editwidth;
            ebce_email.Width = labelwidth;

            lbcap_billNumber.Width = editwidth - padding;
            ebce_billNumber.Left = editwidth;
            ebce_billNumber.Width = labelwidth;

            lbcap_tarloc.Width = editwidth - padding;
            ebce_tarloc.Left = editwidth;
            ebce_tarloc.Width = labelwidth;

            lbcap_reference.Width = editwidth - padding;
            ebce_reference.Left = editwidth;
            ebce_reference.Width = labelwidth;

            lbcap_authorization_code2.Width = editwidth - padding;
            ebce_authorization_code2.Left = editwidth;
            ebce_authorization_code2.Width = labelwidth;

            // line up authorizationNumber
            lbcap_authorization_code.Width = editwidth - padding;
            ebce_authorization_code.Left = editwidth;
            ebce_authorization_code.Width = labelwidth;

            // line up purchaseNumber
            lbcap_purchase_order.Width = editwidth - padding;
            ebce_purchase_order.Left = editwidth;
            ebce_purchase_order.Width = labelwidth;

            // The contract controls sit 8 pixels further right, so their width shrinks by the same
            // 8.
            labelwidth = labelwidth - 8;

            // line up the contract
            btn_contract.Width = editwidth - padding;
            // Contract rows sit in the middle panel but use the same column sizes as the left
            // panel.
            cmbe_contract.Left = editwidth + 8;
            cmbe_contract.Width = labelwidth;

            lbcap_contract_expires.Width = editwidth - padding;
            // Left edge and width match the contract combo so the two rows stay aligned.
            dtpe_contract_expires.Left = editwidth + 8;
            dtpe_contract_expires.Width = labelwidth;
        }
        

        /// <summary>
        /// Dispatches main toolbar clicks by tool key; every save, close and delete action goes
        /// through PromptToSave.
        /// </summary>
        private void PrimaryEditorToolbarsManager_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
            string sToolKey = e.Tool.Key;

            // Tools added at run time, such as plugin entries, may carry no key and are ignored
            // here.
            if (sToolKey == null)
                return;

            switch (sToolKey)
            {
                case "ToolbarButtonSaveAndExit":
                    PromptToSave(RecordActionType.SaveAndExit);
                    break;

                // The documents dialog edits the record's Docs collection directly; the next idle
                // refresh sees the new count and updates the toolbar image.
                case "ToolbarButtonDocuments":
                    DocsForm docsf = new DocsForm();
                    docsf.DocsToEdit = m_HeadOfficeToEdit.Docs;
                    docsf.RootObjectID = m_HeadOfficeToEdit.ID;
                    // The root and exact object types are both HeadOffice because the documents
                    // belong to the record itself.
                    docsf.ExactObjectType= docsf.RootObjectType = RootObjectTypes.HeadOffice;
                    DialogResult drdocs = docsf.ShowDialog();
                    break;

                case "ToolbarButtonTimestamp":
                    // Shows who created and last modified the record and when; the dialog is
                    // disposed once it closes.
                    RecordHistoryForm rhf = new RecordHistoryForm(m_HeadOfficeToEdit.Creator, m_HeadOfficeToEdit.Modifier, m_HeadOfficeToEdit.Created, m_HeadOfficeToEdit.Modified);
                    DialogResult dr = rhf.ShowDialog();
                    rhf.Dispose();
                    break;

                case "ToolbarButtonSave":
                    PromptToSave(RecordActionType.SaveOnly);
                    break;

                case "ToolbarButtonSaveAndNew":
                    PromptToSave(RecordActionType.SaveAndNew);
                    break;

                case "ToolbarButtonClose":
                    // m_bClosing is still false here, so OnClosing_form asks whether to save
                    // unsaved edits.
                    Close();
                    break;

                case "ToolbarButtonDelete":
                    // Delete asks for confirmation inside PromptToSave and closes the form only if
                    // the delete succeeds.
                    PromptToSave(RecordActionType.DeleteAndExit);
                    break;

                case "ReportsGenericButtonList":
                    // Offers to save first so the report is built from stored data; the report
                    // runs even if the user cancels this prompt.
                    PromptToSave(RecordActionType.PromptToSave);
                    // The clicked list item decides between the summary and detailed report;
                    // either way the list holds only this record's ID.
                    if (Util.ReportHandleToolClickIsSummary(e.Tool))
                        Util.ReportHandleToolClick(e.Tool, HeadOfficeList.ReportKey, HeadOfficeList.GetListForSingleItem(m_HeadOfficeToEdit.ID));
                    else
                        Util.ReportHandleToolClick(e.Tool, HeadOfficeListDetailed.ReportKey, HeadOfficeListDetailed.GetListForSingleItem(m_HeadOfficeToEdit.ID));
                    // Refills the report list after each report run, the same way OnLoad_form
                    // first fills it.
                    Util.ReportFillList(PrimaryEditorToolbarsManager.Tools["ReportsGenericButtonList"], HeadOfficeList.ReportKey, HeadOfficeListDetailed.ReportKey);
                    break;

                case "ToolbarButtonFollowUp":
                    // Opens the follow-up selector for this head office and disposes it once it
                    // closes.
                    FollowUpSelector fu = new FollowUpSelector(m_HeadOfficeToEdit.ID, RootObjectTypes.HeadOffice);
                    DialogResult drfu = fu.ShowDialog();
                    fu.Dispose();
                    break;

                case "ToolbarButtonWiki":
                    // The wiki button is shown only when the record's CanWiki is true, as set in
                    // initAuthorization.
                    Util.OpenWikiPage(RootObjectTypes.HeadOffice, m_HeadOfficeToEdit.ID, false);
                    break;
            }

        }

        /// <summary>
        /// Each option pair switches which of two stacked boxes is visible: the mailing or delivery
        /// address, and the notes or tech notes.
        /// </summary>
        private void dockablePopupToolbarsManager_ToolClick(object sender, ToolClickEventArgs e)
        {
            // Keys come from tools in showPanelPopup and toolsMenu, which open from btn_togo and
            // btn_notes.
            string strName = e.Tool.Key;
            if (strName == null)
                return;

            switch (strName)
            {
                // The tool names do not match the boxes they show; this key displays the delivery
                // address box.
                case "viewEditPanelButton":
                    btn_togo.Text = Util._ControlText.GetLocalizedText("btcap_web");
                    ebce_gotoaddress.Visible = true;
                    ebce_mailtoaddress.Visible = false;
                    break;
                // This key switches back to the mailing address box, the one visible at start.
                case "viewGridPanelButton":
                    btn_togo.Text = Util._ControlText.GetLocalizedText("btcap_emai");
                    ebce_gotoaddress.Visible = false;
                    ebce_mailtoaddress.Visible = true;
                    break;
                // Shows the notes box, which is the one visible at start.
                case "rightPanelButton":
                    btn_notes.Text = Util._ControlText.GetLocalizedText("CBOXP_RightBackstageText");
                    ebce_notes.Visible = true;
                    ebce_technotes.Visible = false;
                    break;
                // Shows the tech notes box and hides the plain notes box.
                case "bottomPanelButton":
                    btn_notes.Text = Util._ControlText.GetLocalizedText("ATtbtn_lookup Text");
                    ebce_notes.Visible = false;
                    ebce_technotes.Visible = true;
                    break;
            }
        }

        /// <summary>
        /// Opens the address dialog for whichever address box is currently visible.
        /// </summary>
        private void btn_togo_Click(object sender, System.EventArgs e)
        {
            // The dialog's first argument follows the same visibility.
            bool sB = ebce_gotoaddress.Visible;
            // The third argument makes the address dialog read-only for users below rights level
            // 3.
            AddressForm af = new AddressForm(sB, false, AyaBizUtils.Right("Object.HeadOffice") < 3);
            // The visible address box decides which address is edited; the other one is passed
            // along as the copy target.
            if (sB)
            {
                af.AddressToEdit = m_HeadOfficeToEdit.GoToAddress;
                af.CopyToAddressToEdit = m_HeadOfficeToEdit.MailToAddress;
            }
            else
            {
                af.AddressToEdit = m_HeadOfficeToEdit.MailToAddress;
                af.CopyToAddressToEdit = m_HeadOfficeToEdit.GoToAddress;
            }
            // The dialog edits the address objects directly; the address boxes are refreshed by
            // the next idle update.
            af.ShowDialog();
        }

        /// <summary>
        /// This button is enabled only while the uses-banking box is checked, as kept by
        /// primaryEditor_setstatus.
        /// </summary>
        private void btn_servicebank_Click(object sender, System.EventArgs e)
        {

            ServiceBankForm sbf = new ServiceBankForm();
            sbf.ObjectType = RootObjectTypes.HeadOffice;
            sbf.ObjectID = m_HeadOfficeToEdit.ID;
            DialogResult dr = sbf.ShowDialog();

        }

        private void btn_webaddress_Click(object sender, System.EventArgs e)
        {
            // Opens whatever web address the record currently holds.
            Util.OpenWebURL(m_HeadOfficeToEdit.WebAddress);
        }

        /// <summary>
        /// Opens the selected contract, or a new one if none is set and the user has the rights to
        /// create it.
        /// </summary>
        private void btn_contract_Click(object sender, EventArgs e)
        {
            ContractInfoForm frmCI = new ContractInfoForm();

            // An empty Guid means no contract is set, which is handled the same as a null value.
            if (cmbe_contract.Value != null && (Guid)cmbe_contract.Value != System.Guid.Empty)
            {
                // The contract is loaded by the Guid held in the combo.
                frmCI.ContractToEdit = Contract.GetItem((Guid)cmbe_contract.Value);
            }
            else
            {
                //no contract set, only create a new one if allowed
                if (AyaBizUtils.Right("Object.Contract") < 3)
                    return;

                // A new contract is created only after the rights check above allows it.
                frmCI.ContractToEdit = Contract.NewItem();
            }
            frmCI.Visible = false;
            DialogResult drCI = frmCI.ShowDialog();
            // Nothing is refilled when the contract dialog reports no changes.
            if (frmCI.ChangesMade)
            {
                // Clearing the ID before refilling the list and then setting it keeps the combo
                // from holding a stale entry; the new ID must be in the refilled list to show.
                m_HeadOfficeToEdit.ContractID = System.Guid.Empty;
                // The refill uses the same arguments as OnFillContractList.
                Util.FillGZComboBoxWithNameIDList("Contract", cmbe_contract, false, System.Guid.Empty, true);
                m_HeadOfficeToEdit.ContractID = frmCI.ContractToEdit.ID;
            }
        }

        /// <summary>
        /// Opens the client group list so groups can be added or edited, then reselects the chosen
        /// group.
        /// </summary>
        private void btn_clientgroup_Click(object sender, System.EventArgs e)
        {
            GenericListForm tempform = new GenericListForm();
            // The full client group list is loaded fresh each time the button is pressed.
            ClientGroups listitems = ClientGroups.GetItems();

            //grid which record to display first
            tempform.SelectedRecordID = cmbe_clientgroup.Value;
            // The list form receives the currently selected group so its grid starts on that row.
            tempform.GridDataSource = listitems;
            DialogResult dr5 = tempform.ShowDialog();
            if (tempform.ChangesMade)
            {
                // Same clear, refill and reassign order as the contract button, so a group created
                // or renamed in the list form appears selected.
                m_HeadOfficeToEdit.ClientGroupID = System.Guid.Empty;
                Util.FillGZComboBoxWithNameIDList("ClientGroup", cmbe_clientgroup, false, System.Guid.Empty, false);
                // The cast assumes the list form returns a Guid in SelectedRecordID whenever
                // ChangesMade is true.
                m_HeadOfficeToEdit.ClientGroupID = (System.Guid)tempform.SelectedRecordID;
            }
        }
        #endregion

        #region Form functions
        /// <summary>
        /// Called on every idle cycle, so it must stay cheap; it refreshes the address boxes,
        /// title, service bank button and documents icon.
        /// </summary>
        void primaryEditor_setstatus()
        {
            // Both address boxes are refreshed even though only one is visible, so switching boxes
            // never shows stale text.
            ebce_mailtoaddress.Text = m_HeadOfficeToEdit.MailToAddress.FullAddress;
            ebce_gotoaddress.Text = m_HeadOfficeToEdit.GoToAddress.FullAddress;
            // The window title follows the record's name as it is edited.
            this.Text = m_HeadOfficeToEdit.Name;

            // Service bank is available only while uses-banking is checked.
            if (cbce_uses_banking.Checked == true)
                btn_servicebank.Enabled = true;
            else
                btn_servicebank.Enabled = false;

            // The docs toolbar image is only reset when the count changes; starting at -1 forces
            // an update on the first idle.
            if (m_intAssignedDocsCount != m_HeadOfficeToEdit.Docs.Count)
            {
                m_intAssignedDocsCount = m_HeadOfficeToEdit.Docs.Count;
                // The image switches on whether at least one document is attached; for example,
                // counts 0 then 2 update the image once.
                Util.AssignedDocsSetImage(PrimaryEditorToolbarsManager, m_intAssignedDocsCount > 0);
            }
        }

        /// <summary>
        /// Attached to Application.Idle in OnLoad_form and detached in OnClosing_form.
        /// </summary>
        void primaryEditor_statusBarEventhandler(object sender, System.EventArgs e)
        {
            this.primaryEditor_setstatus();
        }

        /// <summary>
        /// Rights levels: 4 allows delete, 3 allows edit, below 3 is read-only. The grid follows
        /// the same rules as the editors.
        /// </summary>
        void initAuthorization()
        {
            // For example, a level of 3 gives bFullRights false and bReadOnly false: the record
            // can be edited but not deleted.
            bool bFullRights = AyaBizUtils.Right("Object.HeadOffice") == 4;
            bool bReadOnly = AyaBizUtils.Right("Object.HeadOffice") < 3;

            // Delete on the toolbar and in the grid both depend on full rights.
            PrimaryEditorToolbarsManager.Tools["ToolbarButtonDelete"].SharedProps.Visible = bFullRights;
            if (bFullRights)
                primaryEditor_grid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.True;
            else
                primaryEditor_grid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;

            // Users below level 3 see none of the three save buttons.
            PrimaryEditorToolbarsManager.Tools["ToolbarButtonSaveAndExit"].SharedProps.Visible = !bReadOnly;
            PrimaryEditorToolbarsManager.Tools["ToolbarButtonSaveAndNew"].SharedProps.Visible = !bReadOnly;
            PrimaryEditorToolbarsManager.Tools["ToolbarButtonSave"].SharedProps.Visible = !bReadOnly;
            // The Close button is always hidden; closing uses the window, the hotkey or the save
            // actions.
            PrimaryEditorToolbarsManager.Tools["ToolbarButtonClose"].SharedProps.Visible = false;
            // Follow-ups depend on the schedule marker right, not the head office right.
            PrimaryEditorToolbarsManager.Tools["ToolbarButtonFollowUp"].SharedProps.Visible = AyaBizUtils.Right("Object.ScheduleMarker") > 1;
            PrimaryEditorToolbarsManager.Tools["ToolbarButtonWiki"].SharedProps.Visible = m_HeadOfficeToEdit.CanWiki;
            // Documents are hidden in the Lite edition.
            PrimaryEditorToolbarsManager.Tools["ToolbarButtonDocuments"].SharedProps.Visible = !AyaBizUtils.Lite;

            // Every bound editor and checkbox is disabled for read-only users.
            ebce_name.Enabled = !bReadOnly;
            ebce_to.Enabled = !bReadOnly;
            ebce_notes.Enabled = !bReadOnly;
            ebce_webaddress.Enabled = !bReadOnly;
            ebce_technotes.Enabled = !bReadOnly;
            ebce_billNumber.Enabled = !bReadOnly;
            ebce_email.Enabled = !bReadOnly;
            ebce_tarloc.Enabled = !bReadOnly;
            ebce_reference.Enabled = !bReadOnly;
            ebce_authorization_code2.Enabled = !bReadOnly;
            ebce_authorization_code.Enabled = !bReadOnly;
            ebce_purchase_order.Enabled = !bReadOnly;
            cmbe_region.Enabled = !bReadOnly;
            cmbe_clientgroup.Enabled = !bReadOnly;
            cmbe_contract.Enabled = !bReadOnly;
            dtpe_contract_expires.Enabled = !bReadOnly;
            cbce_active.Enabled = !bReadOnly;
            cbce_uses_banking.Enabled = !bReadOnly;

            // Read-only users cannot add or change grid rows; the method stops here.
            if (bReadOnly)
            {
                primaryEditor_grid.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
                primaryEditor_grid.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
                return;
            }

            // Editors get a fixed add row at the top of the grid and may update cells.
            primaryEditor_grid.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.FixedAddRowOnTop;
            primaryEditor_grid.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.True;
        }

        /// <summary>
        /// Subscribes a new handler on each call; SaveOnly and NewRecord call this again for each
        /// new record instance.
        /// </summary>
        void initBindings()
        {
            // this is custom fields specific
            initializeCustomWorkspace();

            ((CSLA.Core.BindableCollectionBase)(m_HeadOfficeToEdit.GetBrokenRulesCollection())).ListChanged += new System.ComponentModel.ListChangedEventHandler(this.OnErrChanged_object);

            //SIMPLE DATABINDINGS USED FOR STRING, INT, DATETIME ETC
            Util.BindField(ebce_name, "Text", m_HeadOfficeToEdit, "Name");
            // Each editor's Text is bound to the record property of the matching name.
            Util.BindField(ebce_to, "Text", m_HeadOfficeToEdit, "To");
            Util.BindField(ebce_notes, "Text", m_HeadOfficeToEdit, "Notes");
            Util.BindField(ebce_webaddress, "Text", m_HeadOfficeToEdit, "WebAddress");
            Util.BindField(ebce_technotes, "Text", m_HeadOfficeToEdit, "TechNotes");
            Util.BindField(ebce_email, "Text", m_HeadOfficeToEdit, "Email");
            Util.BindField(ebce_billNumber, "Text", m_HeadOfficeToEdit, "BillNumber");
            Util.BindField(ebce_tarloc, "Text", m_HeadOfficeToEdit, "TAR");
            Util.BindField(ebce_reference, "Text", m_HeadOfficeToEdit, "Reference");
            Util.BindField(ebce_authorization_code2, "Text", m_HeadOfficeToEdit, "AuthorizationNumber2");
            Util.BindField(ebce_authorization_code, "Text", m_HeadOfficeToEdit, "AuthorizationNumber");
            Util.BindField(ebce_purchase_order, "Text", m_HeadOfficeToEdit, "PurchaseOrderNumber");

            //COMBOBOX HANDLING
            Util.BindField(cmbe_region, "Value", m_HeadOfficeToEdit, "RegionID");
            // The combos bind their Value to the record's ID properties, so the selected entry
            // must exist in the filled list.
            Util.BindField(cmbe_clientgroup, "Value", m_HeadOfficeToEdit, "ClientGroupID");
            Util.BindField(cmbe_contract, "Value", m_HeadOfficeToEdit, "ContractID");

            // CHECKBOXES
            Util.BindField(cbce_active, "Checked", m_HeadOfficeToEdit, "Active");
            Util.BindField(cbce_uses_banking, "Checked", m_HeadOfficeToEdit, "UsesBanking");
            // The contract expiry picker binds its Value to ContractExpires.
            Util.BindField(dtpe_contract_expires, "Value", m_HeadOfficeToEdit, "ContractExpires");
            // The hidden checkbox is bound to IsDirty so the bindings see the record's dirty
            // state.
            Util.BindField(cb_lite, "Checked", m_HeadOfficeToEdit, "IsDirty");

            //****standard call to trigger broken rule display at startup
            OnErrChanged_object(null, null);
        }

        /// <summary>
        /// Called with null arguments from initBindings; neither argument is read.
        /// </summary>
        void OnErrChanged_object(object sender, System.ComponentModel.ListChangedEventArgs e)
        {
            Util.BrokenRuleFeedback(this, m_HeadOfficeToEdit, m_ErrProv);
        }
        #endregion

        #region Form public properties
        /// <summary>
        /// The setter only stores the reference; nothing is rebound until OnLoad_form or a later
        /// save or new-record step runs.
        /// </summary>
        public GARRATO.GarroNex.BLL.HeadOffice HeadOfficeToEdit
        {
            get { return m_HeadOfficeToEdit; }
            set { m_HeadOfficeToEdit = value; }
        }

        /// <summary>
        /// Tells the caller after the form closes whether any record was saved or deleted.
        /// </summary>
        public bool ChangesMade
        {
            get { return m_bChangesMade; }
        }
        #endregion

        #region Save and delete handling
        /// <summary>
        /// Runs one record action and returns whether the caller may proceed; false means the user
        /// cancelled or the delete failed, and OnClosing_form uses false to keep the form open.
        /// </summary>
        private bool PromptToSave(RecordActionType action)
        {
            //move focus so any pending edit is committed
            btn_togo.Focus();

            // Every branch sets m_bChangesMade only after something was actually saved or deleted.
            switch (action)
            {
                case RecordActionType.DeleteAndExit:
                    // Any answer other than Yes cancels the delete and keeps the form open.
                    if (Util.PromptForDelete() != DialogResult.Yes)
                        return false;
                    try
                    {
                        // The delete runs by ID; the object in memory is not changed.
                        HeadOffice.DeleteItem(m_HeadOfficeToEdit.ID);
                    }
                    catch (Exception ex)
                    {
                        // A delete error is reported and the form stays open on the record.
                        Util.ReportSQLError(ex);
                        return false;
                    }
                    // m_bClosing must be set before Close() so OnClosing_form skips the save
                    // prompt for a record that no longer exists.
                    m_bClosing = true;
                    Close();
                    // Set after Close() returns; callers read ChangesMade after ShowDialog ends,
                    // so the order has no effect on what they see.
                    m_bChangesMade = true;
                    return true;

                case RecordActionType.SaveAndExit:
                    // IsSavable is checked before ApplyEdit and Save; a record that is not savable
                    // is never saved here.
                    if (m_HeadOfficeToEdit.IsSavable)
                    {
                        // ApplyEdit comes before Save so the pending edit is applied to the object
                        // being saved.
                        m_HeadOfficeToEdit.ApplyEdit();
                        m_HeadOfficeToEdit.Save();
                        m_bClosing = true;
                        m_bChangesMade = true;
                        Close();
                        return true;
                    }
                    // A clean record that cannot be saved has nothing to lose and closes straight
                    // away.
                    if (m_HeadOfficeToEdit.IsDirty)
                    {
                        // A dirty but unsavable record has broken rules; Yes discards the edits
                        // and closes, anything else keeps the form open.
                        if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes)
                        {
                            m_bClosing = true;
                            Close();
                            return true;
                        }
                        return false;
                    }
                    m_bClosing = true;
                    Close();
                    return true;

                case RecordActionType.SaveAndNew:
                    if (m_HeadOfficeToEdit.IsSavable)
                    {
                        m_HeadOfficeToEdit.ApplyEdit();
                        m_HeadOfficeToEdit.Save();
                        // The form moves on to a blank record instead of closing.
                        NewRecord();
                        m_bChangesMade = true;
                        return true;
                    }
                    if (m_HeadOfficeToEdit.IsDirty)
                    {
                        if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes)
                        {
                            // Broken edits are dropped by swapping in a new record.
                            NewRecord();
                            return true;
                        }
                        return false;
                    }
                    // A clean record is simply replaced.
                    NewRecord();
                    return true;

                case RecordActionType.SaveOnly:
                    if (m_HeadOfficeToEdit.IsSavable)
                    {
                        m_HeadOfficeToEdit.ApplyEdit();
                        // SaveOnly and PromptToSave keep the object returned by Save() and rebind
                        // to it, because the form may stay open on this record; the paths that close
                        // or replace the record ignore the returned object.
                        m_HeadOfficeToEdit = (HeadOffice)m_HeadOfficeToEdit.Save();
                        // Rebinding also re-wires the broken-rules ListChanged handler and refills
                        // the custom fields grid for the new instance.
                        initBindings();
                        m_bChangesMade = true;
                        return true;
                    }
                    // Nothing savable counts as success even when the record is dirty with broken
                    // rules; no prompt is shown here.
                    return true;

                case RecordActionType.PromptToSave:
                    if (m_HeadOfficeToEdit.IsDirty)
                    {
                        // Cancel stops the caller; No falls through to the final return true
                        // without saving.
                        DialogResult dr = Util.PromptForSave();
                        if (dr == DialogResult.Cancel)
                            return false;

                        if (dr == DialogResult.Yes)
                        {
                            // Only a savable record is saved; otherwise the broken-rules prompt
                            // below decides.
                            if (m_HeadOfficeToEdit.IsSavable)
                            {
                                m_HeadOfficeToEdit.ApplyEdit();
                                m_HeadOfficeToEdit = (HeadOffice)m_HeadOfficeToEdit.Save();
                                initBindings();
                                m_bChangesMade = true;
                                return true;
                            }
                            // Saving was chosen but broken rules block it; Yes lets the caller
                            // continue without saving, otherwise the caller stops.
                            if (m_HeadOfficeToEdit.IsDirty)
                            {
                                if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes)
                                    return true;
                                return false;
                            }
                        }
                    }
                    // Reached when the record is clean or the user answered No, so the caller
                    // proceeds without saving.
                    return true;

                // Covers any RecordActionType value without a case above.
                default:
                    // Unknown actions are refused so the caller does not proceed.
                    return false;
            }
        }

        /// <summary>
        /// Errors are shown in a message box and the current record stays bound when creating a new
        /// one fails.
        /// </summary>
        private void NewRecord()
        {
            // Replaces the bound record with a new one and rebinds all controls to it.
            try
            {
                // The new record replaces the field before binding, so every later handler uses
                // it.
                m_HeadOfficeToEdit = HeadOffice.NewItem();
                initBindings();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + "\r\n" + ex.Source);
            }
        }
        #endregion

        #region FilteredComboboxfillmethods
        /// <summary>
        /// The first fills pass true and the record's current ID, while later refills pass false
        /// and Guid.Empty; the last argument is true for Region and Contract and false for
        /// ClientGroup.
        /// </summary>
        private void fillComboBoxes()
        {
            Util.FillGZComboBoxWithNameIDList("Region", cmbe_region, true, m_HeadOfficeToEdit.RegionID, true);
            Util.FillGZComboBoxWithNameIDList("ClientGroup", cmbe_clientgroup, true, m_HeadOfficeToEdit.ClientGroupID, false);
            Util.FillGZComboBoxWithNameIDList("Contract", cmbe_contract, true, m_HeadOfficeToEdit.ContractID, true);
        }
        //Delegate method for loading regions as required
        private void OnFillRegionList()
        {
            // Raised by the region combo's NeedMoreData event.
            Util.FillGZComboBoxWithNameIDList("Region", cmbe_region, false, System.Guid.Empty, true);
        }
        //Delegate method for loading client groups as required
        private void OnFillClientGroupList()
        {
            // Raised by the client group combo's NeedMoreData event.
            Util.FillGZComboBoxWithNameIDList("ClientGroup", cmbe_clientgroup, false, System.Guid.Empty, false);
        }
        //Delegate method for loading contracts as required
        private void OnFillContractList()
        {
            // Also the same fill that btn_contract_Click runs after a contract changes.
            Util.FillGZComboBoxWithNameIDList("Contract", cmbe_contract, false, System.Guid.Empty, true);
        }
        #endregion

        #region Custom Workspace Support
        /// <summary>
        /// Called at the start of every initBindings, so each new record instance gets its own grid
        /// contents.
        /// </summary>
        private void initializeCustomWorkspace()
        {
            // Returns whether custom fields are set up for head offices; the resize handler uses
            // the same flag to choose between three columns and two.
            m_bLoadingCWS = Util.PrepareCustomFieldsGrid("HeadOffice", primaryEditor_grid);
            if (m_bLoadingCWS)
            {
                // Shows the grid panel and fills the grid from the record's custom fields.
                primaryEditor_gridarea.Visible = true;
                /*load up buckets into ui*/
                Util.GridFromCustomFields(m_HeadOfficeToEdit, primaryEditor_grid);
                return;
            }
            // Hides the grid panel; the new column count applies only from the next SizeChanged.
            primaryEditor_gridarea.Visible = false;
        }

        /// <summary>
        /// Each cell edit copies the whole grid back into the record's custom fields.
        /// </summary>
        private void OnAfterCellUpdate_grid(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
        {
            // Copies the grid back into the bound record, so a later save includes the edit.
            Util.GridToCustomFields(m_HeadOfficeToEdit, primaryEditor_grid);
        }
        #endregion

        #region DragNDrop HandlerCode
        private void eblbl_dragaddrop_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
        {
            // Util.DragEnter decides the drag effect shown while hovering over the form.
            Util.DragEnter(e);
        }

        private void eblbl_dragaddrop_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
        {
            // Dropped items are attached to the record's Docs; the next idle refresh updates the
            // documents icon.
            Util.DragDrop(e, m_HeadOfficeToEdit.Docs, RootObjectTypes.HeadOffice, m_HeadOfficeToEdit.ID, RootObjectTypes.HeadOffice);
        }

        #endregion

        #region Hotkey handling
        //Allows the close hotkey to close out the form
        protected override bool ProcessCmdKey(ref System.Windows.Forms.Message msg, System.Windows.Forms.Keys keyData)
        {
            //DON'T EVEN BOTHER CHECKING IF THERE IS NO MODIFIER PRESSED
            if (Control.ModifierKeys == Keys.None)
            {
                // Keys without Ctrl, Alt or Shift go straight to normal processing, such as typing
                // in an editor.
                return base.ProcessCmdKey(ref msg, keyData);
            }

            // Maps the key combination to an application action.
            HotKeyAction hka = Util.HotKeys(keyData);
            switch (hka)
            {
                case HotKeyAction.CloseForm:
                    //special handling for close()
                    Close();
                    // Returning true marks the key as handled so controls do not also act on it.
                    return true;
                default:
                    break;
            }
            // Unmapped combinations fall through to normal processing.
            return base.ProcessCmdKey(ref msg, keyData);
        }
        #endregion
    }
}
