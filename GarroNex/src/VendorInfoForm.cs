/*
 * Edits one Vendor business object: its phones, fax, type, preferred flag, mail-to address fields,
 * email, notes and an optional custom-fields grid. VendorToEdit must be set before Load runs,
 * because Load checks the user's Vendor right and then binds every control to _Vendor. Load then
 * localizes the form and applies rights-based visibility. An Application.Idle handler copies
 * address summaries, the title and the documents image from _Vendor after each idle. Toolbar
 * actions go through ProcessSave, which replaces _Vendor with the object Save returns and sets the
 * flag that the caller reads back through ChangesMade.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using System.Linq;

using System.Resources;

using GARRATO.GarroNex.BLL;
using Infragistics.Win.UltraWinTabs;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinExplorerBar;

namespace GarroNex
{
	/// <summary>
	/// Every handler reads the _Vendor field directly rather than keeping its own copy, because the
	/// field is replaced after each save and each new item.
	/// </summary>
	public class VendorInfoForm : System.Windows.Forms.Form
	{
		#region Windows Form Designer generated code
		/// <summary>
		/// Builds two toolbar managers. ultraToolbarsManager1 docks inside panel1, and its only
		/// toolbar floats hidden; it serves as the popup source for the two drop-down buttons.
		/// ultraToolbarsManager2 docks on the form and holds the record actions. The tool keys set
		/// here are the strings matched in both ToolClick switches and in SetViewMode, so renaming
		/// a key breaks those lookups.
		/// </summary>
		private void InitializeComponent()   
		{
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.OptionSet _VendorInfoFormTagsViewMode = new Infragistics.Win.UltraWinToolbars.OptionSet("ViewModeOptionSet");
            Infragistics.Win.UltraWinToolbars.OptionSet _VendorInfoFormTagsDesignMode = new Infragistics.Win.UltraWinToolbars.OptionSet("DesignModeOptionSet");
            Infragistics.Win.UltraWinToolbars.UltraToolbar _VendorInfoFormTagsToolbar_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbar("ToolbarLeft");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool _VendorInfoFormTags_toolTagActions = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("toolTagActions");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool _VendorInfoFormTags_toolTagsSelector = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("toolTagsSelector");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool _VendorInfoFormTags_toolTagsSelector_Stacked = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("toolTagsSelector");
            Infragistics.Win.UltraWinToolbars.StateButtonTool _VendorInfoFormTags_toolViewMode = new Infragistics.Win.UltraWinToolbars.StateButtonTool("toolViewMode", "ViewModeOptionSet");
            Infragistics.Win.UltraWinToolbars.StateButtonTool _VendorInfoFormTags_toolDesignMode = new Infragistics.Win.UltraWinToolbars.StateButtonTool("toolDesignMode", "ViewModeOptionSet");
            Infragistics.Win.UltraWinToolbars.StateButtonTool _VendorInfoFormTags_toolDesignMode_Stacked = new Infragistics.Win.UltraWinToolbars.StateButtonTool("toolDesignMode", "ViewModeOptionSet");
            Infragistics.Win.UltraWinToolbars.StateButtonTool _VendorInfoFormTags_toolViewMode_Stacked = new Infragistics.Win.UltraWinToolbars.StateButtonTool("toolViewMode", "ViewModeOptionSet");
            Infragistics.Win.UltraWinToolbars.StateButtonTool _VendorInfoFormTags_toolShowEmptyValues_Stacked = new Infragistics.Win.UltraWinToolbars.StateButtonTool("toolShowEmptyValues", "DesignModeOptionSet");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool _VendorInfoFormTags_toolTagActions_Stacked = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("toolTagActions");
            Infragistics.Win.UltraWinToolbars.StateButtonTool _VendorInfoFormTags_toolShowEmptyValues = new Infragistics.Win.UltraWinToolbars.StateButtonTool("toolShowEmptyValues", "DesignModeOptionSet");
            Infragistics.Win.UltraWinToolbars.StateButtonTool _VendorInfoFormTags_toolPanelToLeft = new Infragistics.Win.UltraWinToolbars.StateButtonTool("toolPanelToLeft", "DesignModeOptionSet");
            Infragistics.Win.UltraWinToolbars.StateButtonTool _VendorInfoFormTags_toolPanelToLeft_Stacked = new Infragistics.Win.UltraWinToolbars.StateButtonTool("toolPanelToLeft", "DesignModeOptionSet");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.UltraToolbar _VendorInfoFormTagsToolbar_Items = new Infragistics.Win.UltraWinToolbars.UltraToolbar("ToolbarItems");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool _VendorInfoFormTags_toolReportsMenuPopup_Bar = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("toolReportsMenu_Stacked");
            Infragistics.Win.UltraWinToolbars.ButtonTool _VendorInfoFormTags_toolSaveAndExit_Bar = new Infragistics.Win.UltraWinToolbars.ButtonTool("toolSaveAndExit");
            Infragistics.Win.UltraWinToolbars.ButtonTool _VendorInfoFormTags_toolDocs_Bar = new Infragistics.Win.UltraWinToolbars.ButtonTool("toolDocs");
            Infragistics.Win.UltraWinToolbars.ButtonTool _VendorInfoFormTags_toolWiki_Bar = new Infragistics.Win.UltraWinToolbars.ButtonTool("toolWiki");
            Infragistics.Win.UltraWinToolbars.ButtonTool _VendorInfoFormTags_toolHistory_Bar = new Infragistics.Win.UltraWinToolbars.ButtonTool("toolHistory");
            Infragistics.Win.UltraWinToolbars.ButtonTool _VendorInfoFormTags_toolFollowUp_Bar = new Infragistics.Win.UltraWinToolbars.ButtonTool("toolFollowUp");
            Infragistics.Win.UltraWinToolbars.ButtonTool _VendorInfoFormTags_toolSaveAndNew_Bar = new Infragistics.Win.UltraWinToolbars.ButtonTool("toolSaveAndNew");
            Infragistics.Win.UltraWinToolbars.ButtonTool _VendorInfoFormTags_toolSave_Bar = new Infragistics.Win.UltraWinToolbars.ButtonTool("toolSave");
            Infragistics.Win.UltraWinToolbars.ButtonTool _VendorInfoFormTags_toolDelete_Bar = new Infragistics.Win.UltraWinToolbars.ButtonTool("toolDelete");
            Infragistics.Win.UltraWinToolbars.ButtonTool _VendorInfoFormTags_toolClose_Bar = new Infragistics.Win.UltraWinToolbars.ButtonTool("toolClose");
            Infragistics.Win.UltraWinToolbars.ButtonTool _VendorInfoFormTags_toolSaveAndExit = new Infragistics.Win.UltraWinToolbars.ButtonTool("toolSaveAndExit");
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool _VendorInfoFormTags_toolDocs = new Infragistics.Win.UltraWinToolbars.ButtonTool("toolDocs");
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool _VendorInfoFormTags_toolHistory = new Infragistics.Win.UltraWinToolbars.ButtonTool("toolHistory");
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool _VendorInfoFormTags_toolSave = new Infragistics.Win.UltraWinToolbars.ButtonTool("toolSave");
            Infragistics.Win.UltraWinToolbars.ButtonTool _VendorInfoFormTags_toolSaveAndNew = new Infragistics.Win.UltraWinToolbars.ButtonTool("toolSaveAndNew");
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool _VendorInfoFormTags_toolClose = new Infragistics.Win.UltraWinToolbars.ButtonTool("toolClose");
            Infragistics.Win.UltraWinToolbars.ButtonTool _VendorInfoFormTags_toolDelete = new Infragistics.Win.UltraWinToolbars.ButtonTool("toolDelete");
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ListTool _VendorInfoFormTags_toolReportsMenu = new Infragistics.Win.UltraWinToolbars.ListTool("toolReportsMenu");
            Infragistics.Win.UltraWinToolbars.ListToolItem _VendorInfoFormTags_listReportsMenu = new Infragistics.Win.UltraWinToolbars.ListToolItem();
            Infragistics.Win.UltraWinToolbars.PopupMenuTool _VendorInfoFormTags_toolReportsMenuPopup = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("toolReportsMenu_Stacked");
            Infragistics.Win.Appearance appearance22 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance23 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ListTool _VendorInfoFormTags_toolReportsMenu_Stacked = new Infragistics.Win.UltraWinToolbars.ListTool("toolReportsMenu");
            Infragistics.Win.UltraWinToolbars.ButtonTool _VendorInfoFormTags_toolFollowUp = new Infragistics.Win.UltraWinToolbars.ButtonTool("toolFollowUp");
            Infragistics.Win.Appearance appearance26 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance27 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool _VendorInfoFormTags_toolWiki = new Infragistics.Win.UltraWinToolbars.ButtonTool("toolWiki");
            Infragistics.Win.Appearance appearance28 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance29 = new Infragistics.Win.Appearance();
            this.cbPreferred = new System.Windows.Forms.CheckBox();
            this.panel1 = new System.Windows.Forms.Panel();
            this.txtGoToAddress = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.btnCountryGo = new Infragistics.Win.Misc.UltraButton();
            this.ultraDropDownButton1 = new Infragistics.Win.Misc.UltraDropDownButton();
            this.ultraToolbarsManager1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.ultraLabel4 = new Infragistics.Win.Misc.UltraLabel();
            this.cboType = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.txtFax = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.txtPhone2 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.txtPhone1 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraCheckEditor1 = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.txtGoToAddressText = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            this.panel2 = new System.Windows.Forms.Panel();
            this.txtNotes = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraDropDownButton2 = new Infragistics.Win.Misc.UltraDropDownButton();
            this.cboState = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel14 = new Infragistics.Win.Misc.UltraLabel();
            this.cboCity = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel15 = new Infragistics.Win.Misc.UltraLabel();
            this.cboCountry = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel16 = new Infragistics.Win.Misc.UltraLabel();
            this.cboZip = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel17 = new Infragistics.Win.Misc.UltraLabel();
            this.cboAddress1 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel18 = new Infragistics.Win.Misc.UltraLabel();
            this.cboAddress2 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel19 = new Infragistics.Win.Misc.UltraLabel();
            this.cboAddress3 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel20 = new Infragistics.Win.Misc.UltraLabel();
            this.txtMailToAddress = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.panel3 = new System.Windows.Forms.Panel();
            this.ultraGridFields = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.ultraToolbarsManager2 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.ultraToolbarsDockArea1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsDockArea2 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsDockArea3 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsDockArea4 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.helpProvider1 = new System.Windows.Forms.HelpProvider();
            this.ultraToolbarsDockArea5 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsDockArea6 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsDockArea7 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsDockArea8 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtGoToAddress)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboType)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtFax)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtPhone2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtPhone1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCheckEditor1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtGoToAddressText)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
            this.panel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtNotes)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboState)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboCity)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboCountry)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboZip)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboAddress1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboAddress2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboAddress3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtMailToAddress)).BeginInit();
            this.panel3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGridFields)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager2)).BeginInit();
            this.SuspendLayout();
            // 
            // cbPreferred
            // 
            this.cbPreferred.Location = new System.Drawing.Point(-336, 28);
            this.cbPreferred.Name = "cbPreferred";
            this.cbPreferred.Size = new System.Drawing.Size(186, 27);
            this.cbPreferred.TabIndex = 5;
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.txtGoToAddress);
            this.panel1.Controls.Add(this.btnCountryGo);
            this.panel1.Controls.Add(this.ultraDropDownButton1);
            this.panel1.Controls.Add(this.ultraLabel4);
            this.panel1.Controls.Add(this.cboType);
            this.panel1.Controls.Add(this.txtFax);
            this.panel1.Controls.Add(this.txtPhone2);
            this.panel1.Controls.Add(this.ultraLabel1);
            this.panel1.Controls.Add(this.txtPhone1);
            this.panel1.Controls.Add(this.ultraLabel2);
            this.panel1.Controls.Add(this.ultraCheckEditor1);
            this.panel1.Controls.Add(this.txtGoToAddressText);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Left;
            this.panel1.Location = new System.Drawing.Point(0, 43);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(316, 483);
            this.panel1.TabIndex = 0;
            // 
            // txtGoToAddress
            // 
            this.txtGoToAddress.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
            this.txtGoToAddress.Location = new System.Drawing.Point(10, 231);
            this.txtGoToAddress.Multiline = true;
            this.txtGoToAddress.Name = "txtGoToAddress";
            this.txtGoToAddress.ReadOnly = true;
            this.txtGoToAddress.Size = new System.Drawing.Size(289, 249);
            this.txtGoToAddress.TabIndex = 110;
            this.txtGoToAddress.Visible = false;
            // 
            // btnCountryGo
            // 
            appearance2.TextHAlignAsString = "Center";
            this.btnCountryGo.Appearance = appearance2;
            this.btnCountryGo.Location = new System.Drawing.Point(10, 120);
            this.btnCountryGo.Name = "btnCountryGo";
            this.btnCountryGo.Size = new System.Drawing.Size(158, 24);
            this.btnCountryGo.TabIndex = 3;
            this.btnCountryGo.Tag = "";
            this.btnCountryGo.Text = "Go to web address";
            this.btnCountryGo.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnCountryGo.WrapText = false;
            this.btnCountryGo.Click += new System.EventHandler(this.btnGoWeb_Click);
            // 
            // ultraDropDownButton1
            // 
            this.ultraDropDownButton1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
            appearance1.TextHAlignAsString = "Center";
            this.ultraDropDownButton1.Appearance = appearance1;
            this.ultraDropDownButton1.Location = new System.Drawing.Point(10, 203);
            this.ultraDropDownButton1.Name = "ultraDropDownButton1";
            this.ultraDropDownButton1.PopupItemKey = "toolTagsSelector";
            this.ultraDropDownButton1.PopupItemProvider = this.ultraToolbarsManager1;
            this.ultraDropDownButton1.RightAlignPopup = Infragistics.Win.DefaultableBoolean.True;
            this.ultraDropDownButton1.Size = new System.Drawing.Size(289, 28);
            this.ultraDropDownButton1.TabIndex = 5;
            this.ultraDropDownButton1.Tag = "";
            this.ultraDropDownButton1.Text = "toolDesignMode";
            this.ultraDropDownButton1.WrapText = false;
            this.ultraDropDownButton1.Click += new System.EventHandler(this.ultraDropDownButton1_Click);
            // 
            // ultraToolbarsManager1
            // 
            this.ultraToolbarsManager1.DesignerFlags = 1;
            this.ultraToolbarsManager1.DockWithinContainer = this.panel1;
            this.ultraToolbarsManager1.OptionSets.Add(_VendorInfoFormTagsViewMode);
            this.ultraToolbarsManager1.OptionSets.Add(_VendorInfoFormTagsDesignMode);
            this.ultraToolbarsManager1.ShowFullMenusDelay = 500;
            _VendorInfoFormTagsToolbar_Left.DockedColumn = 0;
            _VendorInfoFormTagsToolbar_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Floating;
            _VendorInfoFormTagsToolbar_Left.DockedRow = 0;
            _VendorInfoFormTagsToolbar_Left.FloatingLocation = new System.Drawing.Point(877, 189);
            _VendorInfoFormTagsToolbar_Left.FloatingSize = new System.Drawing.Size(122, 42);
            _VendorInfoFormTagsToolbar_Left.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            _VendorInfoFormTags_toolTagActions,
            _VendorInfoFormTags_toolTagsSelector});
            _VendorInfoFormTagsToolbar_Left.Text = "ToolbarLeft";
            _VendorInfoFormTagsToolbar_Left.Visible = false;
            this.ultraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            _VendorInfoFormTagsToolbar_Left});
            _VendorInfoFormTags_toolTagsSelector_Stacked.SharedPropsInternal.Caption = "toolTagsSelector";
            _VendorInfoFormTags_toolViewMode.Checked = true;
            _VendorInfoFormTags_toolViewMode.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
            _VendorInfoFormTags_toolDesignMode.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
            _VendorInfoFormTags_toolTagsSelector_Stacked.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            _VendorInfoFormTags_toolViewMode,
            _VendorInfoFormTags_toolDesignMode});
            _VendorInfoFormTags_toolDesignMode_Stacked.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
            _VendorInfoFormTags_toolDesignMode_Stacked.OptionSetKey = "ViewModeOptionSet";
            _VendorInfoFormTags_toolDesignMode_Stacked.SharedPropsInternal.Caption = "toolViewMode";
            _VendorInfoFormTags_toolViewMode_Stacked.Checked = true;
            _VendorInfoFormTags_toolViewMode_Stacked.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
            _VendorInfoFormTags_toolViewMode_Stacked.OptionSetKey = "ViewModeOptionSet";
            _VendorInfoFormTags_toolViewMode_Stacked.SharedPropsInternal.Caption = "toolDesignMode";
            _VendorInfoFormTags_toolShowEmptyValues_Stacked.Checked = true;
            _VendorInfoFormTags_toolShowEmptyValues_Stacked.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
            _VendorInfoFormTags_toolShowEmptyValues_Stacked.OptionSetKey = "DesignModeOptionSet";
            _VendorInfoFormTags_toolShowEmptyValues_Stacked.SharedPropsInternal.Caption = "toolShowEmptyValues";
            _VendorInfoFormTags_toolTagActions_Stacked.SharedPropsInternal.Caption = "toolTagActions";
            _VendorInfoFormTags_toolShowEmptyValues.Checked = true;
            _VendorInfoFormTags_toolShowEmptyValues.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
            _VendorInfoFormTags_toolPanelToLeft.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
            _VendorInfoFormTags_toolTagActions_Stacked.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            _VendorInfoFormTags_toolShowEmptyValues,
            _VendorInfoFormTags_toolPanelToLeft});
            _VendorInfoFormTags_toolPanelToLeft_Stacked.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
            _VendorInfoFormTags_toolPanelToLeft_Stacked.OptionSetKey = "DesignModeOptionSet";
            _VendorInfoFormTags_toolPanelToLeft_Stacked.SharedPropsInternal.Caption = "toolPanelToLeft";
            this.ultraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            _VendorInfoFormTags_toolTagsSelector_Stacked,
            _VendorInfoFormTags_toolDesignMode_Stacked,
            _VendorInfoFormTags_toolViewMode_Stacked,
            _VendorInfoFormTags_toolShowEmptyValues_Stacked,
            _VendorInfoFormTags_toolTagActions_Stacked,
            _VendorInfoFormTags_toolPanelToLeft_Stacked});
            this.ultraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.ultraToolbarsManager1_ToolClick);
            // 
            // ultraLabel4
            // 
            this.ultraLabel4.Location = new System.Drawing.Point(10, 157);
            this.ultraLabel4.Name = "ultraLabel4";
            this.ultraLabel4.Size = new System.Drawing.Size(158, 24);
            this.ultraLabel4.TabIndex = 107;
            this.ultraLabel4.Tag = "";
            this.ultraLabel4.Text = "Type";
            this.ultraLabel4.WrapText = false;
            // 
            // cboType
            // 
            this.cboType.Location = new System.Drawing.Point(192, 157);
            this.cboType.Name = "cboType";
            this.cboType.Size = new System.Drawing.Size(106, 24);
            this.cboType.TabIndex = 4;
            // 
            // txtFax
            // 
            this.txtFax.Location = new System.Drawing.Point(192, 120);
            this.txtFax.Name = "txtFax";
            this.txtFax.Size = new System.Drawing.Size(106, 24);
            this.txtFax.TabIndex = 2;
            // 
            // txtPhone2
            // 
            this.txtPhone2.Location = new System.Drawing.Point(192, 83);
            this.txtPhone2.Name = "txtPhone2";
            this.txtPhone2.Size = new System.Drawing.Size(106, 24);
            this.txtPhone2.TabIndex = 1;
            // 
            // ultraLabel1
            // 
            this.ultraLabel1.Location = new System.Drawing.Point(10, 83);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new System.Drawing.Size(158, 24);
            this.ultraLabel1.TabIndex = 94;
            this.ultraLabel1.Tag = "";
            this.ultraLabel1.Text = "Phone (2)";
            this.ultraLabel1.WrapText = false;
            // 
            // txtPhone1
            // 
            this.txtPhone1.Location = new System.Drawing.Point(192, 46);
            this.txtPhone1.Name = "txtPhone1";
            this.txtPhone1.Size = new System.Drawing.Size(106, 24);
            this.txtPhone1.TabIndex = 0;
            // 
            // ultraLabel2
            // 
            this.ultraLabel2.Location = new System.Drawing.Point(10, 46);
            this.ultraLabel2.Name = "ultraLabel2";
            this.ultraLabel2.Size = new System.Drawing.Size(158, 24);
            this.ultraLabel2.TabIndex = 92;
            this.ultraLabel2.Tag = "";
            this.ultraLabel2.Text = "Phone (1) / Fax";
            this.ultraLabel2.WrapText = false;
            // 
            // ultraCheckEditor1
            // 
            this.ultraCheckEditor1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
            this.ultraCheckEditor1.Checked = true;
            this.ultraCheckEditor1.CheckState = System.Windows.Forms.CheckState.Checked;
            this.ultraCheckEditor1.Location = new System.Drawing.Point(10, 9);
            this.ultraCheckEditor1.Name = "ultraCheckEditor1";
            this.ultraCheckEditor1.Size = new System.Drawing.Size(275, 19);
            this.ultraCheckEditor1.TabIndex = 6;
            this.ultraCheckEditor1.Tag = "";
            this.ultraCheckEditor1.Text = "Preferred";
            // 
            // txtGoToAddressText
            // 
            this.txtGoToAddressText.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
            this.txtGoToAddressText.Location = new System.Drawing.Point(10, 231);
            this.txtGoToAddressText.Multiline = true;
            this.txtGoToAddressText.Name = "txtGoToAddressText";
            this.txtGoToAddressText.ReadOnly = true;
            this.txtGoToAddressText.Size = new System.Drawing.Size(289, 249);
            this.txtGoToAddressText.TabIndex = 7;
            // 
            // errorProvider1
            // 
            this.errorProvider1.ContainerControl = this;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.txtNotes);
            this.panel2.Controls.Add(this.ultraDropDownButton2);
            this.panel2.Controls.Add(this.cboState);
            this.panel2.Controls.Add(this.ultraLabel14);
            this.panel2.Controls.Add(this.cboCity);
            this.panel2.Controls.Add(this.ultraLabel15);
            this.panel2.Controls.Add(this.cboCountry);
            this.panel2.Controls.Add(this.ultraLabel16);
            this.panel2.Controls.Add(this.cboZip);
            this.panel2.Controls.Add(this.ultraLabel17);
            this.panel2.Controls.Add(this.cboAddress1);
            this.panel2.Controls.Add(this.ultraLabel18);
            this.panel2.Controls.Add(this.cboAddress2);
            this.panel2.Controls.Add(this.ultraLabel19);
            this.panel2.Controls.Add(this.cboAddress3);
            this.panel2.Controls.Add(this.ultraLabel20);
            this.panel2.Controls.Add(this.txtMailToAddress);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Left;
            this.panel2.Location = new System.Drawing.Point(316, 43);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(320, 483);
            this.panel2.TabIndex = 101;
            // 
            // txtNotes
            // 
            this.txtNotes.AcceptsReturn = true;
            this.txtNotes.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
            this.txtNotes.Location = new System.Drawing.Point(4, 238);
            this.txtNotes.Multiline = true;
            this.txtNotes.Name = "txtNotes";
            this.txtNotes.Size = new System.Drawing.Size(306, 242);
            this.txtNotes.TabIndex = 179;
            this.txtNotes.Visible = false;
            // 
            // ultraDropDownButton2
            // 
            this.ultraDropDownButton2.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
            appearance3.TextHAlignAsString = "Center";
            this.ultraDropDownButton2.Appearance = appearance3;
            this.ultraDropDownButton2.Location = new System.Drawing.Point(4, 203);
            this.ultraDropDownButton2.Name = "ultraDropDownButton2";
            this.ultraDropDownButton2.PopupItemKey = "toolTagActions";
            this.ultraDropDownButton2.PopupItemProvider = this.ultraToolbarsManager1;
            this.ultraDropDownButton2.RightAlignPopup = Infragistics.Win.DefaultableBoolean.True;
            this.ultraDropDownButton2.Size = new System.Drawing.Size(306, 28);
            this.ultraDropDownButton2.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.Split;
            this.ultraDropDownButton2.TabIndex = 178;
            this.ultraDropDownButton2.Tag = "";
            this.ultraDropDownButton2.Text = "toolShowEmptyValues";
            this.ultraDropDownButton2.WrapText = false;
            // 
            // cboState
            // 
            this.cboState.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cboState.Location = new System.Drawing.Point(214, 33);
            this.cboState.Name = "cboState";
            this.cboState.Size = new System.Drawing.Size(96, 24);
            this.cboState.TabIndex = 163;
            // 
            // ultraLabel14
            // 
            this.ultraLabel14.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.ultraLabel14.Location = new System.Drawing.Point(4, 39);
            this.ultraLabel14.Name = "ultraLabel14";
            this.ultraLabel14.Size = new System.Drawing.Size(169, 19);
            this.ultraLabel14.TabIndex = 164;
            this.ultraLabel14.Tag = "";
            this.ultraLabel14.Text = "State/Province";
            this.ultraLabel14.WrapText = false;
            // 
            // cboCity
            // 
            this.cboCity.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cboCity.Location = new System.Drawing.Point(214, 166);
            this.cboCity.Name = "cboCity";
            this.cboCity.Size = new System.Drawing.Size(96, 24);
            this.cboCity.TabIndex = 161;
            // 
            // ultraLabel15
            // 
            this.ultraLabel15.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.ultraLabel15.Location = new System.Drawing.Point(4, 172);
            this.ultraLabel15.Name = "ultraLabel15";
            this.ultraLabel15.Size = new System.Drawing.Size(169, 18);
            this.ultraLabel15.TabIndex = 162;
            this.ultraLabel15.Tag = "";
            this.ultraLabel15.Text = "City";
            this.ultraLabel15.WrapText = false;
            // 
            // cboCountry
            // 
            this.cboCountry.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cboCountry.Location = new System.Drawing.Point(214, 140);
            this.cboCountry.Name = "cboCountry";
            this.cboCountry.Size = new System.Drawing.Size(96, 24);
            this.cboCountry.TabIndex = 159;
            // 
            // ultraLabel16
            // 
            this.ultraLabel16.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.ultraLabel16.Location = new System.Drawing.Point(4, 145);
            this.ultraLabel16.Name = "ultraLabel16";
            this.ultraLabel16.Size = new System.Drawing.Size(169, 19);
            this.ultraLabel16.TabIndex = 160;
            this.ultraLabel16.Tag = "";
            this.ultraLabel16.Text = "Country";
            this.ultraLabel16.WrapText = false;
            // 
            // cboZip
            // 
            this.cboZip.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cboZip.Location = new System.Drawing.Point(214, 113);
            this.cboZip.Name = "cboZip";
            this.cboZip.Size = new System.Drawing.Size(96, 24);
            this.cboZip.TabIndex = 157;
            // 
            // ultraLabel17
            // 
            this.ultraLabel17.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.ultraLabel17.Location = new System.Drawing.Point(4, 115);
            this.ultraLabel17.Name = "ultraLabel17";
            this.ultraLabel17.Size = new System.Drawing.Size(169, 22);
            this.ultraLabel17.TabIndex = 158;
            this.ultraLabel17.Tag = "";
            this.ultraLabel17.Text = "Zip/postal code";
            this.ultraLabel17.WrapText = false;
            // 
            // cboAddress1
            // 
            this.cboAddress1.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cboAddress1.Location = new System.Drawing.Point(214, 87);
            this.cboAddress1.Name = "cboAddress1";
            this.cboAddress1.Size = new System.Drawing.Size(96, 24);
            this.cboAddress1.TabIndex = 155;
            // 
            // ultraLabel18
            // 
            this.ultraLabel18.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.ultraLabel18.Location = new System.Drawing.Point(4, 92);
            this.ultraLabel18.Name = "ultraLabel18";
            this.ultraLabel18.Size = new System.Drawing.Size(169, 19);
            this.ultraLabel18.TabIndex = 156;
            this.ultraLabel18.Tag = "";
            this.ultraLabel18.Text = "Address (1)";
            this.ultraLabel18.WrapText = false;
            // 
            // cboAddress2
            // 
            this.cboAddress2.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cboAddress2.Location = new System.Drawing.Point(214, 60);
            this.cboAddress2.Name = "cboAddress2";
            this.cboAddress2.Size = new System.Drawing.Size(96, 24);
            this.cboAddress2.TabIndex = 153;
            // 
            // ultraLabel19
            // 
            this.ultraLabel19.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.ultraLabel19.Location = new System.Drawing.Point(4, 66);
            this.ultraLabel19.Name = "ultraLabel19";
            this.ultraLabel19.Size = new System.Drawing.Size(169, 18);
            this.ultraLabel19.TabIndex = 154;
            this.ultraLabel19.Tag = "";
            this.ultraLabel19.Text = "Address (2)";
            this.ultraLabel19.WrapText = false;
            // 
            // cboAddress3
            // 
            this.cboAddress3.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cboAddress3.Location = new System.Drawing.Point(214, 7);
            this.cboAddress3.Name = "cboAddress3";
            this.cboAddress3.Size = new System.Drawing.Size(96, 24);
            this.cboAddress3.TabIndex = 151;
            // 
            // ultraLabel20
            // 
            this.ultraLabel20.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.ultraLabel20.Location = new System.Drawing.Point(4, 13);
            this.ultraLabel20.Name = "ultraLabel20";
            this.ultraLabel20.Size = new System.Drawing.Size(169, 18);
            this.ultraLabel20.TabIndex = 152;
            this.ultraLabel20.Tag = "";
            this.ultraLabel20.Text = "Address (3)";
            this.ultraLabel20.WrapText = false;
            // 
            // txtMailToAddress
            // 
            this.txtMailToAddress.AcceptsReturn = true;
            this.txtMailToAddress.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
            this.txtMailToAddress.Location = new System.Drawing.Point(5, 238);
            this.txtMailToAddress.Multiline = true;
            this.txtMailToAddress.Name = "txtMailToAddress";
            this.txtMailToAddress.Size = new System.Drawing.Size(305, 242);
            this.txtMailToAddress.TabIndex = 0;
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.ultraGridFields);
            this.panel3.Dock = System.Windows.Forms.DockStyle.Right;
            this.panel3.Location = new System.Drawing.Point(637, 43);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(269, 483);
            this.panel3.TabIndex = 108;
            // 
            // ultraGridFields
            // 
            this.ultraGridFields.Cursor = System.Windows.Forms.Cursors.Default;
            this.ultraGridFields.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraGridFields.Location = new System.Drawing.Point(0, 0);
            this.ultraGridFields.Name = "ultraGridFields";
            this.ultraGridFields.Size = new System.Drawing.Size(269, 483);
            this.ultraGridFields.TabIndex = 0;
            this.ultraGridFields.Tag = "";
            this.ultraGridFields.Text = "ultraGrid1";
            this.ultraGridFields.AfterCellUpdate += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.ultraGridFields_AfterCellUpdate);
            // 
            // ultraToolbarsManager2
            // 
            this.ultraToolbarsManager2.DesignerFlags = 1;
            this.ultraToolbarsManager2.DockWithinContainer = this;
            this.ultraToolbarsManager2.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.ultraToolbarsManager2.ShowFullMenusDelay = 500;
            _VendorInfoFormTagsToolbar_Items.DockedColumn = 0;
            _VendorInfoFormTagsToolbar_Items.DockedRow = 0;
            _VendorInfoFormTagsToolbar_Items.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            _VendorInfoFormTags_toolReportsMenuPopup_Bar,
            _VendorInfoFormTags_toolSaveAndExit_Bar,
            _VendorInfoFormTags_toolDocs_Bar,
            _VendorInfoFormTags_toolWiki_Bar,
            _VendorInfoFormTags_toolHistory_Bar,
            _VendorInfoFormTags_toolFollowUp_Bar,
            _VendorInfoFormTags_toolSaveAndNew_Bar,
            _VendorInfoFormTags_toolSave_Bar,
            _VendorInfoFormTags_toolDelete_Bar,
            _VendorInfoFormTags_toolClose_Bar});
            _VendorInfoFormTagsToolbar_Items.Text = "ToolbarItems";
            this.ultraToolbarsManager2.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            _VendorInfoFormTagsToolbar_Items});
            this.ultraToolbarsManager2.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.ultraToolbarsManager2.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            this.ultraToolbarsManager2.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            _VendorInfoFormTags_toolSaveAndExit.SharedPropsInternal.AccessibleDescription = "Save and exit";
            appearance10.Image = global::GarroNex.Properties.Resources.SaveExit32;
            _VendorInfoFormTags_toolSaveAndExit.SharedPropsInternal.AppearancesLarge.Appearance = appearance10;
            appearance11.Image = global::GarroNex.Properties.Resources.SaveExit16;
            _VendorInfoFormTags_toolSaveAndExit.SharedPropsInternal.AppearancesSmall.Appearance = appearance11;
            _VendorInfoFormTags_toolSaveAndExit.SharedPropsInternal.Caption = "toolSaveAndExit";
            appearance4.Image = global::GarroNex.Properties.Resources.Documents32;
            _VendorInfoFormTags_toolDocs.SharedPropsInternal.AppearancesLarge.Appearance = appearance4;
            appearance5.Image = global::GarroNex.Properties.Resources.Documents16;
            _VendorInfoFormTags_toolDocs.SharedPropsInternal.AppearancesSmall.Appearance = appearance5;
            _VendorInfoFormTags_toolDocs.SharedPropsInternal.Caption = "toolDocs";
            appearance6.Image = global::GarroNex.Properties.Resources.RecordHistory32;
            _VendorInfoFormTags_toolHistory.SharedPropsInternal.AppearancesLarge.Appearance = appearance6;
            appearance7.Image = global::GarroNex.Properties.Resources.RecordHistory16;
            _VendorInfoFormTags_toolHistory.SharedPropsInternal.AppearancesSmall.Appearance = appearance7;
            _VendorInfoFormTags_toolHistory.SharedPropsInternal.Caption = "toolHistory";
            _VendorInfoFormTags_toolSave.SharedPropsInternal.Caption = "toolSave";
            _VendorInfoFormTags_toolSave.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            appearance8.Image = global::GarroNex.Properties.Resources.SaveNew32;
            _VendorInfoFormTags_toolSaveAndNew.SharedPropsInternal.AppearancesLarge.Appearance = appearance8;
            appearance9.Image = global::GarroNex.Properties.Resources.SaveNew16;
            _VendorInfoFormTags_toolSaveAndNew.SharedPropsInternal.AppearancesSmall.Appearance = appearance9;
            _VendorInfoFormTags_toolSaveAndNew.SharedPropsInternal.Caption = "toolSaveAndNew";
            _VendorInfoFormTags_toolClose.SharedPropsInternal.Caption = "toolClose";
            _VendorInfoFormTags_toolClose.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            appearance12.Image = global::GarroNex.Properties.Resources.Delete32;
            _VendorInfoFormTags_toolDelete.SharedPropsInternal.AppearancesLarge.Appearance = appearance12;
            appearance13.Image = global::GarroNex.Properties.Resources.Delete16;
            _VendorInfoFormTags_toolDelete.SharedPropsInternal.AppearancesSmall.Appearance = appearance13;
            _VendorInfoFormTags_toolDelete.SharedPropsInternal.Caption = "toolDelete";
            _VendorInfoFormTags_toolReportsMenu.DisplayCheckmark = false;
            _VendorInfoFormTags_listReportsMenu.Text = "ListItem1";
            _VendorInfoFormTags_toolReportsMenu.ListToolItemsInternal.Add(_VendorInfoFormTags_listReportsMenu);
            appearance22.Image = global::GarroNex.Properties.Resources.Print32;
            _VendorInfoFormTags_toolReportsMenuPopup.SharedPropsInternal.AppearancesLarge.Appearance = appearance22;
            appearance23.Image = global::GarroNex.Properties.Resources.Print16;
            _VendorInfoFormTags_toolReportsMenuPopup.SharedPropsInternal.AppearancesSmall.Appearance = appearance23;
            _VendorInfoFormTags_toolReportsMenuPopup.SharedPropsInternal.Caption = "toolReportsMenu_Stacked";
            _VendorInfoFormTags_toolReportsMenuPopup.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            _VendorInfoFormTags_toolReportsMenuPopup.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            _VendorInfoFormTags_toolReportsMenu_Stacked});
            appearance26.Image = global::GarroNex.Properties.Resources.FollowUp32;
            _VendorInfoFormTags_toolFollowUp.SharedPropsInternal.AppearancesLarge.Appearance = appearance26;
            appearance27.Image = global::GarroNex.Properties.Resources.FollowUp16;
            _VendorInfoFormTags_toolFollowUp.SharedPropsInternal.AppearancesSmall.Appearance = appearance27;
            _VendorInfoFormTags_toolFollowUp.SharedPropsInternal.Caption = "toolFollowUp";
            _VendorInfoFormTags_toolFollowUp.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            appearance28.Image = global::GarroNex.Properties.Resources.Wiki32;
            _VendorInfoFormTags_toolWiki.SharedPropsInternal.AppearancesLarge.Appearance = appearance28;
            appearance29.Image = global::GarroNex.Properties.Resources.Wiki16;
            _VendorInfoFormTags_toolWiki.SharedPropsInternal.AppearancesSmall.Appearance = appearance29;
            _VendorInfoFormTags_toolWiki.SharedPropsInternal.Caption = "toolWiki";
            this.ultraToolbarsManager2.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            _VendorInfoFormTags_toolSaveAndExit,
            _VendorInfoFormTags_toolDocs,
            _VendorInfoFormTags_toolHistory,
            _VendorInfoFormTags_toolSave,
            _VendorInfoFormTags_toolSaveAndNew,
            _VendorInfoFormTags_toolClose,
            _VendorInfoFormTags_toolDelete,
            _VendorInfoFormTags_toolReportsMenu,
            _VendorInfoFormTags_toolReportsMenuPopup,
            _VendorInfoFormTags_toolFollowUp,
            _VendorInfoFormTags_toolWiki});
            this.ultraToolbarsManager2.UseLargeImagesOnToolbar = true;
            this.ultraToolbarsManager2.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.ultraToolbarsManager2_ToolClick);
            // 
            // ultraToolbarsDockArea1
            // 
            this.ultraToolbarsDockArea1.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea1.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea1.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this.ultraToolbarsDockArea1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea1.Location = new System.Drawing.Point(0, 43);
            this.ultraToolbarsDockArea1.Name = "ultraToolbarsDockArea1";
            this.ultraToolbarsDockArea1.Size = new System.Drawing.Size(0, 483);
            this.ultraToolbarsDockArea1.ToolbarsManager = this.ultraToolbarsManager2;
            // 
            // ultraToolbarsDockArea2
            // 
            this.ultraToolbarsDockArea2.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea2.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea2.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this.ultraToolbarsDockArea2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea2.Location = new System.Drawing.Point(906, 43);
            this.ultraToolbarsDockArea2.Name = "ultraToolbarsDockArea2";
            this.ultraToolbarsDockArea2.Size = new System.Drawing.Size(0, 483);
            this.ultraToolbarsDockArea2.ToolbarsManager = this.ultraToolbarsManager2;
            // 
            // ultraToolbarsDockArea3
            // 
            this.ultraToolbarsDockArea3.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea3.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea3.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this.ultraToolbarsDockArea3.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea3.Location = new System.Drawing.Point(0, 0);
            this.ultraToolbarsDockArea3.Name = "ultraToolbarsDockArea3";
            this.ultraToolbarsDockArea3.Size = new System.Drawing.Size(906, 43);
            this.ultraToolbarsDockArea3.ToolbarsManager = this.ultraToolbarsManager2;
            // 
            // ultraToolbarsDockArea4
            // 
            this.ultraToolbarsDockArea4.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea4.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea4.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this.ultraToolbarsDockArea4.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea4.Location = new System.Drawing.Point(0, 526);
            this.ultraToolbarsDockArea4.Name = "ultraToolbarsDockArea4";
            this.ultraToolbarsDockArea4.Size = new System.Drawing.Size(906, 0);
            this.ultraToolbarsDockArea4.ToolbarsManager = this.ultraToolbarsManager2;
            // 
            // ultraToolbarsDockArea5
            // 
            this.ultraToolbarsDockArea5.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea5.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea5.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this.ultraToolbarsDockArea5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea5.Location = new System.Drawing.Point(0, 43);
            this.ultraToolbarsDockArea5.Name = "ultraToolbarsDockArea5";
            this.ultraToolbarsDockArea5.Size = new System.Drawing.Size(906, 0);
            this.ultraToolbarsDockArea5.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // ultraToolbarsDockArea6
            // 
            this.ultraToolbarsDockArea6.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea6.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea6.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this.ultraToolbarsDockArea6.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea6.Location = new System.Drawing.Point(0, 526);
            this.ultraToolbarsDockArea6.Name = "ultraToolbarsDockArea6";
            this.ultraToolbarsDockArea6.Size = new System.Drawing.Size(906, 0);
            this.ultraToolbarsDockArea6.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // ultraToolbarsDockArea7
            // 
            this.ultraToolbarsDockArea7.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea7.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea7.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this.ultraToolbarsDockArea7.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea7.Location = new System.Drawing.Point(0, 43);
            this.ultraToolbarsDockArea7.Name = "ultraToolbarsDockArea7";
            this.ultraToolbarsDockArea7.Size = new System.Drawing.Size(0, 483);
            this.ultraToolbarsDockArea7.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // ultraToolbarsDockArea8
            // 
            this.ultraToolbarsDockArea8.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea8.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea8.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this.ultraToolbarsDockArea8.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea8.Location = new System.Drawing.Point(906, 43);
            this.ultraToolbarsDockArea8.Name = "ultraToolbarsDockArea8";
            this.ultraToolbarsDockArea8.Size = new System.Drawing.Size(0, 483);
            this.ultraToolbarsDockArea8.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // VendorInfoForm
            // 
            this.AllowDrop = true;
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(906, 526);
            this.Controls.Add(this.panel3);
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.cbPreferred);
            this.Controls.Add(this.ultraToolbarsDockArea7);
            this.Controls.Add(this.ultraToolbarsDockArea8);
            this.Controls.Add(this.ultraToolbarsDockArea1);
            this.Controls.Add(this.ultraToolbarsDockArea2);
            this.Controls.Add(this.ultraToolbarsDockArea6);
            this.Controls.Add(this.ultraToolbarsDockArea4);
            this.Controls.Add(this.ultraToolbarsDockArea5);
            this.Controls.Add(this.ultraToolbarsDockArea3);
            this.helpProvider1.SetHelpKeyword(this, "");
            this.helpProvider1.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.MinimumSize = new System.Drawing.Size(614, 563);
            this.Name = "VendorInfoForm";
            this.helpProvider1.SetShowHelp(this, true);
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.Closing += new System.ComponentModel.CancelEventHandler(this.VendorInfoForm_Closing);
            this.Load += new System.EventHandler(this.VendorInfoForm_Load);
            this.SizeChanged += new System.EventHandler(this.VendorInfoForm_SizeChanged);
            this.DragDrop += new System.Windows.Forms.DragEventHandler(this.VendorInfoForm_DragDrop);
            this.DragEnter += new System.Windows.Forms.DragEventHandler(this.VendorInfoForm_DragEnter);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtGoToAddress)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboType)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtFax)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtPhone2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtPhone1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCheckEditor1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtGoToAddressText)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtNotes)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboState)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboCity)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboCountry)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboZip)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboAddress1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboAddress2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboAddress3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtMailToAddress)).EndInit();
            this.panel3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGridFields)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager2)).EndInit();
            this.ResumeLayout(false);

		}
		#endregion
		/// <summary>
		/// Sits at a negative x, entirely left of the visible area, yet SetupBindings binds it to
		/// Preferred as well as ultraCheckEditor1.
		/// </summary>
		private System.Windows.Forms.CheckBox cbPreferred;
		private Infragistics.Win.Misc.UltraButton btnCountryGo;
		/// <summary>
		/// Read-only summary of GoToAddress, filled by SetTags. It starts hidden and occupies the
		/// same rectangle as txtGoToAddressText, and ultraToolbarsManager1_ToolClick shows one or
		/// the other.
		/// </summary>
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtGoToAddress;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtFax;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtPhone2;
		private Infragistics.Win.Misc.UltraLabel ultraLabel1;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtPhone1;
		private Infragistics.Win.Misc.UltraLabel ultraLabel2;
		private System.Windows.Forms.ErrorProvider errorProvider1;
		/// <summary>
		/// Read-only summary of MailToAddress, filled by SetTags on each idle, and the one of the
		/// pair visible at start.
		/// </summary>
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtGoToAddressText;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor ultraCheckEditor1;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Panel panel2;
		/// <summary>
		/// Bound to Notes. It starts hidden and shares its area with txtMailToAddress, which is
		/// bound to Email.
		/// </summary>
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtNotes;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor cboState;
		private Infragistics.Win.Misc.UltraLabel ultraLabel14;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor cboCity;
		private Infragistics.Win.Misc.UltraLabel ultraLabel15;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor cboCountry;
		private Infragistics.Win.Misc.UltraLabel ultraLabel16;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor cboZip;
		private Infragistics.Win.Misc.UltraLabel ultraLabel17;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor cboAddress1;
		private Infragistics.Win.Misc.UltraLabel ultraLabel18;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor cboAddress2;
		private Infragistics.Win.Misc.UltraLabel ultraLabel19;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor cboAddress3;
		private Infragistics.Win.Misc.UltraLabel ultraLabel20;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtMailToAddress;
		private System.Windows.Forms.Panel panel3;
		/// <summary>
		/// Shows the record's custom fields, and every cell edit is copied back to _Vendor.
		/// </summary>
		private Infragistics.Win.UltraWinGrid.UltraGrid ultraGridFields;
		private Infragistics.Win.Misc.UltraLabel ultraLabel4;
		private GARRATO.WinForm.Controls.GZUltraComboEditor cboType;
		/// <summary>
		/// Owns the tag popups only; its ToolClick swaps which text box is visible and does not
		/// touch data.
		/// </summary>
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager1;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea1;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea2;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea3;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea4;
		private Infragistics.Win.Misc.UltraDropDownButton ultraDropDownButton1;
		private System.Windows.Forms.HelpProvider helpProvider1;
		private Infragistics.Win.Misc.UltraDropDownButton ultraDropDownButton2;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea5;
		/// <summary>
		/// Owns the record toolbar, whose layout is loaded at Load and saved at Closing under the
		/// same key.
		/// </summary>
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager2;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea6;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea7;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea8;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// components holds the toolbar managers and the error provider, so they are disposed
			// only on the explicit disposing path.
			if( disposing )

			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Constructors
		/// <summary>
		/// The type passed here limits the type combo, and NewItem uses it as the default type for
		/// new records; the Vendor itself arrives later through VendorToEdit.
		/// </summary>
		public VendorInfoForm(VendorTypes VendorTypesToOffer)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			//other initialization customization
			_VendorTypesToOffer = VendorTypesToOffer;
		}
		#endregion

		#region private variables
		/// <summary>
		/// Set by the save and delete paths just before they call Close, so the Closing handler
		/// does not prompt a second time.
		/// </summary>
		private bool _closingForm;
		/// <summary>
		/// Result of PrepareCustomFieldsGrid. It decides whether panel3 shows and whether
		/// SizeChanged splits the width into thirds or halves.
		/// </summary>
		private bool _customFieldsVisible;
		/// <summary>
		/// Replaced by Save results and by NewItem, so any reference taken earlier can point at a
		/// superseded object.
		/// </summary>
		private Vendor _Vendor;
		/// <summary>
		/// All means all five types are offered; SetupBindings also replaces a bound VendorType of
		/// All with this value.
		/// </summary>
		private VendorTypes _VendorTypesToOffer;
		/// <summary>
		/// Set after a successful save or delete and never cleared, so once true it stays true for
		/// the life of the form.
		/// </summary>
		private bool _changesMade;

		/// <summary>
		/// Starts at -1, which no real count can equal, so the first SetTags call always sets the
		/// documents tool image.
		/// </summary>
		int _taggedDocsLastCount = -1;
		#endregion

		#region Form events
		/// <summary>
		/// The form is kept hidden while the combo, bindings, localization and layout are applied,
		/// and it is made visible only at the end.
		/// </summary>
		private void VendorInfoForm_Load(object sender, System.EventArgs e)
		{
			// F1 help opens this page under the shared help base address.
			helpProvider1.HelpNamespace = Util.BaseHelpUrl + "zvendorinfoform.htm";
			Cursor.Current = Cursors.WaitCursor;
			this.Visible = false; this.Icon = global::GarroNex.Properties.Resources.Vendor16icon;

			// Levels are compared by order: anything below ReadOnly closes the form before any
			// binding touches _Vendor.
			if (AyaBizUtils.Right("Object.Vendor") < (int)SecurityLevelTypes.ReadOnly)
			{
				// The rights check runs before any binding, so a refused user never reaches code
				// that reads _Vendor.
				MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText("Sorry you do not have the required privilege to access $1"), Util._ControlText.GetLocalizedText("Vendors")));
				// Closing from inside Load still raises the Closing handler, and the return below
				// keeps the rest of the setup from running.
				this.Close();
				return;
			}

			// Must run before SetupBindings so the combo already has items when its Value is bound
			// to VendorType.
			PrepareVendorTypeCombo();
			SetupBindings();			//setup generic object bindings for main controls

			Util.LoadFormCustomization("VendorInfoForm.Layout", this, ultraToolbarsManager2, false);

			// The plugin menu receives the _Vendor instance as it is at load time.
			Util.PluginInsertMenu(ultraToolbarsManager2, new Util.PluginMenuOptionData(true, RootObjectTypes.Vendor, _Vendor, null));
			
			// Inserts the localize-helper entry into the record toolbar before Localize runs over
			// it.
			Util.LocalizeHelperInsertMenu(ultraToolbarsManager2, this);
			// Localize must run after the help menu is inserted, because that menu's captions are
			// language strings.
			Util.Localize(this);	//do after help inserted in menu - lang strings in help
			// The tag popup tools belong to the second manager, so they are localized by a
			// separate call.
			Util.Localize(ultraToolbarsManager1);
			// Reads _Vendor.CanWiki, so it has to follow the binding setup above.
			SetViewMode();

			Cursor.Current = Cursors.Default;
			// Users below ReadOnly on reports lose the whole reports popup; everyone else gets it
			// with a freshly filled list.
			if (AyaBizUtils.Right("Object.Report") < (int)SecurityLevelTypes.ReadOnly)
			{
				ultraToolbarsManager2.Tools["toolReportsMenu_Stacked"].SharedProps.Visible = false;	//hide report tool no access
			}
			else
			{
				ultraToolbarsManager2.Tools["toolReportsMenu_Stacked"].SharedProps.Visible = true;
				// The list is filled for both the summary and the detailed report keys, and
				// toolReportsMenu_Click later tells them apart.
				Util.ReportFillList(ultraToolbarsManager2.Tools["toolReportsMenu"] as ListTool, VendorList.ReportKey, VendorListDetailed.ReportKey);
			}
			// The saved layout is restored after localization and menu setup so it applies to the
			// final set of tools.
			Util.LoadFormCustomization("VendorInfoForm.Layout", this, ultraToolbarsManager2, false);
			// Added last, so SetTags first runs against a fully bound form; Closing removes it
			// again.
			Application.Idle += new EventHandler(CheckSettingsAndUpdateDataIdleHandler);
			this.Visible = true;
		}

		/// <summary>
		/// Unless a save path already set _closingForm, closing runs the prompt-to-save flow, and a
		/// false result cancels the close. The idle handler is removed here so SetTags does not
		/// keep running against this form after it closes.
		/// </summary>
		private void VendorInfoForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// A save or delete path that already closed the form sets _closingForm, so this prompt
			// is skipped.
			if (!_closingForm)
			{
				// PromptToSave returns false only on Cancel, or when the user declines to abandon
				// edits that break a rule.
				if (!ProcessSave(RecordActionType.PromptToSave))
				{
					e.Cancel = true;
					return;
				}
			}

			// A new delegate instance works for removal because delegates compare equal by target
			// and method.
			Application.Idle -= new EventHandler(CheckSettingsAndUpdateDataIdleHandler);
			// Persists the toolbar layout under the same key that Load restores from.
			Util.SaveFormCustomization("VendorInfoForm.Layout", this, ultraToolbarsManager2, false);
		}

		/// <summary>
		/// Panel widths come from the display width: a third each when the custom fields panel
		/// shows, otherwise half each for the first two. For example, a width of 906 gives 302 per
		/// panel or 453.
		/// </summary>
		private void VendorInfoForm_SizeChanged(object sender, System.EventArgs e)
		{
			// nTop is used as the panel width below, not as a top coordinate.
			int nTop = 0;
			int nGridDividerWidth = 16;
			int sepXPad = 16;
			Rectangle r = this.DisplayRectangle;
			// Despite its name, width holds the panel height, two thirds of the display height.
			// For example, 483 / 3 * 2 = 322, with integer division applied first.
			int width = r.Height / 3 * 2;
			// With a width of 906, three panels get 302 each; without custom fields, two panels
			// get 453 each.
			if (_customFieldsVisible)
			{
				// Integer division, so up to two pixels of the width are left unassigned.
				nTop = (this.DisplayRectangle.Width / 3);
			}
			else
			{
				nTop = (this.DisplayRectangle.Width / 2);
			}
			panel1.Width = nTop;

			panel2.Width = nTop;
			// When hidden, panel3 keeps whatever width it last had.
			if (_customFieldsVisible)
			{
				panel3.Width = nTop;
			}

			// All three panels share the height from above, so a panel taller than the space is
			// clipped.
			panel1.Height = width;
			panel2.Height = width;
			panel3.Height = width;

			// Labels take the first third of a panel less a 16-pixel gap, and fields take the rest
			// less 16. For a 302-wide panel that is pos 100, label 84, field 186.
			int nPos1 = panel1.Width / 3;
			// The field column starts at one third of panel1 and runs to its right edge less the
			// 16-pixel pad.
			int nDataFieldWidth1 = panel1.Width - nPos1;
			nDataFieldWidth1 -= sepXPad;

			ultraLabel2.Width = nPos1 - nGridDividerWidth;
			txtPhone1.Left = nPos1;
			txtPhone1.Width = nDataFieldWidth1;

			ultraLabel1.Width = nPos1 - nGridDividerWidth;
			txtPhone2.Left = nPos1;
			txtPhone2.Width = nDataFieldWidth1;

			// The web button stands in the label column beside txtFax and takes the label width.
			btnCountryGo.Width = nPos1 - nGridDividerWidth;
			txtFax.Left = nPos1;
			txtFax.Width = nDataFieldWidth1;

			ultraLabel4.Width = nPos1 - nGridDividerWidth;
			cboType.Left = nPos1;
			cboType.Width = nDataFieldWidth1;

			//set field widths col 2
			ultraLabel20.Width = nPos1 - nGridDividerWidth;
			// The second column reuses panel1's measurements, which holds because panel2 is given
			// the same width nTop.
			cboAddress3.Left = nPos1;
			cboAddress3.Width = nDataFieldWidth1;

			ultraLabel14.Width = nPos1 - nGridDividerWidth;
			cboState.Left = nPos1;
			cboState.Width = nDataFieldWidth1;

			ultraLabel19.Width = nPos1 - nGridDividerWidth;
			cboAddress2.Left = nPos1;
			cboAddress2.Width = nDataFieldWidth1;

			ultraLabel18.Width = nPos1 - nGridDividerWidth;
			cboAddress1.Left = nPos1;
			cboAddress1.Width = nDataFieldWidth1;

			ultraLabel17.Width = nPos1 - nGridDividerWidth;
			cboZip.Left = nPos1;
			cboZip.Width = nDataFieldWidth1;

			ultraLabel16.Width = nPos1 - nGridDividerWidth;
			cboCountry.Left = nPos1;
			cboCountry.Width = nDataFieldWidth1;

			ultraLabel15.Width = nPos1 - nGridDividerWidth;
			cboCity.Left = nPos1;
			cboCity.Width = nDataFieldWidth1;
		}
		#endregion

		/// <summary>
		/// The tool keys do not match what they do here. The view and design keys swap which
		/// address text box is shown, and the empty-values and panel keys swap between the mail-to
		/// box and the notes box.
		/// </summary>
		private void ultraToolbarsManager1_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{
			// Only text and visibility change here; the bound values are left untouched.
			switch (e.Tool.Key)
			{
				// Shows the web address summary. ultraDropDownButton1_Click then edits whichever
				// summary is visible, which is GoToAddress in this case.
				case "toolViewMode":
					{
						ultraDropDownButton1.Text = Util._ControlText.GetLocalizedText("Edit web address");
						txtGoToAddress.Visible = true;
						this.txtGoToAddressText.Visible = false;
						break;
					}
				// Shows the mail-to summary, so the drop-down edits MailToAddress.
				case "toolDesignMode":
					{
						ultraDropDownButton1.Text = Util._ControlText.GetLocalizedText("Show website");
						txtGoToAddress.Visible = false;
						this.txtGoToAddressText.Visible = true;
						break;
					}
				// Shows the Email box and hides Notes; both stay bound while hidden.
				case "toolShowEmptyValues":
					{
						ultraDropDownButton2.Text = Util._ControlText.GetLocalizedText("Edit email address");
						this.txtMailToAddress.Visible = true;
						this.txtNotes.Visible = false;
						break;
					}
				// Shows Notes in the shared area and hides the Email box.
				case "toolPanelToLeft":
					{
						ultraDropDownButton2.Text = Util._ControlText.GetLocalizedText("Show email address");
						this.txtMailToAddress.Visible = false;
						this.txtNotes.Visible = true;
						break;
					}
			}
		}

		/// <summary>
		/// Each saving action goes through ProcessSave, so focus handling, validation and the
		/// _Vendor replacement happen in one place.
		/// </summary>
		private void ultraToolbarsManager2_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{

			switch (e.Tool.Key)
			{
				case "toolSaveAndExit":
					{
						// The result is ignored; when the save is refused the form simply stays
						// open.
						ProcessSave(RecordActionType.SaveAndExit);
						break;
					}
				case "toolDocs":
					{
						DocsForm d = new DocsForm();
						// The dialog gets the Vendor's own Docs collection, and SetTags shows a
						// changed count on the next idle.
						d.DocsToEdit = _Vendor.Docs;
						d.RootObjectID = _Vendor.ID;
						d.ExactObjectType = d.RootObjectType = RootObjectTypes.Vendor;
						d.ShowDialog();
						//changes are processed after another idle event see below
						break;
					}
				case "toolHistory":
					{
						// The four audit values are read from the current _Vendor, so after a save
						// they reflect the returned object.
						RecordHistoryForm r = new RecordHistoryForm(_Vendor.Creator, _Vendor.Modifier, _Vendor.Created, _Vendor.Modified);
						DialogResult dRes = r.ShowDialog();
						r.Dispose();
						break;
					}

				case "toolSave":
					{
						ProcessSave(RecordActionType.SaveOnly);
						break;
					}
				case "toolSaveAndNew":
					{
						ProcessSave(RecordActionType.SaveAndNew);
						break;
					}
				case "toolClose":
					{
						// Close raises the Closing handler, which runs the save prompt.
						Close();
						break;
					}
				case "toolDelete":
					{
						// Deletion is confirmed inside ProcessSave, which also closes the form on
						// success.
						ProcessSave(RecordActionType.DeleteAndExit);
						break;
					}

				case "toolReportsMenu":
					{
						// The result is ignored, so the report still runs even if the user cancels
						// the save prompt.
						ProcessSave(RecordActionType.PromptToSave);
						//find if tool clicked is summary version
						bool isSummaryVersion = Util.ReportHandleToolClickIsSummary(e.Tool);
						// Either way the report list is built for this vendor's ID only.
						if (isSummaryVersion)
						{
							//single report select
							Util.ReportHandleToolClick(e.Tool, VendorList.ReportKey, VendorList.GetListForSingleItem(_Vendor.ID));
						}
						else
						{
							//single report select
							Util.ReportHandleToolClick(e.Tool, VendorListDetailed.ReportKey, VendorListDetailed.GetListForSingleItem(_Vendor.ID));
						}
						//refresh list of reports in case any report has been changed
						Util.ReportFillList(ultraToolbarsManager2.Tools["toolReportsMenu"] as ListTool, VendorList.ReportKey, VendorListDetailed.ReportKey);
						break;
					}

				case "toolFollowUp":
					{
						// The selector is keyed by the vendor ID and its object type, and it is
						// disposed as soon as it closes.
						FollowUpSelector fu = new FollowUpSelector(_Vendor.ID, RootObjectTypes.Vendor);
						DialogResult res = fu.ShowDialog();
						fu.Dispose();
						break;
					}
				case "toolWiki":
					{
						// The wiki page is looked up by object type and ID.
						Util.OpenWikiPage(RootObjectTypes.Vendor, _Vendor.ID, false);
						break;
					}
			}
		}

		#region Update and setup

		/// <summary>
		/// Copies display values from _Vendor into read-only controls and the title. The docs image
		/// is updated only when the count differs from the last one seen, so it is not rewritten on
		/// every idle.
		/// </summary>
		private void SetTags()
		{
			// The mail-to summary goes into txtGoToAddressText and the web summary into
			// txtGoToAddress, which matches the visibility swap in
			// ultraToolbarsManager1_ToolClick.
			this.txtGoToAddressText.Text = _Vendor.MailToAddress.FullAddress;
			this.txtGoToAddress.Text = _Vendor.GoToAddress.FullAddress;

			//form title
			this.Text = _Vendor.Name;

			//image for the Doc's taskbar button
			if (_Vendor.Docs.Count != _taggedDocsLastCount)
			{
				// For example, going from 0 to 1 documents switches the image to its has-documents
				// state, and further idles with 1 document skip the call.
				_taggedDocsLastCount = _Vendor.Docs.Count;
				Util.AssignedDocsSetImage(ultraToolbarsManager2, (_taggedDocsLastCount > 0));
			}
		}

		/// <summary>
		/// Runs on every Application.Idle, which is how changes made in DocsForm or AddressForm
		/// show up without an explicit refresh.
		/// </summary>
		void CheckSettingsAndUpdateDataIdleHandler(object sender, EventArgs e)
		{
			// Runs after each idle, so this must stay cheap and must not prompt.
			this.SetTags();
		}

		/// <summary>
		/// Applies the Vendor rights to tools, editors and the grid. Load calls it once, so a
		/// change in rights takes effect only when the form is reopened.
		/// </summary>
		private void SetViewMode()
		{
			// designmode is true only at FullEdit, which is the one level that shows Delete and
			// allows row deletion in the custom fields grid. readOnly covers every level below
			// ReadWrite.
			bool designmode = (AyaBizUtils.Right("Object.Vendor") == (int)SecurityLevelTypes.ReadWriteDelete);
			// ReadOnly users see every field disabled and no save tools, though the form still
			// opens for them.
			bool readOnly = (AyaBizUtils.Right("Object.Vendor") < (int)SecurityLevelTypes.ReadWrite);

			// Delete shows only at ReadWriteDelete, which is also the only level that allows grid
			// row deletion.
			ultraToolbarsManager2.Tools["toolDelete"].SharedProps.Visible = designmode;
			if (designmode)
			{
				this.ultraGridFields.DisplayLayout.Override.AllowDelete = DefaultableBoolean.True;
			}
			else
			{
				this.ultraGridFields.DisplayLayout.Override.AllowDelete = DefaultableBoolean.False;
			}

			ultraToolbarsManager2.Tools["toolSaveAndExit"].SharedProps.Visible = !readOnly;
			ultraToolbarsManager2.Tools["toolSaveAndNew"].SharedProps.Visible = !readOnly;
			ultraToolbarsManager2.Tools["toolSave"].SharedProps.Visible = !readOnly;
			// Close is hidden at every level; the user closes through the window or the close
			// hotkey.
			ultraToolbarsManager2.Tools["toolClose"].SharedProps.Visible = false;
			// Follow-up shows for any ScheduleMarker right above NoAccess.
			ultraToolbarsManager2.Tools["toolFollowUp"].SharedProps.Visible = (AyaBizUtils.Right("Object.ScheduleMarker") > (int)SecurityLevelTypes.NoAccess);
			// Wiki visibility comes from the bound object, so _Vendor must be set by now.
			ultraToolbarsManager2.Tools["toolWiki"].SharedProps.Visible = _Vendor.CanWiki;
            // This line and the next give a visible sign of newly attached documents. Change is
            // measured by Docs.Count against _taggedDocsLastCount.
            ultraToolbarsManager2.Tools["toolDocs"].SharedProps.Visible = !AyaBizUtils.Lite;
            // ultraCheckEditor1 is disabled along with the rest; cbPreferred is left as it is.
            txtPhone1.Enabled = !readOnly;
            txtPhone2.Enabled = !readOnly;
            txtMailToAddress.Enabled = !readOnly;
            txtFax.Enabled = !readOnly;
            txtNotes.Enabled = !readOnly;
            cboState.Enabled = !readOnly;
            cboAddress3.Enabled = !readOnly;
            cboAddress2.Enabled = !readOnly;
            cboAddress1.Enabled = !readOnly;
            cboZip.Enabled = !readOnly;
            cboCountry.Enabled = !readOnly;
            cboCity.Enabled = !readOnly;
            cboType.Enabled = !readOnly;
            ultraCheckEditor1.Enabled = !readOnly;
            if (readOnly)
            {
                // A read-only user can neither add nor edit custom-field rows.
                ultraGridFields.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
                ultraGridFields.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.False;
            }
            else
            {
                // Writers get a fixed add-row at the top of the grid.
                ultraGridFields.DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnTop;
                ultraGridFields.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.True;
            }
		}
		#endregion

		#region SetupDataBindings
		/// <summary>
		/// SetupBindings is called again after SaveOnly and NewItem, and each call adds another
		/// ListChanged handler to whatever broken-rules collection _Vendor returns.
		/// </summary>
		private void SetupBindings()
		{
			// The grid is refilled from the current _Vendor on every rebinding, so custom fields
			// follow the object that Save returns.
			SetupUltraGridControl();

			//hook up propertychange event for rule checking
			_Vendor.GetBrokenRulesCollection().ListChanged += new System.ComponentModel.ListChangedEventHandler(OnBrokenRuleListChanged);

			//set default for new object
			if (_Vendor.VendorType == VendorTypes.All)
				_Vendor.VendorType = _VendorTypesToOffer;


			//string column
			Util.BindField(this.txtPhone1, "Text", _Vendor, "Phone1");

			//string column
			Util.BindField(this.txtPhone2, "Text", _Vendor, "Phone2");

			//string column
			Util.BindField(this.txtMailToAddress, "Text", _Vendor, "Email");

			//string column
			Util.BindField(this.txtFax, "Text", _Vendor, "Fax");

			//string column
			Util.BindField(this.txtNotes, "Text", _Vendor, "Notes");

			//string column
			Util.BindField(this.cboAddress3, "Text", _Vendor, "MailToAddress.Address3");

			//string column
			Util.BindField(this.cboState, "Text", _Vendor, "MailToAddress.State");

			//string column
			Util.BindField(this.cboAddress2, "Text", _Vendor, "MailToAddress.Address2");

			//string column
			Util.BindField(this.cboAddress1, "Text", _Vendor, "MailToAddress.Address1");

			//string column
			Util.BindField(this.cboZip, "Text", _Vendor, "MailToAddress.PostalCode");

			//string column
			Util.BindField(this.cboCountry, "Text", _Vendor, "MailToAddress.Country");

			//string column
			Util.BindField(this.cboCity, "Text", _Vendor, "MailToAddress.City");

			//enum column
			Util.BindField(this.cboType, "Value", _Vendor, "VendorType");

			//bool column
			Util.BindField(this.ultraCheckEditor1, "Checked", _Vendor, "Preferred");

			//bool column
			Util.BindField(this.cbPreferred, "Checked", _Vendor, "Preferred");

			//run this handler to show initial message, otherwise server side only msg
			this.OnBrokenRuleListChanged(null, null);
		}

		/// <summary>
		/// Also called directly from SetupBindings with null arguments, which it ignores, so rule
		/// messages show before any edit.
		/// </summary>
		private void OnBrokenRuleListChanged(object sender, System.ComponentModel.ListChangedEventArgs e)
		{
			// Puts broken-rule messages on the bound controls through errorProvider1.
			Util.BrokenRuleFeedback(this, _Vendor, errorProvider1);
		}
		#endregion




		#region public properties
		/// <summary>
		/// Must be set before the form loads. After the form closes it holds the last object that
		/// Save returned, or the new item created after a save-and-new.
		/// </summary>
		public Vendor VendorToEdit
		{
			get { return _Vendor; }
			set { _Vendor = value; }
		}

		/// <summary>
		/// True once any save or delete succeeded during this session.
		/// </summary>
		public bool ChangesMade { get { return _changesMade; } }
		#endregion

		# region toolbar tool actions
		/// <summary>
		/// Moves focus to a non-editable button first so a bound control's pending text is pushed
		/// into _Vendor before IsSavable or IsDirty is read. Returns false only when the caller
		/// should stay on the record: the user cancelled, declined the broken-rules prompt,
		/// declined a delete, or the delete failed.
		/// </summary>
		private bool ProcessSave(RecordActionType recordAction)
		{
			//set focus away from editable controls so that changes are properly 
			//saved before any checks on edit item state are done
			//since the app checks the bussiness object and not the bound fields, 
			//the bound control can have edited text that hasn't been saved yet.
			//to get around this, the focus is set to another control that's not editable

			this.ultraDropDownButton1.Focus();

			// For example, with dirty edits that break a rule under SaveAndExit, IsSavable is
			// false and IsDirty is true, so the user is asked; Yes closes without saving and
			// returns true, and No returns false.
			switch (recordAction)
			{
				case RecordActionType.DeleteAndExit:
					{
						// Anything other than Yes leaves the record in place and returns false.
						if (Util.PromptForDelete() == DialogResult.Yes)
						{
							try
							{
								Vendor.DeleteItem(_Vendor.ID);
							}
							catch (Exception ex)
							{
								// The error is reported and the form stays open on the record that
								// still exists.
								Util.ReportSQLError(ex);
								return false;
							}
							// _closingForm is set before Close so the Closing handler skips its
							// save prompt for a record that no longer exists.
							_closingForm = true;
							Close();
							// Set only after a delete that did not throw.
							_changesMade = true;
							return true;
						}
						return false;
					}
				case RecordActionType.SaveAndExit:
					{
						// IsSavable gates the save path; a dirty record that breaks a rule falls
						// through to the prompt below.
						if (_Vendor.IsSavable)
						{
							// ApplyEdit commits the pending edit before Save.
							_Vendor.ApplyEdit();
							// Save returns a new object, so _Vendor must be reassigned; keeping
							// the old reference would leave the form on a stale copy.
							_Vendor = (Vendor)_Vendor.Save();
							_closingForm = true;
							_changesMade = true;
							Close();
							return true;
						}

						// Dirty but not savable means a broken rule; answering Yes leaves without
						// saving.
						if (_Vendor.IsDirty)
						{
							DialogResult res = Util.PromptForBrokenRulesCancelSave();
							if (res == DialogResult.Yes)
							{
								_closingForm = true;
								Close();
								return true;
							}
							return false;
						}
						// Nothing to save, so the form closes directly.
						_closingForm = true;
						Close();
						return true;
					}
				case RecordActionType.SaveAndNew:
					{
						if (_Vendor.IsSavable)
						{
							_Vendor.ApplyEdit();
							_Vendor = (Vendor)_Vendor.Save();
							// NewItem replaces the just-saved object and rebinds every control to
							// the new one.
							NewItem();
							_changesMade = true;
							return true;
						}

						if (_Vendor.IsDirty)
						{
							DialogResult res = Util.PromptForBrokenRulesCancelSave();
							if (res == DialogResult.Yes)
							{
								// The unsaved edits are dropped in favour of a fresh record.
								NewItem();
								return true;
							}
							return false;
						}
						NewItem();
						return true;
					}
				// Always returns true, even when nothing was savable, so a broken rule never
				// blocks the caller here.
				case RecordActionType.SaveOnly:
					{
						// A broken rule leaves the edits in place and the form open, with the
						// error provider showing why.
						if (_Vendor.IsSavable)
						{
							_Vendor.ApplyEdit();
							_Vendor = (Vendor)_Vendor.Save();
							// Bindings and the broken-rules subscription still point at the object
							// replaced by Save, so they are rebuilt against the returned instance.
							SetupBindings();
							_changesMade = true;
						}
						return true;
					}

				// Returns true when nothing is dirty, when the user answers No, or when a Yes save
				// succeeds or is abandoned at the broken-rules prompt; only Cancel, or declining
				// that prompt, returns false.
				case RecordActionType.PromptToSave:
					{
						// A clean record skips the prompt and returns true at once.
						if (_Vendor.IsDirty)
						{
							DialogResult result = Util.PromptForSave();
							switch (result)
							{
								// Cancel is the only answer that stops a close or a report
								// outright.
								case DialogResult.Cancel:
									{
										return false;
									}
								case DialogResult.Yes:
									{
										// A savable record is saved and rebound to the returned
										// object, as in SaveOnly.
										if (_Vendor.IsSavable)
										{
											_Vendor.ApplyEdit();
											_Vendor = (Vendor)_Vendor.Save();
											SetupBindings();
											_changesMade = true;
										}
										else
										{
											// Not savable while dirty means a broken rule, so the
											// user is asked whether to abandon the edits.
											if (_Vendor.IsDirty)
											{
												DialogResult res = Util.PromptForBrokenRulesCancelSave();
												if (res == DialogResult.Yes)
												{
													// Leaves the inner switch and falls through to
													// return true, so the caller proceeds with the
													// unsaved edits discarded.
													break;
												}
												// Declining to abandon keeps the user on the record.
												return false;
											}
										}
										break;
									}
							}
						}
						// Reached after No, after a successful save, or after the edits are
						// abandoned.
						return true;
					}
			}
			// Any action value not handled above ends here.
			return false;
		}



		#endregion

		/// <summary>
		/// The combo only lists the type passed to the constructor, or all five types when that
		/// type is Unknown. A bound VendorType outside this list has no matching item.
		/// </summary>
		void PrepareVendorTypeCombo()
		{

			// A value that matches no case adds nothing, leaving the combo empty.
			switch (_VendorTypesToOffer)
			{
				case VendorTypes.All:
					{
						// Five entries, each with a localized caption; the enum value is what the
						// binding stores.
						cboType.Items.Add(VendorTypes.Wholesaler, Util._ControlText.GetLocalizedText("Vendor.Label.VendorType.Wholesaler"));
						cboType.Items.Add(VendorTypes.Shipper, Util._ControlText.GetLocalizedText("Vendor.Label.VendorType.Shipper"));
						cboType.Items.Add(VendorTypes.Manufacturer, Util._ControlText.GetLocalizedText("Vendor.Label.VendorType.Manufacturer"));
						cboType.Items.Add(VendorTypes.ThirdPartyRepair, Util._ControlText.GetLocalizedText("Vendor.Label.VendorType.ThirdPartyRepair"));
						cboType.Items.Add(VendorTypes.SubContractor, Util._ControlText.GetLocalizedText("Vendor.Label.VendorType.SubContractor"));
						break;
					}
				case VendorTypes.Wholesaler:
					{
						// Only the offered type is listed, so the user cannot change a record to
						// another type.
						cboType.Items.Add(VendorTypes.Wholesaler, Util._ControlText.GetLocalizedText("Vendor.Label.VendorType.Wholesaler"));
						break;
					}
				case VendorTypes.Shipper:
					{
						cboType.Items.Add(VendorTypes.Shipper, Util._ControlText.GetLocalizedText("Vendor.Label.VendorType.Shipper"));
						break;
					}
				case VendorTypes.Manufacturer:
					{
						cboType.Items.Add(VendorTypes.Manufacturer, Util._ControlText.GetLocalizedText("Vendor.Label.VendorType.Manufacturer"));
						break;
					}
				case VendorTypes.ThirdPartyRepair:
					{
						cboType.Items.Add(VendorTypes.ThirdPartyRepair, Util._ControlText.GetLocalizedText("Vendor.Label.VendorType.ThirdPartyRepair"));
						break;
					}
				case VendorTypes.SubContractor:
					{
						cboType.Items.Add(VendorTypes.SubContractor, Util._ControlText.GetLocalizedText("Vendor.Label.VendorType.SubContractor"));
						break;
					}

			}
		}

		/// <summary>
		/// Called from SetupBindings, so the grid and panel3 visibility are recomputed after each
		/// rebinding.
		/// </summary>
		private void SetupUltraGridControl()
		{
			// The result controls whether panel3 is shown and how SizeChanged divides the width
			// between the panels.
			_customFieldsVisible = Util.PrepareCustomFieldsGrid("VendorCustomfields", ultraGridFields);

			//populate grid if ok
			if (_customFieldsVisible)
			{
				// Fills the grid from this record's custom fields only once the grid has been
				// prepared.
				panel3.Visible = true;
				Util.GridFromCustomFields(_Vendor, ultraGridFields);
			}
			else
			{
				// SizeChanged then divides the width between the first two panels only.
				panel3.Visible = false;
			}
		}

		/// <summary>
		/// Every edited cell copies the whole grid back into the record's custom fields.
		/// </summary>
		private void ultraGridFields_AfterCellUpdate(object sender, CellEventArgs e)
		{
			// Keeps _Vendor current with grid edits before any save check reads it.
			Util.GridToCustomFields(_Vendor, ultraGridFields);
		}

		#region Drag and Drop
		private void VendorInfoForm_DragEnter(object sender, DragEventArgs e)
		{
			// Util.DragEnter decides which drag effect the form accepts.
			Util.DragEnter(e);
		}

		private void VendorInfoForm_DragDrop(object sender, DragEventArgs e)
		{
			// Dropped items are added to this Vendor's Docs, and SetTags updates the docs image on
			// the next idle.
			Util.DragDrop(e, _Vendor.Docs, RootObjectTypes.Vendor, _Vendor.ID, RootObjectTypes.Vendor);
		}
		#endregion




		#region private bussiness object and init
		/// <summary>
		/// Any failure creating the new record is shown in a message box, and _Vendor may then
		/// still be the previous, already saved record.
		/// </summary>
		private void NewItem()
		{
			try
			{
				// Replaces _Vendor, so handlers that read the field from now on see the new
				// record.
				_Vendor = Vendor.NewItem();
				//set default for new object
				if (_VendorTypesToOffer != VendorTypes.All)
				{
					// With All, the new record keeps whatever type NewItem gave it until
					// SetupBindings replaces an All value.
					_Vendor.VendorType = _VendorTypesToOffer;
				}

				// Rebinds the controls and the rules handler to the new object.
				SetupBindings();
			}
			catch (Exception ex)
			{
				// The message shows the exception text and its source; the dialog result is not
				// used.
				DialogResult result = MessageBox.Show(ex.Message + " at " + ex.Source);
			}

		}
		#endregion private bussiness objects and init

		#region Special events
		/// <summary>
		/// Opens the address dialog on whichever summary is visible. SetTags refreshes the summary
		/// on the next idle, so nothing here updates the text.
		/// </summary>
		private void ultraDropDownButton1_Click(object sender, EventArgs e)
		{
			// Whichever address is currently shown is edited, and the other one is passed as the
			// copy target. The third argument makes the dialog read-only below ReadWrite.
			AddressForm a = new AddressForm(txtGoToAddress.Visible, false, AyaBizUtils.Right("Object.Vendor") < (int)SecurityLevelTypes.ReadWrite);
			// The first constructor argument is the same visibility flag that chooses the address
			// here.
			if (txtGoToAddress.Visible)
			{
				a.AddressToEdit = _Vendor.GoToAddress;
				a.CopyToAddressToEdit = _Vendor.MailToAddress;
			}
			else
			{
				a.AddressToEdit = _Vendor.MailToAddress;
				a.CopyToAddressToEdit = _Vendor.GoToAddress;
			}
			// The dialog result is not checked.
			a.ShowDialog();
			return;
		}

		private void btnGoWeb_Click(object sender, System.EventArgs e)
		{
			// Opens the vendor's web address.
			Util.OpenWebURL(_Vendor.WebAddress);
		}

		#endregion
		#region Keyboard events
		/// <summary>
		/// Keys pressed with no modifier go straight to the base handler, so Util.HotKeys only ever
		/// sees combinations that include a modifier.
		/// </summary>
		protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
		{
			// With no modifier held, keystrokes go straight to the normal handling.
			if (System.Windows.Forms.Control.ModifierKeys == 0)
			{
				return base.ProcessCmdKey(ref msg, keyData);
			}

			// Only CloseForm is handled; every other hotkey result falls back to the base handler.
			switch (Util.HotKeys(keyData))
			{
				case HotKeyAction.CloseForm:
					{
						// Close still runs the Closing save prompt, and returning true consumes
						// the key.
						Close();
						return true;
					}

				default:
					{
						return base.ProcessCmdKey(ref msg, keyData);
					}
			}
		}
		#endregion
	}//eoc
}//eons
