/*
 * Edits one Unit business object, which the caller hands in through UnitToEdit before showing the
 * form. Load checks the unit right, puts only the current selections into the combos, binds every
 * editor to the Unit and applies the security rules. After that, an Application.Idle handler keeps
 * the title, the enable states and the documents icon in step with the object. Toolbar clicks,
 * buttons and hotkeys lead into Save, DocsForm, the related editors or a new work order. Save sets
 * mClosingButSave before it closes the form so Closing does not prompt again, and it sets
 * mChangesMade so the caller can read ChangesMade afterwards. Save paths that keep the form open
 * rebind to the object that Save returns.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinGrid;
using GARRATO.WinForm.Controls;
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
	/// <summary>
	/// Summary description for UnitInfoForm.
	/// </summary>
	public class UnitInfoForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.CheckBox chkDefaultSize;
		private System.Windows.Forms.ErrorProvider errorProvider;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtInternalNotes;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkActive;
		private System.Windows.Forms.Panel pnlWest;
		private System.Windows.Forms.Panel pnlCenter;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager toolbarsManagerMain;
		private System.Windows.Forms.Panel pnlCustomFields;
		private Infragistics.Win.UltraWinGrid.UltraGrid grdCustomFields;
		private Infragistics.Win.Misc.UltraLabel lblSerialNumber;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtSerialNumber;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtDescription;
		private Infragistics.Win.Misc.UltraLabel lblDescription;
		private GZUltraComboEditor cboProductName;
		private GZUltraComboEditor cboClient;
		private Infragistics.Win.Misc.UltraLabel lblPurchasedDate;
		private GZUltraComboEditor cboPurchasedFrom;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtReceipt;
		private Infragistics.Win.Misc.UltraLabel lblReceipt;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkBoughtHere;
		private GZUltraComboEditor cboReplacedBy;
		private Infragistics.Win.Misc.UltraButton btnAddress;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkUnitHasOwnAddress;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkOverrideModelWarranty;
		private GZDateTimePicker dtpPurchasedDate;
		private Infragistics.Win.Misc.UltraButton btnPurchasedFrom;
		private Infragistics.Win.Misc.UltraButton btnClientEdit;
		private Infragistics.Win.Misc.UltraButton btnClientModelAdd;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockLeftActions;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockRightActions;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockTopActions;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockBottomActions;
		private Infragistics.Win.Misc.UltraLabel lblOwner;
		private Infragistics.Win.Misc.UltraLabel lblReplacedBy;
		private GZUltraComboEditor cboOwner;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkUsesBanking;
		private Infragistics.Win.Misc.UltraButton btnBank;
		private Infragistics.Win.Misc.UltraLabel lblNotes;
		private Infragistics.Win.Misc.UltraButton btnMeterReadings;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkMetered;
		private Infragistics.Win.Misc.UltraLabel lblWarrantyLength;
		private Infragistics.Win.Misc.UltraLabel lblWarrantyTerms;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtWarrantyTerms;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtWarrantyLength;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkLifeTimeWarranty;
		private System.Windows.Forms.HelpProvider hpMain;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtText1;
		private Infragistics.Win.Misc.UltraLabel lblText1;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtText4;
		private Infragistics.Win.Misc.UltraLabel lblText4;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtText3;
		private Infragistics.Win.Misc.UltraLabel lblText3;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtText2;
		private Infragistics.Win.Misc.UltraLabel lblText2;
        private System.ComponentModel.IContainer components;
		/// <summary>
		/// Nothing resets this to false, so once a Save path has set it, every later Closing skips
		/// the save prompt.
		/// </summary>
		private bool mClosingButSave=false;
        /// <summary>
        /// Set in SetupCustomFieldsGrid from the custom field setup for "Unit". It is read in
        /// UnitInfoForm_SizeChanged to choose between three columns and two.
        /// </summary>
        private bool mShowCustomFields;
		/// <summary>
		/// The Unit that all bindings point at. Save (SaveOnly and PromptToSave) and New replace
		/// it, and each time HookupControls then binds the controls to the new instance.
		/// </summary>
		private Unit mEditObject;
		/// <summary>
		/// Read by callers through ChangesMade. It becomes true after a save or delete, and after a
		/// duplicate it is copied from the child form.
		/// </summary>
		private bool mChangesMade=false;
		/// <summary>
		/// Starts at -1 so the first BindProperties never matches a real document count, which is
		/// at least 0. That first pass therefore always sets the documents toolbar image.
		/// </summary>
		private int mDocumentsCount=-1;

		/// <summary>
		/// Only builds the controls. The Unit has to be assigned through UnitToEdit before the form
		/// is shown, because Load uses it at once.
		/// </summary>
		public UnitInfoForm()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}
		
		#region dispose
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				// components holds errorProvider and toolbarsManagerMain, which
				// InitializeComponent created with this.components, so disposing the container
				// releases them as well.
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#endregion

		//----------------------------------------------------------------------------
		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.UltraToolbar tbrActions = new Infragistics.Win.UltraWinToolbars.UltraToolbar("actions.toolbar");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool mnuPopPrint = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("popreports.menu");
            Infragistics.Win.UltraWinToolbars.ButtonTool tlbTopSave = new Infragistics.Win.UltraWinToolbars.ButtonTool("save_exit.toolbar");
            Infragistics.Win.UltraWinToolbars.ButtonTool tlbTopDocs = new Infragistics.Win.UltraWinToolbars.ButtonTool("docs.toolbar");
            Infragistics.Win.UltraWinToolbars.ButtonTool tlbTopWiki = new Infragistics.Win.UltraWinToolbars.ButtonTool("wiki.toolbar");
            Infragistics.Win.UltraWinToolbars.ButtonTool tlbTopHistory = new Infragistics.Win.UltraWinToolbars.ButtonTool("recordhistory.toolbar");
            Infragistics.Win.UltraWinToolbars.ButtonTool tlbTopFollowUp = new Infragistics.Win.UltraWinToolbars.ButtonTool("followup.toolbar");
            Infragistics.Win.UltraWinToolbars.ButtonTool tlbTopSaveNew = new Infragistics.Win.UltraWinToolbars.ButtonTool("save_new.toolbar");
            Infragistics.Win.UltraWinToolbars.ButtonTool tlbTopSaveOnly = new Infragistics.Win.UltraWinToolbars.ButtonTool("save.toolbar");
            Infragistics.Win.UltraWinToolbars.ButtonTool tlbTopDelete = new Infragistics.Win.UltraWinToolbars.ButtonTool("delete.toolbar");
            Infragistics.Win.UltraWinToolbars.ButtonTool tlbTopClose = new Infragistics.Win.UltraWinToolbars.ButtonTool("close.toolbar");
            Infragistics.Win.UltraWinToolbars.ButtonTool tlbTopDuplicate = new Infragistics.Win.UltraWinToolbars.ButtonTool("duplicate.toolbar");
            Infragistics.Win.UltraWinToolbars.ButtonTool tlbSave = new Infragistics.Win.UltraWinToolbars.ButtonTool("save_exit.toolbar");
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool tlbDocs = new Infragistics.Win.UltraWinToolbars.ButtonTool("docs.toolbar");
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool tlbHistory = new Infragistics.Win.UltraWinToolbars.ButtonTool("recordhistory.toolbar");
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool tlbSaveOnly = new Infragistics.Win.UltraWinToolbars.ButtonTool("save.toolbar");
            Infragistics.Win.UltraWinToolbars.ButtonTool tlbSaveNew = new Infragistics.Win.UltraWinToolbars.ButtonTool("save_new.toolbar");
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool tlbClose = new Infragistics.Win.UltraWinToolbars.ButtonTool("close.toolbar");
            Infragistics.Win.UltraWinToolbars.ButtonTool tlbDelete = new Infragistics.Win.UltraWinToolbars.ButtonTool("delete.toolbar");
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ListTool mnuTopReports = new Infragistics.Win.UltraWinToolbars.ListTool("popReport.print");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool tlbTopPrint = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("popreports.menu");
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ListTool mnuReports = new Infragistics.Win.UltraWinToolbars.ListTool("popReport.print");
            Infragistics.Win.UltraWinToolbars.ButtonTool tlbFollowUp = new Infragistics.Win.UltraWinToolbars.ButtonTool("followup.toolbar");
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool tlbWiki = new Infragistics.Win.UltraWinToolbars.ButtonTool("wiki.toolbar");
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool tlbDuplicate = new Infragistics.Win.UltraWinToolbars.ButtonTool("duplicate.toolbar");
            Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
            this.chkDefaultSize = new System.Windows.Forms.CheckBox();
            this.pnlWest = new System.Windows.Forms.Panel();
            this.btnMeterReadings = new Infragistics.Win.Misc.UltraButton();
            this.chkMetered = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.lblOwner = new Infragistics.Win.Misc.UltraLabel();
            this.btnClientModelAdd = new Infragistics.Win.Misc.UltraButton();
            this.cboProductName = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.txtDescription = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblDescription = new Infragistics.Win.Misc.UltraLabel();
            this.txtSerialNumber = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblSerialNumber = new Infragistics.Win.Misc.UltraLabel();
            this.cboOwner = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.chkActive = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.cboReplacedBy = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.lblReplacedBy = new Infragistics.Win.Misc.UltraLabel();
            this.lblNotes = new Infragistics.Win.Misc.UltraLabel();
            this.txtInternalNotes = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.chkUnitHasOwnAddress = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.btnAddress = new Infragistics.Win.Misc.UltraButton();
            this.btnBank = new Infragistics.Win.Misc.UltraButton();
            this.chkUsesBanking = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.btnClientEdit = new Infragistics.Win.Misc.UltraButton();
            this.cboClient = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.chkOverrideModelWarranty = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.errorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this.pnlCenter = new System.Windows.Forms.Panel();
            this.txtText4 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblText4 = new Infragistics.Win.Misc.UltraLabel();
            this.txtText3 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblText3 = new Infragistics.Win.Misc.UltraLabel();
            this.txtText2 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblText2 = new Infragistics.Win.Misc.UltraLabel();
            this.txtText1 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblText1 = new Infragistics.Win.Misc.UltraLabel();
            this.lblWarrantyTerms = new Infragistics.Win.Misc.UltraLabel();
            this.txtWarrantyTerms = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.chkLifeTimeWarranty = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.txtWarrantyLength = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblWarrantyLength = new Infragistics.Win.Misc.UltraLabel();
            this.btnPurchasedFrom = new Infragistics.Win.Misc.UltraButton();
            this.dtpPurchasedDate = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.txtReceipt = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblReceipt = new Infragistics.Win.Misc.UltraLabel();
            this.lblPurchasedDate = new Infragistics.Win.Misc.UltraLabel();
            this.cboPurchasedFrom = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.chkBoughtHere = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.pnlCustomFields = new System.Windows.Forms.Panel();
            this.grdCustomFields = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.dockLeftActions = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.dockRightActions = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.dockTopActions = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.dockBottomActions = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.hpMain = new System.Windows.Forms.HelpProvider();
            this.toolbarsManagerMain = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.pnlWest.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.chkMetered)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboProductName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtDescription)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtSerialNumber)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboOwner)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkActive)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboReplacedBy)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtInternalNotes)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkUnitHasOwnAddress)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkUsesBanking)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboClient)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkOverrideModelWarranty)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).BeginInit();
            this.pnlCenter.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtText4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtText3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtText2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtText1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtWarrantyTerms)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkLifeTimeWarranty)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtWarrantyLength)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dtpPurchasedDate)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtReceipt)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboPurchasedFrom)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkBoughtHere)).BeginInit();
            this.pnlCustomFields.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grdCustomFields)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.toolbarsManagerMain)).BeginInit();
            this.SuspendLayout();
            // 
            // chkDefaultSize
            // 
            this.chkDefaultSize.Location = new System.Drawing.Point(-336, 28);
            this.chkDefaultSize.Name = "chkDefaultSize";
            this.chkDefaultSize.Size = new System.Drawing.Size(220, 27);
            this.chkDefaultSize.TabIndex = 5;
            // 
            // pnlWest
            // 
            this.pnlWest.Controls.Add(this.btnMeterReadings);
            this.pnlWest.Controls.Add(this.chkMetered);
            this.pnlWest.Controls.Add(this.lblOwner);
            this.pnlWest.Controls.Add(this.btnClientModelAdd);
            this.pnlWest.Controls.Add(this.cboProductName);
            this.pnlWest.Controls.Add(this.txtDescription);
            this.pnlWest.Controls.Add(this.lblDescription);
            this.pnlWest.Controls.Add(this.txtSerialNumber);
            this.pnlWest.Controls.Add(this.lblSerialNumber);
            this.pnlWest.Controls.Add(this.cboOwner);
            this.pnlWest.Controls.Add(this.chkActive);
            this.pnlWest.Controls.Add(this.cboReplacedBy);
            this.pnlWest.Controls.Add(this.lblReplacedBy);
            this.pnlWest.Controls.Add(this.lblNotes);
            this.pnlWest.Controls.Add(this.txtInternalNotes);
            this.pnlWest.Controls.Add(this.chkUnitHasOwnAddress);
            this.pnlWest.Controls.Add(this.btnAddress);
            this.pnlWest.Controls.Add(this.btnBank);
            this.pnlWest.Controls.Add(this.chkUsesBanking);
            this.pnlWest.Dock = System.Windows.Forms.DockStyle.Left;
            this.pnlWest.Location = new System.Drawing.Point(0, 43);
            this.pnlWest.Name = "pnlWest";
            this.pnlWest.Size = new System.Drawing.Size(300, 520);
            this.pnlWest.TabIndex = 0;
            // 
            // btnMeterReadings
            // 
            this.btnMeterReadings.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.btnMeterReadings.Location = new System.Drawing.Point(12, 378);
            this.btnMeterReadings.Name = "btnMeterReadings";
            this.btnMeterReadings.Size = new System.Drawing.Size(282, 27);
            this.btnMeterReadings.TabIndex = 11;
            this.btnMeterReadings.Tag = "";
            this.btnMeterReadings.Text = "Unit.Label.Metered";
            this.btnMeterReadings.Click += new System.EventHandler(this.btnMeterReadings_Click);
            // 
            // chkMetered
            // 
            this.chkMetered.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.chkMetered.Location = new System.Drawing.Point(12, 351);
            this.chkMetered.Name = "chkMetered";
            this.chkMetered.Size = new System.Drawing.Size(286, 18);
            this.chkMetered.TabIndex = 10;
            this.chkMetered.Tag = "";
            this.chkMetered.Text = "Unit.Label.Metered";
            // 
            // lblOwner
            // 
            this.lblOwner.Location = new System.Drawing.Point(10, 185);
            this.lblOwner.Name = "lblOwner";
            this.lblOwner.Size = new System.Drawing.Size(96, 18);
            this.lblOwner.TabIndex = 145;
            this.lblOwner.Tag = "";
            this.lblOwner.Text = "Unit.Label.ParentID";
            this.lblOwner.WrapText = false;
            // 
            // btnClientModelAdd
            // 
            appearance1.TextHAlignAsString = "Left";
            this.btnClientModelAdd.Appearance = appearance1;
            this.btnClientModelAdd.ButtonStyle = Infragistics.Win.UIElementButtonStyle.PopupBorderless;
            this.btnClientModelAdd.Location = new System.Drawing.Point(10, 148);
            this.btnClientModelAdd.Name = "btnClientModelAdd";
            this.btnClientModelAdd.Size = new System.Drawing.Size(96, 24);
            this.btnClientModelAdd.TabIndex = 4;
            this.btnClientModelAdd.Tag = "";
            this.btnClientModelAdd.Text = "Unit.Label.UnitModelID";
            this.btnClientModelAdd.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnClientModelAdd.WrapText = false;
            this.btnClientModelAdd.Click += new System.EventHandler(this.btnClientModelAdd_Click);
            // 
            // cboProductName
            // 
            this.cboProductName.Location = new System.Drawing.Point(192, 148);
            this.cboProductName.Name = "cboProductName";
            this.cboProductName.Size = new System.Drawing.Size(106, 24);
            this.cboProductName.TabIndex = 2;
            this.cboProductName.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.FillUnitModelComboBox);
            // 
            // txtDescription
            // 
            this.txtDescription.Location = new System.Drawing.Point(192, 111);
            this.txtDescription.Name = "txtDescription";
            this.txtDescription.Size = new System.Drawing.Size(106, 24);
            this.txtDescription.TabIndex = 1;
            // 
            // lblDescription
            // 
            this.lblDescription.Location = new System.Drawing.Point(10, 111);
            this.lblDescription.Name = "lblDescription";
            this.lblDescription.Size = new System.Drawing.Size(96, 18);
            this.lblDescription.TabIndex = 94;
            this.lblDescription.Tag = "";
            this.lblDescription.Text = "Unit.Label.Description";
            this.lblDescription.WrapText = false;
            // 
            // txtSerialNumber
            // 
            this.txtSerialNumber.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.txtSerialNumber.Location = new System.Drawing.Point(192, 74);
            this.txtSerialNumber.Name = "txtSerialNumber";
            this.txtSerialNumber.Size = new System.Drawing.Size(106, 22);
            this.txtSerialNumber.TabIndex = 0;
            this.txtSerialNumber.AfterExitEditMode += new System.EventHandler(this.txtSerialNumber_AfterExitEditMode);
            // 
            // lblSerialNumber
            // 
            this.lblSerialNumber.Location = new System.Drawing.Point(10, 74);
            this.lblSerialNumber.Name = "lblSerialNumber";
            this.lblSerialNumber.Size = new System.Drawing.Size(96, 18);
            this.lblSerialNumber.TabIndex = 92;
            this.lblSerialNumber.Tag = "";
            this.lblSerialNumber.Text = "Unit.Label.Serial";
            this.lblSerialNumber.WrapText = false;
            // 
            // cboOwner
            // 
            this.cboOwner.Location = new System.Drawing.Point(192, 185);
            this.cboOwner.Name = "cboOwner";
            this.cboOwner.Size = new System.Drawing.Size(106, 24);
            this.cboOwner.TabIndex = 3;
            this.cboOwner.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.cboOwner_NeedMoreData);
            // 
            // chkActive
            // 
            this.chkActive.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.chkActive.Checked = true;
            this.chkActive.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkActive.Location = new System.Drawing.Point(10, 9);
            this.chkActive.Name = "chkActive";
            this.chkActive.Size = new System.Drawing.Size(259, 19);
            this.chkActive.TabIndex = 4;
            this.chkActive.Tag = "";
            this.chkActive.Text = "Unit.Label.Active";
            // 
            // cboReplacedBy
            // 
            this.cboReplacedBy.Location = new System.Drawing.Point(182, 37);
            this.cboReplacedBy.Name = "cboReplacedBy";
            this.cboReplacedBy.Size = new System.Drawing.Size(116, 24);
            this.cboReplacedBy.TabIndex = 5;
            this.cboReplacedBy.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.FillReplacedByComboBox);
            // 
            // lblReplacedBy
            // 
            this.lblReplacedBy.Location = new System.Drawing.Point(10, 37);
            this.lblReplacedBy.Name = "lblReplacedBy";
            this.lblReplacedBy.Size = new System.Drawing.Size(96, 18);
            this.lblReplacedBy.TabIndex = 137;
            this.lblReplacedBy.Tag = "";
            this.lblReplacedBy.Text = "Unit.Label.ReplacedByUnitID";
            this.lblReplacedBy.WrapText = false;
            // 
            // lblNotes
            // 
            this.lblNotes.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblNotes.Location = new System.Drawing.Point(10, 415);
            this.lblNotes.Name = "lblNotes";
            this.lblNotes.Size = new System.Drawing.Size(259, 19);
            this.lblNotes.TabIndex = 8;
            this.lblNotes.Tag = "";
            this.lblNotes.Text = "Unit.Label.Notes";
            // 
            // txtInternalNotes
            // 
            this.txtInternalNotes.AcceptsReturn = true;
            this.txtInternalNotes.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.txtInternalNotes.Location = new System.Drawing.Point(10, 434);
            this.txtInternalNotes.Multiline = true;
            this.txtInternalNotes.Name = "txtInternalNotes";
            this.txtInternalNotes.Size = new System.Drawing.Size(284, 81);
            this.txtInternalNotes.TabIndex = 12;
            // 
            // chkUnitHasOwnAddress
            // 
            this.chkUnitHasOwnAddress.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.chkUnitHasOwnAddress.Location = new System.Drawing.Point(10, 222);
            this.chkUnitHasOwnAddress.Name = "chkUnitHasOwnAddress";
            this.chkUnitHasOwnAddress.Size = new System.Drawing.Size(288, 18);
            this.chkUnitHasOwnAddress.TabIndex = 6;
            this.chkUnitHasOwnAddress.Tag = "";
            this.chkUnitHasOwnAddress.Text = "Unit.Label.UnitHasOwnAddress";
            // 
            // btnAddress
            // 
            this.btnAddress.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.btnAddress.Location = new System.Drawing.Point(10, 249);
            this.btnAddress.Name = "btnAddress";
            this.btnAddress.Size = new System.Drawing.Size(284, 28);
            this.btnAddress.TabIndex = 7;
            this.btnAddress.Tag = "";
            this.btnAddress.Text = "Unit.Label.UnitHasOwnAddress";
            this.btnAddress.Click += new System.EventHandler(this.btnAddress_Click);
            // 
            // btnBank
            // 
            this.btnBank.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.btnBank.Location = new System.Drawing.Point(10, 314);
            this.btnBank.Name = "btnBank";
            this.btnBank.Size = new System.Drawing.Size(284, 26);
            this.btnBank.TabIndex = 9;
            this.btnBank.Tag = "";
            this.btnBank.Text = "Unit.Label.UsesBanking";
            this.btnBank.Click += new System.EventHandler(this.btnBank_Click);
            // 
            // chkUsesBanking
            // 
            this.chkUsesBanking.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.chkUsesBanking.Location = new System.Drawing.Point(10, 295);
            this.chkUsesBanking.Name = "chkUsesBanking";
            this.chkUsesBanking.Size = new System.Drawing.Size(288, 19);
            this.chkUsesBanking.TabIndex = 8;
            this.chkUsesBanking.Tag = "";
            this.chkUsesBanking.Text = "Unit.Label.UsesBanking";
            // 
            // btnClientEdit
            // 
            appearance2.TextHAlignAsString = "Left";
            this.btnClientEdit.Appearance = appearance2;
            this.btnClientEdit.ButtonStyle = Infragistics.Win.UIElementButtonStyle.PopupBorderless;
            this.btnClientEdit.Location = new System.Drawing.Point(5, 148);
            this.btnClientEdit.Name = "btnClientEdit";
            this.btnClientEdit.Size = new System.Drawing.Size(105, 24);
            this.btnClientEdit.TabIndex = 8;
            this.btnClientEdit.Tag = "";
            this.btnClientEdit.Text = "O.Client";
            this.btnClientEdit.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnClientEdit.WrapText = false;
            this.btnClientEdit.Click += new System.EventHandler(this.btnClientEdit_Click);
            // 
            // cboClient
            // 
            this.cboClient.Location = new System.Drawing.Point(192, 148);
            this.cboClient.Name = "cboClient";
            this.cboClient.Size = new System.Drawing.Size(106, 24);
            this.cboClient.TabIndex = 4;
            this.cboClient.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.cboClient_NeedMoreData);
            // 
            // chkOverrideModelWarranty
            // 
            this.chkOverrideModelWarranty.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.chkOverrideModelWarranty.Location = new System.Drawing.Point(5, 217);
            this.chkOverrideModelWarranty.Name = "chkOverrideModelWarranty";
            this.chkOverrideModelWarranty.Size = new System.Drawing.Size(255, 18);
            this.chkOverrideModelWarranty.TabIndex = 5;
            this.chkOverrideModelWarranty.Tag = "";
            this.chkOverrideModelWarranty.Text = "Unit.Label.OverrideModelWarranty";
            // 
            // errorProvider
            // 
            this.errorProvider.ContainerControl = this;
            // 
            // pnlCenter
            // 
            this.pnlCenter.Controls.Add(this.txtText4);
            this.pnlCenter.Controls.Add(this.lblText4);
            this.pnlCenter.Controls.Add(this.txtText3);
            this.pnlCenter.Controls.Add(this.lblText3);
            this.pnlCenter.Controls.Add(this.txtText2);
            this.pnlCenter.Controls.Add(this.lblText2);
            this.pnlCenter.Controls.Add(this.txtText1);
            this.pnlCenter.Controls.Add(this.lblText1);
            this.pnlCenter.Controls.Add(this.lblWarrantyTerms);
            this.pnlCenter.Controls.Add(this.txtWarrantyTerms);
            this.pnlCenter.Controls.Add(this.chkLifeTimeWarranty);
            this.pnlCenter.Controls.Add(this.txtWarrantyLength);
            this.pnlCenter.Controls.Add(this.lblWarrantyLength);
            this.pnlCenter.Controls.Add(this.btnPurchasedFrom);
            this.pnlCenter.Controls.Add(this.dtpPurchasedDate);
            this.pnlCenter.Controls.Add(this.txtReceipt);
            this.pnlCenter.Controls.Add(this.lblReceipt);
            this.pnlCenter.Controls.Add(this.lblPurchasedDate);
            this.pnlCenter.Controls.Add(this.cboPurchasedFrom);
            this.pnlCenter.Controls.Add(this.chkBoughtHere);
            this.pnlCenter.Controls.Add(this.chkOverrideModelWarranty);
            this.pnlCenter.Controls.Add(this.btnClientEdit);
            this.pnlCenter.Controls.Add(this.cboClient);
            this.pnlCenter.Dock = System.Windows.Forms.DockStyle.Left;
            this.pnlCenter.Location = new System.Drawing.Point(300, 43);
            this.pnlCenter.Name = "pnlCenter";
            this.pnlCenter.Size = new System.Drawing.Size(306, 520);
            this.pnlCenter.TabIndex = 101;
            // 
            // txtText4
            // 
            this.txtText4.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.txtText4.Location = new System.Drawing.Point(187, 492);
            this.txtText4.MaxLength = 255;
            this.txtText4.Name = "txtText4";
            this.txtText4.Size = new System.Drawing.Size(106, 24);
            this.txtText4.TabIndex = 141;
            // 
            // lblText4
            // 
            this.lblText4.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.lblText4.Location = new System.Drawing.Point(6, 496);
            this.lblText4.Name = "lblText4";
            this.lblText4.Size = new System.Drawing.Size(106, 19);
            this.lblText4.TabIndex = 142;
            this.lblText4.Tag = "";
            this.lblText4.Text = "Unit.Label.Text4";
            this.lblText4.WrapText = false;
            // 
            // txtText3
            // 
            this.txtText3.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.txtText3.Location = new System.Drawing.Point(187, 462);
            this.txtText3.MaxLength = 255;
            this.txtText3.Name = "txtText3";
            this.txtText3.Size = new System.Drawing.Size(106, 24);
            this.txtText3.TabIndex = 139;
            // 
            // lblText3
            // 
            this.lblText3.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.lblText3.Location = new System.Drawing.Point(6, 466);
            this.lblText3.Name = "lblText3";
            this.lblText3.Size = new System.Drawing.Size(106, 19);
            this.lblText3.TabIndex = 140;
            this.lblText3.Tag = "";
            this.lblText3.Text = "Unit.Label.Text3";
            this.lblText3.WrapText = false;
            // 
            // txtText2
            // 
            this.txtText2.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.txtText2.Location = new System.Drawing.Point(187, 432);
            this.txtText2.MaxLength = 255;
            this.txtText2.Name = "txtText2";
            this.txtText2.Size = new System.Drawing.Size(106, 24);
            this.txtText2.TabIndex = 137;
            // 
            // lblText2
            // 
            this.lblText2.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.lblText2.Location = new System.Drawing.Point(6, 436);
            this.lblText2.Name = "lblText2";
            this.lblText2.Size = new System.Drawing.Size(106, 19);
            this.lblText2.TabIndex = 138;
            this.lblText2.Tag = "";
            this.lblText2.Text = "Unit.Label.Text2";
            this.lblText2.WrapText = false;
            // 
            // txtText1
            // 
            this.txtText1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.txtText1.Location = new System.Drawing.Point(187, 402);
            this.txtText1.MaxLength = 255;
            this.txtText1.Name = "txtText1";
            this.txtText1.Size = new System.Drawing.Size(106, 24);
            this.txtText1.TabIndex = 135;
            // 
            // lblText1
            // 
            this.lblText1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.lblText1.Location = new System.Drawing.Point(6, 406);
            this.lblText1.Name = "lblText1";
            this.lblText1.Size = new System.Drawing.Size(106, 19);
            this.lblText1.TabIndex = 136;
            this.lblText1.Tag = "";
            this.lblText1.Text = "Unit.Label.Text1";
            this.lblText1.WrapText = false;
            // 
            // lblWarrantyTerms
            // 
            this.lblWarrantyTerms.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblWarrantyTerms.Location = new System.Drawing.Point(5, 318);
            this.lblWarrantyTerms.Name = "lblWarrantyTerms";
            this.lblWarrantyTerms.Size = new System.Drawing.Size(284, 19);
            this.lblWarrantyTerms.TabIndex = 134;
            this.lblWarrantyTerms.Tag = "";
            this.lblWarrantyTerms.Text = "Unit.Label.WarrantyTerms";
            // 
            // txtWarrantyTerms
            // 
            this.txtWarrantyTerms.AcceptsReturn = true;
            this.txtWarrantyTerms.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.txtWarrantyTerms.Location = new System.Drawing.Point(5, 337);
            this.txtWarrantyTerms.MaxLength = 255;
            this.txtWarrantyTerms.Multiline = true;
            this.txtWarrantyTerms.Name = "txtWarrantyTerms";
            this.txtWarrantyTerms.Size = new System.Drawing.Size(288, 45);
            this.txtWarrantyTerms.TabIndex = 11;
            // 
            // chkLifeTimeWarranty
            // 
            this.chkLifeTimeWarranty.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.chkLifeTimeWarranty.Location = new System.Drawing.Point(5, 254);
            this.chkLifeTimeWarranty.Name = "chkLifeTimeWarranty";
            this.chkLifeTimeWarranty.Size = new System.Drawing.Size(230, 18);
            this.chkLifeTimeWarranty.TabIndex = 9;
            this.chkLifeTimeWarranty.Tag = "";
            this.chkLifeTimeWarranty.Text = "Unit.Label.LifeTimeWarranty";
            // 
            // txtWarrantyLength
            // 
            this.txtWarrantyLength.Location = new System.Drawing.Point(192, 282);
            this.txtWarrantyLength.Name = "txtWarrantyLength";
            this.txtWarrantyLength.Size = new System.Drawing.Size(101, 24);
            this.txtWarrantyLength.TabIndex = 10;
            // 
            // lblWarrantyLength
            // 
            this.lblWarrantyLength.Location = new System.Drawing.Point(5, 282);
            this.lblWarrantyLength.Name = "lblWarrantyLength";
            this.lblWarrantyLength.Size = new System.Drawing.Size(168, 24);
            this.lblWarrantyLength.TabIndex = 132;
            this.lblWarrantyLength.Tag = "";
            this.lblWarrantyLength.Text = "Unit.Label.WarrantyLength";
            this.lblWarrantyLength.WrapText = false;
            // 
            // btnPurchasedFrom
            // 
            appearance3.TextHAlignAsString = "Left";
            this.btnPurchasedFrom.Appearance = appearance3;
            this.btnPurchasedFrom.ButtonStyle = Infragistics.Win.UIElementButtonStyle.PopupSoftBorderless;
            this.btnPurchasedFrom.Location = new System.Drawing.Point(5, 37);
            this.btnPurchasedFrom.Name = "btnPurchasedFrom";
            this.btnPurchasedFrom.Size = new System.Drawing.Size(105, 24);
            this.btnPurchasedFrom.TabIndex = 2;
            this.btnPurchasedFrom.Tag = "";
            this.btnPurchasedFrom.Text = "Unit.Label.PurchasedFromID";
            this.btnPurchasedFrom.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnPurchasedFrom.WrapText = false;
            this.btnPurchasedFrom.Click += new System.EventHandler(this.btnPurchasedFrom_Click);
            // 
            // dtpPurchasedDate
            // 
            this.dtpPurchasedDate.GZEnabled = true;
            this.dtpPurchasedDate.GZReadOnly = false;
            this.dtpPurchasedDate.Location = new System.Drawing.Point(192, 74);
            this.dtpPurchasedDate.Name = "dtpPurchasedDate";
            this.dtpPurchasedDate.Size = new System.Drawing.Size(106, 24);
            this.dtpPurchasedDate.TabIndex = 2;
            // 
            // txtReceipt
            // 
            this.txtReceipt.Location = new System.Drawing.Point(192, 111);
            this.txtReceipt.Name = "txtReceipt";
            this.txtReceipt.Size = new System.Drawing.Size(106, 24);
            this.txtReceipt.TabIndex = 3;
            // 
            // lblReceipt
            // 
            this.lblReceipt.Location = new System.Drawing.Point(5, 111);
            this.lblReceipt.Name = "lblReceipt";
            this.lblReceipt.Size = new System.Drawing.Size(105, 18);
            this.lblReceipt.TabIndex = 129;
            this.lblReceipt.Tag = "";
            this.lblReceipt.Text = "Unit.Label.Receipt";
            this.lblReceipt.WrapText = false;
            // 
            // lblPurchasedDate
            // 
            this.lblPurchasedDate.Location = new System.Drawing.Point(5, 74);
            this.lblPurchasedDate.Name = "lblPurchasedDate";
            this.lblPurchasedDate.Size = new System.Drawing.Size(105, 18);
            this.lblPurchasedDate.TabIndex = 120;
            this.lblPurchasedDate.Tag = "";
            this.lblPurchasedDate.Text = "Unit.Label.PurchasedDate";
            this.lblPurchasedDate.WrapText = false;
            // 
            // cboPurchasedFrom
            // 
            this.cboPurchasedFrom.Location = new System.Drawing.Point(192, 37);
            this.cboPurchasedFrom.Name = "cboPurchasedFrom";
            this.cboPurchasedFrom.Size = new System.Drawing.Size(106, 24);
            this.cboPurchasedFrom.TabIndex = 1;
            this.cboPurchasedFrom.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.cboPurchasedFrom_NeedMoreData);
            // 
            // chkBoughtHere
            // 
            this.chkBoughtHere.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.chkBoughtHere.Location = new System.Drawing.Point(5, 9);
            this.chkBoughtHere.Name = "chkBoughtHere";
            this.chkBoughtHere.Size = new System.Drawing.Size(265, 19);
            this.chkBoughtHere.TabIndex = 0;
            this.chkBoughtHere.Tag = "";
            this.chkBoughtHere.Text = "Unit.Label.BoughtHere";
            // 
            // pnlCustomFields
            // 
            this.pnlCustomFields.Controls.Add(this.grdCustomFields);
            this.pnlCustomFields.Dock = System.Windows.Forms.DockStyle.Right;
            this.pnlCustomFields.Location = new System.Drawing.Point(612, 43);
            this.pnlCustomFields.Name = "pnlCustomFields";
            this.pnlCustomFields.Size = new System.Drawing.Size(269, 520);
            this.pnlCustomFields.TabIndex = 108;
            // 
            // grdCustomFields
            // 
            this.grdCustomFields.Cursor = System.Windows.Forms.Cursors.Default;
            this.grdCustomFields.Dock = System.Windows.Forms.DockStyle.Fill;
            this.grdCustomFields.Location = new System.Drawing.Point(0, 0);
            this.grdCustomFields.Name = "grdCustomFields";
            this.grdCustomFields.Size = new System.Drawing.Size(269, 520);
            this.grdCustomFields.TabIndex = 0;
            this.grdCustomFields.Tag = "";
            this.grdCustomFields.Text = "CustomFields";
            this.grdCustomFields.AfterCellUpdate += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.grdCustomFields_AfterCellUpdate);
            // 
            // dockLeftActions
            // 
            this.dockLeftActions.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.dockLeftActions.BackColor = System.Drawing.SystemColors.Control;
            this.dockLeftActions.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this.dockLeftActions.ForeColor = System.Drawing.SystemColors.ControlText;
            this.dockLeftActions.Location = new System.Drawing.Point(0, 43);
            this.dockLeftActions.Name = "dockLeftActions";
            this.dockLeftActions.Size = new System.Drawing.Size(0, 520);
            this.dockLeftActions.ToolbarsManager = this.toolbarsManagerMain;
            // 
            // dockRightActions
            // 
            this.dockRightActions.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.dockRightActions.BackColor = System.Drawing.SystemColors.Control;
            this.dockRightActions.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this.dockRightActions.ForeColor = System.Drawing.SystemColors.ControlText;
            this.dockRightActions.Location = new System.Drawing.Point(881, 43);
            this.dockRightActions.Name = "dockRightActions";
            this.dockRightActions.Size = new System.Drawing.Size(0, 520);
            this.dockRightActions.ToolbarsManager = this.toolbarsManagerMain;
            // 
            // dockTopActions
            // 
            this.dockTopActions.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.dockTopActions.BackColor = System.Drawing.SystemColors.Control;
            this.dockTopActions.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this.dockTopActions.ForeColor = System.Drawing.SystemColors.ControlText;
            this.dockTopActions.Location = new System.Drawing.Point(0, 0);
            this.dockTopActions.Name = "dockTopActions";
            this.dockTopActions.Size = new System.Drawing.Size(881, 43);
            this.dockTopActions.ToolbarsManager = this.toolbarsManagerMain;
            // 
            // dockBottomActions
            // 
            this.dockBottomActions.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.dockBottomActions.BackColor = System.Drawing.SystemColors.Control;
            this.dockBottomActions.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this.dockBottomActions.ForeColor = System.Drawing.SystemColors.ControlText;
            this.dockBottomActions.Location = new System.Drawing.Point(0, 563);
            this.dockBottomActions.Name = "dockBottomActions";
            this.dockBottomActions.Size = new System.Drawing.Size(881, 0);
            this.dockBottomActions.ToolbarsManager = this.toolbarsManagerMain;
            // 
            // toolbarsManagerMain
            // 
            this.toolbarsManagerMain.DesignerFlags = 1;
            this.toolbarsManagerMain.DockWithinContainer = this;
            this.toolbarsManagerMain.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.toolbarsManagerMain.SettingsKey = "UnitInfoForm.toolbarsManagerMain";
            this.toolbarsManagerMain.ShowFullMenusDelay = 500;
            tbrActions.DockedColumn = 0;
            tbrActions.DockedRow = 0;
            tbrActions.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            mnuPopPrint,
            tlbTopSave,
            tlbTopDocs,
            tlbTopWiki,
            tlbTopHistory,
            tlbTopFollowUp,
            tlbTopSaveNew,
            tlbTopSaveOnly,
            tlbTopDelete,
            tlbTopClose,
            tlbTopDuplicate});
            tbrActions.Text = "actions.toolbar";
            this.toolbarsManagerMain.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            tbrActions});
            this.toolbarsManagerMain.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.toolbarsManagerMain.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            this.toolbarsManagerMain.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            tlbSave.SharedPropsInternal.AccessibleDescription = "Save and exit";
            appearance4.Image = global::GarroNex.Properties.Resources.SaveExit32;
            tlbSave.SharedPropsInternal.AppearancesLarge.Appearance = appearance4;
            appearance5.Image = global::GarroNex.Properties.Resources.SaveExit16;
            tlbSave.SharedPropsInternal.AppearancesSmall.Appearance = appearance5;
            tlbSave.SharedPropsInternal.Caption = "save_exit.toolbar";
            appearance6.Image = global::GarroNex.Properties.Resources.Documents32;
            tlbDocs.SharedPropsInternal.AppearancesLarge.Appearance = appearance6;
            appearance7.Image = global::GarroNex.Properties.Resources.Documents16;
            tlbDocs.SharedPropsInternal.AppearancesSmall.Appearance = appearance7;
            tlbDocs.SharedPropsInternal.Caption = "docs.toolbar";
            appearance8.Image = global::GarroNex.Properties.Resources.RecordHistory32;
            tlbHistory.SharedPropsInternal.AppearancesLarge.Appearance = appearance8;
            appearance9.Image = global::GarroNex.Properties.Resources.RecordHistory16;
            tlbHistory.SharedPropsInternal.AppearancesSmall.Appearance = appearance9;
            tlbHistory.SharedPropsInternal.Caption = "recordhistory.toolbar";
            tlbSaveOnly.SharedPropsInternal.Caption = "save.toolbar";
            tlbSaveOnly.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            appearance10.Image = global::GarroNex.Properties.Resources.SaveNew32;
            tlbSaveNew.SharedPropsInternal.AppearancesLarge.Appearance = appearance10;
            appearance11.Image = global::GarroNex.Properties.Resources.SaveNew16;
            tlbSaveNew.SharedPropsInternal.AppearancesSmall.Appearance = appearance11;
            tlbSaveNew.SharedPropsInternal.Caption = "save_new.toolbar";
            tlbClose.SharedPropsInternal.Caption = "close.toolbar";
            tlbClose.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            appearance12.Image = global::GarroNex.Properties.Resources.Delete32;
            tlbDelete.SharedPropsInternal.AppearancesLarge.Appearance = appearance12;
            appearance13.Image = global::GarroNex.Properties.Resources.Delete16;
            tlbDelete.SharedPropsInternal.AppearancesSmall.Appearance = appearance13;
            tlbDelete.SharedPropsInternal.Caption = "delete.toolbar";
            appearance14.Image = global::GarroNex.Properties.Resources.Print32;
            tlbTopPrint.SharedPropsInternal.AppearancesLarge.Appearance = appearance14;
            appearance15.Image = global::GarroNex.Properties.Resources.Print16;
            tlbTopPrint.SharedPropsInternal.AppearancesSmall.Appearance = appearance15;
            tlbTopPrint.SharedPropsInternal.Caption = "popreports.menu";
            tlbTopPrint.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            tlbTopPrint.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            mnuReports});
            appearance16.Image = global::GarroNex.Properties.Resources.FollowUp32;
            tlbFollowUp.SharedPropsInternal.AppearancesLarge.Appearance = appearance16;
            appearance17.Image = global::GarroNex.Properties.Resources.FollowUp16;
            tlbFollowUp.SharedPropsInternal.AppearancesSmall.Appearance = appearance17;
            tlbFollowUp.SharedPropsInternal.Caption = "followup.toolbar";
            tlbFollowUp.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            appearance18.Image = global::GarroNex.Properties.Resources.Wiki32;
            tlbWiki.SharedPropsInternal.AppearancesLarge.Appearance = appearance18;
            appearance19.Image = global::GarroNex.Properties.Resources.Wiki16;
            tlbWiki.SharedPropsInternal.AppearancesSmall.Appearance = appearance19;
            tlbWiki.SharedPropsInternal.Caption = "wiki.toolbar";
            appearance20.Image = global::GarroNex.Properties.Resources.Duplicate32;
            tlbDuplicate.SharedPropsInternal.AppearancesLarge.Appearance = appearance20;
            appearance21.Image = global::GarroNex.Properties.Resources.Duplicate16;
            tlbDuplicate.SharedPropsInternal.AppearancesSmall.Appearance = appearance21;
            tlbDuplicate.SharedPropsInternal.Caption = "duplicate.toolbar";
            this.toolbarsManagerMain.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            tlbSave,
            tlbDocs,
            tlbHistory,
            tlbSaveOnly,
            tlbSaveNew,
            tlbClose,
            tlbDelete,
            mnuTopReports,
            tlbTopPrint,
            tlbFollowUp,
            tlbWiki,
            tlbDuplicate});
            this.toolbarsManagerMain.UseLargeImagesOnToolbar = true;
            this.toolbarsManagerMain.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.toolbarsManagerMain_ToolClick);
            // 
            // UnitInfoForm
            // 
            this.AllowDrop = true;
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(881, 563);
            this.Controls.Add(this.pnlCustomFields);
            this.Controls.Add(this.pnlCenter);
            this.Controls.Add(this.pnlWest);
            this.Controls.Add(this.chkDefaultSize);
            this.Controls.Add(this.dockLeftActions);
            this.Controls.Add(this.dockRightActions);
            this.Controls.Add(this.dockBottomActions);
            this.Controls.Add(this.dockTopActions);
            this.hpMain.SetHelpKeyword(this, "");
            this.hpMain.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.MinimumSize = new System.Drawing.Size(614, 600);
            this.Name = "UnitInfoForm";
            this.hpMain.SetShowHelp(this, true);
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Closing += new System.ComponentModel.CancelEventHandler(this.UnitInfoForm_Closing);
            this.Load += new System.EventHandler(this.UnitInfoForm_Load);
            this.SizeChanged += new System.EventHandler(this.UnitInfoForm_SizeChanged);
            this.DragDrop += new System.Windows.Forms.DragEventHandler(this.UnitInfoForm_DragDrop);
            this.DragEnter += new System.Windows.Forms.DragEventHandler(this.UnitInfoForm_DragEnter);
            this.pnlWest.ResumeLayout(false);
            this.pnlWest.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.chkMetered)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboProductName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtDescription)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtSerialNumber)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboOwner)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkActive)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboReplacedBy)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtInternalNotes)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkUnitHasOwnAddress)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkUsesBanking)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboClient)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkOverrideModelWarranty)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).EndInit();
            this.pnlCenter.ResumeLayout(false);
            this.pnlCenter.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtText4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtText3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtText2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtText1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtWarrantyTerms)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkLifeTimeWarranty)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtWarrantyLength)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dtpPurchasedDate)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtReceipt)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboPurchasedFrom)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkBoughtHere)).EndInit();
            this.pnlCustomFields.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.grdCustomFields)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.toolbarsManagerMain)).EndInit();
            this.ResumeLayout(false);

		}
		#endregion
		
		#region load
		/// <summary>
		/// Load order: help, rights check, combo fill, binding, stored user layout, insert menus,
		/// localization, report menu, focus and security, and last the idle hook. Each step relies
		/// on the ones before it.
		/// </summary>
		private void UnitInfoForm_Load(object sender, System.EventArgs e)
		{
			//prepare help system
			hpMain.HelpNamespace=Util.BaseHelpUrl + "UnitForm.htm";
			// The wait cursor stays until the report menu is set up and is reset further down,
			// before focus is set.
			Cursor.Current=Cursors.WaitCursor;
			// The form is hidden while it is being built and is shown again at the end of Load.
			Visible=false;   //need this to force the layout calls to take, i.e. it started showing up as minimized with certain window broadcast events. 
            Icon = global::GarroNex.Properties.Resources.Unit16icon;

			//this form won't open without this right			
            #region security check for right to view units
            if (AyaBizUtils.Right("Object.Unit") < (int)SecurityLevelTypes.ReadOnly)
			{
				// A user below ReadOnly on units never sees the form, and Load returns before any
				// binding or idle handler is set up.
				DialogResult dr=System.Windows.Forms.MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText("InsufficientRolePermissionForFeatureMsg"),Util._ControlText.GetLocalizedText("Unit")));
				// Close raises Closing, which still runs with mClosingButSave false.
				Close();
				return;
			}
            #endregion

			// The combos get the current selections first, so each bound Value already has an item
			// to show when HookupControls sets up the bindings.
			FillComboBoxes();
			HookupControls();
			// Restores the user's stored form and toolbar settings under the key "UnitInfoForm".
			// UnitInfoForm_Closing saves them back under the same key.
			Util.LoadFormCustomization("UnitInfoForm",this,toolbarsManagerMain,false);

            //plugin insert menu
            Util.PluginInsertMenu(toolbarsManagerMain, new Util.PluginMenuOptionData(true, RootObjectTypes.Unit, mEditObject, null));
            // mEditObject must be set through UnitToEdit before the form is shown, because Load
            // reads it here and in FillComboBoxes with no null check.
            Util.ShowAllInsertMenu(toolbarsManagerMain, new TypeAndID(RootObjectTypes.Unit, mEditObject.ID),this);
			// Util.Localize below also translates the inserted menu entries.
			Util.LocalizeHelperInsertMenu(toolbarsManagerMain, this);
            //Localize
			Util.Localize(this);

            if (AyaBizUtils.Right("Object.Report") >= (int)SecurityLevelTypes.ReadOnly)
            {
                // Report printing is shown only when the report right is at least ReadOnly.
                toolbarsManagerMain.Tools["popreports.menu"].SharedProps.Visible = true;
                // The report list tool "popReport.print" is filled with the entries for
                // UnitList.ReportKey and UnitList.DetailedReportKey.
                Util.ReportFillList(toolbarsManagerMain.Tools["popReport.print"], UnitList.ReportKey, UnitList.DetailedReportKey);
            }
            else
            {
                // Users below ReadOnly on reports still open the form, only without the print
                // menu.
                toolbarsManagerMain.Tools["popreports.menu"].SharedProps.Visible = false;
            }
            
			Cursor.Current=Cursors.Default;
            //set focus to first field
            GZFormSupport gzs = new GZFormSupport(this);
            // Focus is set after localization and layout, so it lands on the first editor of the
            // finished form.
            gzs.FocusControl(FocusField.First);

            // This must run after HookupControls and the toolbar setup, because it reads
            // mEditObject.CanWiki and changes tools by key.
            SetSecurityLevel();

            // The idle handler is added only after the object is bound, so BindProperties never
            // runs on an unbound form.
            Application.Idle += new EventHandler(this.ApplicationIdle);
			Visible = true;	
		}
		#endregion

		#region closing
		private void UnitInfoForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// mClosingButSave is set by every Save path that has already decided to close, so the
			// prompt is not shown twice. Without it, Close() inside Save would raise Closing,
			// prompt again and could cancel a close the user already confirmed.
			if(!mClosingButSave)   //Important! don't prompt if already decided to close
			{
				// PromptToSave returns false only when the user cancels or refuses to drop a
				// record with broken rules, and then the close is cancelled and the form stays
				// open.
				if(!Save(RecordActionType.PromptToSave)){
					// Cancelling keeps the idle handler attached and skips the customization save,
					// because both steps below are bypassed by the return.
					e.Cancel=true;
					return;
				}
			}

            // The idle handler has to be removed here, because otherwise Application.Idle keeps a
            // reference to the closed form and BindProperties would run against disposed controls.
            Application.Idle -= new EventHandler(this.ApplicationIdle);
			//Save any local user settings
			Util.SaveFormCustomization("UnitInfoForm",this,toolbarsManagerMain,false);
		}
		#endregion
		
		#region size changed
		/// <summary>
		/// Sizes the panels and the label and editor columns from DisplayRectangle each time the
		/// form size changes.
		/// </summary>
		private void UnitInfoForm_SizeChanged(object sender, System.EventArgs e)
		{
			int newWidth=0;
			// The panels take two thirds of the client height. For example, a height of 520 gives
			// 346.
			int nh=DisplayRectangle.Height/3*2;

			// With custom fields shown, each panel gets a third of the width, otherwise half. For
			// example, at 881 px that is 293 px each, or 440 px each.
			if(mShowCustomFields){
				//three columns when custom fields are shown
				newWidth=DisplayRectangle.Width/3;
			}else{
				// Integer division drops the remainder, so an odd width leaves one pixel unused.
				newWidth=DisplayRectangle.Width/2;
			}

			pnlWest.Width=newWidth;
			pnlCenter.Width=newWidth;
			// With custom fields hidden, pnlCustomFields keeps its old width. That has no effect
			// because the panel is not visible.
			if(mShowCustomFields)
				pnlCustomFields.Width=newWidth;

			pnlWest.Height=nh;
			pnlCenter.Height=nh;
			pnlCustomFields.Height=nh;

			// A third of the west panel holds the labels, and the editors take the rest less 16
			// px. For example, at 293 px the label column is 97 and editors are 180 wide, and the
			// center column uses 172 wide starting 8 px further right.
			int labelColumn=pnlWest.Width/3;
			int editWidth=pnlWest.Width-labelColumn;
			editWidth-=16;
			int margin=16;

			//west column
			lblReplacedBy.Width=labelColumn-margin;
			// Every west-column editor starts exactly at labelColumn, so the labels and editors
			// line up in one grid.
			cboReplacedBy.Left=labelColumn;
			cboReplacedBy.Width=editWidth;
			lblSerialNumber.Width=labelColumn-margin;
			txtSerialNumber.Left=labelColumn;
			txtSerialNumber.Width=editWidth;
			lblDescription.Width=labelColumn-margin;
			txtDescription.Left=labelColumn;
			txtDescription.Width=editWidth;
			// btnClientModelAdd works as the label for the model combo, so it gets the label width
			// like the real labels.
			btnClientModelAdd.Width=labelColumn-margin;
			cboProductName.Left=labelColumn;
			cboProductName.Width=editWidth;
			lblOwner.Width=labelColumn-margin;
			cboOwner.Left=labelColumn;
			cboOwner.Width=editWidth;

			//center column
			editWidth-=8;
			// The center panel uses the label column width computed from pnlWest. Both panels get
			// the same width above, so the columns match.
			btnPurchasedFrom.Width=labelColumn-margin;
			cboPurchasedFrom.Left=labelColumn+8;
			cboPurchasedFrom.Width=editWidth;
			lblPurchasedDate.Width=labelColumn-margin;
			dtpPurchasedDate.Left=labelColumn+8;
			dtpPurchasedDate.Width=editWidth;
			lblReceipt.Width=labelColumn-margin;
			txtReceipt.Left=labelColumn+8;
			txtReceipt.Width=editWidth;
			btnClientEdit.Width=labelColumn-margin;
			cboClient.Left=labelColumn+8;
			cboClient.Width=editWidth;
			lblWarrantyLength.Width=labelColumn-margin;
			txtWarrantyLength.Left=labelColumn+8;
			txtWarrantyLength.Width=editWidth;
			lblText1.Width=labelColumn-margin;
			txtText1.Left=labelColumn+8;
			txtText1.Width=editWidth;
			lblText2.Width=labelColumn-margin;
			txtText2.Left=labelColumn+8;
			txtText2.Width=editWidth;
			lblText3.Width=labelColumn-margin;
			txtText3.Left=labelColumn+8;
			txtText3.Width=editWidth;
			lblText4.Width=labelColumn-margin;
			txtText4.Left=labelColumn+8;
			// chkOverrideModelWarranty, chkLifeTimeWarranty and txtWarrantyTerms are not resized
			// here. They keep their designer widths and anchors.
			txtText4.Width=editWidth;
        }
		#endregion
		
		#region toolbar click
		private void toolbarsManagerMain_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{
			// Tools without a key have nothing to dispatch.
			if(e.Tool.Key==null)return;

			// The case strings match the tool keys created in InitializeComponent. A key that
			// matches none of them does nothing.
			switch(e.Tool.Key){
				case "save_exit.toolbar":
                    this.Save(RecordActionType.SaveAndExit);
					break;
				case "docs.toolbar":
					// The documents dialog works on mEditObject.Docs. The next idle BindProperties
					// sees any change in the count and updates the icon.
					DocsForm df= new DocsForm();
					df.DocsToEdit=mEditObject.Docs;
					df.RootObjectID=mEditObject.ID;
					df.RootObjectType=RootObjectTypes.Unit;
					df.ExactObjectType=RootObjectTypes.Unit;
					df.ShowDialog();
					break;
                case "recordhistory.toolbar":
					{
						RecordHistoryForm rhf = new RecordHistoryForm(mEditObject.Creator,mEditObject.Modifier,mEditObject.Created,mEditObject.Modified);
						rhf.ShowDialog();
						// A form shown with ShowDialog is not disposed on close, so it is disposed
						// here by hand.
						rhf.Dispose();
					}
					break;
                case "save.toolbar":
					this.Save(RecordActionType.SaveOnly);
					break;
                case "save_new.toolbar":
					this.Save(RecordActionType.SaveAndNew);
					break;
				case "close.toolbar":
					// Close raises Closing, which offers to save a dirty record first.
					Close();
					break;
                case "delete.toolbar":
                    // Deleting goes through Save, which asks for confirmation and closes the form
                    // only after a successful delete.
                    this.Save(RecordActionType.DeleteAndExit);
					break;
				case "popReport.print":
					// Any pending edits are offered for saving first, so the report reflects what
					// the user sees. The result is ignored, so a cancel still prints the stored
					// data.
					this.Save(RecordActionType.PromptToSave);
					//If report processed start it up
					if(Util.ReportHandleToolClickIsSummary(e.Tool)){
                        // The report gets a list built from this one unit's ID.
                        Util.ReportHandleToolClick(e.Tool, UnitList.ReportKey, UnitList.GetListForSingleItem(mEditObject.ID));				
					}
                    // The list is filled again after each click, which keeps the report menu
                    // entries current.
                    Util.ReportFillList(toolbarsManagerMain.Tools["popReport.print"], UnitList.ReportKey, UnitList.DetailedReportKey);
					break;
                case "followup.toolbar":
					{
                        FollowUpSelector fswf = new FollowUpSelector(mEditObject.ID, RootObjectTypes.Unit);
						fswf.ShowDialog();
						fswf.Dispose();
					}
					break;
                case "wiki.toolbar":
						// The wiki page is opened for this unit's type and ID. The tool is shown
						// only when CanWiki is true, as set in SetSecurityLevel.
						Util.OpenWikiPage(RootObjectTypes.Unit, mEditObject.ID, false);
					break;
                case "duplicate.toolbar":
					{
                        UnitInfoForm ftef = new UnitInfoForm();
                        // The duplicate opens in its own modal form while this one is hidden. This
                        // form then closes and passes on only whether the copy was changed.
                        ftef.UnitToEdit = mEditObject.Duplicate();
						// This form is hidden during the child dialog, so only the duplicate is
						// visible to the user.
						Visible=false;
						ftef.ShowDialog();
						ftef.Dispose();
                        // ChangesMade is taken from the child form, so this form reports a change
                        // only if the duplicate was saved.
                        mChangesMade = ftef.ChangesMade;
						// Closing this form still goes through Closing, which prompts if the
						// original Unit has unsaved edits.
						Close();
					}
					break;
			}
		}
		#endregion

		#region Address, bank and meter buttons
		/// <summary>
		/// BindProperties enables this button only while chkUnitHasOwnAddress is checked and the
		/// user has more than ReadOnly on units.
		/// </summary>
		private void btnAddress_Click(object sender, System.EventArgs e)
		{
			// The address editor opens read only for users below ReadWrite on units. Its
			// UnitHasAddress result is always written back, even if the user changed nothing.
			AddressForm af = new AddressForm(true, true, AyaBizUtils.Right("Object.Unit") < (int)SecurityLevelTypes.ReadWrite);
			af.AddressToEdit = mEditObject.GoToAddress;
			af.ShowDialog();
			mEditObject.UnitHasOwnAddress = af.UnitHasAddress;
		}

		/// <summary>
		/// BindProperties enables this button only while chkUsesBanking is checked.
		/// </summary>
		private void btnBank_Click(object sender, System.EventArgs e)
		{
			//a new unit must be saved before it can be banked
			if (mEditObject.IsNew && !Save(RecordActionType.SaveOnly)) return;
			ServiceBankForm sbf = new ServiceBankForm();
			sbf.ObjectType = RootObjectTypes.Unit;
			// After a SaveOnly, mEditObject is the saved copy, so the bank form gets the stored
			// unit's ID.
			sbf.ObjectID = mEditObject.ID;
			sbf.ShowDialog();
		}

		/// <summary>
		/// BindProperties enables this button only while chkMetered is checked.
		/// </summary>
		private void btnMeterReadings_Click(object sender, System.EventArgs e)
		{
			//a new unit must be saved before meter readings can be entered
			if (mEditObject.IsNew && !Save(RecordActionType.SaveOnly)) return;
			UnitMeterReadingForm umf = new UnitMeterReadingForm();
			umf.UnitID = mEditObject.ID;
			umf.ShowDialog();
		}
		#endregion

		#region UnitModel button
		private void btnClientModelAdd_Click(object sender, System.EventArgs e)
		{
			UnitModelInfoForm unit= new UnitModelInfoForm();
            // The combo Value is cast to Guid, so the only empty values expected here are null and
            // Guid.Empty.
            if (cboProductName.Value != null && (System.Guid)cboProductName.Value != Guid.Empty)
            {
                unit.UnitModelToEdit = UnitModel.GetItem((System.Guid)cboProductName.Value);
            }
            else
            {
                // With no model selected, the button creates a new model, which needs ReadWrite on
                // unit models. Otherwise it does nothing.
                if (AyaBizUtils.Right("Object.UnitModel") < (int)SecurityLevelTypes.ReadWrite) return;
                unit.UnitModelToEdit = UnitModel.NewItem();
            }
			// The editor is kept hidden until ShowDialog displays it.
			unit.Visible=false;  //need this to get around the window expiry bug
			// The dialog result is not used. Only ChangesMade decides whether the combo is
			// refreshed.
			DialogResult dr=unit.ShowDialog();
			if(unit.ChangesMade){
				// Setting the ID to Guid.Empty first makes the reassignment below a real change,
				// even when the same model came back from the editor. That way the binding
				// refreshes against the reloaded combo items and shows any new name.
				mEditObject.UnitModelID=Guid.Empty;  //force change
                // The combo items are cleared here before FillUnitModelComboBox runs, because that
                // method does not clear the list itself.
                cboProductName.Items.Clear();
                FillUnitModelComboBox();
                // Setting the real ID after the refill makes the binding select the matching item
                // from the new list.
                mEditObject.UnitModelID = unit.UnitModelToEdit.ID;
			}
		}
		#endregion

		#region Client button
		/// <summary>
		/// Opens the client editor for the selected client, or for a new client when none is
		/// selected. The same pattern is used for the model and vendor buttons.
		/// </summary>
		private void btnClientEdit_Click(object sender, System.EventArgs e)
		{
			ClientInfoForm cif= new ClientInfoForm();
            if (cboClient.Value != null && (System.Guid)cboClient.Value != Guid.Empty)
            {
                cif.ClientToEdit = Client.GetItem((System.Guid)cboClient.Value);
            }
            else
            {
                // A new client can only be created with ReadWrite on clients.
                if (AyaBizUtils.Right("Object.Client") < (int)SecurityLevelTypes.ReadWrite) return;
                cif.ClientToEdit = Client.NewItem();
            }
			cif.Visible=false;
			cif.ShowDialog();
			if(cif.ChangesMade){
				// Clearing the ID first makes the reassignment below a change, so the combo shows
				// the client's edited name after the list is refilled.
				mEditObject.ClientID=Guid.Empty;  //force change
                // The client combo is filled again with the full name list, so a client that was
                // just created appears in it.
                Util.FillGZComboBoxWithNameIDList("Client", cboClient, false, Guid.Empty, true);
                mEditObject.ClientID = cif.ClientToEdit.ID;
			}
		}
		#endregion

		#region Purchased from button
		private void btnPurchasedFrom_Click(object sender, System.EventArgs e)
		{
			// The vendor editor is opened with VendorTypes.Manufacturer.
			VendorInfoForm vif = new VendorInfoForm(VendorTypes.Manufacturer);
            if (cboPurchasedFrom.Value != null && (System.Guid)cboPurchasedFrom.Value != Guid.Empty)
            {
                vif.VendorToEdit = Vendor.GetItem((System.Guid)cboPurchasedFrom.Value);
            }
            else
            {
                // A new vendor can only be created with ReadWrite on vendors.
                if (AyaBizUtils.Right("Object.Vendor") < (int)SecurityLevelTypes.ReadWrite) return;
                vif.VendorToEdit = Vendor.NewItem();
            }
			vif.Visible=false;
			vif.ShowDialog();
			if(vif.ChangesMade){
				// Clearing the ID first makes the reassignment below a change, so the combo shows
				// the vendor's edited name after the list is refilled.
				mEditObject.PurchasedFromID=Guid.Empty;  //force change
                // The vendor combo is filled again with the full list before the ID is set back,
                // so the edited name shows.
                Util.FillGZComboBoxWithNameIDList("Vendor", cboPurchasedFrom, false, Guid.Empty, false);
                mEditObject.PurchasedFromID = vif.VendorToEdit.ID;
			}
		}
		#endregion

		/// <summary>
		/// Runs from ApplicationIdle. It reads the control states rather than the Unit, so a check
		/// box change takes effect before the binding writes it back.
		/// </summary>
		private void BindProperties()
		{
			// The title is set on every idle, so it follows serial and model changes as the user
			// types.
			this.Text=mEditObject.Serial + " : " + cboProductName.Text;

            // Read-only users skip this block, so the enable rules below never turn controls back
            // on that SetSecurityLevel turned off.
            if (AyaBizUtils.Right("Object.Unit") > (int)SecurityLevelTypes.ReadOnly)
            {
                //Warranty
                if (!chkOverrideModelWarranty.Checked)
                {
                    // With the override off, all warranty editors are disabled. With it on, only
                    // the length is disabled, and only when the warranty is lifetime.
                    chkLifeTimeWarranty.Enabled = false;
                    lblWarrantyLength.Enabled = false;
                    txtWarrantyLength.Enabled = false;
                    lblWarrantyTerms.Enabled = false;
                    txtWarrantyTerms.Enabled = false;
                }
                else
                {
                    if (chkLifeTimeWarranty.Checked)
                    {
                        chkLifeTimeWarranty.Enabled = true;
                        lblWarrantyLength.Enabled = false;
                        txtWarrantyLength.Enabled = false;
                        lblWarrantyTerms.Enabled = true;
                        txtWarrantyTerms.Enabled = true;
                    }
                    else
                    {
                        chkLifeTimeWarranty.Enabled = true;
                        lblWarrantyLength.Enabled = true;
                        txtWarrantyLength.Enabled = true;
                        lblWarrantyTerms.Enabled = true;
                        txtWarrantyTerms.Enabled = true;
                    }
                }

                //Meter readings
                if(chkMetered.Checked){
                    // The meter readings button follows chkMetered.
                    btnMeterReadings.Enabled=true;
                }else{
                    btnMeterReadings.Enabled=false;
                }

                //Replaced by only applies to inactive units
                if(chkActive.Checked){
                    // An active unit has no replacement, so the replaced-by combo is disabled
                    // while chkActive is checked.
                    lblReplacedBy.Enabled=false;
                    cboReplacedBy.Enabled=false;
                }else{
                    lblReplacedBy.Enabled=true;
                    cboReplacedBy.Enabled=true;
                }

                //Purchased from only applies to units not bought here
                if(chkBoughtHere.Checked){
                    // The vendor picker is disabled while the unit is marked as bought here.
                    btnPurchasedFrom.Enabled=false;
                    cboPurchasedFrom.Enabled=false;
                }else{
                    btnPurchasedFrom.Enabled=true;
                    cboPurchasedFrom.Enabled=true;
                }

                //Service bank
                if(chkUsesBanking.Checked){
                    btnBank.Enabled=true;
                }else{
                    btnBank.Enabled=false;
                }

                //Own address
                if(chkUnitHasOwnAddress.Checked){
                    btnAddress.Enabled=true;
                }else{
                    btnAddress.Enabled=false;
                }
            }
					
			//show this attachment count
            if (mDocumentsCount != mEditObject.Docs.Count)
            {
                // The count is cached so the toolbar image is only set again when the number of
                // documents changes.
                mDocumentsCount = mEditObject.Docs.Count;
                Util.AssignedDocsSetImage(toolbarsManagerMain, mDocumentsCount > 0);
            }

			//Only show the duplicate feature if not new unit
			toolbarsManagerMain.Tools["duplicate.toolbar"].SharedProps.Visible=mEditObject.CanDuplicate;
		}
		
		#region application idle
		/// <summary>
		/// This runs on every application idle while the form is open, so BindProperties must stay
		/// cheap.
		/// </summary>
		private void ApplicationIdle(object sender, System.EventArgs e)
		{
			this.BindProperties();
		}
        #endregion

		#region security
		/// <summary>
		/// This runs once at load. BindProperties, called on every idle, only enables or disables
		/// the dependent controls, and only for users above ReadOnly.
		/// </summary>
		private void SetSecurityLevel()
		//call only once to set the rights model
		{
			// Only the top level, ReadWriteDelete, gives delete rights. Anything below ReadWrite
			// counts as read only.
			bool full=AyaBizUtils.Right("Object.Unit")==(int)SecurityLevelTypes.ReadWriteDelete;
			//read only user?
			bool ro=AyaBizUtils.Right("Object.Unit")<(int)SecurityLevelTypes.ReadWrite;

			// Only a ReadWriteDelete user sees the delete tool, and only such a user may delete
			// custom field rows.
			toolbarsManagerMain.Tools["delete.toolbar"].SharedProps.Visible=full;

			if(full){
				grdCustomFields.DisplayLayout.Override.AllowDelete=Infragistics.Win.DefaultableBoolean.True;
			}else{
				grdCustomFields.DisplayLayout.Override.AllowDelete=Infragistics.Win.DefaultableBoolean.False;
			}

			if(ro){
				// Read-only users get a grid with no add row and no cell editing.
				grdCustomFields.DisplayLayout.Override.AllowAddNew=AllowAddNew.No;
				grdCustomFields.DisplayLayout.Override.AllowUpdate=Infragistics.Win.DefaultableBoolean.False;
			}else{
				// Users with at least ReadWrite get a fixed add row at the top of the grid.
				grdCustomFields.DisplayLayout.Override.AllowAddNew=AllowAddNew.FixedAddRowOnTop;
				grdCustomFields.DisplayLayout.Override.AllowUpdate=Infragistics.Win.DefaultableBoolean.True;
			}

			// The three save tools are hidden for read-only users, so the only way out is closing,
			// which finds nothing dirty when nothing could be edited.
			toolbarsManagerMain.Tools["save_exit.toolbar"].SharedProps.Visible=!ro;
			toolbarsManagerMain.Tools["save_new.toolbar"].SharedProps.Visible=!ro;
			toolbarsManagerMain.Tools["save.toolbar"].SharedProps.Visible=!ro;
			// Close is always hidden, and the window's own close box is the way to close without
			// saving.
			toolbarsManagerMain.Tools["close.toolbar"].SharedProps.Visible=false;
		    // The follow-up tool needs any right above NoAccess on schedule markers.
		    toolbarsManagerMain.Tools["followup.toolbar"].SharedProps.Visible=AyaBizUtils.Right("Object.ScheduleMarker") > (int)SecurityLevelTypes.NoAccess;
			toolbarsManagerMain.Tools["wiki.toolbar"].SharedProps.Visible=mEditObject.CanWiki;
			// The documents tool is hidden when AyaBizUtils.Lite is true.
			toolbarsManagerMain.Tools["docs.toolbar"].SharedProps.Visible=!AyaBizUtils.Lite;

			// For users with edit rights, BindProperties changes some of these again on every
			// idle, following the check boxes.
			txtSerialNumber.Enabled=!ro;
			txtDescription.Enabled=!ro;
			txtInternalNotes.Enabled=!ro;
			txtWarrantyLength.Enabled=!ro;
			txtWarrantyTerms.Enabled=!ro;
			txtReceipt.Enabled=!ro;
			txtText1.Enabled=!ro;
			txtText2.Enabled=!ro;
			txtText3.Enabled=!ro;
			txtText4.Enabled=!ro;
			dtpPurchasedDate.Enabled=!ro;
			cboProductName.Enabled=!ro;
			cboClient.Enabled=!ro;
			cboOwner.Enabled=!ro;
			cboPurchasedFrom.Enabled=!ro;
			cboReplacedBy.Enabled=!ro;
			chkActive.Enabled=!ro;
			chkBoughtHere.Enabled=!ro;
			chkUnitHasOwnAddress.Enabled=!ro;
			chkUsesBanking.Enabled=!ro;
			chkOverrideModelWarranty.Enabled=!ro;
			chkMetered.Enabled=!ro;
			chkLifeTimeWarranty.Enabled=!ro;

			//Override button colors, looks better
			btnClientModelAdd.Enabled=!ro;
			// Disabled popup buttons keep normal text colour so read-only users can still read the
			// labels.
			btnClientModelAdd.Appearance.ForeColorDisabled=SystemColors.ControlText;
			// The same readable disabled colour is applied to the vendor and address buttons.
			btnPurchasedFrom.Enabled=!ro;
			btnPurchasedFrom.Appearance.ForeColorDisabled=SystemColors.ControlText;
			btnAddress.Enabled=!ro;
			btnAddress.Appearance.ForeColorDisabled=SystemColors.ControlText;
		}
		#endregion

        #region HookupControls
        /// <summary>
        /// Hook up control event handlers to field data-bindings and enumerate the broken rules and display in the ErrorProvider
        /// </summary>
        private void HookupControls()
        {
            // SetupCustomFieldsGrid runs first because it sets mShowCustomFields and fills the
            // grid from the current mEditObject.
            SetupCustomFieldsGrid();

            // The listener is attached to the broken-rules collection of the current object. After
            // each rebind the new object's collection gets its own listener.
            mEditObject.GetBrokenRulesCollection().ListChanged += new ListChangedEventHandler(UnitInfoForm_ListChanged);

            // Each call binds a control property to the named Unit property. The property names
            // must match the Unit's public properties.
            Util.BindField(txtSerialNumber, "Text", mEditObject, "Serial");
            Util.BindField(txtDescription, "Text", mEditObject, "Description");
            Util.BindField(txtInternalNotes, "Text", mEditObject, "Notes");
            Util.BindField(txtReceipt, "Text", mEditObject, "Receipt");
            Util.BindField(txtWarrantyLength, "Text", mEditObject, "WarrantyLength");
            Util.BindField(txtWarrantyTerms, "Text", mEditObject, "WarrantyTerms");
            Util.BindField(txtText1, "Text", mEditObject, "Text1");
            Util.BindField(txtText2, "Text", mEditObject, "Text2");
            Util.BindField(txtText3, "Text", mEditObject, "Text3");
            Util.BindField(txtText4, "Text", mEditObject, "Text4");
            // The combos bind Value to Guid ID properties, so their items must use the IDs as data
            // values.
            Util.BindField(cboProductName, "Value", mEditObject, "UnitModelID");
            Util.BindField(cboClient, "Value", mEditObject, "ClientID");
            Util.BindField(cboOwner, "Value", mEditObject, "ParentID");
            Util.BindField(cboPurchasedFrom, "Value", mEditObject, "PurchasedFromID");
            Util.BindField(cboReplacedBy, "Value", mEditObject, "ReplacedByUnitID");
            Util.BindField(chkActive, "Checked", mEditObject, "Active");
            Util.BindField(chkBoughtHere, "Checked", mEditObject, "BoughtHere");
            Util.BindField(chkUnitHasOwnAddress, "Checked", mEditObject, "UnitHasOwnAddress");
            Util.BindField(chkOverrideModelWarranty, "Checked", mEditObject, "OverrideModelWarranty");
            Util.BindField(chkMetered, "Checked", mEditObject, "Metered");
            Util.BindField(chkUsesBanking, "Checked", mEditObject, "UsesBanking");
            Util.BindField(chkLifeTimeWarranty, "Checked", mEditObject, "LifeTimeWarranty");
            Util.BindField(dtpPurchasedDate, "Value", mEditObject, "PurchasedDate");
            // chkDefaultSize sits off screen and is bound to Active as well.
            Util.BindField(chkDefaultSize, "Checked", mEditObject, "Active");

            // The broken-rule display is refreshed once by hand, so errors show before the first
            // rule change.
            UnitInfoForm_ListChanged(null, null);
        }

        /// <summary>
        /// Runs on every change to the broken-rules list. Util.BrokenRuleFeedback shows the current
        /// rule messages through errorProvider.
        /// </summary>
        private void UnitInfoForm_ListChanged(object sender, System.ComponentModel.ListChangedEventArgs e)
        {
            Util.BrokenRuleFeedback(this, mEditObject, errorProvider);
        }
        #endregion

        #region properties
        /// <summary>
        /// Must be set before the form is shown. Setting it later does not rebind the controls.
        /// </summary>
        public Unit UnitToEdit
        {
            set
            {
                mEditObject = value;
            }
            get
            {
                return mEditObject;
            }
        }

        /// <summary>
        /// Read by the caller after the dialog closes, for example to refresh a list when it is
        /// true.
        /// </summary>
        public bool ChangesMade
        {
            get
            {
                return mChangesMade;
            }
        }
        #endregion

        #region Save() - Save edits
        /// <summary>
        /// Returns true when the action finished or there was nothing to do. Returns false when the
        /// user cancelled or the save or delete failed, and callers use that to cancel a close or
        /// skip opening a dialog.
        /// </summary>
        private bool Save(RecordActionType RecordStatus)
        {
            // Moving focus to a button makes the editor that has focus leave edit mode and push
            // its text into the bound Unit before IsSavable and IsDirty are read. Otherwise the
            // last field typed in could be lost.
            btnClientModelAdd.Focus();

            switch (RecordStatus)
            {
                case RecordActionType.DeleteAndExit:
                    // Nothing is deleted unless the user answers Yes. Any other answer returns
                    // false and the form stays open.
                    if (Util.PromptForDelete() == DialogResult.Yes)
                    {
                        try
                        {
                            Unit.DeleteItem(mEditObject.ID);
                        }
                        catch (Exception ex)
                        {
                            // A failed delete is reported and the form stays open with the record
                            // unchanged.
                            Util.ReportSQLError(ex);
                            return false;
                        }
                        mClosingButSave = true;
                        Close();
                        // mChangesMade is set after Close(), so a handler that reads it during
                        // closing sees the old value.
                        mChangesMade = true;
                        return true;
                    }
                    return false;
                // SaveAndExit has three outcomes: a valid record is saved and closed, a dirty
                // invalid record needs confirmation to be dropped, and a clean record just closes.
                case RecordActionType.SaveAndExit:
                    //save and exit
                    if (mEditObject.IsSavable)
                    {
                        // ApplyEdit runs before Save so the pending edits are committed into the
                        // object before it is written.
                        mEditObject.ApplyEdit();
                        mEditObject.Save();
                        mClosingButSave = true;
                        mChangesMade = true;
                        Close();
                        return true;
                    }
                    if (mEditObject.IsDirty)
                    {
                        //broken rules prompt
                        if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes)
                        {
                            //forget it and exit
                            mClosingButSave = true;
                            Close();
                            return true;
                        }
                        return false;
                    }
                    //nothing to save
                    mClosingButSave = true;
                    Close();
                    return true;
                // SaveAndNew follows the same three outcomes as SaveAndExit, but it swaps in a
                // fresh Unit instead of closing.
                case RecordActionType.SaveAndNew:
                    //save and new
                    if (mEditObject.IsSavable)
                    {
                        mEditObject.ApplyEdit();
                        mEditObject.Save();
                        //reload new edit object
                        New();
                        // mChangesMade is set after New, and New catches its own errors, so a
                        // failed New still reports the earlier save.
                        mChangesMade = true;
                        return true;
                    }
                    if (mEditObject.IsDirty)
                    {
                        //broken rules prompt
                        //cancel = won't save
                        //ok = forget it and make new object
                        if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes)
                        {
                            New();
                            // Dropping an invalid record does not set mChangesMade, because
                            // nothing was written.
                            return true;
                        }
                        return false;
                    }
                    New();//nothing to save so make new object
                    return true;
                // SaveOnly keeps the form open on the saved object.
                case RecordActionType.SaveOnly:
                    //save
                    if (mEditObject.IsSavable)
                    {
                        mEditObject.ApplyEdit();
                        // SaveOnly and PromptToSave keep the object returned by Save(); the form can stay open,
                        // so later edits, banking and meter readings must work on the saved copy.
                        // SaveAndExit and SaveAndNew drop that return value because
                        // the form closes or gets a new object right after.
                        mEditObject = (Unit)mEditObject.Save();
                        HookupControls();//rebind to the saved object
                        mChangesMade = true;
                        return true;
                    }
                    if (mEditObject.IsDirty)
                    {
                        // An invalid dirty record shows its broken rules and returns false, so
                        // banking and meter readings do not open.
                        System.Windows.Forms.MessageBox.Show(Util.BrokenRuleCollectionLocalizer(mEditObject.BrokenRulesText));
                        return false;
                    }
                    // A record that is neither savable nor dirty needs no save and counts as
                    // success.
                    return true;
                // PromptToSave asks only when the record is dirty. Cancel returns false, Yes
                // saves, and No falls through to true, so the edits are dropped.
                case RecordActionType.PromptToSave:
                    //see if needs saving then prompt to save, if not save then just return true
                    if (mEditObject.IsDirty)
                    {
                        DialogResult dr = Util.PromptForSave();
                        if (dr == DialogResult.Cancel) { return false; };
                        if (dr == DialogResult.Yes)
                        {
                            if (mEditObject.IsSavable)
                            {
                                mEditObject.ApplyEdit();
                                // This keeps the object returned by Save, in the same way as
                                // SaveOnly.
                                mEditObject = (Unit)mEditObject.Save();
                                HookupControls();//rebind to the saved object
                                mChangesMade = true;
                                return true;
                            }
                            else
                            {
                                if (mEditObject.IsDirty)
                                {
                                    // Choosing to drop a record with broken rules still returns
                                    // true, so a waiting close goes ahead without saving.
                                    if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes) return true;
                                    return false;
                                }
                            }
                        }
                    }
                    return true;//not dirty, nothing to save
            }//switch
            // Unhandled action types count as failure.
            return false;
        }

        //Support for new button broke out here because it's done twice
        private void New()
        {
            // Starts a new blank unit in the same form, which SaveAndNew uses.
            try
            {
                // A failure here only shows a message box, and the form then stays bound to the
                // previous object.
                mEditObject = Unit.NewItem();
                // The bindings and the broken-rule listener point at the old object, so they must
                // be made again for the new one. HookupControls calls BindField again for each
                // control on the same form.
                HookupControls();//restore all the databindings
            }
            catch (Exception ex)
            {
                // The message shows the exception text and its source.
                System.Windows.Forms.MessageBox.Show(ex.Message + "\n" + ex.Source);
            }
        }
        #endregion

		#region Combo boxes
		/// <summary>
		/// Fill combos with the current selections
		/// </summary>
        private void FillComboBoxes()
        {
            //Show the current unit model only, the rest are fetched on demand
            if (mEditObject.UnitModelID != Guid.Empty)
            {
                // Only the unit's current model is fetched here. The full list loads when the
                // combo raises NeedMoreData, which is handled by FillUnitModelComboBox.
                UnitModelPickList modellist = UnitModelPickList.GetListOfOneSpecificUnitModel(mEditObject.UnitModelID);
                if (modellist.Count > 0)
                {
                    Infragistics.Win.ValueListItem vlimodel = cboProductName.Items.Add(modellist[0].ID, modellist[0].Name);
                    // Inactive entries are kept so the current value still shows, and they are
                    // greyed to mark them.
                    if (!modellist[0].Active) vlimodel.Appearance.ForeColor = System.Drawing.SystemColors.GrayText;
                }
            }
            // The client list is filled here with the current ClientID passed in.
            Util.FillGZComboBoxWithNameIDList("Client", cboClient, true, mEditObject.ClientID, true);
            if (mEditObject.ParentID != Guid.Empty)
            {
                //Show parent in combo if has one already
                Unit u = Unit.GetItemMRU(mEditObject.ParentID, false);
                // The parent's name comes from UnitNameFetcher, while its active flag needs the
                // full unit from GetItemMRU.
                Infragistics.Win.ValueListItem vli = cboOwner.Items.Add(mEditObject.ParentID, UnitNameFetcher.GetUnitNameFromUnitID(mEditObject.ParentID));
                // A parent unit that is inactive is still shown, but in grey.
                if (!u.Active) vli.Appearance.ForeColor = System.Drawing.SystemColors.GrayText;
            }
            //Show purchase from company
            Util.FillGZComboBoxWithNameIDList("Vendor", cboPurchasedFrom, true, mEditObject.PurchasedFromID, false);
            //show replaced by
            if (mEditObject.ReplacedByUnitID != Guid.Empty)
            {
                // The replaced-by unit is added under its display name. Unlike the model and
                // parent, its active state is not checked here.
                cboReplacedBy.Items.Add(mEditObject.ReplacedByUnitID, UnitNameFetcher.GetUnitNameFromUnitID(mEditObject.ReplacedByUnitID));
            }
      	}

		/// <summary>
		/// Fill replaced by combo
		/// </summary>
		private void FillReplacedByComboBox()
		{
			// The list is cleared first, so the full list replaces the single item that
			// FillComboBoxes added.
			cboReplacedBy.ClearList();
			UnitPickList unitlist= UnitPickList.GetListOfAll();
			// ComboBeginUpdate and ComboEndUpdate wrap the bulk adds.
			Util.ComboBeginUpdate(cboReplacedBy);
			foreach(UnitPickList.UnitPickListInfo info in unitlist)
			{
				// Inactive units are left out of the list unless one is the current value, which
				// is added greyed so the binding can still show it. The same rule applies to the
				// model and parent lists below.
				if(info.Active){
					cboReplacedBy.Items.Add(info.ID,info.UnitName(Util.GlobalSettings.DefaultUnitNameDisplayFormat));
				}else{//if this object's replacedby value equals this Unit then add it here so it shows
					if(info.ID == mEditObject.ReplacedByUnitID){
						Infragistics.Win.ValueListItem vli=cboReplacedBy.Items.Add(info.ID,info.UnitName(Util.GlobalSettings.DefaultUnitNameDisplayFormat));
						vli.Appearance.ForeColor=System.Drawing.SystemColors.GrayText;
					}
				}
			}
			// This closes the update opened by ComboBeginUpdate before the loop.
			Util.ComboEndUpdate(cboReplacedBy);
		}

		/// <summary>
		/// Fill unit model combo
		/// </summary>
		private void FillUnitModelComboBox()
		{
			// No ClearList here, unlike the other fills, so the one item added by FillComboBoxes
			// is still in the list when the full list is added.
			UnitModelPickList Unitlist= UnitModelPickList.GetList();
			Util.ComboBeginUpdate(cboProductName);
			foreach(UnitModelPickList.UnitModelPickListInfo info in Unitlist)
			{
				if(info.Active){
					cboProductName.Items.Add(info.ID,info.Name);
				}else{//if this object's UnitModel value equals this Unit then add it here so it shows
					if(info.ID == mEditObject.UnitModelID){
						Infragistics.Win.ValueListItem vli=cboProductName.Items.Add(info.ID,info.Name);
						vli.Appearance.ForeColor=System.Drawing.SystemColors.GrayText;
					}
				}
			}
			Util.ComboEndUpdate(cboProductName);
		}

		/// <summary>
		/// Raised by cboOwner when it needs its full list, and hands the work to
		/// FillUnitLocationComboBox.
		/// </summary>
		private void cboOwner_NeedMoreData()
		{
		    FillUnitLocationComboBox();
		}

		//fills the parent unit combobox
        private void FillUnitLocationComboBox()
        {
            // Same pattern as FillReplacedByComboBox: clear, add every active unit, and keep the
            // current inactive parent in grey.
            cboOwner.ClearList();
            UnitPickList unitlist = UnitPickList.GetListOfAll();
            Util.ComboBeginUpdate(cboOwner);
            foreach (UnitPickList.UnitPickListInfo info in unitlist)
            {
                if (info.Active)
                {
                    cboOwner.Items.Add(info.ID, info.UnitName(Util.GlobalSettings.DefaultUnitNameDisplayFormat));
                }
                else
                {//if this object's parentID value equals this Unit then add it here so it shows
                    if (info.ID == mEditObject.ParentID)
                    {
                        Infragistics.Win.ValueListItem vli = cboOwner.Items.Add(info.ID, info.UnitName(Util.GlobalSettings.DefaultUnitNameDisplayFormat));
                        vli.Appearance.ForeColor = System.Drawing.SystemColors.GrayText;
                    }
                }
            }
            Util.ComboEndUpdate(cboOwner);
        }

		/// <summary>
		/// puchased from vendor picker info
		/// </summary>
		private void cboPurchasedFrom_NeedMoreData()
		{
            // Filled with Guid.Empty as the current ID, which is the same call
            // btnPurchasedFrom_Click uses after an edit.
            Util.FillGZComboBoxWithNameIDList("Vendor", cboPurchasedFrom, false, Guid.Empty, false);
		}

        private void cboClient_NeedMoreData()
		{
            // The client combo gets its full list the same way.
            Util.FillGZComboBoxWithNameIDList("Client", cboClient, false, Guid.Empty, true);
		}
		#endregion

        #region Set up custom fields grid
        /// <summary>
        /// Show grid setup based on this object's custom field data
        /// </summary>
        private void SetupCustomFieldsGrid()
        {
            // This decides whether the layout uses three columns, so it must be set before
            // SizeChanged is handled.
            mShowCustomFields = Util.PrepareCustomFieldsGrid("Unit", grdCustomFields);
            // When no custom fields are set up for units, the panel is hidden and the form uses
            // two columns.
            if (mShowCustomFields)
            {
                pnlCustomFields.Visible = true;
                // The object's custom field values are copied into the grid.
                // grdCustomFields_AfterCellUpdate copies them back after each edit.
                Util.GridFromCustomFields(mEditObject, grdCustomFields);
            }
            else
            {
                pnlCustomFields.Visible = false;
            }
        }

        private void grdCustomFields_AfterCellUpdate(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
        {
            // Every cell edit copies the whole grid back into the object's custom fields.
            Util.GridToCustomFields(mEditObject, grdCustomFields);
        }
        #endregion

		private void UnitInfoForm_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
		{
			// Util.DragEnter decides which drag effect the dropped data gets.
			Util.DragEnter(e);
		}

		private void UnitInfoForm_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
			// Dropped files are attached to this unit's document list.
			Util.DragDrop(e,mEditObject.Docs,RootObjectTypes.Unit,mEditObject.ID,RootObjectTypes.Unit );
        }

		#region HotKey processing override
		protected override bool ProcessCmdKey(ref System.Windows.Forms.Message msg,System.Windows.Forms.Keys keyData)
		{
			// Hotkeys are only looked at when a modifier key is held, and plain keys go to normal
			// handling.
			if(Control.ModifierKeys!=Keys.None){
				// Util.HotKeys maps the key combination to a HotKeyAction. Actions other than the
				// ones below fall through to base handling.
				switch (Util.HotKeys(keyData))
				{
					case HotKeyAction.CloseForm:
						Close(); 
						return true;
					case HotKeyAction.NewWorkorder:
					case HotKeyAction.NewPreventiveMaintenance:
					case HotKeyAction.NewQuote:
                        //a new unit or one without a client can't go on a work order
                        if (mEditObject.IsNew || mEditObject.ClientID == Guid.Empty)
                        {
                            // Returning true still consumes the key, so nothing else reacts to it.
                            return true;
                        }

						Workorder wo3=null;
						try
						{
							// The hotkey is decoded a second time to pick the work order type for
							// the three shared case labels.
							switch(Util.HotKeys(keyData))
							{
								case HotKeyAction.NewWorkorder:
									wo3=Workorder.NewItem(WorkorderTypes.Service);
									break;
								case HotKeyAction.NewQuote:
									wo3=Workorder.NewItem(WorkorderTypes.Quote);
									break;
								case HotKeyAction.NewPreventiveMaintenance:
									wo3=Workorder.NewItem(WorkorderTypes.PreventiveMaintenance);
									break;
							}
						}
						catch(TrialException)
						{
							Util.PromptRestricted();
							return true;
						}
						// The new work order takes the unit's client, which the check above has
						// already made sure is set.
						wo3.ClientID=mEditObject.ClientID;
						// The new work order's first item is expected to exist and receives this
						// unit.
						wo3.WorkorderItems[0].UnitID=mEditObject.ID;
						WorkorderForm wof=new WorkorderForm();
						wof.WorkorderToEdit=wo3;
						// The work order form is shown modeless, so this unit form stays usable.
						wof.Show();
						return true;
                }
			}
			// Keys without a modifier, and keys that match no case, get the normal processing.
			return base.ProcessCmdKey (ref msg, keyData);
		}
        #endregion

        /// <summary>
        /// Runs when the serial editor leaves edit mode.
        /// </summary>
        private void txtSerialNumber_AfterExitEditMode(object sender, EventArgs e)
        {
            // The duplicate serial check runs only for new units and only warns. It does not block
            // the save.
            if (mEditObject.IsNew && Unit.Exists(Guid.Empty, txtSerialNumber.Text))
            {
                Util.PromptWithIconOKOnlyFromLocaleKey("DuplicateCaptionPrompt", MessageBoxIcon.Warning);
            }
        }
    }
}
