/*
 * Declares the controls and state that the other parts of WorkorderForm share, with the
 * constructor and Dispose that bracket the form's life. The constructor has InitializeComponent
 * create the controls, and Dispose releases the designer's component container before the form
 * itself. The grid layout handlers read the pick-list caches to build their drop-down lists and
 * check workorder for what may be edited. New rows go into currentWorkorderItem and set
 * m_ChangesMade. The layout-completed flags keep each grid's one-time setup from running again.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
    // The form's constructor, Dispose and field declarations, which no file of the form held.
    // Control fields take the types their designer method InitializeComponent() creates them with; the other
    // fields take the types the form's code assigns and reads.
    public partial class WorkorderForm : System.Windows.Forms.Form
    {
        #region Designer controls
        /// <summary>
        /// Container for the designer's non-control components; Dispose releases it, and it stays
        /// null if nothing is ever assigned to it.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel panelHeader;
        private System.Windows.Forms.Panel panelService;
        private System.Windows.Forms.Panel panelQuote;
        private System.Windows.Forms.Panel panelPreventiveMaintenance;
        private System.Windows.Forms.Panel panelItems;
        private System.Windows.Forms.Panel panelLabor;
        private System.Windows.Forms.Panel panelParts;
        /// <summary>
        /// ultraGrid1_EditorResizing reads this panel's current width and height each time a cell
        /// editor opens, so resizing the panel changes the editor's limits on the next edit.
        /// </summary>
        private System.Windows.Forms.Panel panelExpenses;
        private System.Windows.Forms.Panel panelOutsideService;
        private System.Windows.Forms.Panel panelScheduledUsers;
        private System.Windows.Forms.Panel panelTasks;
        private System.Windows.Forms.Panel panelTravel;
        private System.Windows.Forms.Panel panelUnit;
        private System.Windows.Forms.Panel panelButtons;
        private System.Windows.Forms.Panel panelHeaderLeft;
        private System.Windows.Forms.Panel panelHeaderMiddle;
        private System.Windows.Forms.Panel panelHeaderRight;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor bws;
        private Infragistics.Win.Misc.UltraButton btnClientInfo;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor bwu;
        private Infragistics.Win.Misc.UltraLabel bwv;
        private Infragistics.Win.Misc.UltraLabel bww;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor bwx;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor bwy;
        private Infragistics.Win.Misc.UltraLabel bwz;
        private GARRATO.WinForm.Controls.GZUltraComboEditor cmbProject;
        private Infragistics.Win.Misc.UltraButton btnProjectEdit;
        private GARRATO.WinForm.Controls.GZUltraComboEditor cmbCategory;
        private Infragistics.Win.Misc.UltraButton btnCategoryList;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor bxe;
        private System.Windows.Forms.Panel panelServiceLeft;
        private System.Windows.Forms.Panel panelServiceMiddle;
        private System.Windows.Forms.Panel panelServiceRight;
        private GARRATO.WinForm.Controls.GZUltraComboEditor cmbServiceStatus;
        private Infragistics.Win.Misc.UltraButton btnServiceStatusList;
        private Infragistics.Win.Misc.UltraLabel bxk;
        private GARRATO.WinForm.Controls.GZDateTimePicker bxl;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor bxm;
        private Infragistics.Win.Misc.UltraLabel bxn;
        private System.Windows.Forms.Panel panelCustomFields;
        private Infragistics.Win.UltraWinGrid.UltraGrid gridItems;
        private Infragistics.Win.Misc.UltraButton btnLaborPanel;
        private Infragistics.Win.Misc.UltraButton btnUnitPanel;
        private Infragistics.Win.Misc.UltraButton btnPartsPanel;
        private Infragistics.Win.Misc.UltraButton btnTravelPanel;
        private Infragistics.Win.Misc.UltraButton btnScheduledUsersPanel;
        private Infragistics.Win.Misc.UltraButton btnTasksPanel;
        private Infragistics.Win.Misc.UltraButton btnExpensesPanel;
        private Infragistics.Win.Misc.UltraButton btnOutsideServicePanel;
        /// <summary>
        /// PrepareCustomFieldsGrid sets its visibility on each call, showing it only when custom
        /// fields are assigned to work order items.
        /// </summary>
        private Infragistics.Win.Misc.UltraButton btnSortCustomFields;
        private System.Windows.Forms.Splitter splitter;
        private System.Windows.Forms.Panel panelMain;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaLeft;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaRight;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaTop;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaBottom;
        /// <summary>
        /// Toolbars manager whose bars dock in the four dock areas declared just above.
        /// </summary>
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager utmGarroNex;
        private System.Windows.Forms.ErrorProvider errorProvider;
        private System.Windows.Forms.CheckBox byh;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor byi;
        private System.Windows.Forms.Panel panelQuoteLeft;
        private System.Windows.Forms.Panel panelQuoteMiddle;
        private System.Windows.Forms.Panel panelQuoteRight;
        private GARRATO.WinForm.Controls.GZDateTimePicker bym;
        private GARRATO.WinForm.Controls.GZDateTimePicker byn;
        private GARRATO.WinForm.Controls.GZDateTimePicker byo;
        private GARRATO.WinForm.Controls.GZDateTimePicker byp;
        private GARRATO.WinForm.Controls.GZUltraComboEditor cmbPreparedBy;
        private Infragistics.Win.UltraWinGrid.UltraGrid gridLabor;
        private GARRATO.WinForm.Controls.GZUltraComboEditor cmbUnit;
        private Infragistics.Win.Misc.UltraButton btnUnitEdit;
        private GARRATO.WinForm.Controls.GZUltraComboEditor cmbUnitServiceType;
        private Infragistics.Win.Misc.UltraButton btnUnitServiceTypeList;
        private Infragistics.Win.UltraWinGrid.UltraGrid gridTravel;
        private GARRATO.WinForm.Controls.GZDateTimePicker gridDatePicker;
        private Infragistics.Win.UltraWinGrid.UltraGrid gridParts;
        private Infragistics.Win.UltraWinGrid.UltraGrid gridScheduledUsers;
        /// <summary>
        /// The expenses grid. Its layout handler shows a fixed set of expense columns and gives
        /// UserID and ExpenseType validating drop-downs. While the work order is open, new rows go
        /// through the current item's Expenses collection.
        /// </summary>
        private Infragistics.Win.UltraWinGrid.UltraGrid ultraGrid1;
        private System.Windows.Forms.Panel panelOutsideServiceLeft;
        private System.Windows.Forms.Panel panelOutsideServiceMiddle;
        private System.Windows.Forms.Panel panelOutsideServiceRight;
        private Infragistics.Win.Misc.UltraLabel bze;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor bzf;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor bzg;
        private Infragistics.Win.Misc.UltraLabel bzh;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor bzi;
        private Infragistics.Win.Misc.UltraLabel bzj;
        private Infragistics.Win.UltraWinEditors.UltraCurrencyEditor bzk;
        private Infragistics.Win.Misc.UltraLabel bzl;
        private Infragistics.Win.UltraWinEditors.UltraCurrencyEditor bzm;
        private Infragistics.Win.Misc.UltraLabel bzn;
        private Infragistics.Win.UltraWinEditors.UltraCurrencyEditor bzo;
        private Infragistics.Win.Misc.UltraLabel bzp;
        private Infragistics.Win.UltraWinEditors.UltraCurrencyEditor bzq;
        private Infragistics.Win.Misc.UltraLabel bzr;
        private GARRATO.WinForm.Controls.GZUltraComboEditor cmbVendorSentTo;
        private Infragistics.Win.Misc.UltraButton btnVendorSentToEdit;
        private GARRATO.WinForm.Controls.GZUltraComboEditor cmbVendorSentVia;
        private Infragistics.Win.Misc.UltraButton btnVendorSentViaEdit;
        private Infragistics.Win.Misc.UltraLabel bzw;
        private GARRATO.WinForm.Controls.GZDateTimePicker bzx;
        private Infragistics.Win.Misc.UltraLabel bzy;
        private GARRATO.WinForm.Controls.GZDateTimePicker bzz;
        private Infragistics.Win.Misc.UltraLabel caa;
        private GARRATO.WinForm.Controls.GZDateTimePicker cab;
        /// <summary>
        /// Filled from currentWorkorderItem's custom fields and written back to them; each cell
        /// update copies the whole grid back.
        /// </summary>
        private Infragistics.Win.UltraWinGrid.UltraGrid ultraGridCustomFields;
        private System.Windows.Forms.Panel panelTaskGroup;
        /// <summary>
        /// The tasks grid: no add row, only the completion type and task columns visible, and each
        /// row coloured by its completion type.
        /// </summary>
        private Infragistics.Win.UltraWinGrid.UltraGrid tasksugrid;
        /// <summary>
        /// Holds a task group's Guid or null. btnAddTaskGroup_Click treats null and Guid.Empty
        /// alike and opens the group dialog on a new group, provided the user's right allows it.
        /// </summary>
        private GARRATO.WinForm.Controls.GZUltraComboEditor cmbTaskGroup;
        private Infragistics.Win.Misc.UltraButton btnAddTaskGroup;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkServiceCompleted;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkClosed;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor caj;
        private Infragistics.Win.Misc.UltraLabel cak;
        private Infragistics.Win.Misc.UltraLabel cal;
        private Infragistics.Win.Misc.UltraLabel cam;
        private Infragistics.Win.Misc.UltraLabel can;
        private Infragistics.Win.Misc.UltraLabel cao;
        private Infragistics.Win.Misc.UltraLabel cap;
        private Infragistics.Win.UltraWinGrid.UltraGrid gridPartRequests;
        private Infragistics.Win.Misc.UltraLabel car;
        private GARRATO.WinForm.Controls.GZDateTimePicker cas;
        private Infragistics.Win.Misc.UltraButton btnLoansPanel;
        private System.Windows.Forms.Panel panelLoans;
        private Infragistics.Win.UltraWinGrid.UltraGrid gridLoans;
        private GARRATO.WinForm.Controls.GZUltraComboEditor cmbQuoteStatus;
        private Infragistics.Win.Misc.UltraLabel cax;
        private System.Windows.Forms.Panel panelPreventiveMaintenanceLeft;
        private System.Windows.Forms.Panel panelPreventiveMaintenanceRight;
        private Infragistics.Win.Misc.UltraLabel cba;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cbb;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor cbc;
        private Infragistics.Win.Misc.UltraLabel cbd;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cbe;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor cbf;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbg;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cmbDayOfWeek;
        private Infragistics.Win.Misc.UltraLabel cbi;
        private GARRATO.WinForm.Controls.GZDateTimePicker cbj;
        private Infragistics.Win.Misc.UltraLabel cbk;
        private GARRATO.WinForm.Controls.GZDateTimePicker cbl;
        private GARRATO.WinForm.Controls.GZUltraComboEditor cmbPMStatus;
        private Infragistics.Win.Misc.UltraButton btnPMStatusList;
        private System.Windows.Forms.Panel panelPreventiveMaintenanceMiddle;
        private Infragistics.Win.Misc.UltraLabel cbp;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor cbq;
        private Infragistics.Win.Misc.UltraLabel cbr;
        private System.Windows.Forms.HelpProvider helpProvider;
        private Infragistics.Win.UltraWinToolTip.UltraToolTipManager toolTipManager;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor cbu;
        private Infragistics.Win.Misc.UltraLabel cbv;
        private Infragistics.Win.Misc.UltraLabel cbw;
        private GARRATO.WinForm.Controls.GZUltraComboEditor cmbRegion;
        private Infragistics.Win.Misc.UltraLabel lblRegion;
        private System.Windows.Forms.Label lblParts;
        private System.Windows.Forms.Button btnNewPart;
        private System.Windows.Forms.Button btnRefreshParts;
        private System.Windows.Forms.Panel panelPartsToolbar;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkClosedReadOnly;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cce;
        #endregion

        #region Form state
        private TypeAndID bankableResolved;                  // bankable object the work order resolves to
        private ToolTip toolTip1 = new ToolTip();            // broken-rules tooltip of the grids
        private bool m_closingWithoutPrompt;                 // closing without the save prompt
        private bool ccl;
        private bool ccm;                                    // bindings done
        private Infragistics.Win.ControlContainerEditor gridDateEditor; // date editor of the loan grid
        private bool m_panelsSized;
        private string hiddenControlsKey = "";               // database key of the hidden controls
        private bool m_hideButtonsShowing;                   // hide/unhide buttons are showing
        private List<Button> hideButtons;                    // hide/unhide buttons
        private PriorityPickList prioritycache;
        private UnitPickList unitcache;
        private RatePickList ratecache;
        private PartPickList partcache;
        /// <summary>
        /// Scheduleable users for the expenses grid's tech list. Active users are listed, and an
        /// inactive one is added back in gray only when some expense row on the work order still
        /// carries that user's ID.
        /// </summary>
        private UserListScheduleable usercache;
        private UserPickList userpickcache;
        /// <summary>
        /// Tax codes for the ExpenseType list; every entry is listed, and inactive ones are drawn
        /// in gray.
        /// </summary>
        private TaxCodeList taxcodecache;
        private VendorPickList vendorcache;
        /// <summary>
        /// Tasks for the TaskID list, also looked up by ID for tasks that a row carries but the
        /// active list lacks; btnAddTaskGroup_Click reloads it after the group dialog closes.
        /// </summary>
        private TaskPickList taskcache;
        private LoanItemPickList loanitemcache;
        private PartWarehousePickList warehousecache;
        private WorkorderItemTypePickList itemtypecache;
        private List<Guid> userValidWarehouseIDs;            // warehouses the user may use
        private System.Windows.Forms.Panel cdh;
        private bool m_settingChecks;                        // blocks re-entry of the checkbox handlers
        /// <summary>
        /// New expense and task rows are added to this item's collections, and the custom fields
        /// grid reads from it and writes to it, so it has to be set before those grids are used.
        /// </summary>
        private WorkorderItem currentWorkorderItem;          // the work order item being edited
        private RootObjectTypes m_goTo = RootObjectTypes.Workorder;
        private Guid m_goToWorkorderItemID = Guid.Empty;
        private Guid m_goToWorkorderItemSubItemID = Guid.Empty;
        /// <summary>
        /// Its Closed and ServiceCompleted flags decide whether an expense row insert goes through
        /// the business collection. Its IsWorkorderItemChildEditable and
        /// IsWorkorderItemChildDeletable results set the access on the expenses and tasks grids.
        /// </summary>
        private Workorder workorder;                         // the work order being edited
        /// <summary>
        /// Set to true by expense row inserts, text edits and selecting a task group.
        /// </summary>
        private bool m_ChangesMade;                          // changes made
        private bool m_laborLayoutCompleted;                 // layout of each grid done once
        private string bankBalanceTooltip;                   // bank balance tooltip
        private bool m_travelLayoutCompleted;
        private bool m_partsLayoutCompleted;
        private bool m_partListRefreshed;
        private bool m_scheduledUsersLayoutCompleted;
        /// <summary>
        /// Set at the end of UltraGrid1_InitializeLayout; while it is true, later InitializeLayout
        /// events skip the column, value list and access setup.
        /// </summary>
        private bool m_expensesLayoutCompleted;
        /// <summary>
        /// The same guard for tasksugrid_InitializeLayout.
        /// </summary>
        private bool m_tasksLayoutCompleted;
        private string tbChecklistToolbarTarget = "";        // key of the visible context toolbar
        private bool m_partRequestsLayoutCompleted;
        /// <summary>
        /// Holds the result of Util.PrepareCustomFieldsGrid from the last PrepareCustomFieldsGrid
        /// call.
        /// </summary>
        private bool m_hasAssignedCustomFields;              // the custom fields grid has fields to show
        private bool m_loansLayoutCompleted;
        #endregion

        /// <summary>
        /// Field initializers such as toolTip1 and hiddenControlsKey run before this body, so those
        /// fields already exist when InitializeComponent runs.
        /// </summary>
        public WorkorderForm()
        {
            InitializeComponent();
        }

        /// <summary>
        /// disposing is true when called through Dispose() and false from the finalizer, and
        /// managed objects such as components are released only in the first case. base.Dispose
        /// runs in both cases, after the container.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // components is null when nothing was assigned to it, so this check keeps Dispose from
            // being called on null.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
