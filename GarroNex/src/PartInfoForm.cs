/*
 * Edits one part record in a card that has a docked Infragistics toolbar, two columns of bound
 * editors and an optional custom field grid. The caller sets PartToEdit before showing the form.
 * Load then checks the access level, fills the lookup combos, binds each editor to that part and
 * hooks Application.Idle so the caption and tool states follow the part. Toolbar clicks and the
 * Closing handler go through FormAction, which saves, deletes, swaps in a new part or prompts. It
 * sets m_Aborted so Closing skips its own prompt, and ChangesMade tells the caller afterwards
 * whether anything was written.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using CSLA;

namespace GarroNex
{
	/// <summary>
	/// Modal editor for a single Part; PartToEdit must be set before the form loads, because Load
	/// reads the part's IDs to fill the combos and binds to it.
	/// </summary>
	public class PartInfoForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.CheckBox _dummy;
		/// <summary>
		/// Error provider that BrokenRuleFeedback marks whenever the part's broken rules list
		/// changes; the form's right-hand padding in SizeChanged leaves room for its icons.
		/// </summary>
		private System.Windows.Forms.ErrorProvider AyaErr;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor uteNotes;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucheActive;

		private System.Windows.Forms.Panel Panel4;
		private System.Windows.Forms.Panel Panel3;

		private UltraToolbarsManager tbrMgr_Docked;
		private System.Windows.Forms.Panel Panel1;
		/// <summary>
		/// Sits alone in Panel1, which SetupCustomFields hides when the Part type has no custom
		/// fields prepared.
		/// </summary>
		private Infragistics.Win.UltraWinGrid.UltraGrid grdCustomFields;
		private Infragistics.Win.Misc.UltraLabel ulName;
		private Infragistics.Win.Misc.UltraLabel ulSerialNumber;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor uteName;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor uteSerialNumber;
		private Infragistics.Win.Misc.UltraLabel ulNotes;
		/// <summary>
		/// The GZ combos raise NeedMoreData, wired to the Fill*Combo handlers, which reload the
		/// whole name and ID list for that combo.
		/// </summary>
		private GARRATO.WinForm.Controls.GZUltraComboEditor gcmbUnitOfMeasure;
		private Infragistics.Win.UltraWinEditors.UltraCurrencyEditor unedSellPrice;
		private Infragistics.Win.Misc.UltraLabel ulExpense;
		private Infragistics.Win.UltraWinEditors.UltraCurrencyEditor unedMinimumOrderQuantity;
		private Infragistics.Win.Misc.UltraLabel ulMinimumOrderQuantity;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor uteModel;
		private Infragistics.Win.Misc.UltraLabel ulModel;
		private GARRATO.WinForm.Controls.GZUltraComboEditor gcmbWholesaler;
		private Infragistics.Win.Misc.UltraLabel ulWholesalerPartNumber;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor uteWholesalerPartNumber;
		private Infragistics.Win.Misc.UltraLabel ulAlternativeWholesalerPartNumber;
		private GARRATO.WinForm.Controls.GZUltraComboEditor gcmbAlternativeWholesaler;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor uteAlternativeWholesalerPartNumber;
		private Infragistics.Win.Misc.UltraLabel ulManufacturerPartNumber;
		private GARRATO.WinForm.Controls.GZUltraComboEditor gcmbManufacturer;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor uteManufacturerPartNumber;
		private GARRATO.WinForm.Controls.GZUltraComboEditor gcmbPartCategory;
		private GARRATO.WinForm.Controls.GZUltraComboEditor gcmbPartAssembly;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor utchkSerializedTracking;

		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea DockLeft;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea DockRight;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea DockTop;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea DockBottom;
		/// <summary>
		/// Captioned "Unit of measure"; its click opens the unit of measure list editor, and
		/// SetToolbarState disables it at access level 2.
		/// </summary>
		private Infragistics.Win.Misc.UltraButton ulButtonToDO;
		private Infragistics.Win.Misc.UltraButton ulButtonAdd;
		private Infragistics.Win.Misc.UltraButton ulAssembleAdd;
		private Infragistics.Win.Misc.UltraButton ulWholesaler;
		private Infragistics.Win.Misc.UltraButton ulAlternativeWholesaler;
		private Infragistics.Win.Misc.UltraButton ulManufacturer;
		/// <summary>
		/// Load points HelpNamespace at the part help page under Util.BaseHelpUrl.
		/// </summary>
		private System.Windows.Forms.HelpProvider hpAya;
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Set by FormAction just before it calls Close after a delete, a save or an accepted
		/// discard, so PartInfoForm_Closing does not ask to save a second time.
		/// </summary>
		private bool m_Aborted = false;
		/// <summary>
		/// Set by SetupCustomFields on every rebind; PartInfoForm_SizeChanged reads it to choose a
		/// two-column or three-column layout.
		/// </summary>
		private bool m_ShowCustomFields = false;
		/// <summary>
		/// Last docs count passed to the toolbar image; -1 can never equal a real count.
		/// </summary>
		private int m_DocsCount = -1;

		/// <summary>
		/// Only builds the controls; nothing touches the part until Load.
		/// </summary>
		public PartInfoForm()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Disposes the designer container, which owns the toolbar manager and the error provider
		/// created with it.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// The toolbar tool keys set here, such as "ButtonToolOK" and "ListTool1", are the strings
		/// that ToolClick, SetToolbarState and UpdateFormState look up. Renaming a key here without
		/// changing them breaks those lookups.
		/// </summary>
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("Editor");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("ReportsTool");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ButtonToolOK");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ButtonToolInfo");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ButtonToolWiki");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ButtonToolHistory");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewButtonTool");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ButtonToolSave");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("PartInventoryTool");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ButtonToolDelete");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ButtonToolCancel");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("DuplicateTool");
            Infragistics.Win.UltraWinToolbars.ButtonTool ButtonToolOK = new Infragistics.Win.UltraWinToolbars.ButtonTool("ButtonToolOK");
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ButtonToolInfo = new Infragistics.Win.UltraWinToolbars.ButtonTool("ButtonToolInfo");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ButtonToolHistory = new Infragistics.Win.UltraWinToolbars.ButtonTool("ButtonToolHistory");
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ButtonToolSave = new Infragistics.Win.UltraWinToolbars.ButtonTool("ButtonToolSave");
            Infragistics.Win.UltraWinToolbars.ButtonTool NewButtonTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewButtonTool");
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ButtonToolCancel = new Infragistics.Win.UltraWinToolbars.ButtonTool("ButtonToolCancel");
            Infragistics.Win.UltraWinToolbars.ButtonTool PartInventoryTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("PartInventoryTool");
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ListTool listTool1 = new Infragistics.Win.UltraWinToolbars.ListTool("ListTool1");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool ReportsTool = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("ReportsTool");
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ListTool listTool2 = new Infragistics.Win.UltraWinToolbars.ListTool("ListTool1");
            Infragistics.Win.UltraWinToolbars.ButtonTool DuplicateTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("DuplicateTool");
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ButtonToolDelete = new Infragistics.Win.UltraWinToolbars.ButtonTool("ButtonToolDelete");
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ButtonToolWiki = new Infragistics.Win.UltraWinToolbars.ButtonTool("ButtonToolWiki");
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance22 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance23 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance24 = new Infragistics.Win.Appearance();
            this._dummy = new System.Windows.Forms.CheckBox();
            this.tbrMgr_Docked = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.Panel4 = new System.Windows.Forms.Panel();
            this.ulAssembleAdd = new Infragistics.Win.Misc.UltraButton();
            this.uteModel = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ulModel = new Infragistics.Win.Misc.UltraLabel();
            this.unedMinimumOrderQuantity = new Infragistics.Win.UltraWinEditors.UltraCurrencyEditor();
            this.ulMinimumOrderQuantity = new Infragistics.Win.Misc.UltraLabel();
            this.unedSellPrice = new Infragistics.Win.UltraWinEditors.UltraCurrencyEditor();
            this.gcmbPartCategory = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.gcmbUnitOfMeasure = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.uteName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ulName = new Infragistics.Win.Misc.UltraLabel();
            this.uteSerialNumber = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ulSerialNumber = new Infragistics.Win.Misc.UltraLabel();
            this.ulExpense = new Infragistics.Win.Misc.UltraLabel();
            this.ucheActive = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.gcmbPartAssembly = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.ulButtonToDO = new Infragistics.Win.Misc.UltraButton();
            this.ulButtonAdd = new Infragistics.Win.Misc.UltraButton();
            this.AyaErr = new System.Windows.Forms.ErrorProvider(this.components);
            this.Panel3 = new System.Windows.Forms.Panel();
            this.ulManufacturer = new Infragistics.Win.Misc.UltraButton();
            this.ulAlternativeWholesaler = new Infragistics.Win.Misc.UltraButton();
            this.ulWholesaler = new Infragistics.Win.Misc.UltraButton();
            this.gcmbManufacturer = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.uteManufacturerPartNumber = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ulManufacturerPartNumber = new Infragistics.Win.Misc.UltraLabel();
            this.gcmbAlternativeWholesaler = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.uteAlternativeWholesalerPartNumber = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ulAlternativeWholesalerPartNumber = new Infragistics.Win.Misc.UltraLabel();
            this.gcmbWholesaler = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.uteWholesalerPartNumber = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ulWholesalerPartNumber = new Infragistics.Win.Misc.UltraLabel();
            this.ulNotes = new Infragistics.Win.Misc.UltraLabel();
            this.uteNotes = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.utchkSerializedTracking = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.Panel1 = new System.Windows.Forms.Panel();
            this.grdCustomFields = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.DockLeft = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.DockRight = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.DockTop = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.DockBottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.hpAya = new System.Windows.Forms.HelpProvider();
            ((System.ComponentModel.ISupportInitialize)(this.tbrMgr_Docked)).BeginInit();
            this.Panel4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uteModel)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.unedMinimumOrderQuantity)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.unedSellPrice)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gcmbPartCategory)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gcmbUnitOfMeasure)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uteName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uteSerialNumber)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucheActive)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gcmbPartAssembly)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AyaErr)).BeginInit();
            this.Panel3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gcmbManufacturer)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uteManufacturerPartNumber)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gcmbAlternativeWholesaler)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uteAlternativeWholesalerPartNumber)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gcmbWholesaler)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uteWholesalerPartNumber)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uteNotes)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.utchkSerializedTracking)).BeginInit();
            this.Panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grdCustomFields)).BeginInit();
            this.SuspendLayout();
            // 
            // _dummy
            // 
            this._dummy.Location = new System.Drawing.Point(-336, 28);
            this._dummy.Name = "_dummy";
            this._dummy.Size = new System.Drawing.Size(190, 27);
            this._dummy.TabIndex = 5;
            // 
            // tbrMgr_Docked
            // 
            this.tbrMgr_Docked.DesignerFlags = 1;
            this.tbrMgr_Docked.DockWithinContainer = this;
            this.tbrMgr_Docked.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.tbrMgr_Docked.ShowFullMenusDelay = 500;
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
            buttonTool8,
            buttonTool9,
            buttonTool10});
            ultraToolbar1.Text = "Editor";
            this.tbrMgr_Docked.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
            this.tbrMgr_Docked.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.tbrMgr_Docked.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            this.tbrMgr_Docked.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            ButtonToolOK.SharedPropsInternal.AccessibleDescription = "F2";
            appearance1.Image = global::GarroNex.Properties.Resources.SaveExit32;
            ButtonToolOK.SharedPropsInternal.AppearancesLarge.Appearance = appearance1;
            appearance2.Image = global::GarroNex.Properties.Resources.SaveExit16;
            ButtonToolOK.SharedPropsInternal.AppearancesSmall.Appearance = appearance2;
            ButtonToolOK.SharedPropsInternal.Caption = "ButtonToolOK";
            appearance3.Image = global::GarroNex.Properties.Resources.Documents32;
            ButtonToolInfo.SharedPropsInternal.AppearancesLarge.Appearance = appearance3;
            appearance4.Image = global::GarroNex.Properties.Resources.Documents16;
            ButtonToolInfo.SharedPropsInternal.AppearancesSmall.Appearance = appearance4;
            ButtonToolInfo.SharedPropsInternal.Caption = "ButtonToolInfo";
            appearance5.Image = global::GarroNex.Properties.Resources.RecordHistory32;
            ButtonToolHistory.SharedPropsInternal.AppearancesLarge.Appearance = appearance5;
            appearance6.Image = global::GarroNex.Properties.Resources.RecordHistory16;
            ButtonToolHistory.SharedPropsInternal.AppearancesSmall.Appearance = appearance6;
            ButtonToolHistory.SharedPropsInternal.Caption = "ButtonToolHistory";
            ButtonToolSave.SharedPropsInternal.Caption = "ButtonToolSave";
            ButtonToolSave.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            appearance7.Image = global::GarroNex.Properties.Resources.SaveNew32;
            NewButtonTool.SharedPropsInternal.AppearancesLarge.Appearance = appearance7;
            appearance8.Image = global::GarroNex.Properties.Resources.SaveNew16;
            NewButtonTool.SharedPropsInternal.AppearancesSmall.Appearance = appearance8;
            NewButtonTool.SharedPropsInternal.Caption = "NewButtonTool";
            ButtonToolCancel.SharedPropsInternal.Caption = "ButtonToolCancel";
            ButtonToolCancel.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            appearance9.Image = global::GarroNex.Properties.Resources.PartInventory32;
            PartInventoryTool.SharedPropsInternal.AppearancesLarge.Appearance = appearance9;
            appearance10.Image = global::GarroNex.Properties.Resources.PartInventory16;
            PartInventoryTool.SharedPropsInternal.AppearancesSmall.Appearance = appearance10;
            PartInventoryTool.SharedPropsInternal.Caption = "PartInventoryTool";
            appearance11.Image = global::GarroNex.Properties.Resources.Print32;
            ReportsTool.SharedPropsInternal.AppearancesLarge.Appearance = appearance11;
            appearance12.Image = global::GarroNex.Properties.Resources.Print16;
            ReportsTool.SharedPropsInternal.AppearancesSmall.Appearance = appearance12;
            ReportsTool.SharedPropsInternal.Caption = "ReportsTool";
            ReportsTool.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            ReportsTool.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            listTool2});
            appearance13.Image = global::GarroNex.Properties.Resources.Duplicate32;
            DuplicateTool.SharedPropsInternal.AppearancesLarge.Appearance = appearance13;
            appearance14.Image = global::GarroNex.Properties.Resources.Duplicate16;
            DuplicateTool.SharedPropsInternal.AppearancesSmall.Appearance = appearance14;
            DuplicateTool.SharedPropsInternal.Caption = "DuplicateTool";
            appearance15.Image = global::GarroNex.Properties.Resources.Delete32;
            ButtonToolDelete.SharedPropsInternal.AppearancesLarge.Appearance = appearance15;
            appearance16.Image = global::GarroNex.Properties.Resources.Delete16;
            ButtonToolDelete.SharedPropsInternal.AppearancesSmall.Appearance = appearance16;
            ButtonToolDelete.SharedPropsInternal.Caption = "ButtonToolDelete";
            appearance17.Image = global::GarroNex.Properties.Resources.Wiki32;
            ButtonToolWiki.SharedPropsInternal.AppearancesLarge.Appearance = appearance17;
            appearance18.Image = global::GarroNex.Properties.Resources.Wiki16;
            ButtonToolWiki.SharedPropsInternal.AppearancesSmall.Appearance = appearance18;
            ButtonToolWiki.SharedPropsInternal.Caption = "ButtonToolWiki";
            this.tbrMgr_Docked.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            ButtonToolOK,
            ButtonToolInfo,
            ButtonToolHistory,
            ButtonToolSave,
            NewButtonTool,
            ButtonToolCancel,
            PartInventoryTool,
            listTool1,
            ReportsTool,
            DuplicateTool,
            ButtonToolDelete,
            ButtonToolWiki});
            this.tbrMgr_Docked.UseLargeImagesOnToolbar = true;
            this.tbrMgr_Docked.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.tbrMgr_Docked_ToolClick);
            // 
            // Panel4
            // 
            this.Panel4.Controls.Add(this.ulAssembleAdd);
            this.Panel4.Controls.Add(this.uteModel);
            this.Panel4.Controls.Add(this.ulModel);
            this.Panel4.Controls.Add(this.unedMinimumOrderQuantity);
            this.Panel4.Controls.Add(this.ulMinimumOrderQuantity);
            this.Panel4.Controls.Add(this.unedSellPrice);
            this.Panel4.Controls.Add(this.gcmbPartCategory);
            this.Panel4.Controls.Add(this.gcmbUnitOfMeasure);
            this.Panel4.Controls.Add(this.uteName);
            this.Panel4.Controls.Add(this.ulName);
            this.Panel4.Controls.Add(this.uteSerialNumber);
            this.Panel4.Controls.Add(this.ulSerialNumber);
            this.Panel4.Controls.Add(this.ulExpense);
            this.Panel4.Controls.Add(this.ucheActive);
            this.Panel4.Controls.Add(this.gcmbPartAssembly);
            this.Panel4.Controls.Add(this.ulButtonToDO);
            this.Panel4.Controls.Add(this.ulButtonAdd);
            this.Panel4.Dock = System.Windows.Forms.DockStyle.Left;
            this.Panel4.Location = new System.Drawing.Point(0, 43);
            this.Panel4.Name = "Panel4";
            this.Panel4.Size = new System.Drawing.Size(300, 382);
            this.Panel4.TabIndex = 0;
            // 
            // ulAssembleAdd
            // 
            appearance19.TextHAlignAsString = "Center";
            this.ulAssembleAdd.Appearance = appearance19;
            this.ulAssembleAdd.Location = new System.Drawing.Point(10, 304);
            this.ulAssembleAdd.Name = "ulAssembleAdd";
            this.ulAssembleAdd.Size = new System.Drawing.Size(158, 25);
            this.ulAssembleAdd.TabIndex = 11;
            this.ulAssembleAdd.Tag = "";
            this.ulAssembleAdd.Text = "Assembly";
            this.ulAssembleAdd.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.ulAssembleAdd.WrapText = false;
            this.ulAssembleAdd.Click += new System.EventHandler(this.ulAssembleAdd_Click);
            // 
            // uteModel
            // 
            this.uteModel.Location = new System.Drawing.Point(192, 267);
            this.uteModel.Name = "uteModel";
            this.uteModel.Size = new System.Drawing.Size(106, 24);
            this.uteModel.TabIndex = 9;
            // 
            // ulModel
            // 
            this.ulModel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ulModel.Location = new System.Drawing.Point(10, 267);
            this.ulModel.Name = "ulModel";
            this.ulModel.Size = new System.Drawing.Size(96, 19);
            this.ulModel.TabIndex = 138;
            this.ulModel.Tag = "";
            this.ulModel.Text = "Model No.";
            this.ulModel.WrapText = false;
            // 
            // unedMinimumOrderQuantity
            // 
            this.unedMinimumOrderQuantity.Location = new System.Drawing.Point(192, 185);
            this.unedMinimumOrderQuantity.MaskInput = "";
            this.unedMinimumOrderQuantity.Name = "unedMinimumOrderQuantity";
            this.unedMinimumOrderQuantity.Size = new System.Drawing.Size(102, 24);
            this.unedMinimumOrderQuantity.TabIndex = 6;
            // 
            // ulMinimumOrderQuantity
            // 
            this.ulMinimumOrderQuantity.Location = new System.Drawing.Point(10, 185);
            this.ulMinimumOrderQuantity.Name = "ulMinimumOrderQuantity";
            this.ulMinimumOrderQuantity.Size = new System.Drawing.Size(96, 18);
            this.ulMinimumOrderQuantity.TabIndex = 136;
            this.ulMinimumOrderQuantity.Tag = "";
            this.ulMinimumOrderQuantity.Text = "Quantity minimum";
            this.ulMinimumOrderQuantity.WrapText = false;
            // 
            // unedSellPrice
            // 
            this.unedSellPrice.Location = new System.Drawing.Point(192, 148);
            this.unedSellPrice.MaskInput = "";
            this.unedSellPrice.Name = "unedSellPrice";
            this.unedSellPrice.Size = new System.Drawing.Size(102, 24);
            this.unedSellPrice.TabIndex = 5;
            // 
            // gcmbPartCategory
            // 
            this.gcmbPartCategory.Location = new System.Drawing.Point(192, 222);
            this.gcmbPartCategory.Name = "gcmbPartCategory";
            this.gcmbPartCategory.Size = new System.Drawing.Size(102, 24);
            this.gcmbPartCategory.TabIndex = 7;
            this.gcmbPartCategory.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.FillPartCategoryCombo);
            // 
            // gcmbUnitOfMeasure
            // 
            this.gcmbUnitOfMeasure.Location = new System.Drawing.Point(192, 111);
            this.gcmbUnitOfMeasure.Name = "gcmbUnitOfMeasure";
            this.gcmbUnitOfMeasure.Size = new System.Drawing.Size(102, 24);
            this.gcmbUnitOfMeasure.TabIndex = 3;
            this.gcmbUnitOfMeasure.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.FillUnitOfMeasureCombo);
            // 
            // uteName
            // 
            this.uteName.Location = new System.Drawing.Point(192, 74);
            this.uteName.Name = "uteName";
            this.uteName.Size = new System.Drawing.Size(102, 24);
            this.uteName.TabIndex = 1;
            this.uteName.AfterExitEditMode += new System.EventHandler(this.uteName_AfterExitEditMode);
            // 
            // ulName
            // 
            this.ulName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ulName.Location = new System.Drawing.Point(10, 74);
            this.ulName.Name = "ulName";
            this.ulName.Size = new System.Drawing.Size(105, 18);
            this.ulName.TabIndex = 94;
            this.ulName.Tag = "";
            this.ulName.Text = "Name";
            this.ulName.WrapText = false;
            // 
            // uteSerialNumber
            // 
            this.uteSerialNumber.Location = new System.Drawing.Point(192, 37);
            this.uteSerialNumber.Name = "uteSerialNumber";
            this.uteSerialNumber.Size = new System.Drawing.Size(102, 24);
            this.uteSerialNumber.TabIndex = 0;
            // 
            // ulSerialNumber
            // 
            this.ulSerialNumber.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ulSerialNumber.Location = new System.Drawing.Point(10, 37);
            this.ulSerialNumber.Name = "ulSerialNumber";
            this.ulSerialNumber.Size = new System.Drawing.Size(96, 18);
            this.ulSerialNumber.TabIndex = 92;
            this.ulSerialNumber.Tag = "";
            this.ulSerialNumber.Text = "Serial number";
            this.ulSerialNumber.WrapText = false;
            // 
            // ulExpense
            // 
            this.ulExpense.Location = new System.Drawing.Point(10, 148);
            this.ulExpense.Name = "ulExpense";
            this.ulExpense.Size = new System.Drawing.Size(96, 18);
            this.ulExpense.TabIndex = 131;
            this.ulExpense.Tag = "";
            this.ulExpense.Text = "Sell";
            this.ulExpense.WrapText = false;
            // 
            // ucheActive
            // 
            this.ucheActive.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ucheActive.Checked = true;
            this.ucheActive.CheckState = System.Windows.Forms.CheckState.Checked;
            this.ucheActive.Location = new System.Drawing.Point(10, 9);
            this.ucheActive.Name = "ucheActive";
            this.ucheActive.Size = new System.Drawing.Size(259, 19);
            this.ucheActive.TabIndex = 2;
            this.ucheActive.Tag = "";
            this.ucheActive.Text = "Active";
            // 
            // gcmbPartAssembly
            // 
            this.gcmbPartAssembly.Location = new System.Drawing.Point(192, 304);
            this.gcmbPartAssembly.Name = "gcmbPartAssembly";
            this.gcmbPartAssembly.Size = new System.Drawing.Size(106, 24);
            this.gcmbPartAssembly.TabIndex = 10;
            this.gcmbPartAssembly.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.FillPartAssemblyCombo);
            // 
            // ulButtonToDO
            // 
            appearance20.TextHAlignAsString = "Center";
            this.ulButtonToDO.Appearance = appearance20;
            this.ulButtonToDO.Location = new System.Drawing.Point(10, 111);
            this.ulButtonToDO.Name = "ulButtonToDO";
            this.ulButtonToDO.Size = new System.Drawing.Size(158, 24);
            this.ulButtonToDO.TabIndex = 4;
            this.ulButtonToDO.Tag = "";
            this.ulButtonToDO.Text = "Unit of measure";
            this.ulButtonToDO.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.ulButtonToDO.WrapText = false;
            this.ulButtonToDO.Click += new System.EventHandler(this.ulButtonToDO_Click);
            // 
            // ulButtonAdd
            // 
            appearance21.TextHAlignAsString = "Center";
            this.ulButtonAdd.Appearance = appearance21;
            this.ulButtonAdd.Location = new System.Drawing.Point(10, 222);
            this.ulButtonAdd.Name = "ulButtonAdd";
            this.ulButtonAdd.Size = new System.Drawing.Size(158, 24);
            this.ulButtonAdd.TabIndex = 8;
            this.ulButtonAdd.Tag = "";
            this.ulButtonAdd.Text = "Category";
            this.ulButtonAdd.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.ulButtonAdd.WrapText = false;
            this.ulButtonAdd.Click += new System.EventHandler(this.ulButtonAdd_Click);
            // 
            // AyaErr
            // 
            this.AyaErr.ContainerControl = this;
            // 
            // Panel3
            // 
            this.Panel3.Controls.Add(this.ulManufacturer);
            this.Panel3.Controls.Add(this.ulAlternativeWholesaler);
            this.Panel3.Controls.Add(this.ulWholesaler);
            this.Panel3.Controls.Add(this.gcmbManufacturer);
            this.Panel3.Controls.Add(this.uteManufacturerPartNumber);
            this.Panel3.Controls.Add(this.ulManufacturerPartNumber);
            this.Panel3.Controls.Add(this.gcmbAlternativeWholesaler);
            this.Panel3.Controls.Add(this.uteAlternativeWholesalerPartNumber);
            this.Panel3.Controls.Add(this.ulAlternativeWholesalerPartNumber);
            this.Panel3.Controls.Add(this.gcmbWholesaler);
            this.Panel3.Controls.Add(this.uteWholesalerPartNumber);
            this.Panel3.Controls.Add(this.ulWholesalerPartNumber);
            this.Panel3.Controls.Add(this.ulNotes);
            this.Panel3.Controls.Add(this.uteNotes);
            this.Panel3.Controls.Add(this.utchkSerializedTracking);
            this.Panel3.Dock = System.Windows.Forms.DockStyle.Left;
            this.Panel3.Location = new System.Drawing.Point(300, 43);
            this.Panel3.Name = "Panel3";
            this.Panel3.Size = new System.Drawing.Size(300, 382);
            this.Panel3.TabIndex = 101;
            // 
            // ulManufacturer
            // 
            appearance22.TextHAlignAsString = "Center";
            this.ulManufacturer.Appearance = appearance22;
            this.ulManufacturer.Location = new System.Drawing.Point(10, 185);
            this.ulManufacturer.Name = "ulManufacturer";
            this.ulManufacturer.Size = new System.Drawing.Size(168, 24);
            this.ulManufacturer.TabIndex = 8;
            this.ulManufacturer.Tag = "";
            this.ulManufacturer.Text = "Manufacturer";
            this.ulManufacturer.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.ulManufacturer.WrapText = false;
            this.ulManufacturer.Click += new System.EventHandler(this.ulManufacturer_Click);
            // 
            // ulAlternativeWholesaler
            // 
            appearance23.TextHAlignAsString = "Center";
            this.ulAlternativeWholesaler.Appearance = appearance23;
            this.ulAlternativeWholesaler.Location = new System.Drawing.Point(10, 111);
            this.ulAlternativeWholesaler.Name = "ulAlternativeWholesaler";
            this.ulAlternativeWholesaler.Size = new System.Drawing.Size(168, 24);
            this.ulAlternativeWholesaler.TabIndex = 5;
            this.ulAlternativeWholesaler.Tag = "";
            this.ulAlternativeWholesaler.Text = "Alt wholesaler";
            this.ulAlternativeWholesaler.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.ulAlternativeWholesaler.WrapText = false;
            this.ulAlternativeWholesaler.Click += new System.EventHandler(this.ulAlternativeWholesaler_Click);
            // 
            // ulWholesaler
            // 
            appearance24.TextHAlignAsString = "Center";
            this.ulWholesaler.Appearance = appearance24;
            this.ulWholesaler.Location = new System.Drawing.Point(10, 37);
            this.ulWholesaler.Name = "ulWholesaler";
            this.ulWholesaler.Size = new System.Drawing.Size(168, 24);
            this.ulWholesaler.TabIndex = 2;
            this.ulWholesaler.Tag = "";
            this.ulWholesaler.Text = "Wholesaler";
            this.ulWholesaler.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.ulWholesaler.WrapText = false;
            this.ulWholesaler.Click += new System.EventHandler(this.ulWholesaler_Click);
            // 
            // gcmbManufacturer
            // 
            this.gcmbManufacturer.Location = new System.Drawing.Point(192, 185);
            this.gcmbManufacturer.Name = "gcmbManufacturer";
            this.gcmbManufacturer.Size = new System.Drawing.Size(86, 24);
            this.gcmbManufacturer.TabIndex = 7;
            this.gcmbManufacturer.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.FillManufacturerCombo);
            // 
            // uteManufacturerPartNumber
            // 
            this.uteManufacturerPartNumber.Location = new System.Drawing.Point(192, 222);
            this.uteManufacturerPartNumber.Name = "uteManufacturerPartNumber";
            this.uteManufacturerPartNumber.Size = new System.Drawing.Size(86, 24);
            this.uteManufacturerPartNumber.TabIndex = 9;
            // 
            // ulManufacturerPartNumber
            // 
            this.ulManufacturerPartNumber.Location = new System.Drawing.Point(10, 222);
            this.ulManufacturerPartNumber.Name = "ulManufacturerPartNumber";
            this.ulManufacturerPartNumber.Size = new System.Drawing.Size(105, 18);
            this.ulManufacturerPartNumber.TabIndex = 137;
            this.ulManufacturerPartNumber.Tag = "";
            this.ulManufacturerPartNumber.Text = "Manufacturer P/N";
            this.ulManufacturerPartNumber.WrapText = false;
            // 
            // gcmbAlternativeWholesaler
            // 
            this.gcmbAlternativeWholesaler.Location = new System.Drawing.Point(192, 111);
            this.gcmbAlternativeWholesaler.Name = "gcmbAlternativeWholesaler";
            this.gcmbAlternativeWholesaler.Size = new System.Drawing.Size(86, 24);
            this.gcmbAlternativeWholesaler.TabIndex = 4;
            this.gcmbAlternativeWholesaler.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.FillAltWholesalerCombo);
            // 
            // uteAlternativeWholesalerPartNumber
            // 
            this.uteAlternativeWholesalerPartNumber.Location = new System.Drawing.Point(192, 148);
            this.uteAlternativeWholesalerPartNumber.Name = "uteAlternativeWholesalerPartNumber";
            this.uteAlternativeWholesalerPartNumber.Size = new System.Drawing.Size(86, 24);
            this.uteAlternativeWholesalerPartNumber.TabIndex = 6;
            // 
            // ulAlternativeWholesalerPartNumber
            // 
            this.ulAlternativeWholesalerPartNumber.Location = new System.Drawing.Point(10, 148);
            this.ulAlternativeWholesalerPartNumber.Name = "ulAlternativeWholesalerPartNumber";
            this.ulAlternativeWholesalerPartNumber.Size = new System.Drawing.Size(105, 18);
            this.ulAlternativeWholesalerPartNumber.TabIndex = 133;
            this.ulAlternativeWholesalerPartNumber.Tag = "";
            this.ulAlternativeWholesalerPartNumber.Text = "Alt. wholesaler P/N";
            this.ulAlternativeWholesalerPartNumber.WrapText = false;
            // 
            // gcmbWholesaler
            // 
            this.gcmbWholesaler.Location = new System.Drawing.Point(192, 37);
            this.gcmbWholesaler.Name = "gcmbWholesaler";
            this.gcmbWholesaler.Size = new System.Drawing.Size(86, 24);
            this.gcmbWholesaler.TabIndex = 1;
            this.gcmbWholesaler.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.FillWholesalerCombo);
            // 
            // uteWholesalerPartNumber
            // 
            this.uteWholesalerPartNumber.Location = new System.Drawing.Point(192, 74);
            this.uteWholesalerPartNumber.Name = "uteWholesalerPartNumber";
            this.uteWholesalerPartNumber.Size = new System.Drawing.Size(86, 24);
            this.uteWholesalerPartNumber.TabIndex = 3;
            // 
            // ulWholesalerPartNumber
            // 
            this.ulWholesalerPartNumber.Location = new System.Drawing.Point(10, 74);
            this.ulWholesalerPartNumber.Name = "ulWholesalerPartNumber";
            this.ulWholesalerPartNumber.Size = new System.Drawing.Size(105, 18);
            this.ulWholesalerPartNumber.TabIndex = 129;
            this.ulWholesalerPartNumber.Tag = "";
            this.ulWholesalerPartNumber.Text = "Wholesaler P/N";
            this.ulWholesalerPartNumber.WrapText = false;
            // 
            // ulNotes
            // 
            this.ulNotes.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ulNotes.Location = new System.Drawing.Point(10, 258);
            this.ulNotes.Name = "ulNotes";
            this.ulNotes.Size = new System.Drawing.Size(259, 19);
            this.ulNotes.TabIndex = 127;
            this.ulNotes.Tag = "";
            this.ulNotes.Text = "Notes";
            // 
            // uteNotes
            // 
            this.uteNotes.AcceptsReturn = true;
            this.uteNotes.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.uteNotes.Location = new System.Drawing.Point(10, 277);
            this.uteNotes.Multiline = true;
            this.uteNotes.Name = "uteNotes";
            this.uteNotes.Size = new System.Drawing.Size(268, 82);
            this.uteNotes.TabIndex = 10;
            // 
            // utchkSerializedTracking
            // 
            this.utchkSerializedTracking.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.utchkSerializedTracking.Location = new System.Drawing.Point(10, 9);
            this.utchkSerializedTracking.Name = "utchkSerializedTracking";
            this.utchkSerializedTracking.Size = new System.Drawing.Size(268, 19);
            this.utchkSerializedTracking.TabIndex = 0;
            this.utchkSerializedTracking.Tag = "";
            this.utchkSerializedTracking.Text = "Serialized tracking";
            // 
            // Panel1
            // 
            this.Panel1.Controls.Add(this.grdCustomFields);
            this.Panel1.Dock = System.Windows.Forms.DockStyle.Right;
            this.Panel1.Location = new System.Drawing.Point(610, 43);
            this.Panel1.Name = "Panel1";
            this.Panel1.Size = new System.Drawing.Size(269, 382);
            this.Panel1.TabIndex = 108;
            // 
            // grdCustomFields
            // 
            this.grdCustomFields.Cursor = System.Windows.Forms.Cursors.Default;
            this.grdCustomFields.Dock = System.Windows.Forms.DockStyle.Fill;
            this.grdCustomFields.Location = new System.Drawing.Point(0, 0);
            this.grdCustomFields.Name = "grdCustomFields";
            this.grdCustomFields.Size = new System.Drawing.Size(269, 382);
            this.grdCustomFields.TabIndex = 0;
            this.grdCustomFields.Tag = "";
            this.grdCustomFields.Text = "Custom fields";
            this.grdCustomFields.AfterCellUpdate += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.grdCustomFields_AfterCellUpdate);
            // 
            // DockLeft
            // 
            this.DockLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.DockLeft.BackColor = System.Drawing.SystemColors.Control;
            this.DockLeft.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this.DockLeft.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DockLeft.Location = new System.Drawing.Point(0, 43);
            this.DockLeft.Name = "DockLeft";
            this.DockLeft.Size = new System.Drawing.Size(0, 382);
            this.DockLeft.ToolbarsManager = this.tbrMgr_Docked;
            // 
            // DockRight
            // 
            this.DockRight.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.DockRight.BackColor = System.Drawing.SystemColors.Control;
            this.DockRight.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this.DockRight.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DockRight.Location = new System.Drawing.Point(879, 43);
            this.DockRight.Name = "DockRight";
            this.DockRight.Size = new System.Drawing.Size(0, 382);
            this.DockRight.ToolbarsManager = this.tbrMgr_Docked;
            // 
            // DockTop
            // 
            this.DockTop.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.DockTop.BackColor = System.Drawing.SystemColors.Control;
            this.DockTop.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this.DockTop.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DockTop.Location = new System.Drawing.Point(0, 0);
            this.DockTop.Name = "DockTop";
            this.DockTop.Size = new System.Drawing.Size(879, 43);
            this.DockTop.ToolbarsManager = this.tbrMgr_Docked;
            // 
            // DockBottom
            // 
            this.DockBottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.DockBottom.BackColor = System.Drawing.SystemColors.Control;
            this.DockBottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this.DockBottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DockBottom.Location = new System.Drawing.Point(0, 425);
            this.DockBottom.Name = "DockBottom";
            this.DockBottom.Size = new System.Drawing.Size(879, 0);
            this.DockBottom.ToolbarsManager = this.tbrMgr_Docked;
            // 
            // PartInfoForm
            // 
            this.AllowDrop = true;
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(879, 425);
            this.Controls.Add(this.Panel1);
            this.Controls.Add(this.Panel3);
            this.Controls.Add(this.Panel4);
            this.Controls.Add(this._dummy);
            this.Controls.Add(this.DockLeft);
            this.Controls.Add(this.DockRight);
            this.Controls.Add(this.DockBottom);
            this.Controls.Add(this.DockTop);
            this.hpAya.SetHelpKeyword(this, "");
            this.hpAya.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.MinimumSize = new System.Drawing.Size(614, 462);
            this.Name = "PartInfoForm";
            this.hpAya.SetShowHelp(this, true);
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.Closing += new System.ComponentModel.CancelEventHandler(this.PartInfoForm_Closing);
            this.Load += new System.EventHandler(this.PartInfoForm_Load);
            this.SizeChanged += new System.EventHandler(this.PartInfoForm_SizeChanged);
            this.DragDrop += new System.Windows.Forms.DragEventHandler(this.PartInfoForm_DragDrop);
            this.DragEnter += new System.Windows.Forms.DragEventHandler(this.PartInfoForm_DragEnter);
            ((System.ComponentModel.ISupportInitialize)(this.tbrMgr_Docked)).EndInit();
            this.Panel4.ResumeLayout(false);
            this.Panel4.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uteModel)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.unedMinimumOrderQuantity)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.unedSellPrice)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gcmbPartCategory)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gcmbUnitOfMeasure)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uteName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uteSerialNumber)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucheActive)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gcmbPartAssembly)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AyaErr)).EndInit();
            this.Panel3.ResumeLayout(false);
            this.Panel3.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gcmbManufacturer)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uteManufacturerPartNumber)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gcmbAlternativeWholesaler)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uteAlternativeWholesalerPartNumber)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gcmbWholesaler)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uteWholesalerPartNumber)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uteNotes)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.utchkSerializedTracking)).EndInit();
            this.Panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.grdCustomFields)).EndInit();
            this.ResumeLayout(false);
        }
		#endregion

		/// <summary>
		/// Runs once when the form is first shown. The order matters: the access check comes first,
		/// then the combos, then the bindings, then customization and localization, and the idle
		/// hook comes last.
		/// </summary>
		private void PartInfoForm_Load( object sender, System.EventArgs e )
		{
			this.hpAya.HelpNamespace = Util.BaseHelpUrl + "/Part/PartInfoForm.htm";
			// The form is hidden while it is filled and localized, and shown again at the end of
			// Load.
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor ;
			this.Visible = false ;
			this.Icon = global::GarroNex.Properties.Resources.Part16icon ;

			// Access levels below 2 cannot use this editor at all; the form shows a message and
			// closes before any binding takes place.
			if(AyaBizUtils.Right(AyaBizUtils.GlobalDataAccessLevelKey) < 2)
			{
				// Close here raises Closing with m_Aborted still false, so it goes through the
				// PromptToSave path.
				System.Windows.Forms.DialogResult r = System.Windows.Forms.MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText("{0} - Permission - your access level does not allow editing these records.  You will not be able to make any changes"),Util._ControlText.GetLocalizedText("Common records")));
				this.Close(); 
				return;
			}

			// Each combo is filled with the part's current ID before SetupBindings sets the combo
			// values from the part.
			FillComboBoxes() ;
			SetupBindings();

			// Uses the same "Part" key as SaveFormCustomization in the Closing handler.
			Util.LoadFormCustomization("Part", this, tbrMgr_Docked, false );
			// The plugin menu gets the part as it is at load time; a later save or Save and New
			// replaces m_SourcePart but does not rebuild this menu.
			Util.PluginInsertMenu( this.tbrMgr_Docked, new Util.PluginMenuOptionData(true, RootObjectTypes.Part, m_SourcePart,null));
			Util.LocalizeHelperInsertMenu(this.tbrMgr_Docked,this);
			Util.Localize(this);
			// Called after Localize, so the visibility and read-only choices made by access level
			// are the last word on the tools.
			SetToolbarState();

			// This branch can only see a level of 2 or more because of the early return above, so
			// the reports tool is always shown and filled.
			if(AyaBizUtils.Right(AyaBizUtils.GlobalDataAccessLevelKey) < 2)
				tbrMgr_Docked.Tools["ReportsTool"].SharedProps.Visible = false;
			else
			{
				tbrMgr_Docked.Tools["ReportsTool"].SharedProps.Visible = true ;
				Util.ReportFillList(tbrMgr_Docked.Tools["ListTool1"],PartList.ReportKey, PartList.DetailedReportKey);
			}

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default ;

			ContextHelper ach = new ContextHelper(this);
			// Adds the form-level context helper in card format once the controls and bindings
			// exist.
			ach.AddControlsAtFormLevel(ContextHelper.DataFormat.Card);

			// UpdateFormState runs on every idle cycle from this point until the form closes,
			// keeping the caption, docs image and tool states in step with the part.
			Application.Idle += new EventHandler(IdleWatch);
			this.Visible = true ;		

		}


		/// <summary>
		/// Dropped items go into the part's Docs collection under its ID. The next idle pass in
		/// UpdateFormState sees the new count and updates the docs image.
		/// </summary>
		private void PartInfoForm_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
			Util.DragDrop(e,m_SourcePart.Docs,RootObjectTypes.Part, m_SourcePart.ID, RootObjectTypes.Part);
		}

		private void PartInfoForm_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
		{
			Util.DragEnter(e);
			return;
		}

		/// <summary>
		/// The keys matched here are the tool keys set in InitializeComponent; a null key or an
		/// unknown key does nothing.
		/// </summary>
		private void tbrMgr_Docked_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{
			string theKey = e.Tool.Key ;

			if(theKey != null)
			{


                #region ToolClick switch
                switch (theKey)
				{
					#region Save and exit
					case "ButtonToolOK" :
						this.FormAction(RecordActionType.SaveAndExit);
						break;
					#endregion Save and exit

					#region Docs
					case "ButtonToolInfo" :
					{

						// The docs form edits the part's own Docs collection, so changes show up
						// in m_DocsCount on the next idle pass.
						DocsForm docsForm = new DocsForm();
						docsForm.DocsToEdit=m_SourcePart.Docs;
						docsForm.RootObjectID = m_SourcePart.ID;
						docsForm.ExactObjectType = docsForm.RootObjectType = RootObjectTypes.Part;
						docsForm.ShowDialog();
						break;
					}

					#endregion Docs

					#region RecordHistory
					case "ButtonToolHistory" :
					{
						//using create&modify info dialog
						RecordHistoryForm rhf = new RecordHistoryForm(m_SourcePart.Creator,m_SourcePart.Modifier,m_SourcePart.Created,m_SourcePart.Modified);
						// The history dialog gets only the creator, modifier and both timestamps,
						// and it is disposed as soon as it closes.
						DialogResult ddr = rhf.ShowDialog();
						rhf.Dispose();
						break;
					}
					#endregion History

					#region Save only
					case "ButtonToolSave" :
						// Keeps the form open; on success the part is replaced by the saved
						// instance and bound again.
						this.FormAction(RecordActionType.SaveOnly);
						break;
					#endregion Save only
					#region Save and new
					case "NewButtonTool":
						this.FormAction(RecordActionType.SaveAndNew);
						break;
						#endregion Save and new
					#region Cancel
					case "ButtonToolCancel" :
						// Close raises Closing, which asks to save when the part has changes.
						this.Close(); 
						break;

					#endregion Cancel

					#region Delete and exit
					case "ButtonToolDelete" :
						// Asks first, and closes only when the delete succeeds.
						this.FormAction(RecordActionType.DeleteAndExit);
						break;
					#endregion Delete and exit
					#region Part inventory
					case "PartInventoryTool" :
						{
						//Part inventory is always loaded here if part editor form is open but 
						//inventories not loaded yet on parent (such as can be the case from the time sheet editor)
						GARRATO.GarroNex.BLL.PartByWarehouseInventories inventories = PartByWarehouseInventories.GetItems(m_SourcePart.ID);
						//form
						PartByWarehouseInventoryForm frmPartInventory = new PartByWarehouseInventoryForm();
						//Hand over instance of list for editing by form
						frmPartInventory.PartInventoriesToEdit = inventories;
						//set current part name for display by part inventory form
						frmPartInventory.PartNameToDisplay = this.Text;
						// PartNameToDisplay was set from this.Text, which UpdateFormState keeps as
						// the part number and name. UpdateFormState also disables this tool while
						// the part is new.
						DialogResult diaRes = frmPartInventory.ShowDialog();
						break;
						}
						#endregion Part inventory

					#region Report
					case "ListTool1" :
						// The user gets the chance to save before printing; the prompt result is
						// ignored and the report runs either way.
						this.FormAction(RecordActionType.PromptToSave);
						// The report is only run here when the clicked entry is a summary; the
						// list is then refilled so it shows the current entries.
						if(Util.ReportHandleToolClickIsSummary(e.Tool))
							Util.ReportHandleToolClick(e.Tool, PartList.ReportKey,PartList.GetListForSingleItem(this.m_SourcePart.ID));

						Util.ReportFillList(tbrMgr_Docked.Tools["ListTool1"],PartList.ReportKey, PartList.DetailedReportKey);
						break;
						#endregion Report

					#region Wiki
					case "ButtonToolWiki":
						// Opens the wiki page for this part's ID; SetToolbarState shows the tool
						// only when CanWiki is true.
						Util.OpenWikiPage(RootObjectTypes.Part,m_SourcePart.ID,false); 
						break;
						#endregion Wiki

					#region duplicate
					case "DuplicateTool":
						// The copy is edited in a new modal form while this one is hidden; this
						// form closes when the copy's form closes, going through the usual save
						// prompt.
						PartInfoForm PartForm = new PartInfoForm();
						PartForm.PartToEdit = m_SourcePart.Duplicate(); 
						this.Visible = false;
						DialogResult  ddr2 = PartForm.ShowDialog();
						PartForm.Dispose();
						this.Close();
						// Returns straight away, since this form has already been closed.
						return;
					#endregion duplicate
					default:
						break;

				}
                #endregion ToolClick switch
            }
		}

		/// <summary>
		/// Opens the generic list editor on every unit of measure, with the combo's current value
		/// preselected. When the list was changed, the combo is refilled and the part takes the
		/// record chosen in that editor.
		/// </summary>
		private void ulButtonToDO_Click(object sender, System.EventArgs e)
		{
			GenericListForm theForm = new GenericListForm();
			GARRATO.GarroNex.BLL.UnitOfMeasures list = UnitOfMeasures.GetItems();
			theForm.SelectedRecordID = gcmbUnitOfMeasure.Value;
			theForm.GridDataSource = list;
			DialogResult r = theForm.ShowDialog();
			if(theForm.ChangesMade)
			{
				//attempt to set value to blank first: this prevents GZcombo-no-selection bug
				m_SourcePart.UnitOfMeasureID = Guid.Empty;
				Util.FillGZComboBoxWithNameIDList("UnitOfMeasures",this.gcmbUnitOfMeasure,false, System.Guid.Empty,false);
				//set to new value
				m_SourcePart.UnitOfMeasureID = (System.Guid)theForm.SelectedRecordID;
			}

		}

		/// <summary>
		/// Same flow as the unit of measure button, applied to part categories and PartCategoryID.
		/// </summary>
		private void ulButtonAdd_Click(object sender, System.EventArgs e)
		{
			GenericListForm theForm = new GenericListForm();
			GARRATO.GarroNex.BLL.PartCategories list = PartCategories.GetItems();
			theForm.SelectedRecordID = gcmbPartCategory.Value; ;
			theForm.GridDataSource = list;
			theForm.ShowDialog();
			if(theForm.ChangesMade)
			{
				//attempt to set value to blank first: this prevents GZcombo-no-selection bug
				m_SourcePart.PartCategoryID = Guid.Empty;
				Util.FillGZComboBoxWithNameIDList("PartCategories",this.gcmbPartCategory,false, System.Guid.Empty,false);
				//set to new value
				m_SourcePart.PartCategoryID = (System.Guid)theForm.SelectedRecordID;
			}

		}

		/// <summary>
		/// Same flow again, applied to part assemblies and PartAssemblyID.
		/// </summary>
		private void ulAssembleAdd_Click(object sender, System.EventArgs e)
		{
			GenericListForm theForm = new GenericListForm();
			GARRATO.GarroNex.BLL.PartAssemblies list = PartAssemblies.GetItems();
			theForm.SelectedRecordID =gcmbPartAssembly.Value;
			theForm.GridDataSource = list;
			DialogResult r = theForm.ShowDialog();
			if(theForm.ChangesMade)
			{
				//attempt to set value to blank first: this prevents GZcombo-no-selection bug
				m_SourcePart.PartAssemblyID = Guid.Empty;
				Util.FillGZComboBoxWithNameIDList("PartAssemblies",this.gcmbPartAssembly,false, System.Guid.Empty,false);
				//set to new value
				m_SourcePart.PartAssemblyID = (System.Guid)theForm.SelectedRecordID;
			}

		}

		/// <summary>
		/// Handler for the static Application.Idle event, added in Load and removed in Closing.
		/// </summary>
		void IdleWatch(object sender, System.EventArgs e)
		{
			UpdateFormState();
		}

		/// <summary>
		/// Called on each idle pass. Example: PartNumber "P-100" and Name "Valve" give the caption
		/// "P-100 Valve".
		/// </summary>
		private void UpdateFormState()
		{
			this.Text = m_SourcePart.PartNumber + " " + m_SourcePart.Name;
			// The docs image is only updated when the count changes; m_DocsCount starts at -1, so
			// the first idle pass always sets it.
			if(m_DocsCount != m_SourcePart.Docs.Count)
			{
				m_DocsCount = m_SourcePart.Docs.Count;
				Util.AssignedDocsSetImage(tbrMgr_Docked, (m_DocsCount > 0));
			}
			// Inventory records need a saved part ID, so the tool stays disabled until the part
			// has been saved once.
			tbrMgr_Docked.Tools["PartInventoryTool"].SharedProps.Enabled = !m_SourcePart.IsNew ;
			// CanDuplicate is read on each pass, so the Duplicate tool can appear or vanish as the
			// part changes.
			tbrMgr_Docked.Tools["DuplicateTool"].SharedProps.Visible = m_SourcePart.CanDuplicate;			
		}


		/// <summary>
		/// Called from Load after localization. All save tools are made visible first, then hidden
		/// again for level 2, so the result depends only on the current level and settings.
		/// </summary>
		private void SetToolbarState()
		{
			//Role based access changes:
			//set all toolbar buttons visible to true ...
			tbrMgr_Docked.Tools["ButtonToolSave"].SharedProps.Visible = true;
			tbrMgr_Docked.Tools["ButtonToolOK"].SharedProps.Visible  = true ;
			tbrMgr_Docked.Tools["NewButtonTool"].SharedProps.Visible  = true ;
			tbrMgr_Docked.Tools["ButtonToolCancel"].SharedProps.Visible  = true ;
			// The Wiki tool follows the part's CanWiki flag, read once here.
			tbrMgr_Docked.Tools["ButtonToolWiki"].SharedProps.Visible = m_SourcePart.CanWiki ;
			// The docs tool is hidden in Lite mode.
			tbrMgr_Docked.Tools["ButtonToolInfo"].SharedProps.Visible  = !AyaBizUtils.Lite ;

			// Level 2 is read-only: the save tools are hidden, every editor is locked and the add
			// buttons are disabled. The disabled fore colour is kept as normal text so the buttons
			// still read like field labels.
			if(AyaBizUtils.Right(AyaBizUtils.GlobalDataAccessLevelKey) == 2)
			{
				tbrMgr_Docked.Tools["ButtonToolSave"].SharedProps.Visible = false;
				tbrMgr_Docked.Tools["ButtonToolOK"].SharedProps.Visible = false;
				tbrMgr_Docked.Tools["NewButtonTool"].SharedProps.Visible = false;

				uteSerialNumber.ReadOnly = true;
				uteName.ReadOnly = true;
				uteNotes.ReadOnly = true;
				uteModel.ReadOnly = true;
				uteWholesalerPartNumber.ReadOnly = true;
				uteAlternativeWholesalerPartNumber.ReadOnly  = true;
				uteManufacturerPartNumber.ReadOnly = true;
				unedSellPrice.ReadOnly = true;
				unedMinimumOrderQuantity.ReadOnly = true;
				gcmbManufacturer.ReadOnly = true ;
				gcmbAlternativeWholesaler.ReadOnly  = true;
				gcmbWholesaler.ReadOnly = true ;
				gcmbPartAssembly.ReadOnly  = true;
				gcmbPartCategory.ReadOnly  = true;
				gcmbUnitOfMeasure.ReadOnly = true ;
				ucheActive.Enabled = false ;
				utchkSerializedTracking.Enabled = false ;

				// These label buttons also open the list and vendor editors, so disabling them
				// blocks adding or changing lookup records at read-only level.
				ulButtonToDO.Enabled = false;
				ulButtonToDO.Appearance.ForeColorDisabled = SystemColors.ControlText;
				ulButtonAdd.Enabled = false;
				ulButtonAdd.Appearance.ForeColorDisabled = SystemColors.ControlText;
				ulAssembleAdd.Enabled = false;
				ulAssembleAdd.Appearance.ForeColorDisabled = SystemColors.ControlText;
				ulWholesaler.Enabled = false;
				ulWholesaler.Appearance.ForeColorDisabled = SystemColors.ControlText;
				ulAlternativeWholesaler.Enabled = false;
				ulAlternativeWholesaler.Appearance.ForeColorDisabled = SystemColors.ControlText;
				ulManufacturer.Enabled = false;
				ulManufacturer.Appearance.ForeColorDisabled = SystemColors.ControlText;
			}

			//Part Inventory tool 
			tbrMgr_Docked.Tools["PartInventoryTool"].SharedProps.Visible = Util.GlobalSettings.UseInventory;

			// Lite mode hides the serialized tracking checkbox, but it stays bound in
			// SetupBindings.
			if(AyaBizUtils.Lite)
			{
				utchkSerializedTracking.Visible = false;
			}
		}

		#region binding

		/// <summary>
		/// Runs in Load and again each time m_SourcePart is replaced. Custom fields are loaded
		/// first, then the broken rules handler is added, then each control is bound by property
		/// name.
		/// </summary>
		private void SetupBindings()
		{
			SetupCustomFields();
			// Each call adds another ListChanged handler; SetupBindings runs again after Save Only
			// and Save and New, so new handlers are added each time.
			m_SourcePart.GetBrokenRulesCollection().ListChanged += new System.ComponentModel.ListChangedEventHandler(this.BrokenRulesCollectionListChanged);

			// Each property name string must match a Part property exactly, since the binding is
			// looked up by name.
			Util.BindField(uteSerialNumber, "Text",m_SourcePart,"SerialNumber");
			Util.BindField(uteName, "Text",m_SourcePart,"Name");
			Util.BindField(uteNotes, "Text",m_SourcePart,"Notes");
			Util.BindField(uteModel, "Text",m_SourcePart,"Model");
			Util.BindField(uteWholesalerPartNumber, "Text",m_SourcePart,"WholesalerNumber");
			Util.BindField(uteAlternativeWholesalerPartNumber, "Text",m_SourcePart,"AlternativeWholesalerNumber");
			Util.BindField(uteManufacturerPartNumber, "Text",m_SourcePart,"ManufacturerNumber");
			Util.BindField(unedSellPrice, "Value",m_SourcePart,"Retail");
			Util.BindField(unedMinimumOrderQuantity, "Value",m_SourcePart,"QuantityMinimum");
			Util.BindField(gcmbManufacturer, "Value",m_SourcePart,"ManufacturerID");
			Util.BindField(gcmbAlternativeWholesaler, "Value",m_SourcePart,"AlternativeWholesalerID");
			Util.BindField(gcmbWholesaler, "Value",m_SourcePart,"WholesalerID");
			Util.BindField(gcmbPartAssembly, "Value",m_SourcePart,"PartAssemblyID");
			Util.BindField(gcmbPartCategory, "Value",m_SourcePart,"PartCategoryID");
			Util.BindField(gcmbUnitOfMeasure, "Value",m_SourcePart,"UnitOfMeasureID");
			Util.BindField(ucheActive, "Checked",m_SourcePart,"Active");
			Util.BindField(utchkSerializedTracking, "Checked",m_SourcePart,"TrackSerialNumber");
			// Binds the hidden off-screen checkbox to ModificationVerify so the binding layer
			// reads that property along with the visible fields; the checkbox sits at a negative X
			// and is never seen.
			Util.BindField(_dummy, "Checked",m_SourcePart,"ModificationVerify");

			//refresh brokenrule display
			BrokenRulesCollectionListChanged(null,null);

		}

        /// <summary>
        /// Ignores its arguments, which is why SetupBindings can call it with nulls to refresh the
        /// error marks.
        /// </summary>
        private void BrokenRulesCollectionListChanged(object sender, System.ComponentModel.ListChangedEventArgs e)
		{
			Util.BrokenRuleFeedback(this,this.m_SourcePart,AyaErr);
		}
		#endregion binding

		#region ui logic code

		#region Public Properties
		//Public properties

		//source part
		private GARRATO.GarroNex.BLL.Part m_SourcePart;
		/// <summary>
		/// After Save Only or Save and New, this getter returns the replacement instance, not the
		/// part that was passed in.
		/// </summary>
		public GARRATO.GarroNex.BLL.Part PartToEdit
		{
			get{return m_SourcePart;}
			set{m_SourcePart=value ;}
		}

		//ChangesMade
		private bool m_ChangesMade = false;
		/// <summary>
		/// Becomes true only after a delete or save completes; discarding changes or cancelling
		/// leaves it false.
		/// </summary>
		public bool ChangesMade
		{
			get{return m_ChangesMade;}
		}

		#endregion Public Properties

		#region Private Methods 
		//Private Methods

		private bool FormAction(RecordActionType actiontodo)
		{
			//ensure antagonistic control has lost focus by setting one of our own
			ulButtonToDO.Focus();

			// A true result means the action finished or the form may close; false means the user
			// chose to stay or the action failed. Only the PromptToSave result is checked, by the
			// Closing handler.
			switch (actiontodo)
			{
				#region case delete and exit
				case RecordActionType.DeleteAndExit :
				{
					// Nothing is deleted unless the user answers Yes; any other answer returns
					// false and the form stays open.
					DialogResult promptresult = Util.PromptForDelete();
					if(promptresult == System.Windows.Forms.DialogResult.Yes)
					{
					//delete here
						try
						{
							GARRATO.GarroNex.BLL.Part.DeleteItem(m_SourcePart.ID);
						}
						catch (Exception e)
						{
							// A failed delete is reported, and the form stays open with the part
							// still bound.
							Util.ReportSQLError(e);
							return false;
						}
						// m_Aborted stops the Closing handler from prompting to save a record that
						// has just been deleted, saved or given up on.
						this.m_Aborted = true ;
						this.Close ();
						// Set after Close so the caller reads ChangesMade as true once the dialog
						// returns.
						m_ChangesMade = true;
						return true;
						}
					
					return false;
				}
					#endregion case delete and exit
					#region case save and exit
				case RecordActionType.SaveAndExit :
					// IsSavable decides between saving and closing, asking to discard changes, or
					// simply closing an unchanged part.
					if(m_SourcePart.IsSavable)
					{
						// ApplyEdit commits the pending bound edits into the object before Save,
						// so values typed into controls are included in what is written.
						m_SourcePart.ApplyEdit();
						BusinessBase r = m_SourcePart.Save();
						this.m_Aborted = true ;
						this.Close ();
						m_ChangesMade = true;
						return true;
					}
					else
					{
						if(m_SourcePart.IsDirty)	
						{
							// Answering Yes closes the form without saving the invalid changes;
							// ChangesMade stays false.
							if(Util.PromptForBrokenRulesCancelSave()== System.Windows.Forms.DialogResult.Yes)
							{
								this.m_Aborted = true ;
								this.Close ();
								return true;
							}
							else
								return false;
						}
						else
						{
							this.m_Aborted = true ;
							this.Close ();
							return true;
						}
					}
					#endregion case save and exit
					#region case save AndNew
					case RecordActionType.SaveAndNew :
					// Only a savable part is written; an invalid but changed part can be dropped
					// after the prompt, and an unchanged one is simply replaced.
					if(m_SourcePart.IsSavable)
					{
					m_SourcePart.ApplyEdit();
					BusinessBase r = m_SourcePart.Save();
					// NewRecord swaps in a blank part and binds it again; a failure to create one
					// shows a message and leaves the previous part bound.
					NewRecord();
					m_ChangesMade = true;
					return true ;
					}
					else
					{
						if(m_SourcePart.IsDirty)	
						{
							DialogResult result = Util.PromptForBrokenRulesCancelSave();
							if(result == System.Windows.Forms.DialogResult.Yes)
							{
								NewRecord();
								return true;
							}
							else
								return false;
						}
						else
						{
							NewRecord();	
							return true;
						}
					}
					#endregion case save and new
					#region case save only
					case RecordActionType.SaveOnly :
					// When the part is not savable, nothing is written and the form stays as it
					// is, still returning true.
					if(m_SourcePart.IsSavable)
					{
					m_SourcePart.ApplyEdit();
					// Save returns a new object, so the field is replaced and SetupBindings runs
					// again; without that the controls would stay bound to the old instance and
					// later edits would be lost.
					m_SourcePart = (Part) m_SourcePart.Save();
					SetupBindings();
					m_ChangesMade = true;
					return true ;
					}
					else
						return true ;
					#endregion case save only
					#region case prompttosave
				case RecordActionType.PromptToSave:
				{
					if(m_SourcePart.IsDirty)
					{
						// Cancel keeps the form open, Yes tries to save, and No falls through so
						// the form may close without saving.
						System.Windows.Forms.DialogResult idr = Util.PromptForSave();
						if(idr == System.Windows.Forms.DialogResult.Cancel)
							return false;
						else
							if(idr == System.Windows.Forms.DialogResult.Yes)
							if(m_SourcePart.IsSavable)
							{
								#region save
							m_SourcePart.ApplyEdit();
							m_SourcePart = (Part) m_SourcePart.Save();
							SetupBindings();
							m_ChangesMade = true;
							return true;
								#endregion save
							}
							else
							{
								// IsDirty is always true at this point, since this branch sits
								// inside the outer IsDirty check.
								if(m_SourcePart.IsDirty)
									if(Util.PromptForBrokenRulesCancelSave()== System.Windows.Forms.DialogResult.Yes)
										return true;
									else
										return false;
							}
					}
				}
				// Reached when the part is unchanged or the user answered No; both allow the form
				// to close.
				return true;
					#endregion case prompttosave

				// Any action type not handled above returns false.
				default:
				{
					break;
				}
			}
			return false;
		}

		/// <summary>
		/// Replaces m_SourcePart with a blank part and binds it again. The combos are not refilled,
		/// since their lists do not depend on the part.
		/// </summary>
		private void NewRecord()
		{
			//new part dtls
			try
			{
				m_SourcePart = Part.NewItem();
				SetupBindings();
			}
			catch (Exception nex)
			{
				DialogResult result = MessageBox.Show(nex.Message + "\n" + nex.Source );     
			}
		}
		/// <summary>
		/// Three combos share the "Vendors" list. Unlike the NeedMoreData handlers below, these
		/// calls pass true and the part's current ID.
		/// </summary>
		private void FillComboBoxes()
		{
			Util.FillGZComboBoxWithNameIDList("Vendors",this.gcmbManufacturer,true,this.m_SourcePart.ManufacturerID,false);
			Util.FillGZComboBoxWithNameIDList("Vendors",this.gcmbAlternativeWholesaler,true,this.m_SourcePart.AlternativeWholesalerID,false);
			Util.FillGZComboBoxWithNameIDList("Vendors",this.gcmbWholesaler,true,this.m_SourcePart.WholesalerID,false);
			Util.FillGZComboBoxWithNameIDList("PartAssemblies",this.gcmbPartAssembly,true,this.m_SourcePart.PartAssemblyID,false);
			Util.FillGZComboBoxWithNameIDList("PartCategories",this.gcmbPartCategory,true,this.m_SourcePart.PartCategoryID,false);
			Util.FillGZComboBoxWithNameIDList("UnitOfMeasures",this.gcmbUnitOfMeasure,true,this.m_SourcePart.UnitOfMeasureID,false);
		}
		/// <summary>
		/// NeedMoreData handler: reloads the full list with Guid.Empty and false, unlike the first
		/// fill in FillComboBoxes.
		/// </summary>
		private void FillUnitOfMeasureCombo()
		{
			//Unit Of Measure
			Util.FillGZComboBoxWithNameIDList("UnitOfMeasures",this.gcmbUnitOfMeasure,false, System.Guid.Empty,false);
		}

		private void FillPartCategoryCombo()
		{
			//Category
			Util.FillGZComboBoxWithNameIDList("PartCategories",this.gcmbPartCategory,false, System.Guid.Empty,false);
		}

		private void FillPartAssemblyCombo()
		{
			//Part assembly
			Util.FillGZComboBoxWithNameIDList("PartAssemblies",this.gcmbPartAssembly,false, System.Guid.Empty,false);
		}

		/// <summary>
		/// The wholesaler, alternative wholesaler and manufacturer handlers all reload from the
		/// same "Vendors" list.
		/// </summary>
		private void FillWholesalerCombo()
		{
			//wholesaler
			Util.FillGZComboBoxWithNameIDList("Vendors",this.gcmbWholesaler,false, System.Guid.Empty,false);
		}
		private void FillAltWholesalerCombo()
		{
			//alt wholesaler
			Util.FillGZComboBoxWithNameIDList("Vendors",this.gcmbAlternativeWholesaler,false, System.Guid.Empty,false);
		}
		private void FillManufacturerCombo()
		{
			//manufacturer
			Util.FillGZComboBoxWithNameIDList("Vendors",this.gcmbManufacturer,false, System.Guid.Empty,false);
		}

		/// <summary>
		/// Prepare the custom fields grid and load it from the part when custom fields are in use
		/// </summary>
		private void SetupCustomFields()
		{
			// The custom field panel is shown only when the grid is prepared for Part; that flag
			// also controls the three-column layout in SizeChanged.
			m_ShowCustomFields = Util.PrepareCustomFieldsGrid("Part", grdCustomFields);
			if(m_ShowCustomFields)
			{
				//Make the custom field grid visible and load grid
				Panel1.Visible = true;
				Util.GridFromCustomFields(m_SourcePart,grdCustomFields);
			}
			else
			{
				Panel1.Visible = false;
			}
		}
		#endregion Private Methods

		#region Private Events
		#region CustomField grid event handlers
		/// <summary>
		/// Copies the whole grid back into the part, not only the changed cell.
		/// </summary>
		private void grdCustomFields_AfterCellUpdate(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
		{
			// Every cell edit is copied back into the part at once, so the part holds grid values
			// before any save.
			Util.GridToCustomFields(m_SourcePart, grdCustomFields);
		}
		#endregion  //End custom field grid event handlers

		//validatation
		private void PartInfoForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// Closing any other way, such as Cancel, Escape or the window close box, goes through
			// PromptToSave, and a false result keeps the form open.
			if(!m_Aborted)
			{
				if(FormAction(RecordActionType.PromptToSave) == false)
				{
					e.Cancel = true ;
					return;
				}
			}
			
			//save any changes to screen size/pos & user dims
			Util.SaveFormCustomization("Part",this,tbrMgr_Docked, false);

			// Unhooks the static Application.Idle handler; if it stayed hooked, the closed form
			// would still be referenced and UpdateFormState would keep running against it.
			Application.Idle -= new EventHandler(IdleWatch);
		}


		/// <summary>
		/// Runs on each resize. Panel1 takes the third width only while custom fields are shown,
		/// but all three panels get the two-thirds height.
		/// </summary>
		private void PartInfoForm_SizeChanged(object sender, System.EventArgs e)
		{
			int xleftwidth=0;
			int yheight ;

			Rectangle rectPanel = this.DisplayRectangle ;
			// Panels take two thirds of the client height. Example: a 382 px height gives
			// (382/3)*2 = 127*2 = 254 with integer division.
			yheight=(rectPanel.Height/3)*2;

			#region Size panels to form height and width
			// With custom fields shown, the width is split three ways, otherwise two. Example: an
			// 879 px width gives 293 each with custom fields, or 439 each without.
			if(m_ShowCustomFields)
			{
				Rectangle rectPanel2 = this.DisplayRectangle ;
				xleftwidth =(rectPanel2.Width/3) ;
			}
			else
			{
				Rectangle rectPanel3 = this.DisplayRectangle ;
				xleftwidth=(rectPanel3.Width/2);
			}
			//Resize panels
			Panel4.Width=xleftwidth;
			Panel3.Width=xleftwidth;
			if(m_ShowCustomFields)//i.e.: custom fields grid is also being shown
				Panel1.Width=xleftwidth;


			Panel4.Height = yheight;
			Panel3.Height = yheight;
			Panel1.Height = yheight;

			#endregion size panels to height and width

			#region Size controls to panel size

			//Left third
			int xthird = this.Panel4.Width /3 ;
			//width or left side of split for field text/label
			int xleft = xthird ;
			//width or right side of split for field text/label
			int xright = Panel4.Width - xleft ;
			// 16 px is held back on the right so the error provider icon has room beside each
			// editor. Example: a 293 px panel gives xleft 97 and xright 293-97-16 = 180.
			xright = xright - 2*(8);//padding - account for errProv
			//space from outside edge of label
			const int xOutsidePad = 16 ;
			// Labels stop 16 px short of the editors. Example: a 293 px panel gives labels 97-16 =
			// 81 px wide and editors at left 97 with width 180.
			ulSerialNumber.Width = xleft - xOutsidePad;
			uteSerialNumber.Left = xleft ;
			uteSerialNumber.Width = xright ;
			ulName.Width = xleft - xOutsidePad ;
			uteName.Left = xleft ;
			uteName.Width = xright ;
			ulButtonToDO.Width = xleft - xOutsidePad ;//Unit of measure
			gcmbUnitOfMeasure.Left = xleft ;
			gcmbUnitOfMeasure.Width = xright ;
			ulExpense.Width = xleft - xOutsidePad ;
			unedSellPrice.Left = xleft ;
			unedSellPrice.Width = xright ;
			ulMinimumOrderQuantity.Width = xleft - xOutsidePad ;
			unedMinimumOrderQuantity.Left = xleft ;
			unedMinimumOrderQuantity.Width = xright ;
			ulButtonAdd.Width = xleft - xOutsidePad ;
			gcmbPartCategory.Left = xleft;
			gcmbPartCategory.Width = xright ;
			ulModel.Width = xleft - xOutsidePad ;
			uteModel.Left = xleft ;
			uteModel.Width = xright ;
			ulAssembleAdd.Width = xleft - xOutsidePad ;
			gcmbPartAssembly.Left = xleft;
			gcmbPartAssembly.Width = xright ;

			//middle third
			xthird = this.Panel3.Width /3 ;
			// Example for a 293 px middle panel: xleft 97 and xright 293-97-16-8 = 172, with
			// editors starting at 105.
			xleft = xthird ;
			xright = Panel3.Width - xleft ;
			xright = xright - 2*(8);//padding - account for errProv
			// The middle column moves its editors 8 px to the right and shrinks them by the same 8
			// px so they keep the same right edge.
			xright = xright - 8; //padding
			ulWholesaler.Width = xleft - xOutsidePad ;
			gcmbWholesaler.Left = xleft + 8;
			gcmbWholesaler.Width = xright ;
			ulWholesalerPartNumber.Width = xleft - xOutsidePad ;
			uteWholesalerPartNumber.Left = xleft + 8 ;
			uteWholesalerPartNumber.Width = xright ;
			ulAlternativeWholesaler.Width = xleft - xOutsidePad ;
			gcmbAlternativeWholesaler.Left = xleft + 8 ;
			gcmbAlternativeWholesaler.Width = xright ;
			ulAlternativeWholesalerPartNumber.Width = xleft - xOutsidePad ;
			uteAlternativeWholesalerPartNumber.Left = xleft + 8 ;
			uteAlternativeWholesalerPartNumber.Width = xright ;
			ulManufacturer.Width = xleft - xOutsidePad ;
			gcmbManufacturer.Left = xleft + 8;
			gcmbManufacturer.Width = xright ;
			ulManufacturerPartNumber.Width = xleft - xOutsidePad ;
			uteManufacturerPartNumber.Left = xleft + 8  ;
			uteManufacturerPartNumber.Width = xright ;

			#endregion size controls to form size

		} //Form size change

		/// <summary>
		/// Opens the vendor editor in wholesaler mode. An existing wholesaler opens whatever the
		/// level; a new vendor needs level 3 or above, otherwise the method returns without opening
		/// anything.
		/// </summary>
		private void ulWholesaler_Click(object sender, System.EventArgs e)
		{
			VendorInfoForm theForm = new VendorInfoForm(VendorTypes.Wholesaler);
			// A null value and an empty GUID both mean no vendor is chosen; either one leads to a
			// new vendor instead of loading an existing one.
			if(this.gcmbWholesaler.Value != null)
				if((Guid)this.gcmbWholesaler.Value != System.Guid.Empty)
					theForm.VendorToEdit=Vendor.GetItem((Guid)this.gcmbWholesaler.Value); 
				else
				{
					//Permission: abort since can't add without right
					if(AyaBizUtils.Right(AyaBizUtils.GlobalDataAccessLevelKey) < 3)
					return;
					else
					{
						theForm.VendorToEdit=Vendor.NewItem(); 
					}
				}
			else
				//Permission: abort since can't add without right
				if(AyaBizUtils.Right(AyaBizUtils.GlobalDataAccessLevelKey) < 3)
				return;
			else
			{
				theForm.VendorToEdit=Vendor.NewItem(); 
			}			
			// The vendor form's Visible is set to false before ShowDialog.
			theForm.Visible = false;
			theForm.ShowDialog();
			// After changes, the combo is refilled so it lists a newly added vendor, and the part
			// then takes that vendor's ID.
			if(theForm.ChangesMade)
			{
				//attempt to set value to blank first: this prevents GZcombo-no-selection bug
				this.m_SourcePart.WholesalerID=Guid.Empty;  
				Util.FillGZComboBoxWithNameIDList("Vendors",this.gcmbWholesaler,false, System.Guid.Empty,false);
				//set to new value
				this.m_SourcePart.WholesalerID=theForm.VendorToEdit.ID;
			}
		}

		/// <summary>
		/// Same flow as ulWholesaler_Click, also in wholesaler mode, but applied to the alternative
		/// wholesaler combo and AlternativeWholesalerID.
		/// </summary>
		private void ulAlternativeWholesaler_Click(object sender, System.EventArgs e)
		{
			VendorInfoForm theForm = new VendorInfoForm(VendorTypes.Wholesaler);
			if(this.gcmbAlternativeWholesaler.Value != null)
				if((Guid)this.gcmbAlternativeWholesaler.Value != System.Guid.Empty)
					theForm.VendorToEdit=Vendor.GetItem((Guid)this.gcmbAlternativeWholesaler.Value); 
				else
				{
					//Permission: abort since can't add without right
					if(AyaBizUtils.Right(AyaBizUtils.GlobalDataAccessLevelKey) < 3)
						return;
					else
					{
						theForm.VendorToEdit=Vendor.NewItem(); 
					}
				}
			else
				//Permission: abort since can't add without right
				if(AyaBizUtils.Right(AyaBizUtils.GlobalDataAccessLevelKey) < 3)
				return;
			else
			{
				theForm.VendorToEdit=Vendor.NewItem(); 
			}			
			theForm.Visible = false;
			DialogResult r= theForm.ShowDialog();
			if(theForm.ChangesMade)
			{
				//attempt to set value to blank first: this prevents GZcombo-no-selection bug
				this.m_SourcePart.AlternativeWholesalerID=Guid.Empty;  
				Util.FillGZComboBoxWithNameIDList("Vendors",this.gcmbAlternativeWholesaler,false, System.Guid.Empty,false);
				//set to new value
				this.m_SourcePart.AlternativeWholesalerID=theForm.VendorToEdit.ID;
			}
		}

		/// <summary>
		/// Same flow again in manufacturer mode, applied to ManufacturerID.
		/// </summary>
		private void ulManufacturer_Click(object sender, System.EventArgs e)
		{
			VendorInfoForm theForm = new VendorInfoForm(VendorTypes.Manufacturer);
			if(this.gcmbManufacturer.Value != null)
				if((Guid)this.gcmbManufacturer.Value != System.Guid.Empty)
				{
					theForm.VendorToEdit=Vendor.GetItem((Guid)this.gcmbManufacturer.Value); 
				}
				else
				{
					//Permission: abort since can't add without right
					if(AyaBizUtils.Right(AyaBizUtils.GlobalDataAccessLevelKey) < 3)
					return;
					else
					{
						theForm.VendorToEdit=Vendor.NewItem(); 
					}
				}
			else
				//Permission: abort since can't add without right
				if(AyaBizUtils.Right(AyaBizUtils.GlobalDataAccessLevelKey) < 3)
				return;
			else
			{
				theForm.VendorToEdit=Vendor.NewItem(); 
			}
			theForm.Visible = false;
			DialogResult r = theForm.ShowDialog();
			if(theForm.ChangesMade)
			{
				//attempt to set value to blank first: this prevents GZcombo-no-selection bug
				this.m_SourcePart.ManufacturerID=Guid.Empty;  
				Util.FillGZComboBoxWithNameIDList("Vendors",this.gcmbManufacturer,false, System.Guid.Empty,false);
				//set to new value
				this.m_SourcePart.ManufacturerID=theForm.VendorToEdit.ID;
			}
		}

        #region protect from duplicate

        /// <summary>
        /// Runs when the name editor leaves edit mode, so the check uses the text as typed, before
        /// any save.
        /// </summary>
        private void uteName_AfterExitEditMode(object sender, EventArgs e)
        {
            // The warning only fires for a new part whose name already exists; it does not stop
            // the user from saving.
            if (m_SourcePart.IsNew && Part.Exists(Guid.Empty, uteName.Text))
            {
                Util.PromptWithIconOKOnlyFromLocaleKey("_This record name is already in use_", MessageBoxIcon.Warning);
            }
        }

        #endregion
        #region ProcessCmdKey
        //Intercept key presses in the form and close on escape 
        protected override bool ProcessCmdKey(ref Message msg,Keys keyData)
		{
			//no modifier?
			if(System.Windows.Forms.Control.ModifierKeys == Keys.None)
				return base.ProcessCmdKey(ref msg,keyData);


            // Reached only while a modifier key is held; keys pressed without one went to the base
            // handler above.
            HotKeyAction h = Util.HotKeys(keyData);
			switch(h)
			{
				#region case Close (escape)
				//Close (escape)
				case HotKeyAction.CloseForm:
					// Closing here runs the same save prompt as the Cancel tool.
					Close();
					return true;
                #endregion
                default:
					break;
			}
			// Keys with no form-level action are passed on to the base handler as usual.
			return base.ProcessCmdKey(ref msg, keyData);
		}

		#endregion ProcessCmdKey
		
		#endregion Private Events

		#endregion ui logic code
	}
}
