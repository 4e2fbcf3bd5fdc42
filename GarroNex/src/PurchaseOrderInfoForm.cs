/*
 * Edits one purchase order in a form with a vendor and drop ship client panel, a notes and dates
 * panel, an optional custom fields grid and a parts grid. Load checks rights, fills the vendor,
 * client and project combos, binds the order's fields and item list, then sets up the parts grid
 * with calculated columns and value lists. Every handler works on the shared purchaseOrder field,
 * which the save paths replace with the object returned by Save and then bind again. An
 * application idle handler re-applies the status label, tool visibility and editability on each
 * pass, except while the form is closing. Rows fill part numbers, taxes and totals in
 * InitializeRow from the part pick list and tax code list, so both lists must be loaded before
 * rows are initialized.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;

namespace GarroNex
{
    /// <summary>
    /// Purchase order form
    /// </summary>
    public partial class PurchaseOrderInfoForm : System.Windows.Forms.Form
    {
        private System.Windows.Forms.CheckBox chkActive;
        /// <summary>
        /// Receives the broken rule feedback shown by brokenRules_ListChanged. It is created on the
        /// components container, so Dispose releases it.
        /// </summary>
        private System.Windows.Forms.ErrorProvider errorProvider1;
        /// <summary>
        /// Bound to the order's Notes. Stays editable after the order is placed when the user has
        /// edit rights.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraTextEditor memNotes;
        private System.Windows.Forms.Panel pnlLeft;
        private System.Windows.Forms.Panel pnlMiddle;
        /// <summary>
        /// Docked at the bottom and holding the parts grid. SizeChanged sets its height to a third
        /// of the client height minus 40.
        /// </summary>
        private System.Windows.Forms.Panel pnlParts;
        /// <summary>
        /// Its split position is read from the saved form customization in Load and written back in
        /// Closing.
        /// </summary>
        private System.Windows.Forms.Splitter splineParts;
        /// <summary>
        /// Tools are looked up by key strings throughout the form. A key here must match the one
        /// used in ToolClick and in the visibility code, or the lookup will not find the tool.
        /// </summary>
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager mainFormToolbarManager;
        private System.Windows.Forms.Panel pnlCustomFields;
        /// <summary>
        /// Holds the order's custom fields. It is filled by initializeCustomFields, and each cell
        /// edit is written back to the order.
        /// </summary>
        private Infragistics.Win.UltraWinGrid.UltraGrid gridCustomFields;
        private Infragistics.Win.Misc.UltraLabel ultraLabel3;
        private Infragistics.Win.Misc.UltraLabel ultraLabel5;
        /// <summary>
        /// Its Value is bound to the order's VendorID. It is enabled only while the order has no
        /// items, and a selection change rebuilds the part list for the new vendor.
        /// </summary>
        private GARRATO.WinForm.Controls.GZUltraComboEditor cbxVendorID;
        private Infragistics.Win.Misc.UltraButton butEditVendor;
        /// <summary>
        /// Read-only text that updateVendorMailTo fills with the vendor's address and primary
        /// contact details.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraTextEditor memVendorMailTo;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor memClientMailTo;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FormMainToolbars_Toolbars_Dock_Area_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FormMainToolbars_Toolbars_Dock_Area_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FormMainToolbars_Toolbars_Dock_Area_Top;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FormMainToolbars_Toolbars_Dock_Area_Bottom;
        private Infragistics.Win.Misc.UltraLabel ultraLabel7;
        /// <summary>
        /// Bound to the order's OrderedDate. Its editor button clears the value through
        /// memNotesClear.
        /// </summary>
        private GARRATO.WinForm.Controls.GZDateTimePicker zzstatusCreatedByAction;
        /// <summary>
        /// Bound to the order's ExpectedReceiveDate.
        /// </summary>
        private GARRATO.WinForm.Controls.GZDateTimePicker zzstatusChangedByAction;
        private Infragistics.Win.Misc.UltraLabel ultraLabel4;
        /// <summary>
        /// Its DataSource is bound to the order's OrderItems. Rows are calculated in
        /// gridParts_InitializeRow.
        /// </summary>
        private Infragistics.Win.UltraWinGrid.UltraGrid gridParts;
        private Infragistics.Win.Misc.UltraButton butEditDropShipClient;
        /// <summary>
        /// Bound to the order's DropShipToClientID. A non-empty client stops part requests from
        /// being gathered in setPartRequestIndicators.
        /// </summary>
        private GARRATO.WinForm.Controls.GZUltraComboEditor cbxDropShipClientID;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor memVendorMemo;
        /// <summary>
        /// Shows the localized status text. saveSomething also gives it focus to move focus off the
        /// grid.
        /// </summary>
        private Infragistics.Win.Misc.UltraLabel labStatus;
        /// <summary>
        /// Hosted on the toolbar through the ControlContainerTool_ForceClosed tool. The designer
        /// places it far off screen, so only the hosted copy is seen. Its change toggles the order
        /// between open and closed variants.
        /// </summary>
        private System.Windows.Forms.CheckBox chkForceClosed;
        private Infragistics.Win.Misc.UltraLabel ultraLabel6;
        /// <summary>
        /// Bound to the order's ReferenceNumber property, even though it is labelled as invoicing
        /// notes.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraTextEditor memInvoicingNotes;
        private System.Windows.Forms.HelpProvider helpProvider1;
        /// <summary>
        /// Its check state sets showAllParts before the part value list is rebuilt.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkInvoiceMemo;
        private Infragistics.Win.Misc.UltraLabel ultraLabel8;
        /// <summary>
        /// Bound to the order's ProjectID. Its list is filled on demand through
        /// needMoreDataProject.
        /// </summary>
        private GARRATO.WinForm.Controls.GZUltraComboEditor cbxProject;
        private System.ComponentModel.IContainer components;

        //Some lookup data tables for the combos & grid
        private TaxCodeList taxCodeList;
        /// <summary>
        /// Filled by loadValueLists and stays null until a vendor is selected. InitializeRow looks
        /// up part numbers in it, and BeforeRowInsert refuses new rows while it is null or empty.
        /// </summary>
        private PartPickList partPickList;
        /// <summary>
        /// Set by setPartRequestIndicators, and null when requests cannot be gathered. It is handed
        /// to the restock dialog from the MakeRequests tool.
        /// </summary>
        private PartRestockRequiredByVendorList partsToRestock;
        /// <summary>
        /// Set together with partsToRestock and handed to the work order item request dialog.
        /// </summary>
        private PartWorkorderItemRequestByVendorList partWorkorderItemRequestByVendor;


        /// <summary>
        /// Set by the save and delete paths just before they call Close, so that Closing does not
        /// prompt a second time.
        /// </summary>
        private bool closeMandatory;
        /// <summary>
        /// True while Closing runs its checks. Application_Idle skips all work while it is set.
        /// </summary>
        private bool closeSuppressChecks;
        /// <summary>
        /// The last state applied by setReadOnlyState. It starts false, so an unforced call with
        /// false would be skipped at first. Load therefore forces the first update.
        /// </summary>
        private bool readOnlyState;
        /// <summary>
        /// Set by initializeCustomFields. SizeChanged uses it to choose between halves and thirds
        /// of the width.
        /// </summary>
        private bool CustomFieldVisible;
        /// <summary>
        /// True only while dataBind runs. The combo selection handlers do nothing while it is set.
        /// </summary>
        private bool formLoading;
        /// <summary>
        /// Must be assigned through PurchaseOrderToEdit before the form loads, because Load reads
        /// it straight away. SaveOnly, PromptToSave and newRecord replace it with another object.
        /// </summary>
        private PurchaseOrder purchaseOrder;
        /// <summary>
        /// Read by the opener through ChangesMade. It is set after a successful save or delete.
        /// </summary>
        private bool changesMade;
        //When set all parts are offered, not only those of the selected vendor
        private bool showAllParts;

        //Security levels returned by the rights check
        private const int SECURITY_READONLY = 2;
        /// <summary>
        /// Used as a threshold. Rights above it also allow deleting, rights exactly equal to it
        /// allow editing without deleting, and rights below it hide the request tools.
        /// </summary>
        private const int SECURITY_READWRITE = 3;


        /// <summary>
        /// Only builds the controls. The order to edit is supplied afterwards through
        /// PurchaseOrderToEdit.
        /// </summary>
        public PurchaseOrderInfoForm()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Disposes the designer container, which owns the error provider and toolbar manager
        /// created on it, before the base form is disposed.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("tbMenu");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("FormMainMenu_Toolbar_Reports");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarTool_SaveExit");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarTool_WikiHelp");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarTool_History");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("_BasicFormToolbar_Tool_SaveNew");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("_BasicFormToolbar_Tool_SaveOnly");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("_BasicFormToolbar_Tool_Delete");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarTool_ForceClosed");
            Infragistics.Win.UltraWinToolbars.ControlContainerTool controlContainerTool1 = new Infragistics.Win.UltraWinToolbars.ControlContainerTool("ControlContainerTool_ForceClosed");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarTool_MakeWorkorderItemRequests");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarTool_MakeRequests");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("_BasicFormToolbar_Tool_Close");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarTool_SaveExit");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarTool_History");
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool("_BasicFormToolbar_Tool_SaveOnly");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool14 = new Infragistics.Win.UltraWinToolbars.ButtonTool("_BasicFormToolbar_Tool_SaveNew");
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool15 = new Infragistics.Win.UltraWinToolbars.ButtonTool("_BasicFormToolbar_Tool_Close");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool16 = new Infragistics.Win.UltraWinToolbars.ButtonTool("_BasicFormToolbar_Tool_Delete");
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool17 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarTool_ForceClosed");
            Infragistics.Win.UltraWinToolbars.ControlContainerTool controlContainerTool2 = new Infragistics.Win.UltraWinToolbars.ControlContainerTool("ControlContainerTool_ForceClosed");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool18 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarTool_MakeWorkorderItemRequests");
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool19 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarTool_MakeRequests");
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ListTool listTool1 = new Infragistics.Win.UltraWinToolbars.ListTool("FormMainMenu_Toolbar_ReportsOnExitPrompt");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("FormMainMenu_Toolbar_Reports");
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ListTool listTool2 = new Infragistics.Win.UltraWinToolbars.ListTool("FormMainMenu_Toolbar_ReportsOnExitPrompt");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool20 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ToolbarTool_WikiHelp");
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            this.chkForceClosed = new System.Windows.Forms.CheckBox();
            this.chkActive = new System.Windows.Forms.CheckBox();
            this.pnlLeft = new System.Windows.Forms.Panel();
            this.ultraLabel8 = new Infragistics.Win.Misc.UltraLabel();
            this.cbxProject = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.chkInvoiceMemo = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.labStatus = new Infragistics.Win.Misc.UltraLabel();
            this.memVendorMailTo = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.butEditVendor = new Infragistics.Win.Misc.UltraButton();
            this.cbxVendorID = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.cbxDropShipClientID = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.memClientMailTo = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.butEditDropShipClient = new Infragistics.Win.Misc.UltraButton();
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            this.pnlMiddle = new System.Windows.Forms.Panel();
            this.memInvoicingNotes = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel6 = new Infragistics.Win.Misc.UltraLabel();
            this.zzstatusChangedByAction = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.ultraLabel7 = new Infragistics.Win.Misc.UltraLabel();
            this.zzstatusCreatedByAction = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.ultraLabel4 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel5 = new Infragistics.Win.Misc.UltraLabel();
            this.memVendorMemo = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel3 = new Infragistics.Win.Misc.UltraLabel();
            this.memNotes = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.pnlParts = new System.Windows.Forms.Panel();
            this.gridParts = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.splineParts = new System.Windows.Forms.Splitter();
            this.pnlCustomFields = new System.Windows.Forms.Panel();
            this.gridCustomFields = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this._FormMainToolbars_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.mainFormToolbarManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this._FormMainToolbars_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._FormMainToolbars_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._FormMainToolbars_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.helpProvider1 = new System.Windows.Forms.HelpProvider();
            this.pnlLeft.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbxProject)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkInvoiceMemo)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.memVendorMailTo)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbxVendorID)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbxDropShipClientID)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.memClientMailTo)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
            this.pnlMiddle.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.memInvoicingNotes)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.zzstatusChangedByAction)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.zzstatusCreatedByAction)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.memVendorMemo)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.memNotes)).BeginInit();
            this.pnlParts.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridParts)).BeginInit();
            this.pnlCustomFields.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridCustomFields)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.mainFormToolbarManager)).BeginInit();
            this.SuspendLayout();
            // 
            // chkForceClosed
            // 
            this.chkForceClosed.Location = new System.Drawing.Point(-12000, -11538);
            this.chkForceClosed.Name = "chkForceClosed";
            this.chkForceClosed.Size = new System.Drawing.Size(212, 54);
            this.chkForceClosed.TabIndex = 4;
            this.chkForceClosed.Tag = "";
            this.chkForceClosed.Text = "ControlContainerTool_ForceClosed";
            this.chkForceClosed.CheckedChanged += new System.EventHandler(this.chkForceClosed_CheckedChanged);
            // 
            // chkActive
            // 
            this.chkActive.Location = new System.Drawing.Point(-336, 28);
            this.chkActive.Name = "chkActive";
            this.chkActive.Size = new System.Drawing.Size(232, 27);
            this.chkActive.TabIndex = 5;
            // 
            // pnlLeft
            // 
            this.pnlLeft.Controls.Add(this.ultraLabel8);
            this.pnlLeft.Controls.Add(this.cbxProject);
            this.pnlLeft.Controls.Add(this.chkInvoiceMemo);
            this.pnlLeft.Controls.Add(this.labStatus);
            this.pnlLeft.Controls.Add(this.memVendorMailTo);
            this.pnlLeft.Controls.Add(this.butEditVendor);
            this.pnlLeft.Controls.Add(this.cbxVendorID);
            this.pnlLeft.Controls.Add(this.cbxDropShipClientID);
            this.pnlLeft.Controls.Add(this.memClientMailTo);
            this.pnlLeft.Controls.Add(this.butEditDropShipClient);
            this.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left;
            this.pnlLeft.Location = new System.Drawing.Point(0, 55);
            this.pnlLeft.Name = "pnlLeft";
            this.pnlLeft.Size = new System.Drawing.Size(300, 307);
            this.pnlLeft.TabIndex = 0;
            // 
            // ultraLabel8
            // 
            this.ultraLabel8.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel8.Location = new System.Drawing.Point(10, 314);
            this.ultraLabel8.Name = "ultraLabel8";
            this.ultraLabel8.Size = new System.Drawing.Size(283, 18);
            this.ultraLabel8.TabIndex = 167;
            this.ultraLabel8.Tag = "";
            this.ultraLabel8.Text = "PROJECT";
            this.ultraLabel8.WrapText = false;
            // 
            // cbxProject
            // 
            this.cbxProject.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.cbxProject.Location = new System.Drawing.Point(10, 339);
            this.cbxProject.MaxDropDownItems = 25;
            this.cbxProject.Name = "cbxProject";
            this.cbxProject.Size = new System.Drawing.Size(283, 24);
            this.cbxProject.TabIndex = 166;
            this.cbxProject.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.needMoreDataProject);
            // 
            // chkInvoiceMemo
            // 
            this.chkInvoiceMemo.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.chkInvoiceMemo.Location = new System.Drawing.Point(10, 88);
            this.chkInvoiceMemo.Name = "chkInvoiceMemo";
            this.chkInvoiceMemo.Size = new System.Drawing.Size(283, 18);
            this.chkInvoiceMemo.TabIndex = 165;
            this.chkInvoiceMemo.Tag = "";
            this.chkInvoiceMemo.Text = "INVOICING INFO EXISTS";
            this.chkInvoiceMemo.BeforeCheckStateChanged += new Infragistics.Win.CheckEditor.BeforeCheckStateChangedHandler(this.chkInvoiceMemo_BeforeCheckStateChanged);
            // 
            // labStatus
            // 
            this.labStatus.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.labStatus.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labStatus.Location = new System.Drawing.Point(10, 7);
            this.labStatus.Name = "labStatus";
            this.labStatus.Size = new System.Drawing.Size(283, 21);
            this.labStatus.TabIndex = 3;
            this.labStatus.Tag = "";
            // 
            // memVendorMailTo
            // 
            this.memVendorMailTo.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.memVendorMailTo.Location = new System.Drawing.Point(10, 113);
            this.memVendorMailTo.Multiline = true;
            this.memVendorMailTo.Name = "memVendorMailTo";
            this.memVendorMailTo.ReadOnly = true;
            this.memVendorMailTo.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.memVendorMailTo.Size = new System.Drawing.Size(283, 65);
            this.memVendorMailTo.TabIndex = 155;
            // 
            // butEditVendor
            // 
            this.butEditVendor.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            appearance1.TextHAlignAsString = "Center";
            this.butEditVendor.Appearance = appearance1;
            this.butEditVendor.ButtonStyle = Infragistics.Win.UIElementButtonStyle.PopupBorderless;
            this.butEditVendor.Location = new System.Drawing.Point(10, 34);
            this.butEditVendor.Name = "butEditVendor";
            this.butEditVendor.Size = new System.Drawing.Size(283, 27);
            this.butEditVendor.TabIndex = 1;
            this.butEditVendor.Tag = "";
            this.butEditVendor.Text = "Select Vendor";
            this.butEditVendor.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.butEditVendor.Click += new System.EventHandler(this.butEditVendor_Click);
            // 
            // cbxVendorID
            // 
            this.cbxVendorID.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.cbxVendorID.Location = new System.Drawing.Point(10, 62);
            this.cbxVendorID.Name = "cbxVendorID";
            this.cbxVendorID.Size = new System.Drawing.Size(283, 24);
            this.cbxVendorID.TabIndex = 0;
            this.cbxVendorID.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.needMoreDataVendor);
            this.cbxVendorID.SelectionChanged += new System.EventHandler(this.cbxVendorID_SelectionChanged);
            // 
            // cbxDropShipClientID
            // 
            this.cbxDropShipClientID.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.cbxDropShipClientID.Location = new System.Drawing.Point(10, 212);
            this.cbxDropShipClientID.Name = "cbxDropShipClientID";
            this.cbxDropShipClientID.Size = new System.Drawing.Size(283, 24);
            this.cbxDropShipClientID.TabIndex = 2;
            this.cbxDropShipClientID.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.needMoreDataDropShipClient);
            this.cbxDropShipClientID.SelectionChanged += new System.EventHandler(this.cbxDropShipClientID_Changed);
            // 
            // memClientMailTo
            // 
            this.memClientMailTo.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.memClientMailTo.Location = new System.Drawing.Point(10, 240);
            this.memClientMailTo.Multiline = true;
            this.memClientMailTo.Name = "memClientMailTo";
            this.memClientMailTo.ReadOnly = true;
            this.memClientMailTo.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.memClientMailTo.Size = new System.Drawing.Size(283, 63);
            this.memClientMailTo.TabIndex = 158;
            // 
            // butEditDropShipClient
            // 
            this.butEditDropShipClient.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            appearance2.TextHAlignAsString = "Center";
            this.butEditDropShipClient.Appearance = appearance2;
            this.butEditDropShipClient.ButtonStyle = Infragistics.Win.UIElementButtonStyle.PopupBorderless;
            this.butEditDropShipClient.Location = new System.Drawing.Point(10, 185);
            this.butEditDropShipClient.Name = "butEditDropShipClient";
            this.butEditDropShipClient.Size = new System.Drawing.Size(283, 27);
            this.butEditDropShipClient.TabIndex = 3;
            this.butEditDropShipClient.Tag = "";
            this.butEditDropShipClient.Text = "Drop Ship Client";
            this.butEditDropShipClient.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.butEditDropShipClient.Click += new System.EventHandler(this.butEditDropShipClient_Click);
            // 
            // errorProvider1
            // 
            this.errorProvider1.ContainerControl = this;
            // 
            // pnlMiddle
            // 
            this.pnlMiddle.Controls.Add(this.memInvoicingNotes);
            this.pnlMiddle.Controls.Add(this.ultraLabel6);
            this.pnlMiddle.Controls.Add(this.zzstatusChangedByAction);
            this.pnlMiddle.Controls.Add(this.ultraLabel7);
            this.pnlMiddle.Controls.Add(this.zzstatusCreatedByAction);
            this.pnlMiddle.Controls.Add(this.ultraLabel4);
            this.pnlMiddle.Controls.Add(this.ultraLabel5);
            this.pnlMiddle.Controls.Add(this.memVendorMemo);
            this.pnlMiddle.Controls.Add(this.ultraLabel3);
            this.pnlMiddle.Controls.Add(this.memNotes);
            this.pnlMiddle.Controls.Add(this.chkForceClosed);
            this.pnlMiddle.Dock = System.Windows.Forms.DockStyle.Left;
            this.pnlMiddle.Location = new System.Drawing.Point(300, 55);
            this.pnlMiddle.Name = "pnlMiddle";
            this.pnlMiddle.Size = new System.Drawing.Size(308, 307);
            this.pnlMiddle.TabIndex = 101;
            // 
            // memInvoicingNotes
            // 
            this.memInvoicingNotes.Location = new System.Drawing.Point(182, 96);
            this.memInvoicingNotes.Name = "memInvoicingNotes";
            this.memInvoicingNotes.Size = new System.Drawing.Size(116, 24);
            this.memInvoicingNotes.TabIndex = 2;
            // 
            // ultraLabel6
            // 
            this.ultraLabel6.Location = new System.Drawing.Point(10, 96);
            this.ultraLabel6.Name = "ultraLabel6";
            this.ultraLabel6.Size = new System.Drawing.Size(105, 18);
            this.ultraLabel6.TabIndex = 164;
            this.ultraLabel6.Tag = "";
            this.ultraLabel6.Text = "INVOICING NOTES";
            this.ultraLabel6.WrapText = false;
            // 
            // zzstatusChangedByAction
            // 
            this.zzstatusChangedByAction.GZEnabled = true;
            this.zzstatusChangedByAction.GZReadOnly = false;
            this.zzstatusChangedByAction.Location = new System.Drawing.Point(192, 65);
            this.zzstatusChangedByAction.Name = "zzstatusChangedByAction";
            this.zzstatusChangedByAction.Size = new System.Drawing.Size(106, 24);
            this.zzstatusChangedByAction.TabIndex = 1;
            // 
            // ultraLabel7
            // 
            this.ultraLabel7.Location = new System.Drawing.Point(10, 31);
            this.ultraLabel7.Name = "ultraLabel7";
            this.ultraLabel7.Size = new System.Drawing.Size(105, 19);
            this.ultraLabel7.TabIndex = 159;
            this.ultraLabel7.Tag = "";
            this.ultraLabel7.Text = "CREATED";
            this.ultraLabel7.WrapText = false;
            // 
            // zzstatusCreatedByAction
            // 
            this.zzstatusCreatedByAction.GZEnabled = true;
            this.zzstatusCreatedByAction.GZReadOnly = false;
            this.zzstatusCreatedByAction.Location = new System.Drawing.Point(192, 31);
            this.zzstatusCreatedByAction.Name = "zzstatusCreatedByAction";
            this.zzstatusCreatedByAction.Size = new System.Drawing.Size(106, 24);
            this.zzstatusCreatedByAction.TabIndex = 0;
            this.zzstatusCreatedByAction.EditorButtonClick += new Infragistics.Win.UltraWinEditors.EditorButtonEventHandler(this.memNotesClear);
            // 
            // ultraLabel4
            // 
            this.ultraLabel4.Location = new System.Drawing.Point(10, 65);
            this.ultraLabel4.Name = "ultraLabel4";
            this.ultraLabel4.Size = new System.Drawing.Size(105, 18);
            this.ultraLabel4.TabIndex = 163;
            this.ultraLabel4.Tag = "";
            this.ultraLabel4.Text = "STATUS CHANGED";
            this.ultraLabel4.WrapText = false;
            // 
            // ultraLabel5
            // 
            this.ultraLabel5.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel5.Location = new System.Drawing.Point(10, 129);
            this.ultraLabel5.Name = "ultraLabel5";
            this.ultraLabel5.Size = new System.Drawing.Size(288, 19);
            this.ultraLabel5.TabIndex = 133;
            this.ultraLabel5.Tag = "";
            this.ultraLabel5.Text = "NOTES";
            // 
            // memVendorMemo
            // 
            this.memVendorMemo.AcceptsReturn = true;
            this.memVendorMemo.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.memVendorMemo.Location = new System.Drawing.Point(10, 148);
            this.memVendorMemo.Multiline = true;
            this.memVendorMemo.Name = "memVendorMemo";
            this.memVendorMemo.Size = new System.Drawing.Size(288, 64);
            this.memVendorMemo.TabIndex = 3;
            // 
            // ultraLabel3
            // 
            this.ultraLabel3.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel3.Location = new System.Drawing.Point(10, 222);
            this.ultraLabel3.Name = "ultraLabel3";
            this.ultraLabel3.Size = new System.Drawing.Size(288, 18);
            this.ultraLabel3.TabIndex = 131;
            this.ultraLabel3.Tag = "";
            this.ultraLabel3.Text = "VENDOR";
            // 
            // memNotes
            // 
            this.memNotes.AcceptsReturn = true;
            this.memNotes.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.memNotes.Location = new System.Drawing.Point(10, 240);
            this.memNotes.Multiline = true;
            this.memNotes.Name = "memNotes";
            this.memNotes.Size = new System.Drawing.Size(288, 65);
            this.memNotes.TabIndex = 4;
            // 
            // pnlParts
            // 
            this.pnlParts.Controls.Add(this.gridParts);
            this.pnlParts.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlParts.Location = new System.Drawing.Point(0, 372);
            this.pnlParts.Name = "pnlParts";
            this.pnlParts.Size = new System.Drawing.Size(874, 203);
            this.pnlParts.TabIndex = 102;
            // 
            // gridParts
            // 
            this.gridParts.Cursor = System.Windows.Forms.Cursors.Hand;
            this.gridParts.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.FixedAddRowOnTop;
            this.gridParts.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.True;
            this.gridParts.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.True;
            this.gridParts.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gridParts.Location = new System.Drawing.Point(0, 0);
            this.gridParts.Name = "gridParts";
            this.gridParts.Size = new System.Drawing.Size(874, 203);
            this.gridParts.TabIndex = 0;
            this.gridParts.Tag = "";
            this.gridParts.Text = "ultraGrid1";
            this.gridParts.AfterCellUpdate += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.gridParts_AfterCellUpdated);
            this.gridParts.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.gridParts_InitializeRow);
            this.gridParts.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.gridParts_ClickCellButton);
            this.gridParts.BeforeRowInsert += new Infragistics.Win.UltraWinGrid.BeforeRowInsertEventHandler(this.gridParts_OnBeforeRowInsert);
            this.gridParts.SummaryValueChanged += new Infragistics.Win.UltraWinGrid.SummaryValueChangedEventHandler(this.gridParts_SummaryValueChanged);
            this.gridParts.MouseDown += new System.Windows.Forms.MouseEventHandler(this.gridParts_MouseDown);
            // 
            // splineParts
            // 
            this.splineParts.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.splineParts.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.splineParts.Location = new System.Drawing.Point(0, 362);
            this.splineParts.Name = "splineParts";
            this.splineParts.Size = new System.Drawing.Size(874, 10);
            this.splineParts.TabIndex = 0;
            this.splineParts.TabStop = false;
            // 
            // pnlCustomFields
            // 
            this.pnlCustomFields.Controls.Add(this.gridCustomFields);
            this.pnlCustomFields.Dock = System.Windows.Forms.DockStyle.Right;
            this.pnlCustomFields.Location = new System.Drawing.Point(606, 55);
            this.pnlCustomFields.Name = "pnlCustomFields";
            this.pnlCustomFields.Size = new System.Drawing.Size(268, 307);
            this.pnlCustomFields.TabIndex = 108;
            // 
            // gridCustomFields
            // 
            this.gridCustomFields.Cursor = System.Windows.Forms.Cursors.Default;
            this.gridCustomFields.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gridCustomFields.Location = new System.Drawing.Point(0, 0);
            this.gridCustomFields.Name = "gridCustomFields";
            this.gridCustomFields.Size = new System.Drawing.Size(268, 307);
            this.gridCustomFields.TabIndex = 0;
            this.gridCustomFields.Tag = "";
            this.gridCustomFields.Text = "ultraGrid1";
            this.gridCustomFields.AfterCellUpdate += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.gridCustomFields_AfterCellUpdate);
            // 
            // _FormMainToolbars_Toolbars_Dock_Area_Left
            // 
            this._FormMainToolbars_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._FormMainToolbars_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            this._FormMainToolbars_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._FormMainToolbars_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._FormMainToolbars_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 55);
            this._FormMainToolbars_Toolbars_Dock_Area_Left.Name = "_FormMainToolbars_Toolbars_Dock_Area_Left";
            this._FormMainToolbars_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 520);
            this._FormMainToolbars_Toolbars_Dock_Area_Left.ToolbarsManager = this.mainFormToolbarManager;
            // 
            // mainFormToolbarManager
            // 
            this.mainFormToolbarManager.DesignerFlags = 1;
            this.mainFormToolbarManager.DockWithinContainer = this;
            this.mainFormToolbarManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.mainFormToolbarManager.ShowFullMenusDelay = 500;
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            controlContainerTool1.ControlName = "chkForceClosed";
            controlContainerTool1.InstanceProps.Width = 212;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool1,
            buttonTool1,
            buttonTool2,
            buttonTool3,
            buttonTool4,
            buttonTool5,
            buttonTool6,
            buttonTool7,
            controlContainerTool1,
            buttonTool8,
            buttonTool9,
            buttonTool10});
            ultraToolbar1.Text = "tbMenu";
            this.mainFormToolbarManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
            this.mainFormToolbarManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.mainFormToolbarManager.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            this.mainFormToolbarManager.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            buttonTool11.SharedPropsInternal.AccessibleDescription = "Save and close";
            appearance3.Image = Util.UIImages.SaveExit32;
            buttonTool11.SharedPropsInternal.AppearancesLarge.Appearance = appearance3;
            appearance4.Image = Util.UIImages.SaveExit16;
            buttonTool11.SharedPropsInternal.AppearancesSmall.Appearance = appearance4;
            buttonTool11.SharedPropsInternal.Caption = "ToolbarTool_SaveExit";
            appearance5.Image = Util.UIImages.RecordHistory32;
            buttonTool12.SharedPropsInternal.AppearancesLarge.Appearance = appearance5;
            appearance6.Image = Util.UIImages.RecordHistory16;
            buttonTool12.SharedPropsInternal.AppearancesSmall.Appearance = appearance6;
            buttonTool12.SharedPropsInternal.Caption = "ToolbarTool_History";
            buttonTool13.SharedPropsInternal.Caption = "_BasicFormToolbar_Tool_SaveOnly";
            buttonTool13.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            appearance7.Image = Util.UIImages.SaveNew32;
            buttonTool14.SharedPropsInternal.AppearancesLarge.Appearance = appearance7;
            appearance8.Image = Util.UIImages.SaveNew16;
            buttonTool14.SharedPropsInternal.AppearancesSmall.Appearance = appearance8;
            buttonTool14.SharedPropsInternal.Caption = "_BasicFormToolbar_Tool_SaveNew";
            buttonTool15.SharedPropsInternal.Caption = "_BasicFormToolbar_Tool_Close";
            buttonTool15.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            appearance9.Image = Util.UIImages.Delete32;
            buttonTool16.SharedPropsInternal.AppearancesLarge.Appearance = appearance9;
            appearance10.Image = Util.UIImages.Delete16;
            buttonTool16.SharedPropsInternal.AppearancesSmall.Appearance = appearance10;
            buttonTool16.SharedPropsInternal.Caption = "_BasicFormToolbar_Tool_Delete";
            buttonTool17.SharedPropsInternal.Caption = "ToolbarTool_ForceClosed";
            buttonTool17.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            controlContainerTool2.ControlName = "chkForceClosed";
            controlContainerTool2.SharedPropsInternal.Caption = "ControlContainerTool_ForceClosed";
            controlContainerTool2.SharedPropsInternal.Width = 212;
            appearance11.Image = Util.UIImages.PartRequest32;
            buttonTool18.SharedPropsInternal.AppearancesLarge.Appearance = appearance11;
            appearance12.Image = Util.UIImages.PartRequest16;
            buttonTool18.SharedPropsInternal.AppearancesSmall.Appearance = appearance12;
            buttonTool18.SharedPropsInternal.Caption = "ToolbarTool_MakeWorkorderItemRequests";
            appearance13.Image = Util.UIImages.PartRestockList32;
            buttonTool19.SharedPropsInternal.AppearancesLarge.Appearance = appearance13;
            appearance14.Image = Util.UIImages.PartRestockList16;
            buttonTool19.SharedPropsInternal.AppearancesSmall.Appearance = appearance14;
            buttonTool19.SharedPropsInternal.Caption = "ToolbarTool_MakeRequests";
            listTool1.DisplayCheckmark = false;
            appearance15.Image = Util.UIImages.Print32;
            popupMenuTool2.SharedPropsInternal.AppearancesLarge.Appearance = appearance15;
            appearance16.Image = Util.UIImages.Print16;
            popupMenuTool2.SharedPropsInternal.AppearancesSmall.Appearance = appearance16;
            popupMenuTool2.SharedPropsInternal.Caption = "FormMainMenu_Toolbar_Reports";
            popupMenuTool2.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyInMenus;
            popupMenuTool2.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            listTool2});
            appearance17.Image = Util.UIImages.Wiki32;
            buttonTool20.SharedPropsInternal.AppearancesLarge.Appearance = appearance17;
            appearance18.Image = Util.UIImages.Wiki16;
            buttonTool20.SharedPropsInternal.AppearancesSmall.Appearance = appearance18;
            buttonTool20.SharedPropsInternal.Caption = "ToolbarTool_WikiHelp";
            this.mainFormToolbarManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool11,
            buttonTool12,
            buttonTool13,
            buttonTool14,
            buttonTool15,
            buttonTool16,
            buttonTool17,
            controlContainerTool2,
            buttonTool18,
            buttonTool19,
            listTool1,
            popupMenuTool2,
            buttonTool20});
            this.mainFormToolbarManager.UseLargeImagesOnToolbar = true;
            this.mainFormToolbarManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.mainFormToolbarManager_ToolClick);
            // 
            // _FormMainToolbars_Toolbars_Dock_Area_Right
            // 
            this._FormMainToolbars_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._FormMainToolbars_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._FormMainToolbars_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._FormMainToolbars_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._FormMainToolbars_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(874, 55);
            this._FormMainToolbars_Toolbars_Dock_Area_Right.Name = "_FormMainToolbars_Toolbars_Dock_Area_Right";
            this._FormMainToolbars_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 520);
            this._FormMainToolbars_Toolbars_Dock_Area_Right.ToolbarsManager = this.mainFormToolbarManager;
            // 
            // _FormMainToolbars_Toolbars_Dock_Area_Top
            // 
            this._FormMainToolbars_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._FormMainToolbars_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._FormMainToolbars_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._FormMainToolbars_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._FormMainToolbars_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._FormMainToolbars_Toolbars_Dock_Area_Top.Name = "_FormMainToolbars_Toolbars_Dock_Area_Top";
            this._FormMainToolbars_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(874, 55);
            this._FormMainToolbars_Toolbars_Dock_Area_Top.ToolbarsManager = this.mainFormToolbarManager;
            // 
            // _FormMainToolbars_Toolbars_Dock_Area_Bottom
            // 
            this._FormMainToolbars_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._FormMainToolbars_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._FormMainToolbars_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._FormMainToolbars_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._FormMainToolbars_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 575);
            this._FormMainToolbars_Toolbars_Dock_Area_Bottom.Name = "_FormMainToolbars_Toolbars_Dock_Area_Bottom";
            this._FormMainToolbars_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(874, 0);
            this._FormMainToolbars_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.mainFormToolbarManager;
            // 
            // PurchaseOrderInfoForm
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(874, 575);
            this.Controls.Add(this.pnlCustomFields);
            this.Controls.Add(this.pnlMiddle);
            this.Controls.Add(this.pnlLeft);
            this.Controls.Add(this.splineParts);
            this.Controls.Add(this.pnlParts);
            this.Controls.Add(this.chkActive);
            this.Controls.Add(this._FormMainToolbars_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._FormMainToolbars_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._FormMainToolbars_Toolbars_Dock_Area_Bottom);
            this.Controls.Add(this._FormMainToolbars_Toolbars_Dock_Area_Top);
            this.helpProvider1.SetHelpKeyword(this, "");
            this.helpProvider1.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.MinimumSize = new System.Drawing.Size(614, 563);
            this.Name = "PurchaseOrderInfoForm";
            this.helpProvider1.SetShowHelp(this, true);
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.Closing += new System.ComponentModel.CancelEventHandler(this.PurchaseOrderInfoForm_Closing);
            this.Load += new System.EventHandler(this.PurchaseOrderInfoForm_Load);
            this.SizeChanged += new System.EventHandler(this.PurchaseOrderInfoForm_SizeChanged);
            this.pnlLeft.ResumeLayout(false);
            this.pnlLeft.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbxProject)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkInvoiceMemo)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.memVendorMailTo)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbxVendorID)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbxDropShipClientID)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.memClientMailTo)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
            this.pnlMiddle.ResumeLayout(false);
            this.pnlMiddle.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.memInvoicingNotes)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.zzstatusChangedByAction)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.zzstatusCreatedByAction)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.memVendorMemo)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.memNotes)).EndInit();
            this.pnlParts.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gridParts)).EndInit();
            this.pnlCustomFields.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gridCustomFields)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.mainFormToolbarManager)).EndInit();
            this.ResumeLayout(false);

        }

        #region Properties

        /// <summary>
        /// The setter only stores the reference. Assigning a new order after Load leaves the
        /// bindings made by dataBind on the previous object.
        /// </summary>
        public PurchaseOrder PurchaseOrderToEdit
        {
            get
            {
                return purchaseOrder;
            }
            set
            {
                purchaseOrder = value;
            }
        }

        /// <summary>
        /// Read-only for callers. It becomes true after a delete, or after a save that stored the
        /// order.
        /// </summary>
        public bool ChangesMade
        {
            get
            {
                return changesMade;
            }
        }

        #endregion

        #region Form Load & Window/Form Closing Events
        /// <summary>
        /// The order of steps matters. Combos are filled before binding so that the bound IDs find
        /// their list entries, and binding comes before grid setup because the grid's columns come
        /// from the bound OrderItems list. Rights are applied last.
        /// </summary>
        private void PurchaseOrderInfoForm_Load(object sender, System.EventArgs e)
        {
            // F1 help for this form opens the purchase order page under the application's base
            // help address.
            this.helpProvider1.HelpNamespace = Util.BaseHelpUrl + "purchase_orders.htm";
            // The form stays hidden behind a wait cursor while the lists and bindings are built.
            // It becomes visible at the end of Load.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
            this.Visible = false;

            this.Icon = Util.UIImages.PurchaseOrder16icon;


            //Fail safe, close if no rights at all
            if (AyaBizUtils.Right("Object.PurchaseOrder") < SECURITY_READONLY)
            {
                // The message combines a localized format string with the localized object name.
                MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText("Error.Security.NotAuthorizedToRetrieve"), Util._ControlText.GetLocalizedText("O.PurchaseOrder")));
                // Returns at once, so none of the binding or grid setup below runs for a user
                // without rights.
                this.Close(); return;
            }

            //load tax code list
            taxCodeList = TaxCodeList.GetList();

            // Each combo is preloaded with the order's current vendor, client or project ID.
            loadCombos();

            // Runs with formLoading set, so the vendor and client change handlers do not fire
            // their reloads during binding.
            dataBind();

            // Also calls loadValueLists, which fills partPickList for the bound vendor.
            initializeGrid();

            //Setting for grid sizing
            int verticalSplitbarPosition = 0;
            // The saved splitter position is read into this local and applied to the parts
            // splitter.
            Util.LoadFormCustomization("PurchaseOrderInfoForm", this, mainFormToolbarManager, false, ref verticalSplitbarPosition);
            // Applied after the saved customization has been read. Closing stores the position
            // again.
            splineParts.SplitPosition = verticalSplitbarPosition;

            // Plugin menu entries receive the order being edited.
            Util.PluginInsertMenu(mainFormToolbarManager, new Util.PluginMenuOptionData(true, RootObjectTypes.PurchaseOrder, purchaseOrder, null));

            //Hide print menu items if not valid
            if (AyaBizUtils.Right("Object.Report") < SECURITY_READONLY)
            {
                // Users below read-only rights on reports do not see the print menu at all.
                mainFormToolbarManager.Tools["FormMainMenu_Toolbar_Reports"].SharedProps.Visible = false;
            }
            else
            {
                mainFormToolbarManager.Tools["FormMainMenu_Toolbar_Reports"].SharedProps.Visible = true;
                // Fills the report list with reports for both the summary key and the detailed
                // key. ToolClick picks between them when one is clicked.
                Util.ReportFillList(mainFormToolbarManager.Tools["FormMainMenu_Toolbar_ReportsOnExitPrompt"], PurchaseOrderList.ReportKey, PurchaseOrderDetailedReportData.ReportKey);
            }

            // Localization runs after the tools exist, so the plugin and report menu entries are
            // localized too.
            Util.LocalizeHelperInsertMenu(mainFormToolbarManager, this);
            Util.Localize(this);
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
            // Form rules are applied after localization, with the standard rule set.
            new FormRuleHandler(this).ApplyRules(FormRuleHandler.RuleSet.Standard);

            // This handler is removed in Closing.
            System.Windows.Forms.Application.Idle += new EventHandler(Application_Idle);


            // Fires InitializeRow on every row now that the part pick list and tax code list are
            // both loaded, so the calculated cells get their values.
            this.refreshPartRequestIndicators();
            // The mail-to boxes are filled here because the selection handlers were skipped while
            // binding.
            this.updateVendorMailTo();
            this.updateClientMailTo();

            // Grid localization runs after the calculated columns have been added in
            // initializeGrid.
            Util.LocalizeGrid(this.gridParts);
            // Runs after binding, so the vendor and client values reflect the order.
            setPartRequestIndicators();

            //Only show the grid delete button when records can be deleted
            if (AyaBizUtils.Right(RootObjectTypes.PurchaseOrder) > SECURITY_READWRITE)
            {
                // The delete button column is only added for rights above read-write, that is, for
                // users who may delete.
                Util.GridAddDeleteButton(gridParts);
            }
            else
            {
                Util.GridRemoveDeleteButton(gridParts);
            }

            // Runs last, with a forced update, so that rights override the grid and tool settings
            // made above.
            setReadOnlyStateByRights();

            // Shown only now that binding, rights and layout are all in place.
            this.Visible = true;

        }


        /// <summary>
        /// Any save prompt runs before the layout and customization are stored. A cancelled prompt
        /// returns before anything is saved.
        /// </summary>
        private void PurchaseOrderInfoForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Suppresses the idle refresh for the duration of the closing checks. It is reset only
            // if closing is cancelled.
            closeSuppressChecks = true;
            // closeMandatory is set by the save and delete paths, which have already dealt with
            // saving, so the prompt is skipped for them.
            if (!closeMandatory)
            {
                // A false result from the prompt means the user cancelled, or refused to discard
                // an unsavable order.
                if (!saveSomething(RecordActionType.PromptToSave))
                {
                    e.Cancel = true;
                    closeSuppressChecks = false;
                    return;
                }
            }

            // The form removes its idle handler here. The handler was added to the
            // application-wide Idle event, which would otherwise keep calling into this form after
            // it closes.
            System.Windows.Forms.Application.Idle -= new EventHandler(Application_Idle);

            //Setting for grid sizing
            Util.SaveGridLayout("PurchaseOrderInfoForm_1", "", "", gridParts);

            //Setting for grid sizing
            Util.SaveFormCustomization("PurchaseOrderInfoForm", this, mainFormToolbarManager, false, splineParts.SplitPosition);

        }




        #endregion


        #region Toolbars

        //MAIN MENU
        private void mainFormToolbarManager_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
            // Keys are the tool key strings set up in InitializeComponent.
            switch (e.Tool.Key)
            {
                case "ToolbarTool_SaveExit":
                    // On success this path closes the form itself, with closeMandatory set.
                    saveSomething(RecordActionType.SaveAndExit);
                    break;
                case "ToolbarTool_History":
                    // Shows the order's creator, modifier and both timestamps in a modal dialog,
                    // which is disposed once it closes.
                    RecordHistoryForm RecordInformation = new RecordHistoryForm(purchaseOrder.Creator, purchaseOrder.Modifier, purchaseOrder.Created, purchaseOrder.Modified);
                    DialogResult HistoryDialogResult = RecordInformation.ShowDialog();
                    RecordInformation.Dispose();
                    break;
                case "_BasicFormToolbar_Tool_SaveOnly":
                    saveSomething(RecordActionType.SaveOnly);
                    break;
                case "_BasicFormToolbar_Tool_SaveNew":
                    saveSomething(RecordActionType.SaveAndNew);
                    break;
                case "_BasicFormToolbar_Tool_Close":
                    // Closing then prompts to save when the order is dirty.
                    this.Close();
                    break;
                case "_BasicFormToolbar_Tool_Delete":
                    // Asks for confirmation, then deletes the order and closes the form.
                    saveSomething(RecordActionType.DeleteAndExit);
                    break;
                case "ToolbarTool_ForceClosed":
                    // The second button, No, is the default, so pressing Enter does not change the
                    // status.
                    DialogResult result = MessageBox.Show(Util._ControlText.GetLocalizedText("PurchaseOrder.Label.ConfirmOrdered"), "Purchase order", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2);
                    if (result == DialogResult.Yes)
                    {
                        //Force control update from grid first
                        gridParts.UpdateData();

                        //hack to ensure that we are outside this control so that changed values are posted
                        this.butEditVendor.Focus();

                        // Confirming marks the order as placed with nothing received yet. This
                        // leaves OpenNotYetOrdered, so items become read only on the next idle
                        // pass.
                        purchaseOrder.Status = PurchaseOrderStatus.OpenOrdered;
                    }

                    break;
                case "ToolbarTool_WikiHelp":
                    // Opens the wiki page for this order's ID.
                    Util.OpenWikiPage(RootObjectTypes.PurchaseOrder, purchaseOrder.ID, false);
                    break;
                case "ToolbarTool_MakeRequests":
                {
                    //hack to ensure that we are outside this grid so that changed values are posted
                    this.butEditVendor.Focus();
                        
                    // The dialog is given the restock list gathered for the current vendor, the
                    // vendor's display text and the order, so it can add items to this order.
                    PartRestockRequiredByVendorForm rf = new PartRestockRequiredByVendorForm();
                    rf.PartInventoriesToEdit = partsToRestock;
                    rf.VendorNameToDisplay = this.cbxVendorID.Text;
                    rf.PurchaseOrderToEdit = this.purchaseOrder;

                    // Rows are refreshed only when the dialog returns OK.
                    if (rf.ShowDialog() == DialogResult.OK)
                    {
                        this.refreshPartRequestIndicators();
                    }
                    break;
                }
                case "ToolbarTool_MakeWorkorderItemRequests":
                {
                    //hack to ensure that we are outside this grid so that changed values are posted
                    this.butEditVendor.Focus();

                    // Works like the restock request dialog above, but with the list of work order
                    // item requests for this vendor.
                    PartWorkorderItemRequestByVendorForm rf = new PartWorkorderItemRequestByVendorForm();
                    rf.PartWorkorderItemRequestToEdit = this.partWorkorderItemRequestByVendor;
                    rf.VendorNameToDisplay = this.cbxVendorID.Text;
                    rf.PurchaseOrderToEdit = this.purchaseOrder;

                    if (rf.ShowDialog() == DialogResult.OK)
                    {
                        this.refreshPartRequestIndicators();
                    }

                    break;
                }
                case ("FormMainMenu_Toolbar_ReportsOnExitPrompt"):
                    // The prompt's result is not checked, so the report runs whether the user
                    // saves, declines or cancels.
                    this.saveSomething(RecordActionType.PromptToSave);
                    // Any save prompt is shown before printing so that the report reads stored
                    // data. A summary report uses the list for this single order; other reports
                    // use the detailed data.
                    if (Util.ReportHandleToolClickIsSummary(e.Tool))
                        Util.ReportHandleToolClick(e.Tool, PurchaseOrderList.ReportKey, PurchaseOrderList.GetListForSingleItem(this.purchaseOrder.ID));
                    else	//Has to be item or whatever detailed id it is...
                        Util.ReportHandleToolClick(e.Tool, PurchaseOrderDetailedReportData.ReportKey, PurchaseOrderDetailedReportData.GetItem(this.purchaseOrder.ID));

                    //Reload reports in case the default changed
                    Util.ReportFillList(mainFormToolbarManager.Tools["FormMainMenu_Toolbar_ReportsOnExitPrompt"], PurchaseOrderList.ReportKey, PurchaseOrderDetailedReportData.ReportKey);
                    break;
            }
        }

        /// <summary>
        /// Edits the selected vendor. With no vendor selected, it creates a new vendor if the user
        /// has read-write rights on vendors.
        /// </summary>
        private void butEditVendor_Click(object sender, System.EventArgs e)
        {
            // The editor opens with the Manufacturer vendor type.
            VendorInfoForm edit = new VendorInfoForm(VendorTypes.Manufacturer);
            if ((null != this.cbxVendorID.Value && (Guid)this.cbxVendorID.Value != Guid.Empty))
            {
                // An existing vendor is fetched by the ID held in the combo.
                edit.VendorToEdit = Vendor.GetItem((Guid)this.cbxVendorID.Value);
            }
            else
            {
                // Creating a vendor needs read-write rights. Without them, a click with no vendor
                // selected does nothing.
                if (AyaBizUtils.Right("Object.Vendor") < SECURITY_READWRITE) { return; }
                edit.VendorToEdit = Vendor.NewItem();
            }
            // The editor is hidden until ShowDialog shows it modally.
            edit.Visible = false;
            // The dialog result is not used. The refill below depends only on the editor's
            // ChangesMade.
            DialogResult ok = edit.ShowDialog();

            //Refill vendors and select the edited one
            if (this.cbxVendorID.Enabled == true && this.cbxVendorID.ReadOnly == false && edit.ChangesMade == true)
            {
                // The vendor ID is cleared before the list is refilled so that the combo's bound
                // value is not matched against a list being rebuilt. It is then set to the edited
                // vendor, which may be new.
                this.purchaseOrder.VendorID = System.Guid.Empty;
                // Refills the full vendor list with no preselection. The next line then selects
                // the edited vendor through the binding.
                Util.FillGZComboBoxWithNameIDList("VendorPickList", this.cbxVendorID, false, System.Guid.Empty, false);
                // Also sets a vendor created in the editor on the order.
                this.purchaseOrder.VendorID = edit.VendorToEdit.ID;
            }
        }

        /// <summary>
        /// Edits the selected drop ship client, or creates one if the user has read-write rights on
        /// clients.
        /// </summary>
        private void butEditDropShipClient_Click(object sender, System.EventArgs e)
        {
            ClientInfoForm edit = new ClientInfoForm();
            if ((null != this.cbxDropShipClientID.Value && (Guid)this.cbxDropShipClientID.Value != Guid.Empty))
            {
                // An existing client is fetched by the ID held in the combo.
                edit.ClientToEdit = Client.GetItem((Guid)this.cbxDropShipClientID.Value);
            }
            else
            {
                // Creating a client needs read-write rights. Without them, a click with no client
                // selected does nothing.
                if (AyaBizUtils.Right("Object.Client") < SECURITY_READWRITE) { return; }
                edit.ClientToEdit = Client.NewItem();
            }
            edit.Visible = false;
            // Modal. As for the vendor, only the editor's ChangesMade decides whether the list is
            // refilled.
            edit.ShowDialog();

            //Refill Clients
            if (this.cbxDropShipClientID.Enabled == true && this.cbxDropShipClientID.ReadOnly == false && edit.ChangesMade == true)
            {
                // The client ID is cleared and reset around the refill, the same way as for the
                // vendor.
                this.purchaseOrder.DropShipToClientID = System.Guid.Empty;
                // Refilled with no preselection. The next line selects the edited or new client
                // through the binding.
                Util.FillGZComboBoxWithNameIDList("ClientPickList", this.cbxDropShipClientID, false, System.Guid.Empty, true);
                this.purchaseOrder.DropShipToClientID = edit.ClientToEdit.ID;
            }
        }

        #endregion

        #region Basic Form Methods

        //Toggles between the open and closed variant of the current status
        private void chkForceClosed_CheckedChanged(object sender, System.EventArgs e)
        {
            // Only the four open and closed variants with none or partial received are toggled.
            // OpenNotYetOrdered and ClosedFullReceived are left unchanged.
            switch (this.purchaseOrder.Status)
            {
            // Closing an OpenOrdered order gives ClosedNoneReceived, and this case reverses it.
            case PurchaseOrderStatus.ClosedNoneReceived:
                this.purchaseOrder.Status = PurchaseOrderStatus.OpenOrdered;
                break;
            // Closing an OpenPartialReceived order gives ClosedPartialReceived, and this case
            // reverses it.
            case PurchaseOrderStatus.ClosedPartialReceived:
                this.purchaseOrder.Status = PurchaseOrderStatus.OpenPartialReceived;
                break;
            case PurchaseOrderStatus.OpenOrdered:
                this.purchaseOrder.Status = PurchaseOrderStatus.ClosedNoneReceived;
                break;
            case PurchaseOrderStatus.OpenPartialReceived:
                this.purchaseOrder.Status = PurchaseOrderStatus.ClosedPartialReceived;
                break;
            }
        }

        #endregion

        #region Methods (general)

        /// <summary>
        /// Sets status label, tools and editability based on order status
        /// </summary>
        private void manageButtonsAndStatusIndicators()
        {

            // Runs on every idle pass, so each branch re-applies its visibility settings.
            // setReadOnlyState skips its own work when the read-only state has not changed.
            switch (this.purchaseOrder.Status)
            {
            // A fully received order is final. It is read only, and neither the force closed
            // controls nor the request tools are offered.
            case PurchaseOrderStatus.ClosedFullReceived:
                labStatus.Text = Util._ControlText.GetLocalizedText("PurchaseOrderStatus.ClosedFullReceived");
                setReadOnlyState(true, false);
                this.mainFormToolbarManager.Tools["ToolbarTool_MakeRequests"].SharedProps.Visible = false;
                this.mainFormToolbarManager.Tools["ToolbarTool_MakeWorkorderItemRequests"].SharedProps.Visible = false;
                this.mainFormToolbarManager.Tools["ToolbarTool_ForceClosed"].SharedProps.Visible = false;
                this.mainFormToolbarManager.Tools["ControlContainerTool_ForceClosed"].SharedProps.Visible = false;
                break;

            // Closed with nothing received. The order is read only, but it can be reopened through
            // the hosted check box.
            case PurchaseOrderStatus.ClosedNoneReceived:
                labStatus.Text = Util._ControlText.GetLocalizedText("PurchaseOrderStatus.ClosedNoneReceived");
                setReadOnlyState(true, false);
                // Closed orders can be reopened through the force closed check box by users with
                // more than read-only rights.
                this.mainFormToolbarManager.Tools["ControlContainerTool_ForceClosed"].SharedProps.Visible = AyaBizUtils.Right("Object.PurchaseOrder") > SECURITY_READONLY;
                this.mainFormToolbarManager.Tools["ToolbarTool_ForceClosed"].SharedProps.Visible = false;
                this.mainFormToolbarManager.Tools["ToolbarTool_MakeRequests"].SharedProps.Visible = false;
                this.mainFormToolbarManager.Tools["ToolbarTool_MakeWorkorderItemRequests"].SharedProps.Visible = false;
                break;

            // Closed after a partial receipt. Handled the same way as closed with nothing
            // received.
            case PurchaseOrderStatus.ClosedPartialReceived:
                labStatus.Text = Util._ControlText.GetLocalizedText("PurchaseOrderStatus.ClosedPartialReceived");
                setReadOnlyState(true, false);
                this.mainFormToolbarManager.Tools["ControlContainerTool_ForceClosed"].SharedProps.Visible = AyaBizUtils.Right("Object.PurchaseOrder") > SECURITY_READONLY;
                this.mainFormToolbarManager.Tools["ToolbarTool_ForceClosed"].SharedProps.Visible = false;
                this.mainFormToolbarManager.Tools["ToolbarTool_MakeRequests"].SharedProps.Visible = false;
                this.mainFormToolbarManager.Tools["ToolbarTool_MakeWorkorderItemRequests"].SharedProps.Visible = false;
                break;

            // The only status in which items can still be edited, and then only for users with
            // more than read-only rights.
            case PurchaseOrderStatus.OpenNotYetOrdered:
                labStatus.Text = Util._ControlText.GetLocalizedText("PurchaseOrderStatus.OpenNotYetOrdered");
                this.mainFormToolbarManager.Tools["ControlContainerTool_ForceClosed"].SharedProps.Visible = false;
                // Only orders not yet ordered offer the confirm ordered tool. The request tools
                // are not offered for drop ship orders.
                this.mainFormToolbarManager.Tools["ToolbarTool_ForceClosed"].SharedProps.Visible = AyaBizUtils.Right("Object.PurchaseOrder") > SECURITY_READONLY;
                this.mainFormToolbarManager.Tools["ToolbarTool_MakeRequests"].SharedProps.Visible = !this.purchaseOrder.IsDropShip;
                this.mainFormToolbarManager.Tools["ToolbarTool_MakeWorkorderItemRequests"].SharedProps.Visible = !this.purchaseOrder.IsDropShip;
                if (AyaBizUtils.Right("Object.PurchaseOrder") > SECURITY_READONLY)
                {
                    // Users with only read-only rights keep the read-only state applied by
                    // setReadOnlyStateByRights.
                    setReadOnlyState(false, false);
                }
                break;

            // The order has been placed but nothing has been received yet.
            case PurchaseOrderStatus.OpenOrdered:
                // The label uses the OpenNoneReceived text key for the OpenOrdered status.
                labStatus.Text = Util._ControlText.GetLocalizedText("PurchaseOrderStatus.OpenNoneReceived");
                setReadOnlyState(true, false);
                // After ordering, users with edit rights can still change notes, dates, drop ship
                // client, project and custom fields, but not the order items.
                if (this.purchaseOrder.HasEditRights)
                {
                    //Allow these fields to be edited after the order is placed
                    zzstatusChangedByAction.ReadOnly = false;
                    // The read-only call above runs first, and these fields are unlocked after it
                    // on each idle pass.
                    memInvoicingNotes.ReadOnly = false;
                    memNotes.ReadOnly = false;
                    memVendorMemo.ReadOnly = false;

                    // Custom fields stay editable after ordering for users with edit rights.
                    gridCustomFields.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.True;
                    cbxDropShipClientID.ReadOnly = false;
                    cbxProject.ReadOnly = false;
                    // Re-shows the save tools that setReadOnlyState hid, so changes to the
                    // unlocked fields can be saved.
                    this.mainFormToolbarManager.Tools["ToolbarTool_SaveExit"].SharedProps.Visible = true;
                    this.mainFormToolbarManager.Tools["_BasicFormToolbar_Tool_SaveOnly"].SharedProps.Visible = true;
                }
                // Users above read-only rights can close the placed order through the hosted check
                // box.
                this.mainFormToolbarManager.Tools["ControlContainerTool_ForceClosed"].SharedProps.Visible = AyaBizUtils.Right("Object.PurchaseOrder") > SECURITY_READONLY;
                this.mainFormToolbarManager.Tools["ToolbarTool_ForceClosed"].SharedProps.Visible = false;
                this.mainFormToolbarManager.Tools["ToolbarTool_MakeRequests"].SharedProps.Visible = false;
                this.mainFormToolbarManager.Tools["ToolbarTool_MakeWorkorderItemRequests"].SharedProps.Visible = false;
                break;

            // Some items have been received. Everything is read only, and only the force closed
            // control is offered.
            case PurchaseOrderStatus.OpenPartialReceived:
                labStatus.Text = Util._ControlText.GetLocalizedText("PurchaseOrderStatus.OpenPartialReceived");
                setReadOnlyState(true, false);
                this.mainFormToolbarManager.Tools["ControlContainerTool_ForceClosed"].SharedProps.Visible = AyaBizUtils.Right("Object.PurchaseOrder") > SECURITY_READONLY;
                this.mainFormToolbarManager.Tools["ToolbarTool_ForceClosed"].SharedProps.Visible = false;
                this.mainFormToolbarManager.Tools["ToolbarTool_MakeRequests"].SharedProps.Visible = false;
                this.mainFormToolbarManager.Tools["ToolbarTool_MakeWorkorderItemRequests"].SharedProps.Visible = false;
                break;
            }

            // A PONumber of 0 means the order has no number yet, so the generic object name is
            // shown as the title.
            if (0 != this.purchaseOrder.PONumber)
            {
                // For example, PONumber 42 gives the localized PO number label followed by " #42".
                this.Text = Util._ControlText.GetLocalizedText("PurchaseOrder.Label.PONumber") + " #" + this.purchaseOrder.PONumber.ToString();
            }
            else
            {
                // An order without a number yet uses the generic purchase order name as its title.
                this.Text = Util._ControlText.GetLocalizedText("O.PurchaseOrder");
            }

            // The vendor can only be changed while the order has no items, because the part list
            // is filtered by vendor.
            this.cbxVendorID.Enabled = this.purchaseOrder.OrderItems.Count == 0;

            //Received quantities only matter once something can have been received
            switch (this.purchaseOrder.Status)
            {
            case PurchaseOrderStatus.OpenNotYetOrdered:
                // Nothing can have been received before the order is placed, so the received
                // column is hidden.
                gridParts.DisplayLayout.Bands[0].Columns["QuantityReceived"].Hidden = true;
                break;
            case PurchaseOrderStatus.OpenOrdered:
                // Hidden as well while the order is placed but nothing has been received.
                gridParts.DisplayLayout.Bands[0].Columns["QuantityReceived"].Hidden = true;
                break;
            case PurchaseOrderStatus.OpenPartialReceived:
                // Shown for every status that involves a receipt, or that is closed.
                gridParts.DisplayLayout.Bands[0].Columns["QuantityReceived"].Hidden = false;
                break;
            case PurchaseOrderStatus.ClosedPartialReceived:
                gridParts.DisplayLayout.Bands[0].Columns["QuantityReceived"].Hidden = false;
                break;
            case PurchaseOrderStatus.ClosedFullReceived:
                gridParts.DisplayLayout.Bands[0].Columns["QuantityReceived"].Hidden = false;
                break;
            case PurchaseOrderStatus.ClosedNoneReceived:
                gridParts.DisplayLayout.Bands[0].Columns["QuantityReceived"].Hidden = false;
                break;
            }
            // When the received quantity is shown, it is moved to the first column.
            if (!gridParts.DisplayLayout.Bands[0].Columns["QuantityReceived"].Hidden)
            {
                // Setting the position on each idle pass keeps the column first, even if the user
                // drags it elsewhere.
                gridParts.DisplayLayout.Bands[0].Columns["QuantityReceived"].Header.VisiblePosition = 0;
            }

            // This runs after the status switch, so for users with edit rights it re-shows the
            // save tools and custom field editing in every status, closed ones included.
            if (this.purchaseOrder.HasEditRights)
            {
                this.gridCustomFields.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.True;
                this.mainFormToolbarManager.Tools["ToolbarTool_SaveExit"].SharedProps.Visible = true;
                this.mainFormToolbarManager.Tools["_BasicFormToolbar_Tool_SaveOnly"].SharedProps.Visible = true;
            }
        }

        /// <summary>
        /// Attached in Load and detached in Closing.
        /// </summary>
        private void Application_Idle(object sender, System.EventArgs e)
        {
            // closeSuppressChecks is set while the form closes, so the idle handler does not
            // reapply state while the save prompt is shown.
            if (!closeSuppressChecks)
            {
                // Status can change through the force closed controls or the part request dialogs,
                // so buttons and editability are re-evaluated on every idle pass.
                this.manageButtonsAndStatusIndicators();
            }
        }

        /// <summary>
        /// Only the exact read-only level makes the form fully read only. Every other level the
        /// form reaches here is applied as editable, and both calls force the update.
        /// </summary>
        private void setReadOnlyStateByRights()
        {
            if (AyaBizUtils.Right("Object.PurchaseOrder") == SECURITY_READONLY)
            {
                setReadOnlyState(true, true);
                return;
            }
            setReadOnlyState(false, true);
        }

        /// <summary>
        /// allReadOnly switches the form between view and edit mode. When the user may edit but not
        /// delete, the delete controls are taken away afterwards.
        /// </summary>
        private void setReadOnlyState(bool allReadOnly, bool forceUpdate)
        {
            // Application_Idle calls this repeatedly through manageButtonsAndStatusIndicators.
            // Skipping unchanged states avoids rebuilding tools and grid settings on every idle
            // tick. forceUpdate bypasses the skip.
            if (!forceUpdate && this.readOnlyState == allReadOnly) return;

            // The save and delete tools are hidden in read-only mode and shown again in edit mode.
            this.mainFormToolbarManager.Tools["ToolbarTool_SaveExit"].SharedProps.Visible = !allReadOnly;
            this.mainFormToolbarManager.Tools["_BasicFormToolbar_Tool_Delete"].SharedProps.Visible = !allReadOnly;
            this.mainFormToolbarManager.Tools["_BasicFormToolbar_Tool_SaveNew"].SharedProps.Visible = !allReadOnly;
            this.mainFormToolbarManager.Tools["_BasicFormToolbar_Tool_SaveOnly"].SharedProps.Visible = !allReadOnly;

            // Only read-only mode adds the Close tool. Edit mode leaves the toolbar as it is.
            if (allReadOnly)
            {
                this.mainFormToolbarManager.Tools["_BasicFormToolbar_Tool_Close"].SharedProps.AllowMultipleInstances = false;
                // The Close tool is added to the toolbar in read-only mode, where the save tools
                // are hidden. AllowMultipleInstances is switched off first so that repeated calls
                // do not keep adding copies.
                this.mainFormToolbarManager.Toolbars[0].Tools.AddTool("_BasicFormToolbar_Tool_Close");
            }

            // The text editors and combos follow the same flag. GZReadOnly is used for the two
            // date pickers.
            this.memInvoicingNotes.ReadOnly = allReadOnly;
            this.memNotes.ReadOnly = allReadOnly;
            this.memVendorMemo.ReadOnly = allReadOnly;
            this.zzstatusCreatedByAction.GZReadOnly = allReadOnly;
            this.zzstatusChangedByAction.GZReadOnly = allReadOnly;
            // Read-only here applies on top of the Enabled setting that
            // manageButtonsAndStatusIndicators gives the vendor combo.
            this.cbxVendorID.ReadOnly = allReadOnly;
            this.cbxDropShipClientID.ReadOnly = allReadOnly;
            this.cbxProject.ReadOnly = allReadOnly;
            // Disabling the check box in read-only mode keeps the part list filter from being
            // changed.
            this.chkInvoiceMemo.Enabled = !allReadOnly;

            //Buttons
            this.butEditVendor.Enabled = !allReadOnly;
            // The disabled buttons keep normal text colour so that the vendor and client names on
            // them stay readable.
            this.butEditVendor.Appearance.ForeColorDisabled = SystemColors.ControlText;
            // The drop ship client button follows the same rule as the vendor button.
            this.butEditDropShipClient.Enabled = !allReadOnly;
            this.butEditDropShipClient.Appearance.ForeColorDisabled = SystemColors.ControlText;

            if (allReadOnly)
            {
                //View mode only of grid
                this.gridParts.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
                this.gridParts.DisplayLayout.Override.AllowDelete = DefaultableBoolean.False;
                foreach (UltraGridColumn col in gridParts.DisplayLayout.Bands[0].Columns)
                {
                    // ActivateOnly lets cells be selected and copied but not edited.
                    col.CellActivation = Activation.ActivateOnly;
                }
                // In view mode the custom fields grid allows no adding, deleting or editing.
                this.gridCustomFields.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
                this.gridCustomFields.DisplayLayout.Override.AllowDelete = DefaultableBoolean.False;
                this.gridCustomFields.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.False;
            }
            else
            {
                // Restores the add row on top and row deletion. Delete may be switched off again
                // below for users without delete rights.
                this.gridParts.DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnTop;
                this.gridParts.DisplayLayout.Override.AllowDelete = DefaultableBoolean.True;

                foreach (UltraGridColumn c in this.gridParts.DisplayLayout.Bands[0].Columns)
                {
                    // Every column, the calculated ones included, is made editable here. Columns
                    // that must stay display only are reset after the loop.
                    c.CellActivation = Activation.AllowEdit;
                }
                // Received quantity and status stay display only even in edit mode. The loop above
                // makes every column editable, so these two must be set after it.
                this.gridParts.DisplayLayout.Bands[0].Columns["QuantityReceived"].CellActivation = Activation.ActivateOnly;
                this.gridParts.DisplayLayout.Bands[0].Columns["ReceivedStatus"].CellActivation = Activation.ActivateOnly;

                // Custom fields can be edited but not added or removed. The fields themselves come
                // from the prepared grid.
                this.gridCustomFields.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
                this.gridCustomFields.DisplayLayout.Override.AllowDelete = DefaultableBoolean.False;
                this.gridCustomFields.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.True;
            }

            //Users who may edit but not delete
            if (!allReadOnly && AyaBizUtils.Right("Object.PurchaseOrder") == SECURITY_READWRITE)
            {
                // Delete is both disabled and hidden for users with exactly read-write rights.
                this.mainFormToolbarManager.Tools["_BasicFormToolbar_Tool_Delete"].SharedProps.Enabled = false;
                this.mainFormToolbarManager.Tools["_BasicFormToolbar_Tool_Delete"].SharedProps.Visible = false;
                // Row deletion in the grid is blocked as well, overriding the setting made above.
                this.gridParts.DisplayLayout.Override.AllowDelete = DefaultableBoolean.False;
                // This return leaves readOnlyState as it was, so the next call with the same value
                // is not skipped.
                return;
            }

            // Recorded only when the method runs to the end, so later unforced calls with the same
            // value are skipped.
            this.readOnlyState = allReadOnly;
        }

        /// <summary>
        /// Shows the selected vendor's mail-to address and, on the next line, its primary contact's
        /// default contact info. With no vendor selected it returns and leaves the text as it was.
        /// </summary>
        private void updateVendorMailTo()
        {
            if (this.cbxVendorID.Value == null || (Guid)this.cbxVendorID.Value == Guid.Empty)
                return;

            // The vendor is fetched through GetItemNoMRU each time the selection changes.
            Vendor vendor = Vendor.GetItemNoMRU((Guid)this.cbxVendorID.Value);
            StringBuilder sb = new StringBuilder();
            sb.Append(vendor.MailToAddress.FullAddress);
            sb.Append("\r\n");
            sb.Append(vendor.GetPrimaryContactDefaultContactInfo());
            this.memVendorMailTo.Text = sb.ToString();
        }

        /// <summary>
        /// Same layout as the vendor box, using the drop ship client. With no client selected the
        /// text is left as it was.
        /// </summary>
        private void updateClientMailTo()
        {
            if (this.cbxDropShipClientID.Value == null || (Guid)this.cbxDropShipClientID.Value == Guid.Empty)
                return;

            Client client = Client.GetItemNoMRU((Guid)this.cbxDropShipClientID.Value);
            StringBuilder sb = new StringBuilder();
            sb.Append(client.MailToAddress.FullAddress);
            sb.Append("\r\n");
            sb.Append(client.GetPrimaryContactDefaultContactInfo());
            this.memClientMailTo.Text = sb.ToString();
        }

        #endregion

        #region Data binding and saving

        /// <summary>
        /// Binds the controls to the current purchaseOrder and attaches its broken-rules handler.
        /// It runs again whenever purchaseOrder is replaced.
        /// </summary>
        private void dataBind()
        {
            // formLoading stops the combo change handlers from reloading lists while the bindings
            // set their values.
            formLoading = true;
            // InitializeRow is switched off while bindings are built, so rows are not calculated
            // against a half-bound grid. It is switched back on at the end.
            this.gridParts.EventManager.SetEnabled(GridEventIds.InitializeRow, false);

            // Custom fields are prepared first, because the panel's visibility depends on the
            // result.
            initializeCustomFields();

            // The handler is attached to the current order's broken rules. dataBind runs again
            // after SaveOnly and newRecord, each time with the new order object.
            this.purchaseOrder.GetBrokenRulesCollection().ListChanged += new ListChangedEventHandler(brokenRules_ListChanged);

            // Each binding links a control property to a named property of the order. These names
            // must match the order's properties.
            Util.BindField(memNotes, "Text", purchaseOrder, "Notes");
            Util.BindField(memInvoicingNotes, "Text", purchaseOrder, "ReferenceNumber");
            Util.BindField(memVendorMemo, "Text", purchaseOrder, "VendorMemo");
            Util.BindField(cbxVendorID, "Value", purchaseOrder, "VendorID");
            Util.BindField(cbxDropShipClientID, "Value", purchaseOrder, "DropShipToClientID");
            Util.BindField(cbxProject, "Value", purchaseOrder, "ProjectID");
            // The grid's DataSource becomes the order's item list. New rows are added to that
            // list, and the grid shows them through the binding.
            Util.BindField(gridParts, "DataSource", purchaseOrder, "OrderItems");
            // The created and status-changed pickers hold the ordered date and the expected
            // receive date.
            Util.BindField(zzstatusCreatedByAction, "Value", purchaseOrder, "OrderedDate");
            Util.BindField(zzstatusChangedByAction, "Value", purchaseOrder, "ExpectedReceiveDate");

            // Called once directly so that broken rules present at load are shown before any
            // change.
            brokenRules_ListChanged(null, null);

            // The flag is cleared only after the bindings have set their values, so no reload runs
            // against a half-bound form.
            formLoading = false;
            this.gridParts.EventManager.SetEnabled(GridEventIds.InitializeRow, true);
        }

        /// <summary>
        /// Shows the order's current broken rules through errorProvider1. dataBind also calls it
        /// directly with null arguments.
        /// </summary>
        private void brokenRules_ListChanged(object sender, ListChangedEventArgs e)
        {
            Util.BrokenRuleFeedback(this, purchaseOrder, errorProvider1);
        }

        /// <summary>
        /// Returns true when the caller may go on, for example by closing, and false when the form
        /// should stay as it is. Some branches close the form or start a new record themselves.
        /// </summary>
        private bool saveSomething(RecordActionType action)
        {
            //Move focus off the grid so pending edits are posted
            this.labStatus.Focus();
            // Commits any pending cell edit into the bound items before the order's state is
            // checked.
            this.gridParts.UpdateData();

            switch (action)
            {
                case RecordActionType.DeleteAndExit:
                    // Anything but Yes keeps the form open and deletes nothing.
                    if (Util.PromptForDelete() != DialogResult.Yes)
                        return false;
                    try
                    {
                        // Deleted by ID. A failure is reported and the form stays open.
                        PurchaseOrder.DeleteItem(this.purchaseOrder.ID);
                    }
                    catch (Exception ex)
                    {
                        Util.ReportSQLError(ex);
                        return false;
                    }
                    // Set before Close so that Closing does not ask about saving an order that has
                    // been deleted.
                    closeMandatory = true;
                    this.Close();
                    // changesMade tells the opener that the list should be refreshed. It is set
                    // after Close, which runs the Closing handler with closeMandatory already
                    // true.
                    changesMade = true;
                    return true;

                case RecordActionType.SaveAndExit:
                    // A savable order has ApplyEdit called and is then saved. The result of Save
                    // is not kept, because the form closes.
                    if (this.purchaseOrder.IsSavable)
                    {
                        this.purchaseOrder.ApplyEdit();
                        this.purchaseOrder.Save();
                        closeMandatory = true;
                        changesMade = true;
                        this.Close();
                        return true;
                    }
                    if (this.purchaseOrder.IsDirty)
                    {
                        // An unsavable, dirty order can only be left by discarding the changes.
                        // Answering anything but Yes keeps the form open.
                        if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes)
                        {
                            closeMandatory = true;
                            this.Close();
                            return true;
                        }
                        return false;
                    }
                    // An order that is neither savable nor dirty has nothing to save, so the form
                    // just closes.
                    closeMandatory = true;
                    this.Close();
                    return true;

                // Saves if possible, then replaces the order with a new blank one in the same
                // form.
                case RecordActionType.SaveAndNew:
                    if (this.purchaseOrder.IsSavable)
                    {
                        this.purchaseOrder.ApplyEdit();
                        this.purchaseOrder.Save();
                        // newRecord binds the new order. changesMade is set afterwards so that the
                        // opener refreshes.
                        newRecord();
                        changesMade = true;
                        return true;
                    }
                    // An unsavable, dirty order starts a new record only if the user agrees to
                    // discard the changes.
                    if (this.purchaseOrder.IsDirty)
                    {
                        if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes)
                        {
                            newRecord();
                            return true;
                        }
                        return false;
                    }
                    // An order that is neither savable nor dirty moves straight to a new record.
                    newRecord();
                    return true;

                // Saves and keeps the form open on the saved order.
                case RecordActionType.SaveOnly:
                    if (this.purchaseOrder.IsSavable)
                    {
                        this.purchaseOrder.ApplyEdit();
                        // Save returns a new object, so it replaces the field and is bound again,
                        // as on the save prompt; the other save paths close or start a new record.
                        this.purchaseOrder = (PurchaseOrder)this.purchaseOrder.Save();
                        dataBind();
                        changesMade = true;
                        return true;
                    }
                    // SaveOnly returns true even when nothing was saved, because the order was not
                    // savable.
                    return true;

                // Used by Closing and before printing. A clean order needs no prompt.
                case RecordActionType.PromptToSave:
                    if (!this.purchaseOrder.IsDirty)
                        return true;
                    // Three answers are possible. Cancel stops the caller, No discards the
                    // changes, and Yes tries to save.
                    DialogResult dr = Util.PromptForSave();
                    if (dr == DialogResult.Cancel)
                        return false;
                    // Answering No discards the changes and lets the caller continue.
                    if (dr != DialogResult.Yes)
                        return true;
                    // A savable order is stored, and the form is bound to the returned object.
                    if (this.purchaseOrder.IsSavable)
                    {
                        this.purchaseOrder.ApplyEdit();
                        this.purchaseOrder = (PurchaseOrder)this.purchaseOrder.Save();
                        dataBind();
                        changesMade = true;
                        return true;
                    }
                    // For an unsavable order, Yes discards the changes and lets the caller go on.
                    // Any other answer keeps the form as it is.
                    if (this.purchaseOrder.IsDirty)
                    {
                        if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes)
                            return true;
                        return false;
                    }
                    return true;

                // Any other action type is refused.
                default:
                    return false;
            }
        }

        /// <summary>
        /// Creates a blank order and binds the form to it.
        /// </summary>
        private void newRecord()
        {
            try
            {
                // A failure to create the new order is shown in a message and the form keeps the
                // previous object.
                this.purchaseOrder = PurchaseOrder.NewItem();
                // Binding again attaches the broken-rules handler and custom fields for the new
                // object.
                dataBind();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + "\r\n" + ex.Source);
            }
        }

        #endregion

        #region Methods (events)

        private void memNotesClear(object sender, Infragistics.Win.UltraWinEditors.EditorButtonEventArgs e)
        {
            // The editor button on the created date clears the ordered date to DBNull.
            this.zzstatusCreatedByAction.Value = DBNull.Value;
        }

        /// <summary>
        /// Rebuilds the part list, the vendor mail-to text and the request tools for the newly
        /// selected vendor.
        /// </summary>
        private void cbxVendorID_SelectionChanged(object sender, System.EventArgs e)
        {
            // While binding sets the value, these reloads are skipped. Load calls them itself once
            // binding is done.
            if (!this.formLoading)
            {
                // The part list depends on the vendor, so it is rebuilt before rows are
                // recalculated.
                this.loadValueLists();
                this.updateVendorMailTo();
                // Gathers the new vendor's restock and work order requests, and sets the request
                // tools' visibility from them.
                this.setPartRequestIndicators();
            }
        }

        /// <summary>
        /// A drop ship client blocks part requests, so the request lists are gathered again after
        /// each change.
        /// </summary>
        private void cbxDropShipClientID_Changed(object sender, System.EventArgs e)
        {
            if (!this.formLoading)
            {
                this.updateClientMailTo();
                this.setPartRequestIndicators();
                // Focus moves off the combo so that the selected value is posted to the order.
                this.butEditDropShipClient.Focus();
            }
        }

        #endregion

        #region Parts Related

        /// <summary>
        /// Re-runs each row's calculation after data may have changed outside the grid, for example
        /// after a request dialog adds items.
        /// </summary>
        private void refreshPartRequestIndicators()
        {
            int rowCount = this.gridParts.Rows.Count;
            //update each rows from any change that a part request may have made
            if (rowCount > 0)
            {
                // Firing InitializeRow again recalculates part numbers and totals after a request
                // dialog may have changed items.
                foreach (UltraGridRow row in gridParts.Rows)
                {
                    //Force to refresh each row
                    row.Refresh(RefreshRow.FireInitializeRow);
                }
            }
        }

        /// <summary>
        /// Loads the restock and work order request lists for the selected vendor, or clears them,
        /// and sets the visibility of the two request tools from the result.
        /// </summary>
        private void setPartRequestIndicators()
        {
            //Requests can only be gathered for a not yet ordered, non drop ship order with a vendor
            if (this.purchaseOrder.Status != PurchaseOrderStatus.OpenNotYetOrdered
                || this.cbxVendorID.Value == null
                || (Guid)this.cbxVendorID.Value == Guid.Empty
                || (this.cbxDropShipClientID.Value != null && (Guid)this.cbxDropShipClientID.Value != Guid.Empty))
            {
                // Both lists are cleared, so both tools are hidden below.
                this.partsToRestock = null;
                this.partWorkorderItemRequestByVendor = null;
            }
            else
            {
                // Each list is loaded for the selected vendor's ID.
                this.partsToRestock = PartRestockRequiredByVendorList.GetList((Guid)this.cbxVendorID.Value);
                this.partWorkorderItemRequestByVendor = PartWorkorderItemRequestByVendorList.GetList((Guid)this.cbxVendorID.Value);
            }

            // For example, read-write rights, an OpenNotYetOrdered order and three restock entries
            // leave the tool visible. Zero entries, or rights below read-write, hide it.
            bool show = true;
            if (AyaBizUtils.Right("Object.PurchaseOrder") < SECURITY_READWRITE)
            {
                show = false;
            }
            if (this.partsToRestock == null || this.partsToRestock.Count == 0)
            {
                show = false;
            }
            // Statuses ordered after OpenNotYetOrdered hide the tools even when requests exist.
            if (show && this.purchaseOrder.Status > PurchaseOrderStatus.OpenNotYetOrdered)
            {
                show = false;
            }
            this.mainFormToolbarManager.Tools["ToolbarTool_MakeRequests"].SharedProps.Visible = show;

            // Work order item requests follow the same three rules as restock requests, using
            // their own list.
            bool showWorkorderItemRequests = true;
            if (AyaBizUtils.Right("Object.PurchaseOrder") < SECURITY_READWRITE)
            {
                showWorkorderItemRequests = false;
            }
            if (this.partWorkorderItemRequestByVendor == null || this.partWorkorderItemRequestByVendor.Count == 0)
            {
                showWorkorderItemRequests = false;
            }
            if (showWorkorderItemRequests && this.purchaseOrder.Status > PurchaseOrderStatus.OpenNotYetOrdered)
            {
                showWorkorderItemRequests = false;
            }
            this.mainFormToolbarManager.Tools["ToolbarTool_MakeWorkorderItemRequests"].SharedProps.Visible = showWorkorderItemRequests;
        }

        /// <summary>
        /// Sets up the parts grid after binding: overall options, the saved layout, hidden internal
        /// columns, formats, the calculated columns and the value lists.
        /// </summary>
        private void initializeGrid()
        {
            // Rows are not calculated while columns are still being added and configured.
            this.gridParts.EventManager.SetEnabled(GridEventIds.InitializeRow, false);

            // Summaries are offered by data type. WorkorderNumber gets summaries explicitly below.
            this.gridParts.DisplayLayout.Override.AllowRowSummaries = AllowRowSummaries.BasedOnDataType;
            // Clicking a header sorts by that single column.
            this.gridParts.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortSingle;
            this.gridParts.DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnTop;

            UltraGridBand band = this.gridParts.DisplayLayout.Bands[0];
            // Pre-localizes the band's columns under the PurchaseOrderItem key.
            Util.GridPreLocalize("PurchaseOrderItem", band);
            // The saved layout is applied before column settings, so the settings below override
            // it.
            Util.FetchGridLayout("PurchaseOrderInfoForm_1", "", this.gridParts);
            // Internal business object fields are hidden before the specific columns are set up
            // below.
            Util.GridHideEditableBizObjectInternalFields(this.gridParts);

            // Internal keys stay hidden, and the right-click column chooser also leaves them out.
            band.Columns["ID"].Hidden = true;
            band.Columns["SortOrder"].Hidden = true;
            band.Columns["WorkorderItemID"].Hidden = true;
            // Received quantity and status are display only in every mode.
            band.Columns["QuantityReceived"].CellActivation = Activation.ActivateOnly;
            band.Columns["ReceivedStatus"].CellActivation = Activation.ActivateOnly;
            // Summaries are allowed explicitly for the work order number column.
            band.Columns["WorkorderNumber"].AllowRowSummaries = AllowRowSummaries.True;
            // g29 shows decimal quantities without trailing zeros. For example, 2.50 shows as 2.5.
            band.Columns["QuantityOrdered"].Format = "g29";
            band.Columns["QuantityReceived"].Format = "g29";

            // The ID columns get object-name captions, because value lists show names in them.
            band.Columns["PartWarehouseID"].Header.Caption = Util._ControlText.GetLocalizedText("O.PartWarehouse");
            band.Columns["PartID"].Header.Caption = Util._ControlText.GetLocalizedText("O.Part");
            band.Columns["TaxCodeID"].Header.Caption = Util._ControlText.GetLocalizedText("O.TaxCode");
            // "c" formats the unit cost as currency, aligned to the right.
            band.Columns["PurchaseOrderCost"].Format = "c";
            band.Columns["PurchaseOrderCost"].CellAppearance.TextHAlign = HAlign.Right;

            //Unbound display only columns
            setupCalculatedColumn("PartManufacturerNumber", "Part.Label.ManufacturerNumber", typeof(string), false);
            setupCalculatedColumn("PartWholesalerNumber", "Part.Label.WholesalerNumber", typeof(string), false);
            setupCalculatedColumn("PartAlternativeWholesalerNumber", "Part.Label.AlternativeWholesalerNumber", typeof(string), false);
            // The tax and total columns are decimals shown as currency.
            setupCalculatedColumn("TaxAmountA", "PurchaseOrderItem.Label.TaxAAmount", typeof(decimal), true);
            setupCalculatedColumn("TaxAmountB", "PurchaseOrderItem.Label.TaxBAmount", typeof(decimal), true);
            setupCalculatedColumn("TotalItemCost", "PurchaseOrderItem.Label.LineTotal", typeof(decimal), true);
            setupCalculatedColumn("QtyTotalCost", "PurchaseOrderItem.Label.NetTotal", typeof(decimal), true);

            // Attaches the part, warehouse, tax code and user drop-downs, and fills partPickList
            // for the bound vendor.
            loadValueLists();
            // Text columns are made nullable after all columns exist, the calculated ones
            // included.
            Util.SetTextColumnsNullable(this.gridParts);

            // InitializeRow is turned back on. Load then refreshes every row.
            this.gridParts.EventManager.SetEnabled(GridEventIds.InitializeRow, true);
        }

        //Adds the column if missing, captions it and makes it display only
        private void setupCalculatedColumn(string key, string captionKey, Type dataType, bool currency)
        {
            // Each calculated column belongs to the grid's first band.
            UltraGridBand band = this.gridParts.DisplayLayout.Bands[0];
            // A layout fetched from storage may already include the column. In that case only its
            // caption is updated and no duplicate is added.
            if (band.Columns.Exists(key))
            {
                band.Columns[key].Header.Caption = Util._ControlText.GetLocalizedText(captionKey);
            }
            else
            {
                band.Columns.Add(key, Util._ControlText.GetLocalizedText(captionKey));
            }
            // The data type is set each time, so it overrides whatever the saved layout held.
            band.Columns[key].DataType = dataType;
            if (currency)
            {
                // Currency columns get the "c" format and right alignment, the same as the unit
                // cost.
                band.Columns[key].Format = "c";
                band.Columns[key].CellAppearance.TextHAlign = HAlign.Right;
            }
            // Calculated values are written by InitializeRow and cannot be edited by the user.
            band.Columns[key].CellActivation = Activation.ActivateOnly;
        }

        /// <summary>
        /// Rebuilds the part, warehouse, tax code and user drop-downs for the parts grid. With no
        /// vendor selected it only clears them.
        /// </summary>
        private void loadValueLists()
        {
            // Lists are rebuilt from scratch on each vendor change and on each toggle of the
            // invoice memo check.
            this.gridParts.DisplayLayout.ValueLists.Clear();

            //Nothing to offer until a vendor is selected
            if (this.cbxVendorID.Value == null || (Guid)this.cbxVendorID.Value == Guid.Empty)
                return;

            // The "Part" list is the one attached to the PartID column further down.
            Infragistics.Win.ValueList vlist = this.gridParts.DisplayLayout.ValueLists.Add("Part");
            // The full part list is fetched again on every rebuild, and InitializeRow reads part
            // numbers from it.
            this.partPickList = PartPickList.GetAllParts();
            Guid vendorID = (Guid)this.cbxVendorID.Value;
            // When there are no parts at all, the warning is shown but the empty list is still
            // attached.
            if (this.partPickList.Count == 0)
            {
                Util.PromptWithIconOKOnlyFromLocaleKey("PurchaseOrder.Label.Error.NoParts", MessageBoxIcon.Exclamation);
            }

            // A part is listed as this vendor's when the vendor is its wholesaler or alternative
            // wholesaler. For example, with vendor B selected, a part with wholesaler A and
            // alternative B is listed normally, while a part from A and C alone is listed greyed
            // only if the order already uses it.
            foreach (PartPickList.PartPickListInfo ppli in this.partPickList)
            {
                //Parts not from this vendor are only shown (grayed) when already on the order
                if (!this.showAllParts && ppli.WholeSalerID != vendorID && ppli.AlternativeWholeSalerID != vendorID)
                {
                    // The order's selected part list is called again for each part that is
                    // checked.
                    if (this.purchaseOrder.ListOfPartsSelected().Contains(ppli.ID))
                    {
                        Infragistics.Win.ValueListItem nvl = vlist.ValueListItems.Add(ppli.ID,
                            ppli.DisplayName(Util.GlobalSettings.DefaultPartDisplayFormat));
                        // Greyed text marks parts from another vendor that the order already uses,
                        // so those rows still show a name.
                        nvl.Appearance.ForeColor = SystemColors.GrayText;
                    }
                    // Parts from other vendors never reach the active check below.
                    continue;
                }

                // Inactive parts are listed only when already on the order.
                if (ppli.Active || this.purchaseOrder.ListOfPartsSelected().Contains(ppli.ID))
                {
                    vlist.ValueListItems.Add(ppli.ID,
                        ppli.DisplayName(Util.GlobalSettings.DefaultPartDisplayFormat));
                }
            }
            // Sorted by display text in ascending order.
            vlist.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending;
            gridParts.DisplayLayout.Bands[0].Columns["PartID"].ValueList = gridParts.DisplayLayout.ValueLists["Part"];
            // DropDownValidate limits entries to the list, and SuggestAppend completes typed text.
            gridParts.DisplayLayout.Bands[0].Columns["PartID"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
            gridParts.DisplayLayout.Bands[0].Columns["PartID"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;


            //Warehouses
            vlist = gridParts.DisplayLayout.ValueLists.Add("PartWarehouse");
            // Each warehouse and tax code list starts with an empty Guid entry meaning no
            // selection.
            GenericNVList genericNVList = GenericNVList.GetList("aPartWarehouse", "aID", "aName", true, false, true);
            vlist.ValueListItems.Add(System.Guid.Empty, Util.NoSelectionString);
            for (int i = 0; i < genericNVList.Count; i++)
            {
                // The list keys are converted to Guids, so they match the type of the bound ID
                // columns.
                vlist.ValueListItems.Add(new Guid(((System.Collections.DictionaryEntry)genericNVList.BindableList[i]).Key.ToString()),
                    ((System.Collections.DictionaryEntry)genericNVList.BindableList[i]).Value.ToString());
            }
            vlist.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending;
            gridParts.DisplayLayout.Bands[0].Columns["PartWarehouseID"].ValueList = gridParts.DisplayLayout.ValueLists["PartWarehouse"];
            gridParts.DisplayLayout.Bands[0].Columns["PartWarehouseID"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
            gridParts.DisplayLayout.Bands[0].Columns["PartWarehouseID"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;


            //TaxCode
            vlist = gridParts.DisplayLayout.ValueLists.Add("TaxCode");
            // Tax codes come from their own list. Only the grid's drop-down uses this one. Row
            // totals use the TaxCodeList loaded in Load.
            genericNVList = GenericNVList.GetList("aTaxCode", "aID", "aName", true, false, false);
            vlist.ValueListItems.Add(System.Guid.Empty, Util.NoSelectionString);
            for (int i = 0; i < genericNVList.Count; i++)
            {
                vlist.ValueListItems.Add(new Guid(((System.Collections.DictionaryEntry)genericNVList.BindableList[i]).Key.ToString()),
                    ((System.Collections.DictionaryEntry)genericNVList.BindableList[i]).Value.ToString());
            }
            vlist.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending;
            gridParts.DisplayLayout.Bands[0].Columns["TaxCodeID"].ValueList = gridParts.DisplayLayout.ValueLists["TaxCode"];
            gridParts.DisplayLayout.Bands[0].Columns["TaxCodeID"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
            gridParts.DisplayLayout.Bands[0].Columns["TaxCodeID"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;


            //Users who requested parts
            vlist = gridParts.DisplayLayout.ValueLists.Add("User");
            // Users who can appear as the requester on items raised from work orders.
            UserPickList users = UserPickList.GetList(true);
            vlist.ValueListItems.Add(System.Guid.Empty, Util.NoSelectionString);
            foreach (UserPickList.UserPickListInfo user in users)
            {
                vlist.ValueListItems.Add(user.ID, user.Name);
            }
            vlist.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending;
            // Requester names are shown only on rows from work orders, which InitializeRow makes
            // visible.
            gridParts.DisplayLayout.Bands[0].Columns["PartRequestedByID"].ValueList = gridParts.DisplayLayout.ValueLists["User"];
            gridParts.DisplayLayout.Bands[0].Columns["PartRequestedByID"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
            gridParts.DisplayLayout.Bands[0].Columns["PartRequestedByID"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
        }

        #endregion

        #region General utilities
        /// <summary>
        /// Fills the three combos, each with the order's current ID preselected. The vendor combo
        /// differs from the other two only in its last argument.
        /// </summary>
        private void loadCombos()
        {
            Util.FillGZComboBoxWithNameIDList("VendorPickList", this.cbxVendorID, true, this.purchaseOrder.VendorID, false);
            Util.FillGZComboBoxWithNameIDList("ClientPickList", this.cbxDropShipClientID, true, this.purchaseOrder.DropShipToClientID, true);
            Util.FillGZComboBoxWithNameIDList("ProjectPickList", this.cbxProject, true, this.purchaseOrder.ProjectID, true);
        }

        /// <summary>
        /// Fills the vendor combo on demand with the full vendor list, filtered so that only active
        /// non-shipper vendors appear, plus the order's current vendor.
        /// </summary>
        private void needMoreDataVendor()
        {
            // The list is cleared first, so repeated requests do not add duplicate entries.
            this.cbxVendorID.ClearList();
            VendorPickList full = VendorPickList.GetList();
            // Adding is wrapped in begin and end update calls.
            Util.ComboBeginUpdate(this.cbxVendorID);

            foreach(VendorPickList.VendorPickListInfo item in full)
            {
                // Active non-shipper vendors are offered. An inactive or shipper vendor appears
                // greyed only when it is the order's current vendor.
                if (item.Active == true && item.VendorType != VendorTypes.Shipper)
                {
                    this.cbxVendorID.Items.Add(item.ID, item.Name);
                    continue;
                }
                // Keeps the order's current vendor selectable, even when it is inactive or a
                // shipper.
                if (item.ID == this.purchaseOrder.VendorID)
                {
                    Infragistics.Win.ValueListItem nvl = this.cbxVendorID.Items.Add(item.ID, item.Name);
                    nvl.Appearance.ForeColor = SystemColors.GrayText;
                }
            }

            Util.ComboEndUpdate(this.cbxVendorID);
        }

        /// <summary>
        /// Refills the client combo with no preselection.
        /// </summary>
        private void needMoreDataDropShipClient()
        {
            Util.FillGZComboBoxWithNameIDList("ClientPickList", this.cbxDropShipClientID, false, System.Guid.Empty, true);
        }

        /// <summary>
        /// Refills the project combo with no preselection.
        /// </summary>
        private void needMoreDataProject()
        {
            Util.FillGZComboBoxWithNameIDList("ProjectPickList", this.cbxProject, false, System.Guid.Empty, true);
        }

        /// <summary>
        /// Opens the column chooser when the right mouse button is pressed over a band.
        /// </summary>
        private void gridParts_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
            {
                Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand = Util.BandRightClicked(this.gridParts, e);
                // Only a click that returns a band opens the chooser.
                if (ultraGridBand != null)
                {
                    UtilGridColumnSelector gridColumnSelector = new UtilGridColumnSelector();
                    // These internal columns are kept out of the column chooser.
                    gridColumnSelector.HideColumns.Add("ID", 0);
                    gridColumnSelector.HideColumns.Add("SortOrder", 0);
                    gridColumnSelector.HideColumns.Add("WorkorderItemID", 0);
                    gridColumnSelector.BandToEdit = ultraGridBand;
                    // Modal, owned by this form. Column changes are kept in the grid layout saved
                    // on close.
                    gridColumnSelector.ShowDialog(this);
                }
            }
        }

        /// <summary>
        /// Adds items through the order instead of the grid, and only once a part list is loaded.
        /// </summary>
        private void gridParts_OnBeforeRowInsert(object sender, BeforeRowInsertEventArgs e)
        {
            //No new row without parts to choose from
            if (partPickList == null || partPickList.Count == 0)
            {
                Util.PromptWithIconOKOnlyFromLocaleKey("PurchaseOrder.Label.Error.NoParts", MessageBoxIcon.Exclamation);
            }
            else
            {
                // The new item is added through the business object rather than the grid. The
                // grid's own insert is always cancelled below, and the bound list shows the added
                // row.
                this.purchaseOrder.OrderItems.Add(this.purchaseOrder);
            }

            //Cancel the event
            e.Cancel = true;

        }

        /// <summary>
        /// Sets cell visibility and locks for each row, then fills its part numbers and cost
        /// totals. Load and the request dialogs re-run it through refreshPartRequestIndicators.
        /// </summary>
        private void gridParts_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            //Items that came from a work order request show the work order and requester and are locked
            object workorderNumber = e.Row.Cells["WorkorderNumber"].Value;
            // A work order number of 0 or null marks an item added by hand. Only items raised from
            // a work order show the number and the requester.
            if (workorderNumber == null || (int)workorderNumber == 0)
            {
                // Only the cells are hidden; the columns themselves stay in the layout.
                e.Row.Cells["WorkorderNumber"].Hidden = true;
                e.Row.Cells["PartRequestedByID"].Hidden = true;
            }
            else
            {
                e.Row.Cells["WorkorderNumber"].Hidden = false;
                e.Row.Cells["PartRequestedByID"].Hidden = false;
                // Items raised from a work order are locked so that quantity, part and warehouse
                // stay as requested.
                e.Row.Cells["PartRequestedByID"].Activation = Activation.NoEdit;
                e.Row.Cells["WorkorderNumber"].Activation = Activation.NoEdit;
                e.Row.Cells["QuantityOrdered"].Activation = Activation.NoEdit;
                e.Row.Cells["PartWarehouseID"].Activation = Activation.NoEdit;
                e.Row.Cells["PartID"].Activation = Activation.NoEdit;
            }


            // Rows without a part get no part numbers and no totals.
            if (e.Row.Cells["PartID"].Value == null)
                return;
            // An empty Guid means no part has been chosen yet.
            if ((Guid)e.Row.Cells["PartID"].Value == System.Guid.Empty)
                return;

            // The row's part must be present in partPickList. That list is loaded by
            // loadValueLists and is only filled once a vendor is selected.
            PartPickList.PartPickListInfo ppli = this.partPickList[(Guid)e.Row.Cells["PartID"].Value];
            // The three manufacturer and wholesaler numbers are copied from the pick list into the
            // unbound columns.
            e.Row.Cells["PartManufacturerNumber"].Value = ppli.PartManufacturerNumber;
            e.Row.Cells["PartWholesalerNumber"].Value = ppli.PartWholesalerNumber;
            e.Row.Cells["PartAlternativeWholesalerNumber"].Value = ppli.PartAlternativeWholesalerNumber;

            //totals
            if (e.Row.Cells["QuantityOrdered"].Value == null)
                return;

            // Totals are only filled when both quantity and cost are present. Otherwise the
            // calculated cells keep whatever they held before.
            if (null != e.Row.Cells["PurchaseOrderCost"].Value)
            {
                // Line cost is quantity times unit cost. For example, 3 ordered at 10.00 gives
                // Cost 30.00. Taxes are then applied to this amount.
                decimal Cost = (decimal)e.Row.Cells["QuantityOrdered"].Value * (decimal)e.Row.Cells["PurchaseOrderCost"].Value;

                // Both taxes start at 0. A row with no tax code, or the empty Guid, shows zero tax
                // and a line total equal to its net cost.
                decimal tA = 0, tB = 0;
                if (null != e.Row.Cells["TaxCodeID"].Value && (Guid)e.Row.Cells["TaxCodeID"].Value != System.Guid.Empty)
                {
                    // The indexer is looked up by tax code ID. The list is loaded once in Load, so
                    // tax codes added while the form is open are not in it.
                    TaxCodeList.TaxCodeListInfo ti = this.taxCodeList[(Guid)e.Row.Cells["TaxCodeID"].Value];
                    // TaxA and TaxB are rates applied as multipliers to the line cost.
                    if (false == ti.TaxAExempt)
                    {
                        // Tax A is a rate applied to the line cost. For example, a rate of 0.05 on
                        // 30.00 gives tA 1.50. When the code is exempt from tax A, tA stays 0.
                        tA = ti.TaxA * Cost;
                    }
                    if (false == ti.TaxBExempt)
                    {
                        if (true == ti.TaxOnTax)
                        {
                            // With tax on tax, tax B is charged on cost plus tax A. For example,
                            // (30.00 + 1.50) * 0.07 = 2.205, so the line total is 33.705.
                            tB = (Cost + tA) * ti.TaxB;
                        }
                        else
                        {
                            // Without tax on tax, tax B is charged on the bare cost. For example,
                            // 30.00 * 0.07 = 2.10, so the line total is 33.60.
                            tB = ti.TaxB * Cost;
                        }
                    }
                }
                // For example, 3 at 10.00 with tax A exempt and a tax B rate of 0.07 with tax on
                // tax gives tA 0, tB (30.00 + 0) * 0.07 = 2.10, QtyTotalCost 30.00 and
                // TotalItemCost 32.10.
                e.Row.Cells["TaxAmountA"].Value = tA;
                e.Row.Cells["TaxAmountB"].Value = tB;
                e.Row.Cells["QtyTotalCost"].Value = Cost;
                e.Row.Cells["TotalItemCost"].Value = Cost + tA + tB;
            }

        }

        /// <summary>
        /// For example, a summary on a column formatted "c" gets the display format "{0:c}".
        /// </summary>
        private void gridParts_SummaryValueChanged(object sender, SummaryValueChangedEventArgs e)
        {
            // The summary uses the same format as its source column, so currency totals display as
            // currency.
            e.SummaryValue.SummarySettings.DisplayFormat = "{0:" + e.SummaryValue.SummarySettings.SourceColumn.Format + "}";
        }


        #endregion

        #region Custom fields

        /// <summary>
        /// Prepares the custom fields grid for purchase orders and shows or hides its panel from
        /// the result.
        /// </summary>
        private void initializeCustomFields()
        {
            // The custom field panel is shown only when the grid reports visible fields. The
            // resize handler uses the same flag to split the width.
            this.CustomFieldVisible = Util.PrepareCustomFieldsGrid("PurchaseOrder", this.gridCustomFields);
            if (this.CustomFieldVisible)
            {
                this.pnlCustomFields.Visible = true;
                // Loads this order's custom field values into the prepared grid.
                Util.GridFromCustomFields(this.purchaseOrder, this.gridCustomFields);
                return;
            }
            this.pnlCustomFields.Visible = false;
        }

        /// <summary>
        /// Writes all custom field cells back to the order after each edit, so the order becomes
        /// dirty and takes part in the save prompt.
        /// </summary>
        private void gridCustomFields_AfterCellUpdate(object sender, CellEventArgs e)
        {
            Util.GridToCustomFields(this.purchaseOrder, this.gridCustomFields);
        }

        #endregion

        #region Cross Form Events

        /// <summary>
        /// Recomputes the panel widths and heights, and the label and editor columns in the notes
        /// panel, whenever the form is resized.
        /// </summary>
        private void PurchaseOrderInfoForm_SizeChanged(object sender, System.EventArgs e)
        {
            //size the left/right pieces, adapt to form size

            //Handle width
            int panelWidth = 0;
            // The top panels get two thirds of the client height and the parts panel about one
            // third. For example, a height of 600 gives top panels of 400 and a parts panel of 600
            // / 3 - 40 = 160.
            int topPanelHeight = this.DisplayRectangle.Height / 3 * 2;
            if (false == this.CustomFieldVisible)
            {
                // Without custom fields the width is split in half between the left and middle
                // panels. For example, 900 gives 450 each. With custom fields it is split in
                // thirds, 300 each, and the custom field panel takes the third share.
                panelWidth = this.DisplayRectangle.Width / 2;
            }
            else
            {
                panelWidth = this.DisplayRectangle.Width / 3;
            }


            // The left and middle panels always get the same width.
            this.pnlLeft.Width = panelWidth;
            this.pnlMiddle.Width = panelWidth;

            if (true == this.CustomFieldVisible)
                this.pnlCustomFields.Width = panelWidth;

            this.pnlLeft.Height = topPanelHeight;
            this.pnlMiddle.Height = topPanelHeight;
            // The custom fields panel gets the same height even when it is hidden.
            this.pnlCustomFields.Height = topPanelHeight;

            //Parts
            this.pnlParts.Height = this.DisplayRectangle.Height / 3 - 40;

            //Label column and editor column widths in the middle panel
            int leftSectionWidth = this.pnlLeft.Width / 3;
            int memoColumnWidth = this.pnlLeft.Width - leftSectionWidth;
            memoColumnWidth = memoColumnWidth - 16; //spacer between columns
            int memoColumnOffset = 16;
            memoColumnWidth = memoColumnWidth - 8;

            // The three labels and editors in the middle panel, for created, status changed and
            // invoicing notes, share the same column layout.
            this.ultraLabel7.Width = leftSectionWidth - memoColumnOffset;
            this.zzstatusCreatedByAction.Left = leftSectionWidth + 8;
            this.zzstatusCreatedByAction.Width = memoColumnWidth;
            this.ultraLabel4.Width = leftSectionWidth - memoColumnOffset;
            this.zzstatusChangedByAction.Left = leftSectionWidth + 8;
            this.zzstatusChangedByAction.Width = memoColumnWidth;
            this.ultraLabel6.Width = leftSectionWidth - memoColumnOffset;
            this.memInvoicingNotes.Left = leftSectionWidth + 8;
            this.memInvoicingNotes.Width = memoColumnWidth;
        }

        /// <summary>
        /// Switches the part drop-down between parts from every vendor and this vendor's parts,
        /// then rebuilds it.
        /// </summary>
        private void chkInvoiceMemo_BeforeCheckStateChanged(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // The value is read before the check state changes, so showAllParts takes the state
            // the box is about to have.
            this.showAllParts = !chkInvoiceMemo.Checked;
            // Rebuilding clears every value list, so the warehouse, tax code and user lists are
            // reloaded as well.
            this.loadValueLists();
        }

        private void gridParts_ClickCellButton(object sender, CellEventArgs e)
        {
            // Other cell buttons do nothing here.
            if (e.Cell.Column.Key == "Action")
            {
                // The Action column holds the delete button that Load adds.
                gridParts.DisplayLayout.ActiveRow.Delete();
            }
        }
        #endregion

        #region KeyPress
        /// <summary>
        /// Lets the shared hot key handling close the form, but only for keys pressed together with
        /// a modifier.
        /// </summary>
        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
            Keys modifiers = Control.ModifierKeys;
            // Keys pressed without modifiers go straight to the base handling. Only combinations
            // with a modifier are checked for the escape hot key.
            if (modifiers == Keys.None)
            {
                return base.ProcessCmdKey(ref msg, keyData);
            }
            // Close runs through Closing, so a dirty order is still offered for saving.
            if (Util.HotKeys(keyData) == HotKeyAction.CloseForm)
            {
                this.Close();
                return true;
            }
            return base.ProcessCmdKey(ref msg, keyData);
        }

        #endregion
    }
}
