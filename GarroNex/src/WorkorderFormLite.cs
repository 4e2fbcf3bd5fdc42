/*
 * Declares a Windows Forms form for a work order, holding as fields its Infragistics panels,
 * editors, grids, labels and toolbar dock areas, plus business objects such as the work order, its
 * current item and a set of pick lists. The constructor builds the controls through
 * InitializeComponent and Dispose tears them down. The boolean flags and object references
 * declared here are shared state for the form's members, not per-call values.
 */
namespace GarroNex {
    using System;
    using System.Windows.Forms;
    using GARRATO.GarroNex.BLL;
    using GARRATO.WinForm.Controls;
    using Infragistics.Win;
    using Infragistics.Win.Misc;
    using Infragistics.Win.UltraWinEditors;
    using Infragistics.Win.UltraWinGrid;
    using Infragistics.Win.UltraWinToolbars;
    using Infragistics.Win.UltraWinToolTip;

    public partial class WorkorderFormLite : Form {

        private Panel panel1;
        private Panel panel2;
        private Panel panel3;
        private Panel panel4;
        private Panel panel5;
        private Panel panel6;
        private UltraTextEditor textEditor1;
        private UltraButton ultraButton1;
        private UltraTextEditor textEditor2;
        private UltraLabel label1;
        private UltraLabel label2;
        private UltraTextEditor textEditor3;
        private UltraTextEditor textEditor4;
        private UltraLabel label3;
        private GZUltraComboEditor comboEditor1;
        private UltraButton ultraButton2;
        private UltraCheckEditor checkEditor1;
        private Panel panel7;
        private Panel panel8;
        private Panel panel9;
        private GZUltraComboEditor comboEditor2;
        private UltraButton ultraButton3;
        private UltraTextEditor textEditor5;
        private UltraLabel label4;
        private UltraGrid grid1;
        private Panel panel10;
        private UltraToolbarsDockArea toolbarsDockArea1;
        private UltraToolbarsDockArea toolbarsDockArea2;
        private UltraToolbarsDockArea toolbarsDockArea3;
        private UltraToolbarsDockArea toolbarsDockArea4;
        private UltraToolbarsManager toolbarsManager;
        private CheckBox checkBox1;
        private GZDateTimePicker dateTimePicker1;
        private UltraCheckEditor checkEditor2;
        private UltraCheckEditor checkEditor3;
        private UltraTextEditor textEditor6;
        private UltraLabel label5;
        private UltraToolTipManager toolTipManager;
        private UltraTextEditor textEditor7;
        private UltraLabel label6;
        private UltraLabel label7;
        private GZUltraComboEditor comboEditor3;
        private UltraLabel label8;
        private UltraCheckEditor checkEditor4;
        private Panel panel11;
        private UltraGrid grid2;
        private Panel panel12;
        private global::System.Windows.Forms.Label formsLabel1;
        private global::System.Windows.Forms.Button formsButton1;
        private global::System.Windows.Forms.Button formsButton2;
        private UltraGrid grid3;
        private UltraGrid grid4;
        private UltraLabel label9;
        private GZDateTimePicker dateTimePicker2;
        private WorkorderUpdated workorderUpdated;
        private TypeAndID typeAndId;
        /// <summary>
        /// Form-wide state flags; like every bool field they start false until some member sets
        /// them.
        /// </summary>
        private bool m_closingWithoutPrompt;
        private bool m_readOnlyApplied;
        private bool m_partAddedByBarcode;
        private bool flag4;
        private ControlContainerEditor containerEditor;
        private bool flag5;
        /// <summary>
        /// Pick-list objects from the business layer, kept as form fields; each is null until
        /// assigned.
        /// </summary>
        private PriorityPickList priorityList;
        private UnitPickList unitList;
        private RatePickList rateList;
        private PartPickList partList;
        private UserListScheduleable scheduleableUserList;
        private UserPickList userList;
        private TaxCodeList taxCodeList;
        private VendorPickList vendorList;
        private TaskPickList taskList;
        private LoanItemPickList loanItemList;
        private PartWarehousePickList warehouseList;
        private WorkorderItemTypePickList workorderItemTypeList;
        private Panel pnlCurrentPanel;
        private bool m_updating;
        /// <summary>
        /// The work order and its current item are held as references shared by the form's members;
        /// both are null until assigned.
        /// </summary>
        private WorkorderItem workorderItem;
        private Workorder workorder;
        private bool m_ChangesMade;
        private bool m_laborLayoutCompleted;
        private bool m_partsLayoutCompleted;
        private bool m_scheduledUsersLayoutCompleted;
        /// <summary>
        /// Created together with the form, unlike the control fields above, which stay null until
        /// assigned.
        /// </summary>
        private ToolTip toolTip = new ToolTip();
        /// <summary>
        /// Defaults the form's root object type to Workorder before the constructor body runs.
        /// </summary>
        private RootObjectTypes rootObjectType = RootObjectTypes.Workorder;
        private Guid m_goToWorkorderItemID = System.Guid.Empty;
        private Guid m_goToWorkorderItemSubItemID = System.Guid.Empty;
        private string tbChecklistToolbarTarget = "";

        /// <summary>
        /// Field initializers run before this body, so toolTip, rootObjectType and the Guid fields
        /// already hold their initial values when InitializeComponent is called.
        /// </summary>
        public WorkorderFormLite() {
            this.InitializeComponent();
        }

        /// <summary>
        /// The components container is disposed only on explicit disposal (disposing true), because
        /// during finalization the managed objects it holds must not be touched.
        /// </summary>
        protected override void Dispose(bool disposing) {
            if (disposing && this.components != null) {
                this.components.Dispose();
            }
            // Any exception from the base Form disposal is caught and discarded, so Dispose
            // returns normally even if that teardown throws.
            try {
                base.Dispose(disposing);
            } catch {
            }
        }
    }
}
