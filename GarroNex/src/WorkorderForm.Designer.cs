namespace GarroNex
{
    public partial class WorkorderForm : System.Windows.Forms.Form
    {
        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance UAC = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UAD = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UAE = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UAF = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UAG = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UAH = new Infragistics.Win.Appearance();
            Infragistics.Win.ValueListItem UAI = new Infragistics.Win.ValueListItem();
            Infragistics.Win.Appearance UAJ = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UAK = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UAL = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UAM = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UAN = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UAO = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UAP = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UAQ = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UAR = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UAS = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UAT = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinEditors.EditorButton UAU = new Infragistics.Win.UltraWinEditors.EditorButton();
            Infragistics.Win.Appearance UAV = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UAW = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UAX = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UAY = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UAZ = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UBA = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UBB = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UBC = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UBD = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UBE = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UBF = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UBG = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UBH = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UBI = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UBJ = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UFA = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UFB = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.UltraToolbar UBK = new Infragistics.Win.UltraWinToolbars.UltraToolbar(global::A.W.A(31590));
            Infragistics.Win.UltraWinToolbars.PopupMenuTool UBL = new Infragistics.Win.UltraWinToolbars.PopupMenuTool(global::A.W.A(4691));
            Infragistics.Win.UltraWinToolbars.ButtonTool UBM = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(4730));
            Infragistics.Win.UltraWinToolbars.ButtonTool UBN = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(4777));
            Infragistics.Win.UltraWinToolbars.ButtonTool UBO = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(4828));
            Infragistics.Win.UltraWinToolbars.ButtonTool UBP = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(1468));
            Infragistics.Win.UltraWinToolbars.ButtonTool UBQ = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(4855));
            Infragistics.Win.UltraWinToolbars.ButtonTool UBR = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(4920));
            Infragistics.Win.UltraWinToolbars.ButtonTool UBS = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(7021));
            Infragistics.Win.UltraWinToolbars.ButtonTool UBT = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(5012));
            Infragistics.Win.UltraWinToolbars.ButtonTool UBU = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(31633));
            Infragistics.Win.UltraWinToolbars.ButtonTool UBV = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(5049));
            Infragistics.Win.UltraWinToolbars.ButtonTool UBW = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(5090));
            Infragistics.Win.UltraWinToolbars.ButtonTool UBX = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(172643));
            Infragistics.Win.UltraWinToolbars.UltraToolbar UBY = new Infragistics.Win.UltraWinToolbars.UltraToolbar(global::A.W.A(31698));
            Infragistics.Win.UltraWinToolbars.ButtonTool UBZ = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(31739));
            Infragistics.Win.UltraWinToolbars.ButtonTool UCA = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(31802));
            Infragistics.Win.UltraWinToolbars.ButtonTool UCB = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(31861));
            Infragistics.Win.UltraWinToolbars.ButtonTool UCC = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(172690));
            Infragistics.Win.UltraWinToolbars.ButtonTool UCD = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(172779));
            Infragistics.Win.UltraWinToolbars.ButtonTool UCE = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(172868));
            Infragistics.Win.UltraWinToolbars.ButtonTool UCF = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(1468));
            Infragistics.Win.UltraWinToolbars.UltraToolbar UCG = new Infragistics.Win.UltraWinToolbars.UltraToolbar(global::A.W.A(31906));
            Infragistics.Win.UltraWinToolbars.ButtonTool UCH = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(31957));
            Infragistics.Win.UltraWinToolbars.UltraToolbar UCI = new Infragistics.Win.UltraWinToolbars.UltraToolbar(global::A.W.A(31994));
            Infragistics.Win.UltraWinToolbars.ButtonTool UCJ = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(32043));
            Infragistics.Win.UltraWinToolbars.ButtonTool UCK = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(172929));
            Infragistics.Win.UltraWinToolbars.UltraToolbar UCL = new Infragistics.Win.UltraWinToolbars.UltraToolbar(global::A.W.A(32148));
            Infragistics.Win.UltraWinToolbars.ButtonTool UCM = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(31957));
            Infragistics.Win.UltraWinToolbars.UltraToolbar UCN = new Infragistics.Win.UltraWinToolbars.UltraToolbar(global::A.W.A(32201));
            Infragistics.Win.UltraWinToolbars.ButtonTool UCO = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(32268));
            Infragistics.Win.UltraWinToolbars.ButtonTool UCP = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(4730));
            Infragistics.Win.Appearance UCQ = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UCR = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool UCS = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(4777));
            Infragistics.Win.Appearance UCT = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UCU = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool UCV = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(1468));
            Infragistics.Win.Appearance UCW = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UCX = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool UCY = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(5012));
            Infragistics.Win.UltraWinToolbars.ButtonTool UCZ = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(5090));
            Infragistics.Win.UltraWinToolbars.ButtonTool UDA = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(4920));
            Infragistics.Win.Appearance UDB = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UDC = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool UDD = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(7021));
            Infragistics.Win.Appearance UDE = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UDF = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool UDG = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(5049));
            Infragistics.Win.Appearance UDH = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UDI = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool UDJ = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(31633));
            Infragistics.Win.UltraWinToolbars.ButtonTool UDK = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(32043));
            Infragistics.Win.Appearance UDL = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UDM = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool UDN = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(31739));
            Infragistics.Win.Appearance UDO = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UDP = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool UDQ = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(31802));
            Infragistics.Win.Appearance UDR = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UDS = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool UDT = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(31861));
            Infragistics.Win.Appearance UDU = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UDV = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool UDW = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(31957));
            Infragistics.Win.Appearance UDX = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UDY = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool UDZ = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(172690));
            Infragistics.Win.Appearance UEA = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UEB = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool UEC = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(172868));
            Infragistics.Win.Appearance UED = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UEE = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool UEF = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(32268));
            Infragistics.Win.Appearance UEG = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UEH = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool UEI = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(172779));
            Infragistics.Win.Appearance UEJ = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UEK = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.PopupMenuTool UEL = new Infragistics.Win.UltraWinToolbars.PopupMenuTool(global::A.W.A(4691));
            Infragistics.Win.Appearance UEM = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UEN = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ListTool UEO = new Infragistics.Win.UltraWinToolbars.ListTool(global::A.W.A(5176));
            Infragistics.Win.UltraWinToolbars.ListTool UEP = new Infragistics.Win.UltraWinToolbars.ListTool(global::A.W.A(5176));
            Infragistics.Win.UltraWinToolbars.ButtonTool UEQ = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(4855));
            Infragistics.Win.Appearance UER = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UES = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool UET = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(4828));
            Infragistics.Win.Appearance UEU = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UEV = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool UEW = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(172929));
            Infragistics.Win.Appearance UEX = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance UEY = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool UEZ = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(172643));
            panelHeader = new System.Windows.Forms.Panel();
            panelHeaderRight = new System.Windows.Forms.Panel();
            cbq = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            cbr = new Infragistics.Win.Misc.UltraLabel();
            bwy = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            bwu = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            bwv = new Infragistics.Win.Misc.UltraLabel();
            bwz = new Infragistics.Win.Misc.UltraLabel();
            bxe = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            gridDatePicker = new GARRATO.WinForm.Controls.GZDateTimePicker();
            panelHeaderMiddle = new System.Windows.Forms.Panel();
            cmbProject = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            btnProjectEdit = new Infragistics.Win.Misc.UltraButton();
            cmbCategory = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            btnCategoryList = new Infragistics.Win.Misc.UltraButton();
            bwx = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            bww = new Infragistics.Win.Misc.UltraLabel();
            panelHeaderLeft = new System.Windows.Forms.Panel();
            cce = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            cbu = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            cmbRegion = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            lblRegion = new Infragistics.Win.Misc.UltraLabel();
            cbw = new Infragistics.Win.Misc.UltraLabel();
            cbv = new Infragistics.Win.Misc.UltraLabel();
            byh = new System.Windows.Forms.CheckBox();
            bws = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            btnClientInfo = new Infragistics.Win.Misc.UltraButton();
            panelService = new System.Windows.Forms.Panel();
            panelServiceRight = new System.Windows.Forms.Panel();
            chkClosedReadOnly = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            chkClosed = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            chkServiceCompleted = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            panelServiceMiddle = new System.Windows.Forms.Panel();
            bxm = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            bxn = new Infragistics.Win.Misc.UltraLabel();
            bxk = new Infragistics.Win.Misc.UltraLabel();
            bxl = new GARRATO.WinForm.Controls.GZDateTimePicker();
            panelServiceLeft = new System.Windows.Forms.Panel();
            car = new Infragistics.Win.Misc.UltraLabel();
            cas = new GARRATO.WinForm.Controls.GZDateTimePicker();
            cmbServiceStatus = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            btnServiceStatusList = new Infragistics.Win.Misc.UltraButton();
            panelQuote = new System.Windows.Forms.Panel();
            panelQuoteRight = new System.Windows.Forms.Panel();
            cak = new Infragistics.Win.Misc.UltraLabel();
            byp = new GARRATO.WinForm.Controls.GZDateTimePicker();
            cal = new Infragistics.Win.Misc.UltraLabel();
            byo = new GARRATO.WinForm.Controls.GZDateTimePicker();
            panelQuoteMiddle = new System.Windows.Forms.Panel();
            cax = new Infragistics.Win.Misc.UltraLabel();
            cam = new Infragistics.Win.Misc.UltraLabel();
            byn = new GARRATO.WinForm.Controls.GZDateTimePicker();
            can = new Infragistics.Win.Misc.UltraLabel();
            bym = new GARRATO.WinForm.Controls.GZDateTimePicker();
            cmbQuoteStatus = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            panelQuoteLeft = new System.Windows.Forms.Panel();
            cao = new Infragistics.Win.Misc.UltraLabel();
            cmbPreparedBy = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            cap = new Infragistics.Win.Misc.UltraLabel();
            byi = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            panelPreventiveMaintenance = new System.Windows.Forms.Panel();
            panelPreventiveMaintenanceRight = new System.Windows.Forms.Panel();
            cmbPMStatus = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            btnPMStatusList = new Infragistics.Win.Misc.UltraButton();
            panelPreventiveMaintenanceMiddle = new System.Windows.Forms.Panel();
            cbk = new Infragistics.Win.Misc.UltraLabel();
            cbl = new GARRATO.WinForm.Controls.GZDateTimePicker();
            cbp = new Infragistics.Win.Misc.UltraLabel();
            cbj = new GARRATO.WinForm.Controls.GZDateTimePicker();
            cbi = new Infragistics.Win.Misc.UltraLabel();
            cmbDayOfWeek = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            panelPreventiveMaintenanceLeft = new System.Windows.Forms.Panel();
            cbg = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            cbd = new Infragistics.Win.Misc.UltraLabel();
            cbe = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            cbf = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            cba = new Infragistics.Win.Misc.UltraLabel();
            cbb = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            cbc = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            panelItems = new System.Windows.Forms.Panel();
            gridItems = new Infragistics.Win.UltraWinGrid.UltraGrid();
            panelLabor = new System.Windows.Forms.Panel();
            gridLabor = new Infragistics.Win.UltraWinGrid.UltraGrid();
            panelParts = new System.Windows.Forms.Panel();
            gridPartRequests = new Infragistics.Win.UltraWinGrid.UltraGrid();
            gridParts = new Infragistics.Win.UltraWinGrid.UltraGrid();
            panelPartsToolbar = new System.Windows.Forms.Panel();
            lblParts = new System.Windows.Forms.Label();
            btnRefreshParts = new System.Windows.Forms.Button();
            btnNewPart = new System.Windows.Forms.Button();
            panelExpenses = new System.Windows.Forms.Panel();
            ultraGrid1 = new Infragistics.Win.UltraWinGrid.UltraGrid();
            panelOutsideService = new System.Windows.Forms.Panel();
            panelOutsideServiceRight = new System.Windows.Forms.Panel();
            caa = new Infragistics.Win.Misc.UltraLabel();
            cab = new GARRATO.WinForm.Controls.GZDateTimePicker();
            bzy = new Infragistics.Win.Misc.UltraLabel();
            bzz = new GARRATO.WinForm.Controls.GZDateTimePicker();
            bzw = new Infragistics.Win.Misc.UltraLabel();
            bzx = new GARRATO.WinForm.Controls.GZDateTimePicker();
            panelOutsideServiceMiddle = new System.Windows.Forms.Panel();
            bzo = new Infragistics.Win.UltraWinEditors.UltraCurrencyEditor();
            bzp = new Infragistics.Win.Misc.UltraLabel();
            bzq = new Infragistics.Win.UltraWinEditors.UltraCurrencyEditor();
            bzr = new Infragistics.Win.Misc.UltraLabel();
            bzj = new Infragistics.Win.Misc.UltraLabel();
            bzi = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            btnVendorSentViaEdit = new Infragistics.Win.Misc.UltraButton();
            cmbVendorSentVia = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            panelOutsideServiceLeft = new System.Windows.Forms.Panel();
            bzm = new Infragistics.Win.UltraWinEditors.UltraCurrencyEditor();
            bzn = new Infragistics.Win.Misc.UltraLabel();
            bzk = new Infragistics.Win.UltraWinEditors.UltraCurrencyEditor();
            bzl = new Infragistics.Win.Misc.UltraLabel();
            bzg = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            bzh = new Infragistics.Win.Misc.UltraLabel();
            cmbVendorSentTo = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            btnVendorSentToEdit = new Infragistics.Win.Misc.UltraButton();
            bzf = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            bze = new Infragistics.Win.Misc.UltraLabel();
            panelScheduledUsers = new System.Windows.Forms.Panel();
            gridScheduledUsers = new Infragistics.Win.UltraWinGrid.UltraGrid();
            panelTasks = new System.Windows.Forms.Panel();
            tasksugrid = new Infragistics.Win.UltraWinGrid.UltraGrid();
            panelTaskGroup = new System.Windows.Forms.Panel();
            cmbTaskGroup = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            btnAddTaskGroup = new Infragistics.Win.Misc.UltraButton();
            panelTravel = new System.Windows.Forms.Panel();
            gridTravel = new Infragistics.Win.UltraWinGrid.UltraGrid();
            panelUnit = new System.Windows.Forms.Panel();
            caj = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            cmbUnitServiceType = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            btnUnitServiceTypeList = new Infragistics.Win.Misc.UltraButton();
            cmbUnit = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            btnUnitEdit = new Infragistics.Win.Misc.UltraButton();
            panelButtons = new System.Windows.Forms.Panel();
            btnLoansPanel = new Infragistics.Win.Misc.UltraButton();
            btnSortCustomFields = new Infragistics.Win.Misc.UltraButton();
            btnOutsideServicePanel = new Infragistics.Win.Misc.UltraButton();
            btnExpensesPanel = new Infragistics.Win.Misc.UltraButton();
            btnTasksPanel = new Infragistics.Win.Misc.UltraButton();
            btnScheduledUsersPanel = new Infragistics.Win.Misc.UltraButton();
            btnTravelPanel = new Infragistics.Win.Misc.UltraButton();
            btnPartsPanel = new Infragistics.Win.Misc.UltraButton();
            btnUnitPanel = new Infragistics.Win.Misc.UltraButton();
            btnLaborPanel = new Infragistics.Win.Misc.UltraButton();
            panelCustomFields = new System.Windows.Forms.Panel();
            ultraGridCustomFields = new Infragistics.Win.UltraWinGrid.UltraGrid();
            splitter = new System.Windows.Forms.Splitter();
            panelMain = new System.Windows.Forms.Panel();
            panelLoans = new System.Windows.Forms.Panel();
            gridLoans = new Infragistics.Win.UltraWinGrid.UltraGrid();
            errorProvider = new System.Windows.Forms.ErrorProvider(components);
            helpProvider = new System.Windows.Forms.HelpProvider();
            toolTipManager = new Infragistics.Win.UltraWinToolTip.UltraToolTipManager(components);
            dockAreaLeft = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            dockAreaRight = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            dockAreaTop = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            dockAreaBottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            utmGarroNex = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(components);
            this.panelHeader.SuspendLayout();
            this.panelHeaderRight.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbq)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bwy)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bwu)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bxe)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridDatePicker)).BeginInit();
            this.panelHeaderMiddle.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cmbProject)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbCategory)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bwx)).BeginInit();
            this.panelHeaderLeft.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cce)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbu)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbRegion)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bws)).BeginInit();
            this.panelService.SuspendLayout();
            this.panelServiceRight.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.chkClosedReadOnly)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkClosed)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkServiceCompleted)).BeginInit();
            this.panelServiceMiddle.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.bxm)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bxl)).BeginInit();
            this.panelServiceLeft.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cas)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbServiceStatus)).BeginInit();
            this.panelQuote.SuspendLayout();
            this.panelQuoteRight.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.byp)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.byo)).BeginInit();
            this.panelQuoteMiddle.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.byn)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bym)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbQuoteStatus)).BeginInit();
            this.panelQuoteLeft.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cmbPreparedBy)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.byi)).BeginInit();
            this.panelPreventiveMaintenance.SuspendLayout();
            this.panelPreventiveMaintenanceRight.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cmbPMStatus)).BeginInit();
            this.panelPreventiveMaintenanceMiddle.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbj)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbDayOfWeek)).BeginInit();
            this.panelPreventiveMaintenanceLeft.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbg)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbe)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbf)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbb)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbc)).BeginInit();
            this.panelItems.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridItems)).BeginInit();
            this.panelLabor.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridLabor)).BeginInit();
            this.panelParts.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridPartRequests)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridParts)).BeginInit();
            this.panelPartsToolbar.SuspendLayout();
            this.panelExpenses.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGrid1)).BeginInit();
            this.panelOutsideService.SuspendLayout();
            this.panelOutsideServiceRight.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cab)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bzz)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bzx)).BeginInit();
            this.panelOutsideServiceMiddle.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.bzo)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bzq)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bzi)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbVendorSentVia)).BeginInit();
            this.panelOutsideServiceLeft.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.bzm)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bzk)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bzg)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbVendorSentTo)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bzf)).BeginInit();
            this.panelScheduledUsers.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridScheduledUsers)).BeginInit();
            this.panelTasks.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.tasksugrid)).BeginInit();
            this.panelTaskGroup.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cmbTaskGroup)).BeginInit();
            this.panelTravel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridTravel)).BeginInit();
            this.panelUnit.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.caj)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbUnitServiceType)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbUnit)).BeginInit();
            this.panelButtons.SuspendLayout();
            this.panelCustomFields.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGridCustomFields)).BeginInit();
            this.panelMain.SuspendLayout();
            this.panelLoans.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridLoans)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.utmGarroNex)).BeginInit();
            this.SuspendLayout();
            // 
            // panelHeader
            // 
            this.panelHeader.Controls.Add(this.panelHeaderRight);
            this.panelHeader.Controls.Add(this.panelHeaderMiddle);
            this.panelHeader.Controls.Add(this.panelHeaderLeft);
            this.panelHeader.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelHeader.Location = new System.Drawing.Point(0, 0);
            this.panelHeader.Name = global::A.W.A(32377);
            this.panelHeader.Size = new System.Drawing.Size(1014, 131);
            this.panelHeader.TabIndex = 0;
            this.panelHeader.SizeChanged += new System.EventHandler(this.HeaderPanel_Resize);
            // 
            // panelHeaderRight
            // 
            this.panelHeaderRight.Controls.Add(this.cbq);
            this.panelHeaderRight.Controls.Add(this.cbr);
            this.panelHeaderRight.Controls.Add(this.bwy);
            this.panelHeaderRight.Controls.Add(this.bwu);
            this.panelHeaderRight.Controls.Add(this.bwv);
            this.panelHeaderRight.Controls.Add(this.bwz);
            this.panelHeaderRight.Controls.Add(this.bxe);
            this.panelHeaderRight.Controls.Add(this.gridDatePicker);
            this.panelHeaderRight.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelHeaderRight.Location = new System.Drawing.Point(586, 0);
            this.panelHeaderRight.Name = global::A.W.A(32396);
            this.panelHeaderRight.Size = new System.Drawing.Size(428, 131);
            this.panelHeaderRight.TabIndex = 2;
            // 
            // cbq
            // 
            this.cbq.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cbq.Location = new System.Drawing.Point(324, 65);
            this.cbq.Name = global::A.W.A(32425);
            this.cbq.Size = new System.Drawing.Size(48, 24);
            this.cbq.TabIndex = 153;
            this.cbq.Tag = global::A.W.A(125684);
            // 
            // cbr
            // 
            this.cbr.Location = new System.Drawing.Point(3, 65);
            this.cbr.Name = global::A.W.A(32476);
            this.cbr.Size = new System.Drawing.Size(66, 19);
            this.cbr.TabIndex = 154;
            this.cbr.Tag = global::A.W.A(125684);
            this.cbr.Text = global::A.W.A(32529);
            this.cbr.WrapText = false;
            // 
            // bwy
            // 
            this.bwy.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.bwy.Location = new System.Drawing.Point(324, 45);
            this.bwy.Name = global::A.W.A(32614);
            this.bwy.Size = new System.Drawing.Size(48, 24);
            this.bwy.TabIndex = 1;
            this.bwy.Tag = global::A.W.A(125684);
            // 
            // bwu
            // 
            this.bwu.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.bwu.Location = new System.Drawing.Point(324, 26);
            this.bwu.Name = global::A.W.A(32665);
            this.bwu.Size = new System.Drawing.Size(48, 24);
            this.bwu.TabIndex = 2;
            this.bwu.Tag = global::A.W.A(125684);
            // 
            // bwv
            // 
            this.bwv.Location = new System.Drawing.Point(3, 26);
            this.bwv.Name = global::A.W.A(32708);
            this.bwv.Size = new System.Drawing.Size(109, 19);
            this.bwv.TabIndex = 149;
            this.bwv.Tag = global::A.W.A(125684);
            this.bwv.Text = global::A.W.A(32753);
            this.bwv.WrapText = false;
            // 
            // bwz
            // 
            this.bwz.Location = new System.Drawing.Point(3, 45);
            this.bwz.Name = global::A.W.A(32830);
            this.bwz.Size = new System.Drawing.Size(66, 19);
            this.bwz.TabIndex = 152;
            this.bwz.Tag = global::A.W.A(125684);
            this.bwz.Text = global::A.W.A(32883);
            this.bwz.WrapText = false;
            // 
            // bxe
            // 
            this.bxe.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.bxe.Checked = true;
            this.bxe.CheckState = System.Windows.Forms.CheckState.Checked;
            this.bxe.Location = new System.Drawing.Point(3, 83);
            this.bxe.Name = global::A.W.A(32968);
            this.bxe.Size = new System.Drawing.Size(405, 19);
            this.bxe.TabIndex = 0;
            this.bxe.Tag = global::A.W.A(125684);
            this.bxe.Text = global::A.W.A(32985);
            // 
            // gridDatePicker
            // 
            this.gridDatePicker.GZEnabled = true;
            this.gridDatePicker.GZReadOnly = false;
            this.gridDatePicker.Location = new System.Drawing.Point(120, 0);
            this.gridDatePicker.Name = global::A.W.A(9640);
            this.gridDatePicker.Size = new System.Drawing.Size(149, 24);
            this.gridDatePicker.TabIndex = 150;
            this.gridDatePicker.Visible = false;
            // 
            // panelHeaderMiddle
            // 
            this.panelHeaderMiddle.BackColor = System.Drawing.SystemColors.Control;
            this.panelHeaderMiddle.Controls.Add(this.cmbProject);
            this.panelHeaderMiddle.Controls.Add(this.btnProjectEdit);
            this.panelHeaderMiddle.Controls.Add(this.cmbCategory);
            this.panelHeaderMiddle.Controls.Add(this.btnCategoryList);
            this.panelHeaderMiddle.Controls.Add(this.bwx);
            this.panelHeaderMiddle.Controls.Add(this.bww);
            this.panelHeaderMiddle.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelHeaderMiddle.Location = new System.Drawing.Point(278, 0);
            this.panelHeaderMiddle.Name = global::A.W.A(33036);
            this.panelHeaderMiddle.Size = new System.Drawing.Size(308, 131);
            this.panelHeaderMiddle.TabIndex = 1;
            // 
            // cmbProject
            // 
            this.cmbProject.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cmbProject.Location = new System.Drawing.Point(202, 53);
            this.cmbProject.MaxDropDownItems = 25;
            this.cmbProject.Name = global::A.W.A(117567);
            this.cmbProject.Size = new System.Drawing.Size(105, 24);
            this.cmbProject.TabIndex = 1;
            this.cmbProject.Tag = global::A.W.A(125684);
            this.cmbProject.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.FillProjectList);
            // 
            // btnProjectEdit
            // 
            UAC.TextHAlignAsString = global::A.W.A(2655);
            this.btnProjectEdit.Appearance = UAC;
            this.btnProjectEdit.Location = new System.Drawing.Point(3, 53);
            this.btnProjectEdit.Name = global::A.W.A(172992);
            this.btnProjectEdit.Size = new System.Drawing.Size(103, 24);
            this.btnProjectEdit.TabIndex = 2;
            this.btnProjectEdit.Tag = global::A.W.A(125684);
            this.btnProjectEdit.Text = global::A.W.A(117542);
            this.btnProjectEdit.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnProjectEdit.WrapText = false;
            this.btnProjectEdit.Click += new System.EventHandler(this.ProjectEdit_Click);
            // 
            // cmbCategory
            // 
            this.cmbCategory.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cmbCategory.Location = new System.Drawing.Point(202, 81);
            this.cmbCategory.Name = global::A.W.A(33067);
            this.cmbCategory.Size = new System.Drawing.Size(105, 24);
            this.cmbCategory.TabIndex = 3;
            this.cmbCategory.Tag = global::A.W.A(125684);
            this.cmbCategory.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.FillCategoryList);
            // 
            // btnCategoryList
            // 
            UAD.TextHAlignAsString = global::A.W.A(2655);
            this.btnCategoryList.Appearance = UAD;
            this.btnCategoryList.Location = new System.Drawing.Point(3, 77);
            this.btnCategoryList.Name = global::A.W.A(33110);
            this.btnCategoryList.Size = new System.Drawing.Size(103, 25);
            this.btnCategoryList.TabIndex = 4;
            this.btnCategoryList.Tag = global::A.W.A(125684);
            this.btnCategoryList.Text = global::A.W.A(33155);
            this.btnCategoryList.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnCategoryList.WrapText = false;
            this.btnCategoryList.Click += new System.EventHandler(this.CategoryList_Click);
            // 
            // bwx
            // 
            this.bwx.Anchor = System.Windows.Forms.AnchorStyles.Top;
            UAE.BackGradientStyle = Infragistics.Win.GradientStyle.None;
            this.bwx.Appearance = UAE;
            this.bwx.Location = new System.Drawing.Point(202, 28);
            this.bwx.Name = global::A.W.A(33200);
            this.bwx.Size = new System.Drawing.Size(105, 24);
            this.bwx.TabIndex = 0;
            this.bwx.Tag = global::A.W.A(173017);
            // 
            // bww
            // 
            this.bww.Location = new System.Drawing.Point(3, 28);
            this.bww.Name = global::A.W.A(33219);
            this.bww.Size = new System.Drawing.Size(199, 18);
            this.bww.TabIndex = 153;
            this.bww.Tag = global::A.W.A(173017);
            this.bww.Text = global::A.W.A(33240);
            this.bww.WrapText = false;
            // 
            // panelHeaderLeft
            // 
            this.panelHeaderLeft.AutoScroll = true;
            this.panelHeaderLeft.Controls.Add(this.cce);
            this.panelHeaderLeft.Controls.Add(this.cbu);
            this.panelHeaderLeft.Controls.Add(this.cmbRegion);
            this.panelHeaderLeft.Controls.Add(this.lblRegion);
            this.panelHeaderLeft.Controls.Add(this.cbw);
            this.panelHeaderLeft.Controls.Add(this.cbv);
            this.panelHeaderLeft.Controls.Add(this.byh);
            this.panelHeaderLeft.Controls.Add(this.bws);
            this.panelHeaderLeft.Controls.Add(this.btnClientInfo);
            this.panelHeaderLeft.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelHeaderLeft.Location = new System.Drawing.Point(0, 0);
            this.panelHeaderLeft.Name = global::A.W.A(33293);
            this.panelHeaderLeft.Size = new System.Drawing.Size(278, 131);
            this.panelHeaderLeft.TabIndex = 0;
            // 
            // cce
            // 
            this.cce.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.cce.Checked = true;
            this.cce.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cce.Location = new System.Drawing.Point(6, 84);
            this.cce.Name = global::A.W.A(173020);
            this.cce.Size = new System.Drawing.Size(224, 19);
            this.cce.TabIndex = 158;
            this.cce.Tag = global::A.W.A(173017);
            this.cce.Text = global::A.W.A(173061);
            this.cce.Visible = false;
            // 
            // cbu
            // 
            this.cbu.Anchor = System.Windows.Forms.AnchorStyles.Top;
            UAF.BackGradientStyle = Infragistics.Win.GradientStyle.None;
            this.cbu.Appearance = UAF;
            this.cbu.Location = new System.Drawing.Point(201, 26);
            this.cbu.Name = global::A.W.A(33320);
            this.cbu.Size = new System.Drawing.Size(74, 24);
            this.cbu.TabIndex = 154;
            this.cbu.Visible = false;
            // 
            // cmbRegion
            // 
            this.cmbRegion.AllowEmptySelection = false;
            this.cmbRegion.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cmbRegion.Location = new System.Drawing.Point(195, 53);
            this.cmbRegion.Name = global::A.W.A(6365);
            this.cmbRegion.Size = new System.Drawing.Size(80, 24);
            this.cmbRegion.TabIndex = 156;
            this.cmbRegion.Visible = false;
            this.cmbRegion.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.FillRegionList);
            // 
            // lblRegion
            // 
            this.lblRegion.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.lblRegion.Location = new System.Drawing.Point(6, 61);
            this.lblRegion.Name = global::A.W.A(6382);
            this.lblRegion.Size = new System.Drawing.Size(120, 16);
            this.lblRegion.TabIndex = 157;
            this.lblRegion.Tag = global::A.W.A(7011);
            this.lblRegion.Text = global::A.W.A(6405);
            this.lblRegion.Visible = false;
            this.lblRegion.WrapText = false;
            // 
            // cbw
            // 
            this.cbw.Font = new System.Drawing.Font(global::A.W.A(12177), 11F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cbw.Location = new System.Drawing.Point(6, 3);
            this.cbw.Name = global::A.W.A(6828);
            this.cbw.Size = new System.Drawing.Size(263, 21);
            this.cbw.TabIndex = 151;
            this.cbw.Tag = global::A.W.A(7011);
            this.cbw.Text = global::A.W.A(33363);
            this.cbw.Visible = false;
            // 
            // cbv
            // 
            this.cbv.Location = new System.Drawing.Point(6, 26);
            this.cbv.Name = global::A.W.A(33446);
            this.cbv.Size = new System.Drawing.Size(165, 18);
            this.cbv.TabIndex = 155;
            this.cbv.Tag = global::A.W.A(7011);
            this.cbv.Text = global::A.W.A(33491);
            this.cbv.Visible = false;
            this.cbv.WrapText = false;
            // 
            // byh
            // 
            this.byh.Location = new System.Drawing.Point(-67, -120);
            this.byh.Name = global::A.W.A(1614);
            this.byh.Size = new System.Drawing.Size(67, 120);
            this.byh.TabIndex = 148;
            // 
            // bws
            // 
            this.bws.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.bws.Font = new System.Drawing.Font(global::A.W.A(12177), 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.bws.Location = new System.Drawing.Point(3, 28);
            this.bws.Multiline = true;
            this.bws.Name = global::A.W.A(33568);
            this.bws.ReadOnly = true;
            this.bws.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.bws.Size = new System.Drawing.Size(273, 74);
            this.bws.TabIndex = 147;
            this.bws.Enter += new System.EventHandler(this.GrowHeaderPanels);
            this.bws.Leave += new System.EventHandler(this.ShrinkHeaderPanels);
            // 
            // btnClientInfo
            // 
            this.btnClientInfo.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            UAG.TextHAlignAsString = global::A.W.A(2655);
            this.btnClientInfo.Appearance = UAG;
            this.btnClientInfo.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft;
            this.btnClientInfo.Location = new System.Drawing.Point(3, 0);
            this.btnClientInfo.Name = global::A.W.A(10373);
            this.btnClientInfo.Size = new System.Drawing.Size(273, 24);
            this.btnClientInfo.TabIndex = 146;
            this.btnClientInfo.Tag = global::A.W.A(173017);
            this.btnClientInfo.Text = global::A.W.A(10396);
            this.btnClientInfo.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnClientInfo.WrapText = false;
            this.btnClientInfo.Click += new System.EventHandler(this.ClientInfo_Click);
            // 
            // panelService
            // 
            this.panelService.Controls.Add(this.panelServiceRight);
            this.panelService.Controls.Add(this.panelServiceMiddle);
            this.panelService.Controls.Add(this.panelServiceLeft);
            this.panelService.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelService.Location = new System.Drawing.Point(0, 131);
            this.panelService.Name = global::A.W.A(33589);
            this.panelService.Size = new System.Drawing.Size(1014, 82);
            this.panelService.TabIndex = 2;
            this.panelService.Visible = false;
            this.panelService.SizeChanged += new System.EventHandler(this.ServicePanel_Resize);
            // 
            // panelServiceRight
            // 
            this.panelServiceRight.BackColor = System.Drawing.SystemColors.Control;
            this.panelServiceRight.Controls.Add(this.chkClosedReadOnly);
            this.panelServiceRight.Controls.Add(this.chkClosed);
            this.panelServiceRight.Controls.Add(this.chkServiceCompleted);
            this.panelServiceRight.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelServiceRight.Location = new System.Drawing.Point(586, 0);
            this.panelServiceRight.Name = global::A.W.A(33610);
            this.panelServiceRight.Size = new System.Drawing.Size(428, 82);
            this.panelServiceRight.TabIndex = 2;
            // 
            // chkClosedReadOnly
            // 
            this.chkClosedReadOnly.BackColor = System.Drawing.SystemColors.Control;
            this.chkClosedReadOnly.BackColorInternal = System.Drawing.SystemColors.Control;
            this.chkClosedReadOnly.Checked = true;
            this.chkClosedReadOnly.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkClosedReadOnly.Location = new System.Drawing.Point(6, 22);
            this.chkClosedReadOnly.Name = global::A.W.A(33641);
            this.chkClosedReadOnly.Size = new System.Drawing.Size(148, 18);
            this.chkClosedReadOnly.TabIndex = 155;
            this.chkClosedReadOnly.TabStop = false;
            this.chkClosedReadOnly.Tag = global::A.W.A(173017);
            this.chkClosedReadOnly.Text = global::A.W.A(33658);
            this.chkClosedReadOnly.CheckedChanged += new System.EventHandler(this.ClosedReadOnly_CheckedChanged);
            // 
            // chkClosed
            // 
            this.chkClosed.Checked = true;
            this.chkClosed.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkClosed.Location = new System.Drawing.Point(3, 23);
            this.chkClosed.Name = global::A.W.A(33709);
            this.chkClosed.Size = new System.Drawing.Size(151, 18);
            this.chkClosed.TabIndex = 154;
            this.chkClosed.TabStop = false;
            this.chkClosed.Tag = global::A.W.A(173017);
            this.chkClosed.Text = global::A.W.A(33658);
            this.chkClosed.CheckedChanged += new System.EventHandler(this.Closed_CheckedChanged);
            // 
            // chkServiceCompleted
            // 
            this.chkServiceCompleted.Checked = true;
            this.chkServiceCompleted.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkServiceCompleted.Location = new System.Drawing.Point(5, 0);
            this.chkServiceCompleted.Name = global::A.W.A(33726);
            this.chkServiceCompleted.Size = new System.Drawing.Size(149, 18);
            this.chkServiceCompleted.TabIndex = 153;
            this.chkServiceCompleted.Tag = global::A.W.A(125684);
            this.chkServiceCompleted.Text = global::A.W.A(33763);
            this.chkServiceCompleted.CheckedChanged += new System.EventHandler(this.ServiceCompleted_CheckedChanged);
            // 
            // panelServiceMiddle
            // 
            this.panelServiceMiddle.BackColor = System.Drawing.SystemColors.Control;
            this.panelServiceMiddle.Controls.Add(this.bxm);
            this.panelServiceMiddle.Controls.Add(this.bxn);
            this.panelServiceMiddle.Controls.Add(this.bxk);
            this.panelServiceMiddle.Controls.Add(this.bxl);
            this.panelServiceMiddle.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelServiceMiddle.Location = new System.Drawing.Point(278, 0);
            this.panelServiceMiddle.Name = global::A.W.A(33834);
            this.panelServiceMiddle.Size = new System.Drawing.Size(308, 82);
            this.panelServiceMiddle.TabIndex = 1;
            // 
            // bxm
            // 
            this.bxm.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.bxm.Location = new System.Drawing.Point(240, 0);
            this.bxm.Name = global::A.W.A(33998);
            this.bxm.Size = new System.Drawing.Size(67, 24);
            this.bxm.TabIndex = 0;
            this.bxm.Tag = global::A.W.A(125684);
            // 
            // bxn
            // 
            this.bxn.Location = new System.Drawing.Point(3, 0);
            this.bxn.Name = global::A.W.A(34029);
            this.bxn.Size = new System.Drawing.Size(218, 18);
            this.bxn.TabIndex = 143;
            this.bxn.Tag = global::A.W.A(125684);
            this.bxn.Text = global::A.W.A(34062);
            this.bxn.WrapText = false;
            // 
            // bxk
            // 
            this.bxk.Location = new System.Drawing.Point(3, 41);
            this.bxk.Name = global::A.W.A(33867);
            this.bxk.Size = new System.Drawing.Size(208, 18);
            this.bxk.TabIndex = 144;
            this.bxk.Tag = global::A.W.A(125684);
            this.bxk.Text = global::A.W.A(33896);
            this.bxk.WrapText = false;
            // 
            // bxl
            // 
            this.bxl.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.bxl.GZEnabled = true;
            this.bxl.GZReadOnly = false;
            this.bxl.Location = new System.Drawing.Point(240, 41);
            this.bxl.Name = global::A.W.A(33971);
            this.bxl.Size = new System.Drawing.Size(65, 24);
            this.bxl.TabIndex = 1;
            this.bxl.Tag = global::A.W.A(125684);
            // 
            // panelServiceLeft
            // 
            this.panelServiceLeft.BackColor = System.Drawing.SystemColors.Control;
            this.panelServiceLeft.Controls.Add(this.car);
            this.panelServiceLeft.Controls.Add(this.cas);
            this.panelServiceLeft.Controls.Add(this.cmbServiceStatus);
            this.panelServiceLeft.Controls.Add(this.btnServiceStatusList);
            this.panelServiceLeft.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelServiceLeft.Location = new System.Drawing.Point(0, 0);
            this.panelServiceLeft.Name = global::A.W.A(34141);
            this.panelServiceLeft.Size = new System.Drawing.Size(278, 82);
            this.panelServiceLeft.TabIndex = 0;
            // 
            // car
            // 
            this.car.Location = new System.Drawing.Point(3, 41);
            this.car.Name = global::A.W.A(173136);
            this.car.Size = new System.Drawing.Size(189, 18);
            this.car.TabIndex = 146;
            this.car.Tag = global::A.W.A(125684);
            this.car.Text = global::A.W.A(173165);
            this.car.WrapText = false;
            // 
            // cas
            // 
            this.cas.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cas.GZEnabled = true;
            this.cas.GZReadOnly = false;
            this.cas.Location = new System.Drawing.Point(211, 41);
            this.cas.Name = global::A.W.A(173240);
            this.cas.Size = new System.Drawing.Size(67, 24);
            this.cas.TabIndex = 145;
            this.cas.Tag = global::A.W.A(125684);
            // 
            // cmbServiceStatus
            // 
            this.cmbServiceStatus.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cmbServiceStatus.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
            this.cmbServiceStatus.Location = new System.Drawing.Point(173, 0);
            this.cmbServiceStatus.Name = global::A.W.A(34170);
            this.cmbServiceStatus.Size = new System.Drawing.Size(105, 24);
            this.cmbServiceStatus.TabIndex = 0;
            this.cmbServiceStatus.Tag = global::A.W.A(125684);
            this.cmbServiceStatus.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.FillServiceStatusList);
            // 
            // btnServiceStatusList
            // 
            UAH.TextHAlignAsString = global::A.W.A(2655);
            this.btnServiceStatusList.Appearance = UAH;
            this.btnServiceStatusList.Location = new System.Drawing.Point(3, 0);
            this.btnServiceStatusList.Name = global::A.W.A(34209);
            this.btnServiceStatusList.Size = new System.Drawing.Size(103, 24);
            this.btnServiceStatusList.TabIndex = 1;
            this.btnServiceStatusList.Tag = global::A.W.A(125684);
            this.btnServiceStatusList.Text = global::A.W.A(34250);
            this.btnServiceStatusList.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnServiceStatusList.WrapText = false;
            this.btnServiceStatusList.Click += new System.EventHandler(this.ServiceStatusList_Click);
            // 
            // panelQuote
            // 
            this.panelQuote.Controls.Add(this.panelQuoteRight);
            this.panelQuote.Controls.Add(this.panelQuoteMiddle);
            this.panelQuote.Controls.Add(this.panelQuoteLeft);
            this.panelQuote.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelQuote.Location = new System.Drawing.Point(0, 213);
            this.panelQuote.Name = global::A.W.A(173267);
            this.panelQuote.Size = new System.Drawing.Size(1014, 136);
            this.panelQuote.TabIndex = 3;
            this.panelQuote.Visible = false;
            this.panelQuote.SizeChanged += new System.EventHandler(this.QuotePanel_Resize);
            // 
            // panelQuoteRight
            // 
            this.panelQuoteRight.BackColor = System.Drawing.SystemColors.Control;
            this.panelQuoteRight.Controls.Add(this.cak);
            this.panelQuoteRight.Controls.Add(this.byp);
            this.panelQuoteRight.Controls.Add(this.cal);
            this.panelQuoteRight.Controls.Add(this.byo);
            this.panelQuoteRight.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelQuoteRight.Location = new System.Drawing.Point(586, 0);
            this.panelQuoteRight.Name = global::A.W.A(173284);
            this.panelQuoteRight.Size = new System.Drawing.Size(428, 136);
            this.panelQuoteRight.TabIndex = 148;
            // 
            // cak
            // 
            this.cak.Location = new System.Drawing.Point(5, 0);
            this.cak.Name = global::A.W.A(173311);
            this.cak.Size = new System.Drawing.Size(245, 18);
            this.cak.TabIndex = 150;
            this.cak.Tag = global::A.W.A(125684);
            this.cak.Text = global::A.W.A(173350);
            this.cak.WrapText = false;
            // 
            // byp
            // 
            this.byp.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.byp.GZEnabled = true;
            this.byp.GZReadOnly = false;
            this.byp.Location = new System.Drawing.Point(334, 0);
            this.byp.Name = global::A.W.A(173431);
            this.byp.Size = new System.Drawing.Size(48, 24);
            this.byp.TabIndex = 149;
            this.byp.Tag = global::A.W.A(125684);
            // 
            // cal
            // 
            this.cal.Location = new System.Drawing.Point(3, 28);
            this.cal.Name = global::A.W.A(173468);
            this.cal.Size = new System.Drawing.Size(256, 18);
            this.cal.TabIndex = 148;
            this.cal.Tag = global::A.W.A(125684);
            this.cal.Text = global::A.W.A(173503);
            this.cal.WrapText = false;
            // 
            // byo
            // 
            this.byo.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.byo.GZEnabled = true;
            this.byo.GZReadOnly = false;
            this.byo.Location = new System.Drawing.Point(334, 28);
            this.byo.Name = global::A.W.A(173580);
            this.byo.Size = new System.Drawing.Size(48, 24);
            this.byo.TabIndex = 147;
            this.byo.Tag = global::A.W.A(125684);
            // 
            // panelQuoteMiddle
            // 
            this.panelQuoteMiddle.BackColor = System.Drawing.SystemColors.Control;
            this.panelQuoteMiddle.Controls.Add(this.cax);
            this.panelQuoteMiddle.Controls.Add(this.cam);
            this.panelQuoteMiddle.Controls.Add(this.byn);
            this.panelQuoteMiddle.Controls.Add(this.can);
            this.panelQuoteMiddle.Controls.Add(this.bym);
            this.panelQuoteMiddle.Controls.Add(this.cmbQuoteStatus);
            this.panelQuoteMiddle.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelQuoteMiddle.Location = new System.Drawing.Point(278, 0);
            this.panelQuoteMiddle.Name = global::A.W.A(173613);
            this.panelQuoteMiddle.Size = new System.Drawing.Size(308, 136);
            this.panelQuoteMiddle.TabIndex = 147;
            // 
            // cax
            // 
            this.cax.Location = new System.Drawing.Point(3, 74);
            this.cax.Name = global::A.W.A(125633);
            this.cax.Size = new System.Drawing.Size(229, 18);
            this.cax.TabIndex = 150;
            this.cax.Tag = global::A.W.A(125684);
            this.cax.Text = global::A.W.A(125687);
            this.cax.WrapText = false;
            // 
            // cam
            // 
            this.cam.Location = new System.Drawing.Point(3, 28);
            this.cam.Name = global::A.W.A(173642);
            this.cam.Size = new System.Drawing.Size(218, 18);
            this.cam.TabIndex = 148;
            this.cam.Tag = global::A.W.A(125684);
            this.cam.Text = global::A.W.A(173675);
            this.cam.WrapText = false;
            // 
            // byn
            // 
            this.byn.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.byn.GZEnabled = true;
            this.byn.GZReadOnly = false;
            this.byn.Location = new System.Drawing.Point(240, 28);
            this.byn.Name = global::A.W.A(173750);
            this.byn.Size = new System.Drawing.Size(67, 24);
            this.byn.TabIndex = 147;
            this.byn.Tag = global::A.W.A(125684);
            // 
            // can
            // 
            this.can.Location = new System.Drawing.Point(3, 0);
            this.can.Name = global::A.W.A(173781);
            this.can.Size = new System.Drawing.Size(205, 18);
            this.can.TabIndex = 146;
            this.can.Tag = global::A.W.A(125684);
            this.can.Text = global::A.W.A(173812);
            this.can.WrapText = false;
            // 
            // bym
            // 
            this.bym.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.bym.GZEnabled = true;
            this.bym.GZReadOnly = false;
            this.bym.Location = new System.Drawing.Point(240, 0);
            this.bym.Name = global::A.W.A(173885);
            this.bym.Size = new System.Drawing.Size(67, 24);
            this.bym.TabIndex = 145;
            this.bym.Tag = global::A.W.A(125684);
            // 
            // cmbQuoteStatus
            // 
            this.cmbQuoteStatus.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cmbQuoteStatus.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
            this.cmbQuoteStatus.LimitToList = true;
            this.cmbQuoteStatus.Location = new System.Drawing.Point(240, 74);
            this.cmbQuoteStatus.MaxDropDownItems = 25;
            this.cmbQuoteStatus.Name = global::A.W.A(125766);
            this.cmbQuoteStatus.Size = new System.Drawing.Size(67, 24);
            this.cmbQuoteStatus.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending;
            this.cmbQuoteStatus.TabIndex = 149;
            this.cmbQuoteStatus.Tag = global::A.W.A(125684);
            // 
            // panelQuoteLeft
            // 
            this.panelQuoteLeft.AutoScroll = true;
            this.panelQuoteLeft.BackColor = System.Drawing.SystemColors.Control;
            this.panelQuoteLeft.Controls.Add(this.cao);
            this.panelQuoteLeft.Controls.Add(this.cmbPreparedBy);
            this.panelQuoteLeft.Controls.Add(this.cap);
            this.panelQuoteLeft.Controls.Add(this.byi);
            this.panelQuoteLeft.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelQuoteLeft.Location = new System.Drawing.Point(0, 0);
            this.panelQuoteLeft.Name = global::A.W.A(173914);
            this.panelQuoteLeft.Size = new System.Drawing.Size(278, 136);
            this.panelQuoteLeft.TabIndex = 146;
            // 
            // cao
            // 
            this.cao.Location = new System.Drawing.Point(3, 0);
            this.cao.Name = global::A.W.A(173939);
            this.cao.Size = new System.Drawing.Size(208, 18);
            this.cao.TabIndex = 150;
            this.cao.Tag = global::A.W.A(125684);
            this.cao.Text = global::A.W.A(173970);
            this.cao.WrapText = false;
            // 
            // cmbPreparedBy
            // 
            this.cmbPreparedBy.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cmbPreparedBy.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
            this.cmbPreparedBy.LimitToList = true;
            this.cmbPreparedBy.Location = new System.Drawing.Point(230, 0);
            this.cmbPreparedBy.Name = global::A.W.A(174043);
            this.cmbPreparedBy.Size = new System.Drawing.Size(48, 24);
            this.cmbPreparedBy.TabIndex = 149;
            this.cmbPreparedBy.Tag = global::A.W.A(125684);
            this.cmbPreparedBy.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.FillPreparedByList);
            // 
            // cap
            // 
            this.cap.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.cap.Location = new System.Drawing.Point(3, 28);
            this.cap.Name = global::A.W.A(174072);
            this.cap.Size = new System.Drawing.Size(273, 18);
            this.cap.TabIndex = 145;
            this.cap.Tag = global::A.W.A(125684);
            this.cap.Text = global::A.W.A(174103);
            this.cap.WrapText = false;
            // 
            // byi
            // 
            this.byi.AcceptsReturn = true;
            this.byi.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.byi.Location = new System.Drawing.Point(3, 46);
            this.byi.Multiline = true;
            this.byi.Name = global::A.W.A(174176);
            this.byi.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.byi.Size = new System.Drawing.Size(273, 65);
            this.byi.TabIndex = 144;
            this.byi.Tag = global::A.W.A(125684);
            // 
            // panelPreventiveMaintenance
            // 
            this.panelPreventiveMaintenance.Controls.Add(this.panelPreventiveMaintenanceRight);
            this.panelPreventiveMaintenance.Controls.Add(this.panelPreventiveMaintenanceMiddle);
            this.panelPreventiveMaintenance.Controls.Add(this.panelPreventiveMaintenanceLeft);
            this.panelPreventiveMaintenance.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelPreventiveMaintenance.Location = new System.Drawing.Point(0, 349);
            this.panelPreventiveMaintenance.Name = global::A.W.A(174205);
            this.panelPreventiveMaintenance.Size = new System.Drawing.Size(1014, 153);
            this.panelPreventiveMaintenance.TabIndex = 4;
            this.panelPreventiveMaintenance.Visible = false;
            this.panelPreventiveMaintenance.SizeChanged += new System.EventHandler(this.PreventiveMaintenancePanel_Resize);
            // 
            // panelPreventiveMaintenanceRight
            // 
            this.panelPreventiveMaintenanceRight.Controls.Add(this.cmbPMStatus);
            this.panelPreventiveMaintenanceRight.Controls.Add(this.btnPMStatusList);
            this.panelPreventiveMaintenanceRight.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelPreventiveMaintenanceRight.Location = new System.Drawing.Point(586, 0);
            this.panelPreventiveMaintenanceRight.Name = global::A.W.A(174216);
            this.panelPreventiveMaintenanceRight.Size = new System.Drawing.Size(428, 153);
            this.panelPreventiveMaintenanceRight.TabIndex = 2;
            // 
            // cmbPMStatus
            // 
            this.cmbPMStatus.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cmbPMStatus.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
            UAJ.BackColor = System.Drawing.SystemColors.GrayText;
            UAI.Appearance = UAJ;
            UAI.DataValue = new System.Guid(global::A.W.A(10217));
            UAI.DisplayText = "";
            this.cmbPMStatus.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            UAI});
            this.cmbPMStatus.LimitToList = true;
            this.cmbPMStatus.Location = new System.Drawing.Point(276, 9);
            this.cmbPMStatus.MaxDropDownItems = 25;
            this.cmbPMStatus.Name = global::A.W.A(174237);
            this.cmbPMStatus.Size = new System.Drawing.Size(106, 24);
            this.cmbPMStatus.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending;
            this.cmbPMStatus.TabIndex = 2;
            this.cmbPMStatus.Tag = global::A.W.A(125684);
            this.cmbPMStatus.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.FillPMStatusList);
            // 
            // btnPMStatusList
            // 
            UAK.TextHAlignAsString = global::A.W.A(2655);
            this.btnPMStatusList.Appearance = UAK;
            this.btnPMStatusList.Location = new System.Drawing.Point(3, 9);
            this.btnPMStatusList.Name = global::A.W.A(174280);
            this.btnPMStatusList.Size = new System.Drawing.Size(103, 25);
            this.btnPMStatusList.TabIndex = 3;
            this.btnPMStatusList.Tag = global::A.W.A(125684);
            this.btnPMStatusList.Text = global::A.W.A(34250);
            this.btnPMStatusList.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnPMStatusList.WrapText = false;
            this.btnPMStatusList.Click += new System.EventHandler(this.PMStatusList_Click);
            // 
            // panelPreventiveMaintenanceMiddle
            // 
            this.panelPreventiveMaintenanceMiddle.Controls.Add(this.cbk);
            this.panelPreventiveMaintenanceMiddle.Controls.Add(this.cbl);
            this.panelPreventiveMaintenanceMiddle.Controls.Add(this.cbp);
            this.panelPreventiveMaintenanceMiddle.Controls.Add(this.cbj);
            this.panelPreventiveMaintenanceMiddle.Controls.Add(this.cbi);
            this.panelPreventiveMaintenanceMiddle.Controls.Add(this.cmbDayOfWeek);
            this.panelPreventiveMaintenanceMiddle.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelPreventiveMaintenanceMiddle.Location = new System.Drawing.Point(278, 0);
            this.panelPreventiveMaintenanceMiddle.Name = global::A.W.A(174325);
            this.panelPreventiveMaintenanceMiddle.Size = new System.Drawing.Size(308, 153);
            this.panelPreventiveMaintenanceMiddle.TabIndex = 1;
            // 
            // cbk
            // 
            this.cbk.Location = new System.Drawing.Point(3, 99);
            this.cbk.Name = global::A.W.A(174348);
            this.cbk.Size = new System.Drawing.Size(208, 19);
            this.cbk.TabIndex = 160;
            this.cbk.Tag = global::A.W.A(125684);
            this.cbk.Text = global::A.W.A(174395);
            this.cbk.WrapText = false;
            // 
            // cbl
            // 
            this.cbl.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cbl.GZEnabled = true;
            this.cbl.GZReadOnly = false;
            this.cbl.Location = new System.Drawing.Point(240, 102);
            this.cbl.Name = global::A.W.A(174512);
            this.cbl.Size = new System.Drawing.Size(67, 24);
            this.cbl.TabIndex = 159;
            this.cbl.Tag = global::A.W.A(125684);
            // 
            // cbp
            // 
            this.cbp.Location = new System.Drawing.Point(3, 55);
            this.cbp.Name = global::A.W.A(174557);
            this.cbp.Size = new System.Drawing.Size(208, 19);
            this.cbp.TabIndex = 158;
            this.cbp.Tag = global::A.W.A(125684);
            this.cbp.Text = global::A.W.A(174598);
            this.cbp.WrapText = false;
            // 
            // cbj
            // 
            this.cbj.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cbj.GZEnabled = true;
            this.cbj.GZReadOnly = false;
            this.cbj.Location = new System.Drawing.Point(240, 55);
            this.cbj.Name = global::A.W.A(174709);
            this.cbj.Size = new System.Drawing.Size(67, 24);
            this.cbj.TabIndex = 157;
            this.cbj.Tag = global::A.W.A(125684);
            // 
            // cbi
            // 
            this.cbi.Location = new System.Drawing.Point(3, 9);
            this.cbi.Name = global::A.W.A(174748);
            this.cbi.Size = new System.Drawing.Size(199, 19);
            this.cbi.TabIndex = 156;
            this.cbi.Tag = global::A.W.A(125684);
            this.cbi.Text = global::A.W.A(174783);
            this.cbi.WrapText = false;
            // 
            // cmbDayOfWeek
            // 
            this.cmbDayOfWeek.Location = new System.Drawing.Point(221, 9);
            this.cmbDayOfWeek.Name = global::A.W.A(174888);
            this.cmbDayOfWeek.Size = new System.Drawing.Size(86, 24);
            this.cmbDayOfWeek.TabIndex = 155;
            this.cmbDayOfWeek.Tag = global::A.W.A(125684);
            // 
            // panelPreventiveMaintenanceLeft
            // 
            this.panelPreventiveMaintenanceLeft.Controls.Add(this.cbg);
            this.panelPreventiveMaintenanceLeft.Controls.Add(this.cbd);
            this.panelPreventiveMaintenanceLeft.Controls.Add(this.cbe);
            this.panelPreventiveMaintenanceLeft.Controls.Add(this.cbf);
            this.panelPreventiveMaintenanceLeft.Controls.Add(this.cba);
            this.panelPreventiveMaintenanceLeft.Controls.Add(this.cbb);
            this.panelPreventiveMaintenanceLeft.Controls.Add(this.cbc);
            this.panelPreventiveMaintenanceLeft.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelPreventiveMaintenanceLeft.Location = new System.Drawing.Point(0, 0);
            this.panelPreventiveMaintenanceLeft.Name = global::A.W.A(174921);
            this.panelPreventiveMaintenanceLeft.Size = new System.Drawing.Size(278, 153);
            this.panelPreventiveMaintenanceLeft.TabIndex = 0;
            // 
            // cbg
            // 
            this.cbg.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.cbg.Checked = true;
            this.cbg.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbg.Location = new System.Drawing.Point(3, 9);
            this.cbg.Name = global::A.W.A(174940);
            this.cbg.Size = new System.Drawing.Size(275, 19);
            this.cbg.TabIndex = 159;
            this.cbg.Tag = global::A.W.A(125684);
            this.cbg.Text = global::A.W.A(174961);
            // 
            // cbd
            // 
            this.cbd.Location = new System.Drawing.Point(3, 83);
            this.cbd.Name = global::A.W.A(175054);
            this.cbd.Size = new System.Drawing.Size(266, 19);
            this.cbd.TabIndex = 158;
            this.cbd.Tag = global::A.W.A(125684);
            this.cbd.Text = global::A.W.A(175091);
            this.cbd.WrapText = false;
            // 
            // cbe
            // 
            this.cbe.Location = new System.Drawing.Point(96, 102);
            this.cbe.Name = global::A.W.A(175198);
            this.cbe.Size = new System.Drawing.Size(173, 24);
            this.cbe.TabIndex = 157;
            this.cbe.Tag = global::A.W.A(125684);
            // 
            // cbf
            // 
            this.cbf.Location = new System.Drawing.Point(3, 102);
            this.cbf.MinValue = 0;
            this.cbf.Name = global::A.W.A(175241);
            this.cbf.PromptChar = ' ';
            this.cbf.Size = new System.Drawing.Size(83, 24);
            this.cbf.TabIndex = 156;
            this.cbf.Tag = global::A.W.A(125684);
            // 
            // cba
            // 
            this.cba.Location = new System.Drawing.Point(3, 37);
            this.cba.Name = global::A.W.A(175276);
            this.cba.Size = new System.Drawing.Size(266, 18);
            this.cba.TabIndex = 155;
            this.cba.Tag = global::A.W.A(125684);
            this.cba.Text = global::A.W.A(175311);
            this.cba.WrapText = false;
            // 
            // cbb
            // 
            this.cbb.Location = new System.Drawing.Point(96, 55);
            this.cbb.Name = global::A.W.A(175416);
            this.cbb.Size = new System.Drawing.Size(173, 24);
            this.cbb.TabIndex = 154;
            this.cbb.Tag = global::A.W.A(125684);
            // 
            // cbc
            // 
            this.cbc.Location = new System.Drawing.Point(3, 55);
            this.cbc.MinValue = 0;
            this.cbc.Name = global::A.W.A(175457);
            this.cbc.PromptChar = ' ';
            this.cbc.Size = new System.Drawing.Size(83, 24);
            this.cbc.TabIndex = 152;
            this.cbc.Tag = global::A.W.A(125684);
            // 
            // panelItems
            // 
            this.panelItems.Controls.Add(this.gridItems);
            this.panelItems.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelItems.Location = new System.Drawing.Point(0, 502);
            this.panelItems.Name = global::A.W.A(34291);
            this.panelItems.Size = new System.Drawing.Size(1014, 92);
            this.panelItems.TabIndex = 5;
            // 
            // gridItems
            // 
            this.gridItems.Cursor = System.Windows.Forms.Cursors.Hand;
            UAL.FontData.BoldAsString = global::A.W.A(34306);
            UAL.TextHAlignAsString = global::A.W.A(2655);
            this.gridItems.DisplayLayout.CaptionAppearance = UAL;
            this.gridItems.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single;
            this.gridItems.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gridItems.Location = new System.Drawing.Point(0, 0);
            this.gridItems.Name = global::A.W.A(34315);
            this.gridItems.Size = new System.Drawing.Size(1014, 92);
            this.gridItems.TabIndex = 0;
            this.gridItems.Text = global::A.W.A(175490);
            this.gridItems.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.gridItems_InitializeLayout);
            this.gridItems.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.E_InitializeRow);
            this.gridItems.AfterRowsDeleted += new System.EventHandler(this.gridItems_ActivateFirstRow);
            this.gridItems.AfterRowResize += new Infragistics.Win.UltraWinGrid.RowEventHandler(this.gridItems_AfterRowResize);
            this.gridItems.BeforeRowActivate += new Infragistics.Win.UltraWinGrid.RowEventHandler(this.gridItems_RowChanged);
            this.gridItems.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.gridItems_ClickCellButton);
            this.gridItems.BeforeAutoSizeEdit += new Infragistics.Win.UltraWinGrid.CancelableAutoSizeEditEventHandler(this.gridItems_BeforeAutoSizeEdit);
            this.gridItems.BeforeRowInsert += new Infragistics.Win.UltraWinGrid.BeforeRowInsertEventHandler(this.gridItems_BeforeRowInsert);
            this.gridItems.BeforeRowsDeleted += new Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventHandler(this.gridItems_BeforeRowsDeleted);
            this.gridItems.MouseEnterElement += new Infragistics.Win.UIElementEventHandler(this.gridItems_MouseEnterElement);
            this.gridItems.Enter += new System.EventHandler(this.WorkorderItemArea_Enter);
            this.gridItems.MouseDown += new System.Windows.Forms.MouseEventHandler(this.gridItems_MouseDown);
            // 
            // panelLabor
            // 
            this.panelLabor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelLabor.Controls.Add(this.gridLabor);
            this.panelLabor.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelLabor.Location = new System.Drawing.Point(212, 594);
            this.panelLabor.Name = global::A.W.A(175557);
            this.panelLabor.Size = new System.Drawing.Size(802, 69);
            this.panelLabor.TabIndex = 6;
            this.panelLabor.Visible = false;
            // 
            // gridLabor
            // 
            this.gridLabor.Cursor = System.Windows.Forms.Cursors.Hand;
            UAM.FontData.BoldAsString = global::A.W.A(34306);
            UAM.TextHAlignAsString = global::A.W.A(2655);
            this.gridLabor.DisplayLayout.CaptionAppearance = UAM;
            this.gridLabor.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gridLabor.Location = new System.Drawing.Point(0, 0);
            this.gridLabor.Name = global::A.W.A(34721);
            this.gridLabor.Size = new System.Drawing.Size(800, 67);
            this.gridLabor.TabIndex = 0;
            this.gridLabor.Text = global::A.W.A(34740);
            this.gridLabor.AfterCellUpdate += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.gridLabor_AfterCellUpdate);
            this.gridLabor.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.gridLabor_InitializeLayout);
            this.gridLabor.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.gridLabor_InitializeRow);
            this.gridLabor.AfterRowsDeleted += new System.EventHandler(this.gridLabor_SetRowAddBypass);
            this.gridLabor.BeforeRowActivate += new Infragistics.Win.UltraWinGrid.RowEventHandler(this.gridLabor_AfterRowEvent);
            this.gridLabor.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.gridLabor_ClickCellButton);
            this.gridLabor.BeforeAutoSizeEdit += new Infragistics.Win.UltraWinGrid.CancelableAutoSizeEditEventHandler(this.gridLabor_BeforeAutoSizeEdit);
            this.gridLabor.BeforeRowInsert += new Infragistics.Win.UltraWinGrid.BeforeRowInsertEventHandler(this.gridLabor_BeforeRowInsert);
            this.gridLabor.MouseEnterElement += new Infragistics.Win.UIElementEventHandler(this.gridLabor_MouseEnterElement);
            this.gridLabor.Enter += new System.EventHandler(this.DetailAreaA_Enter);
            // 
            // panelParts
            // 
            this.panelParts.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelParts.Controls.Add(this.gridPartRequests);
            this.panelParts.Controls.Add(this.gridParts);
            this.panelParts.Controls.Add(this.panelPartsToolbar);
            this.panelParts.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelParts.Location = new System.Drawing.Point(212, 663);
            this.panelParts.Name = global::A.W.A(34446);
            this.panelParts.Size = new System.Drawing.Size(802, 42);
            this.panelParts.TabIndex = 7;
            this.panelParts.Visible = false;
            this.panelParts.SizeChanged += new System.EventHandler(this.myPanelResizeHandler);
            // 
            // gridPartRequests
            // 
            this.gridPartRequests.Cursor = System.Windows.Forms.Cursors.Hand;
            UAN.FontData.BoldAsString = global::A.W.A(34306);
            UAN.TextHAlignAsString = global::A.W.A(2655);
            this.gridPartRequests.DisplayLayout.CaptionAppearance = UAN;
            this.gridPartRequests.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single;
            this.gridPartRequests.Dock = System.Windows.Forms.DockStyle.Top;
            this.gridPartRequests.Location = new System.Drawing.Point(0, 134);
            this.gridPartRequests.Name = global::A.W.A(175576);
            this.gridPartRequests.Size = new System.Drawing.Size(800, 128);
            this.gridPartRequests.TabIndex = 3;
            this.gridPartRequests.Text = global::A.W.A(175609);
            this.gridPartRequests.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.myGridInitHandlerApp);
            this.gridPartRequests.AfterRowsDeleted += new System.EventHandler(this.myPartsVisibilityHandler);
            this.gridPartRequests.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.myPartsGridClickCellButtonHandler);
            this.gridPartRequests.BeforeRowsDeleted += new Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventHandler(this.myGridBeforeRowsDeletedHandler);
            // 
            // gridParts
            // 
            this.gridParts.Cursor = System.Windows.Forms.Cursors.Default;
            UAO.FontData.BoldAsString = global::A.W.A(34306);
            UAO.TextHAlignAsString = global::A.W.A(2655);
            this.gridParts.DisplayLayout.CaptionAppearance = UAO;
            this.gridParts.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.gridParts.Dock = System.Windows.Forms.DockStyle.Top;
            this.gridParts.Location = new System.Drawing.Point(0, 20);
            this.gridParts.Name = global::A.W.A(34463);
            this.gridParts.Size = new System.Drawing.Size(800, 114);
            this.gridParts.TabIndex = 2;
            this.gridParts.Text = global::A.W.A(34482);
            this.gridParts.AfterCellUpdate += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.PartsGrid_CellChange);
            this.gridParts.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.PartsGrid_InitializeLayout);
            this.gridParts.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this._gridPart_InitializeRow_SetRowAccess);
            this.gridParts.AfterRowsDeleted += new System.EventHandler(this.MarkPartsChanged);
            this.gridParts.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this._gridPart_AfterCellActivate_F2_Delete_Row_Handler);
            this.gridParts.BeforeRowInsert += new Infragistics.Win.UltraWinGrid.BeforeRowInsertEventHandler(this.PartsGrid_BeforeRowInsert);
            this.gridParts.MouseEnterElement += new Infragistics.Win.UIElementEventHandler(this._gridPart_MouseMove_ErrorTooltip);
            this.gridParts.Enter += new System.EventHandler(this.PartsArea_Enter);
            // 
            // panelPartsToolbar
            // 
            this.panelPartsToolbar.Controls.Add(this.lblParts);
            this.panelPartsToolbar.Controls.Add(this.btnRefreshParts);
            this.panelPartsToolbar.Controls.Add(this.btnNewPart);
            this.panelPartsToolbar.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelPartsToolbar.Location = new System.Drawing.Point(0, 0);
            this.panelPartsToolbar.Name = global::A.W.A(34539);
            this.panelPartsToolbar.Size = new System.Drawing.Size(800, 20);
            this.panelPartsToolbar.TabIndex = 7;
            // 
            // lblParts
            // 
            this.lblParts.AutoSize = true;
            this.lblParts.Font = new System.Drawing.Font(global::A.W.A(12177), 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblParts.Location = new System.Drawing.Point(44, 4);
            this.lblParts.Name = global::A.W.A(34598);
            this.lblParts.Size = new System.Drawing.Size(226, 17);
            this.lblParts.TabIndex = 4;
            this.lblParts.Text = global::A.W.A(34482);
            // 
            // btnRefreshParts
            // 
            this.btnRefreshParts.FlatAppearance.BorderSize = 0;
            this.btnRefreshParts.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnRefreshParts.Image = ((System.Drawing.Image)(global::A.B.Refresh16));
            this.btnRefreshParts.Location = new System.Drawing.Point(22, 0);
            this.btnRefreshParts.Name = global::A.W.A(34635);
            this.btnRefreshParts.Size = new System.Drawing.Size(17, 17);
            this.btnRefreshParts.TabIndex = 6;
            this.btnRefreshParts.UseVisualStyleBackColor = true;
            this.btnRefreshParts.Click += new System.EventHandler(this.RefreshParts_Click);
            // 
            // btnNewPart
            // 
            this.btnNewPart.FlatAppearance.BorderSize = 0;
            this.btnNewPart.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnNewPart.Image = ((System.Drawing.Image)(global::A.B.New16));
            this.btnNewPart.Location = new System.Drawing.Point(0, 0);
            this.btnNewPart.Name = global::A.W.A(34684);
            this.btnNewPart.Size = new System.Drawing.Size(17, 17);
            this.btnNewPart.TabIndex = 5;
            this.btnNewPart.UseVisualStyleBackColor = true;
            this.btnNewPart.Click += new System.EventHandler(this.NewPart_Click);
            // 
            // panelExpenses
            // 
            this.panelExpenses.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelExpenses.Controls.Add(this.ultraGrid1);
            this.panelExpenses.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelExpenses.Location = new System.Drawing.Point(212, 705);
            this.panelExpenses.Name = global::A.W.A(175680);
            this.panelExpenses.Size = new System.Drawing.Size(802, 74);
            this.panelExpenses.TabIndex = 8;
            this.panelExpenses.Visible = false;
            // 
            // ultraGrid1
            // 
            this.ultraGrid1.Cursor = System.Windows.Forms.Cursors.Default;
            UAP.FontData.BoldAsString = global::A.W.A(34306);
            UAP.TextHAlignAsString = global::A.W.A(2655);
            this.ultraGrid1.DisplayLayout.CaptionAppearance = UAP;
            this.ultraGrid1.DisplayLayout.GroupByBox.Hidden = true;
            this.ultraGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraGrid1.Location = new System.Drawing.Point(0, 0);
            this.ultraGrid1.Name = global::A.W.A(175701);
            this.ultraGrid1.Size = new System.Drawing.Size(800, 72);
            this.ultraGrid1.TabIndex = 4;
            this.ultraGrid1.Text = global::A.W.A(59109);
            this.ultraGrid1.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.UltraGrid1_InitializeLayout);
            this.ultraGrid1.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.ultraGrid1_InitializeRow);
            this.ultraGrid1.AfterRowsDeleted += new System.EventHandler(this.txtOverall_TextChanged);
            this.ultraGrid1.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.ultraGrid1_ClickCellButton);
            this.ultraGrid1.BeforeAutoSizeEdit += new Infragistics.Win.UltraWinGrid.CancelableAutoSizeEditEventHandler(this.ultraGrid3_EditorResizing);
            this.ultraGrid1.BeforeRowInsert += new Infragistics.Win.UltraWinGrid.BeforeRowInsertEventHandler(this.ultraGrid1_BeforeRowInsert);
            this.ultraGrid1.MouseEnterElement += new Infragistics.Win.UIElementEventHandler(this.E_MouseEnterElement);
            // 
            // panelOutsideService
            // 
            this.panelOutsideService.AutoScroll = true;
            this.panelOutsideService.Controls.Add(this.panelOutsideServiceRight);
            this.panelOutsideService.Controls.Add(this.panelOutsideServiceMiddle);
            this.panelOutsideService.Controls.Add(this.panelOutsideServiceLeft);
            this.panelOutsideService.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelOutsideService.Location = new System.Drawing.Point(212, 779);
            this.panelOutsideService.Name = global::A.W.A(175724);
            this.panelOutsideService.Size = new System.Drawing.Size(802, 312);
            this.panelOutsideService.TabIndex = 9;
            this.panelOutsideService.Visible = false;
            this.panelOutsideService.SizeChanged += new System.EventHandler(this.OutsideServicePanel_Resize);
            // 
            // panelOutsideServiceRight
            // 
            this.panelOutsideServiceRight.AutoScroll = true;
            this.panelOutsideServiceRight.BackColor = System.Drawing.SystemColors.Control;
            this.panelOutsideServiceRight.Controls.Add(this.caa);
            this.panelOutsideServiceRight.Controls.Add(this.cab);
            this.panelOutsideServiceRight.Controls.Add(this.bzy);
            this.panelOutsideServiceRight.Controls.Add(this.bzz);
            this.panelOutsideServiceRight.Controls.Add(this.bzw);
            this.panelOutsideServiceRight.Controls.Add(this.bzx);
            this.panelOutsideServiceRight.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelOutsideServiceRight.Location = new System.Drawing.Point(480, 0);
            this.panelOutsideServiceRight.Name = global::A.W.A(175759);
            this.panelOutsideServiceRight.Size = new System.Drawing.Size(322, 312);
            this.panelOutsideServiceRight.TabIndex = 2;
            // 
            // caa
            // 
            this.caa.Location = new System.Drawing.Point(0, 92);
            this.caa.Name = global::A.W.A(175804);
            this.caa.Size = new System.Drawing.Size(44, 19);
            this.caa.TabIndex = 152;
            this.caa.Tag = global::A.W.A(173017);
            this.caa.Text = global::A.W.A(175889);
            this.caa.WrapText = false;
            // 
            // cab
            // 
            this.cab.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cab.GZEnabled = true;
            this.cab.GZReadOnly = false;
            this.cab.Location = new System.Drawing.Point(-343, 87);
            this.cab.Name = global::A.W.A(175988);
            this.cab.Size = new System.Drawing.Size(77, 24);
            this.cab.TabIndex = 151;
            // 
            // bzy
            // 
            this.bzy.Location = new System.Drawing.Point(0, 55);
            this.bzy.Name = global::A.W.A(176071);
            this.bzy.Size = new System.Drawing.Size(44, 19);
            this.bzy.TabIndex = 150;
            this.bzy.Tag = global::A.W.A(173017);
            this.bzy.Text = global::A.W.A(176146);
            this.bzy.WrapText = false;
            // 
            // bzz
            // 
            this.bzz.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.bzz.GZEnabled = true;
            this.bzz.GZReadOnly = false;
            this.bzz.Location = new System.Drawing.Point(-324, 50);
            this.bzz.Name = global::A.W.A(176235);
            this.bzz.Size = new System.Drawing.Size(58, 24);
            this.bzz.TabIndex = 149;
            // 
            // bzw
            // 
            this.bzw.Location = new System.Drawing.Point(0, 20);
            this.bzw.Name = global::A.W.A(176308);
            this.bzw.Size = new System.Drawing.Size(77, 18);
            this.bzw.TabIndex = 148;
            this.bzw.Tag = global::A.W.A(173017);
            this.bzw.Text = global::A.W.A(176385);
            this.bzw.WrapText = false;
            // 
            // bzx
            // 
            this.bzx.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.bzx.GZEnabled = true;
            this.bzx.GZReadOnly = false;
            this.bzx.Location = new System.Drawing.Point(-324, 14);
            this.bzx.Name = global::A.W.A(176476);
            this.bzx.Size = new System.Drawing.Size(68, 24);
            this.bzx.TabIndex = 147;
            // 
            // panelOutsideServiceMiddle
            // 
            this.panelOutsideServiceMiddle.AutoScroll = true;
            this.panelOutsideServiceMiddle.BackColor = System.Drawing.SystemColors.Control;
            this.panelOutsideServiceMiddle.Controls.Add(this.bzo);
            this.panelOutsideServiceMiddle.Controls.Add(this.bzp);
            this.panelOutsideServiceMiddle.Controls.Add(this.bzq);
            this.panelOutsideServiceMiddle.Controls.Add(this.bzr);
            this.panelOutsideServiceMiddle.Controls.Add(this.bzj);
            this.panelOutsideServiceMiddle.Controls.Add(this.bzi);
            this.panelOutsideServiceMiddle.Controls.Add(this.btnVendorSentViaEdit);
            this.panelOutsideServiceMiddle.Controls.Add(this.cmbVendorSentVia);
            this.panelOutsideServiceMiddle.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelOutsideServiceMiddle.Location = new System.Drawing.Point(240, 0);
            this.panelOutsideServiceMiddle.Name = global::A.W.A(176551);
            this.panelOutsideServiceMiddle.Size = new System.Drawing.Size(240, 312);
            this.panelOutsideServiceMiddle.TabIndex = 1;
            // 
            // bzo
            // 
            this.bzo.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.bzo.Location = new System.Drawing.Point(-342, 123);
            this.bzo.MaskInput = "";
            this.bzo.Name = global::A.W.A(176598);
            this.bzo.Size = new System.Drawing.Size(58, 24);
            this.bzo.TabIndex = 158;
            this.bzo.Tag = global::A.W.A(173017);
            // 
            // bzp
            // 
            this.bzp.Location = new System.Drawing.Point(0, 129);
            this.bzp.Name = global::A.W.A(176683);
            this.bzp.Size = new System.Drawing.Size(48, 19);
            this.bzp.TabIndex = 159;
            this.bzp.Tag = global::A.W.A(173017);
            this.bzp.Text = global::A.W.A(176770);
            this.bzp.WrapText = false;
            // 
            // bzq
            // 
            this.bzq.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.bzq.Location = new System.Drawing.Point(-342, 87);
            this.bzq.MaskInput = "";
            this.bzq.Name = global::A.W.A(176871);
            this.bzq.Size = new System.Drawing.Size(58, 24);
            this.bzq.TabIndex = 156;
            this.bzq.Tag = global::A.W.A(173017);
            // 
            // bzr
            // 
            this.bzr.Location = new System.Drawing.Point(0, 92);
            this.bzr.Name = global::A.W.A(176954);
            this.bzr.Size = new System.Drawing.Size(86, 19);
            this.bzr.TabIndex = 157;
            this.bzr.Tag = global::A.W.A(173017);
            this.bzr.Text = global::A.W.A(177039);
            this.bzr.WrapText = false;
            // 
            // bzj
            // 
            this.bzj.Location = new System.Drawing.Point(0, 55);
            this.bzj.Name = global::A.W.A(177138);
            this.bzj.Size = new System.Drawing.Size(86, 19);
            this.bzj.TabIndex = 153;
            this.bzj.Tag = global::A.W.A(173017);
            this.bzj.Text = global::A.W.A(177227);
            this.bzj.WrapText = false;
            // 
            // bzi
            // 
            this.bzi.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.bzi.Location = new System.Drawing.Point(-342, 50);
            this.bzi.Name = global::A.W.A(177330);
            this.bzi.Size = new System.Drawing.Size(58, 24);
            this.bzi.TabIndex = 152;
            this.bzi.Tag = global::A.W.A(173017);
            // 
            // btnVendorSentViaEdit
            // 
            UAQ.TextHAlignAsString = global::A.W.A(2655);
            this.btnVendorSentViaEdit.Appearance = UAQ;
            this.btnVendorSentViaEdit.Location = new System.Drawing.Point(0, 14);
            this.btnVendorSentViaEdit.Name = global::A.W.A(177417);
            this.btnVendorSentViaEdit.Size = new System.Drawing.Size(115, 24);
            this.btnVendorSentViaEdit.TabIndex = 7;
            this.btnVendorSentViaEdit.Tag = global::A.W.A(173017);
            this.btnVendorSentViaEdit.Text = global::A.W.A(177508);
            this.btnVendorSentViaEdit.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnVendorSentViaEdit.Click += new System.EventHandler(this.VendorSentViaEdit_Click);
            // 
            // cmbVendorSentVia
            // 
            this.cmbVendorSentVia.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cmbVendorSentVia.Location = new System.Drawing.Point(-342, 14);
            this.cmbVendorSentVia.Name = global::A.W.A(177613);
            this.cmbVendorSentVia.Size = new System.Drawing.Size(58, 24);
            this.cmbVendorSentVia.TabIndex = 8;
            this.cmbVendorSentVia.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.FillVendorSentViaList);
            // 
            // panelOutsideServiceLeft
            // 
            this.panelOutsideServiceLeft.AutoScroll = true;
            this.panelOutsideServiceLeft.BackColor = System.Drawing.SystemColors.Control;
            this.panelOutsideServiceLeft.Controls.Add(this.bzm);
            this.panelOutsideServiceLeft.Controls.Add(this.bzn);
            this.panelOutsideServiceLeft.Controls.Add(this.bzk);
            this.panelOutsideServiceLeft.Controls.Add(this.bzl);
            this.panelOutsideServiceLeft.Controls.Add(this.bzg);
            this.panelOutsideServiceLeft.Controls.Add(this.bzh);
            this.panelOutsideServiceLeft.Controls.Add(this.cmbVendorSentTo);
            this.panelOutsideServiceLeft.Controls.Add(this.btnVendorSentToEdit);
            this.panelOutsideServiceLeft.Controls.Add(this.bzf);
            this.panelOutsideServiceLeft.Controls.Add(this.bze);
            this.panelOutsideServiceLeft.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelOutsideServiceLeft.Location = new System.Drawing.Point(0, 0);
            this.panelOutsideServiceLeft.Name = global::A.W.A(177702);
            this.panelOutsideServiceLeft.Size = new System.Drawing.Size(240, 312);
            this.panelOutsideServiceLeft.TabIndex = 0;
            // 
            // bzm
            // 
            this.bzm.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.bzm.Location = new System.Drawing.Point(-642, 123);
            this.bzm.MaskInput = "";
            this.bzm.Name = global::A.W.A(177745);
            this.bzm.Size = new System.Drawing.Size(107, 24);
            this.bzm.TabIndex = 154;
            this.bzm.Tag = global::A.W.A(173017);
            // 
            // bzn
            // 
            this.bzn.Location = new System.Drawing.Point(0, 129);
            this.bzn.Name = global::A.W.A(177826);
            this.bzn.Size = new System.Drawing.Size(144, 19);
            this.bzn.TabIndex = 155;
            this.bzn.Tag = global::A.W.A(173017);
            this.bzn.Text = global::A.W.A(177909);
            this.bzn.WrapText = false;
            // 
            // bzk
            // 
            this.bzk.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.bzk.Location = new System.Drawing.Point(-642, 83);
            this.bzk.MaskInput = "";
            this.bzk.Name = global::A.W.A(178006);
            this.bzk.Size = new System.Drawing.Size(107, 24);
            this.bzk.TabIndex = 152;
            this.bzk.Tag = global::A.W.A(173017);
            // 
            // bzl
            // 
            this.bzl.Location = new System.Drawing.Point(0, 92);
            this.bzl.Name = global::A.W.A(178085);
            this.bzl.Size = new System.Drawing.Size(58, 19);
            this.bzl.TabIndex = 153;
            this.bzl.Tag = global::A.W.A(173017);
            this.bzl.Text = global::A.W.A(178166);
            this.bzl.WrapText = false;
            // 
            // bzg
            // 
            this.bzg.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.bzg.Location = new System.Drawing.Point(-642, 50);
            this.bzg.Name = global::A.W.A(178261);
            this.bzg.Size = new System.Drawing.Size(107, 24);
            this.bzg.TabIndex = 150;
            this.bzg.Tag = global::A.W.A(173017);
            // 
            // bzh
            // 
            this.bzh.Location = new System.Drawing.Point(0, 55);
            this.bzh.Name = global::A.W.A(178338);
            this.bzh.Size = new System.Drawing.Size(58, 19);
            this.bzh.TabIndex = 151;
            this.bzh.Tag = global::A.W.A(173017);
            this.bzh.Text = global::A.W.A(178417);
            this.bzh.WrapText = false;
            // 
            // cmbVendorSentTo
            // 
            this.cmbVendorSentTo.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cmbVendorSentTo.Location = new System.Drawing.Point(-642, 14);
            this.cmbVendorSentTo.Name = global::A.W.A(178510);
            this.cmbVendorSentTo.Size = new System.Drawing.Size(115, 24);
            this.cmbVendorSentTo.TabIndex = 6;
            this.cmbVendorSentTo.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.FillVendorSentToList);
            this.cmbVendorSentTo.ValueChanged += new System.EventHandler(this.VendorSentTo_ValueChanged);
            // 
            // btnVendorSentToEdit
            // 
            UAR.TextHAlignAsString = global::A.W.A(2655);
            this.btnVendorSentToEdit.Appearance = UAR;
            this.btnVendorSentToEdit.Location = new System.Drawing.Point(0, 14);
            this.btnVendorSentToEdit.Name = global::A.W.A(178597);
            this.btnVendorSentToEdit.Size = new System.Drawing.Size(119, 24);
            this.btnVendorSentToEdit.TabIndex = 5;
            this.btnVendorSentToEdit.Tag = global::A.W.A(173017);
            this.btnVendorSentToEdit.Text = global::A.W.A(178686);
            this.btnVendorSentToEdit.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnVendorSentToEdit.Click += new System.EventHandler(this.VendorSentToEdit_Click);
            // 
            // bzf
            // 
            this.bzf.AcceptsReturn = true;
            this.bzf.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
            this.bzf.Location = new System.Drawing.Point(0, 186);
            this.bzf.Multiline = true;
            this.bzf.Name = global::A.W.A(178789);
            this.bzf.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.bzf.Size = new System.Drawing.Size(144, 120);
            this.bzf.TabIndex = 132;
            this.bzf.Tag = global::A.W.A(173017);
            // 
            // bze
            // 
            this.bze.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.bze.Location = new System.Drawing.Point(0, 166);
            this.bze.Name = global::A.W.A(178858);
            this.bze.Size = new System.Drawing.Size(0, 19);
            this.bze.TabIndex = 133;
            this.bze.Tag = global::A.W.A(7011);
            this.bze.Text = global::A.W.A(178929);
            this.bze.WrapText = false;
            // 
            // panelScheduledUsers
            // 
            this.panelScheduledUsers.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelScheduledUsers.Controls.Add(this.gridScheduledUsers);
            this.panelScheduledUsers.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelScheduledUsers.Location = new System.Drawing.Point(212, 1091);
            this.panelScheduledUsers.Name = global::A.W.A(179014);
            this.panelScheduledUsers.Size = new System.Drawing.Size(802, 33);
            this.panelScheduledUsers.TabIndex = 10;
            this.panelScheduledUsers.Visible = false;
            // 
            // gridScheduledUsers
            // 
            this.gridScheduledUsers.Cursor = System.Windows.Forms.Cursors.Default;
            UAS.FontData.BoldAsString = global::A.W.A(34306);
            UAS.TextHAlignAsString = global::A.W.A(2655);
            this.gridScheduledUsers.DisplayLayout.CaptionAppearance = UAS;
            this.gridScheduledUsers.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gridScheduledUsers.Location = new System.Drawing.Point(0, 0);
            this.gridScheduledUsers.Name = global::A.W.A(34799);
            this.gridScheduledUsers.Size = new System.Drawing.Size(800, 31);
            this.gridScheduledUsers.TabIndex = 3;
            this.gridScheduledUsers.Text = global::A.W.A(19854);
            this.gridScheduledUsers.AfterCellUpdate += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.gridScheduledUsers_AfterCellUpdate);
            this.gridScheduledUsers.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this._gridSchedule_InitializeLayout_SetSpecialLayoutProperties);
            this.gridScheduledUsers.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this._gridSchedule_InitializeRow_SetRowAccess);
            this.gridScheduledUsers.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this._gridSchedule_AfterCellActivate_F2_Delete_Row_Handler);
            this.gridScheduledUsers.BeforeRowInsert += new Infragistics.Win.UltraWinGrid.BeforeRowInsertEventHandler(this._fgridSchedule_BeforeRowInsert_Catch_And_Cancel_Add_A_New_Row);
            this.gridScheduledUsers.MouseEnterElement += new Infragistics.Win.UIElementEventHandler(this._gridSchedule_MouseMove_ErrorTooltip);
            this.gridScheduledUsers.Enter += new System.EventHandler(this.DetailAreaB_Enter);
            // 
            // panelTasks
            // 
            this.panelTasks.Controls.Add(this.tasksugrid);
            this.panelTasks.Controls.Add(this.panelTaskGroup);
            this.panelTasks.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelTasks.Location = new System.Drawing.Point(212, 1124);
            this.panelTasks.Name = global::A.W.A(179047);
            this.panelTasks.Size = new System.Drawing.Size(802, 24);
            this.panelTasks.TabIndex = 11;
            this.panelTasks.Visible = false;
            // 
            // tasksugrid
            // 
            this.tasksugrid.Cursor = System.Windows.Forms.Cursors.Default;
            UAT.FontData.BoldAsString = global::A.W.A(34306);
            UAT.TextHAlignAsString = global::A.W.A(2655);
            this.tasksugrid.DisplayLayout.CaptionAppearance = UAT;
            this.tasksugrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tasksugrid.Location = new System.Drawing.Point(0, 83);
            this.tasksugrid.Name = global::A.W.A(179062);
            this.tasksugrid.Size = new System.Drawing.Size(802, 0);
            this.tasksugrid.TabIndex = 4;
            this.tasksugrid.Text = global::A.W.A(179081);
            this.tasksugrid.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.tasksugrid_InitializeLayout);
            this.tasksugrid.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.tasksugrid_InitializeRow);
            this.tasksugrid.AfterRowsDeleted += new System.EventHandler(this.txtTaskOverall_TextChanged);
            this.tasksugrid.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.tasksugrid_ClickCellButton);
            this.tasksugrid.MouseEnterElement += new Infragistics.Win.UIElementEventHandler(this.E_MouseEnterElement);
            // 
            // panelTaskGroup
            // 
            this.panelTaskGroup.Controls.Add(this.cmbTaskGroup);
            this.panelTaskGroup.Controls.Add(this.btnAddTaskGroup);
            this.panelTaskGroup.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelTaskGroup.Location = new System.Drawing.Point(0, 0);
            this.panelTaskGroup.Name = global::A.W.A(179138);
            this.panelTaskGroup.Size = new System.Drawing.Size(802, 83);
            this.panelTaskGroup.TabIndex = 0;
            // 
            // cmbTaskGroup
            // 
            this.cmbTaskGroup.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            UAV.Image = ((object)(global::A.B.New16));
            UAU.Appearance = UAV;
            this.cmbTaskGroup.ButtonsLeft.Add(UAU);
            this.cmbTaskGroup.Location = new System.Drawing.Point(10, 28);
            this.cmbTaskGroup.Name = global::A.W.A(179159);
            this.cmbTaskGroup.Size = new System.Drawing.Size(449, 24);
            this.cmbTaskGroup.TabIndex = 8;
            this.cmbTaskGroup.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.LoadTaskGroupCombo);
            this.cmbTaskGroup.EditorButtonClick += new Infragistics.Win.UltraWinEditors.EditorButtonEventHandler(this.btnSelectTaskGroup_Click);
            // 
            // btnAddTaskGroup
            // 
            this.btnAddTaskGroup.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            UAW.TextHAlignAsString = global::A.W.A(2655);
            this.btnAddTaskGroup.Appearance = UAW;
            this.btnAddTaskGroup.Location = new System.Drawing.Point(0, 0);
            this.btnAddTaskGroup.Name = global::A.W.A(148291);
            this.btnAddTaskGroup.Size = new System.Drawing.Size(459, 28);
            this.btnAddTaskGroup.TabIndex = 7;
            this.btnAddTaskGroup.Tag = global::A.W.A(7011);
            this.btnAddTaskGroup.Text = global::A.W.A(179200);
            this.btnAddTaskGroup.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnAddTaskGroup.Click += new System.EventHandler(this.btnAddTaskGroup_Click);
            // 
            // panelTravel
            // 
            this.panelTravel.Controls.Add(this.gridTravel);
            this.panelTravel.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelTravel.Location = new System.Drawing.Point(212, 1148);
            this.panelTravel.Name = global::A.W.A(179269);
            this.panelTravel.Size = new System.Drawing.Size(802, 28);
            this.panelTravel.TabIndex = 12;
            this.panelTravel.Visible = false;
            // 
            // gridTravel
            // 
            this.gridTravel.Cursor = System.Windows.Forms.Cursors.Default;
            UAX.FontData.BoldAsString = global::A.W.A(34306);
            UAX.TextHAlignAsString = global::A.W.A(2655);
            this.gridTravel.DisplayLayout.CaptionAppearance = UAX;
            this.gridTravel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gridTravel.Location = new System.Drawing.Point(0, 0);
            this.gridTravel.Name = global::A.W.A(179288);
            this.gridTravel.Size = new System.Drawing.Size(802, 28);
            this.gridTravel.TabIndex = 1;
            this.gridTravel.Text = global::A.W.A(58889);
            this.gridTravel.AfterCellUpdate += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.gridTravel_AfterCellUpdate);
            this.gridTravel.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.gridTravel_InitializeLayout);
            this.gridTravel.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.gridTravel_InitializeRow);
            this.gridTravel.AfterRowsDeleted += new System.EventHandler(this.OnDataChanged);
            this.gridTravel.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.gridTravel_ClickCellButton);
            this.gridTravel.BeforeAutoSizeEdit += new Infragistics.Win.UltraWinGrid.CancelableAutoSizeEditEventHandler(this.gridTravel_BeforeAutoSizeEdit);
            this.gridTravel.BeforeRowInsert += new Infragistics.Win.UltraWinGrid.BeforeRowInsertEventHandler(this.travelGrid_BeforeRowInsert);
            this.gridTravel.MouseEnterElement += new Infragistics.Win.UIElementEventHandler(this.gridTravel_MouseEnterElement);
            this.gridTravel.Enter += new System.EventHandler(this.DetailAreaC_Enter);
            // 
            // panelUnit
            // 
            this.panelUnit.AutoScroll = true;
            this.panelUnit.Controls.Add(this.caj);
            this.panelUnit.Controls.Add(this.cmbUnitServiceType);
            this.panelUnit.Controls.Add(this.btnUnitServiceTypeList);
            this.panelUnit.Controls.Add(this.cmbUnit);
            this.panelUnit.Controls.Add(this.btnUnitEdit);
            this.panelUnit.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelUnit.Location = new System.Drawing.Point(212, 1176);
            this.panelUnit.Name = global::A.W.A(179309);
            this.panelUnit.Size = new System.Drawing.Size(802, 267);
            this.panelUnit.TabIndex = 13;
            this.panelUnit.Visible = false;
            // 
            // caj
            // 
            this.caj.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.caj.BorderStyle = Infragistics.Win.UIElementBorderStyle.Etched;
            this.caj.Location = new System.Drawing.Point(19, 65);
            this.caj.Multiline = true;
            this.caj.Name = global::A.W.A(179324);
            this.caj.ReadOnly = true;
            this.caj.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.caj.Size = new System.Drawing.Size(773, 197);
            this.caj.TabIndex = 154;
            // 
            // cmbUnitServiceType
            // 
            this.cmbUnitServiceType.Location = new System.Drawing.Point(19, 37);
            this.cmbUnitServiceType.Name = global::A.W.A(179353);
            this.cmbUnitServiceType.Size = new System.Drawing.Size(288, 24);
            this.cmbUnitServiceType.TabIndex = 153;
            this.cmbUnitServiceType.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.FillUnitServiceTypeList);
            // 
            // btnUnitServiceTypeList
            // 
            UAY.TextHAlignAsString = global::A.W.A(2655);
            this.btnUnitServiceTypeList.Appearance = UAY;
            this.btnUnitServiceTypeList.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft;
            this.btnUnitServiceTypeList.Location = new System.Drawing.Point(19, 9);
            this.btnUnitServiceTypeList.Name = global::A.W.A(179418);
            this.btnUnitServiceTypeList.Size = new System.Drawing.Size(279, 28);
            this.btnUnitServiceTypeList.TabIndex = 152;
            this.btnUnitServiceTypeList.Tag = global::A.W.A(7011);
            this.btnUnitServiceTypeList.Text = global::A.W.A(179485);
            this.btnUnitServiceTypeList.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnUnitServiceTypeList.Click += new System.EventHandler(this.UnitServiceTypeList_Click);
            // 
            // cmbUnit
            // 
            this.cmbUnit.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.cmbUnit.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
            this.cmbUnit.LimitToList = true;
            this.cmbUnit.Location = new System.Drawing.Point(326, 37);
            this.cmbUnit.Name = global::A.W.A(179526);
            this.cmbUnit.Size = new System.Drawing.Size(466, 24);
            this.cmbUnit.TabIndex = 151;
            this.cmbUnit.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.FillUnitList);
            this.cmbUnit.SelectionChanged += new System.EventHandler(this.Unit_SelectionChanged);
            // 
            // btnUnitEdit
            // 
            this.btnUnitEdit.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            UAZ.TextHAlignAsString = global::A.W.A(2655);
            this.btnUnitEdit.Appearance = UAZ;
            this.btnUnitEdit.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft;
            this.btnUnitEdit.Location = new System.Drawing.Point(326, 9);
            this.btnUnitEdit.Name = global::A.W.A(179569);
            this.btnUnitEdit.Size = new System.Drawing.Size(456, 28);
            this.btnUnitEdit.TabIndex = 150;
            this.btnUnitEdit.Tag = global::A.W.A(7011);
            this.btnUnitEdit.Text = global::A.W.A(179588);
            this.btnUnitEdit.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnUnitEdit.Click += new System.EventHandler(this.UnitEdit_Click);
            // 
            // panelButtons
            // 
            this.panelButtons.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelButtons.Controls.Add(this.btnLoansPanel);
            this.panelButtons.Controls.Add(this.btnSortCustomFields);
            this.panelButtons.Controls.Add(this.btnOutsideServicePanel);
            this.panelButtons.Controls.Add(this.btnExpensesPanel);
            this.panelButtons.Controls.Add(this.btnTasksPanel);
            this.panelButtons.Controls.Add(this.btnScheduledUsersPanel);
            this.panelButtons.Controls.Add(this.btnTravelPanel);
            this.panelButtons.Controls.Add(this.btnPartsPanel);
            this.panelButtons.Controls.Add(this.btnUnitPanel);
            this.panelButtons.Controls.Add(this.btnLaborPanel);
            this.panelButtons.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelButtons.Location = new System.Drawing.Point(0, 594);
            this.panelButtons.Name = global::A.W.A(179607);
            this.panelButtons.Size = new System.Drawing.Size(202, 301);
            this.panelButtons.TabIndex = 14;
            this.panelButtons.SizeChanged += new System.EventHandler(this.ButtonsPanel_Resize);
            // 
            // btnLoansPanel
            // 
            UBA.TextHAlignAsString = global::A.W.A(2655);
            this.btnLoansPanel.Appearance = UBA;
            this.btnLoansPanel.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton;
            this.btnLoansPanel.Location = new System.Drawing.Point(-1, 249);
            this.btnLoansPanel.Name = global::A.W.A(179634);
            this.btnLoansPanel.Size = new System.Drawing.Size(201, 27);
            this.btnLoansPanel.TabIndex = 9;
            this.btnLoansPanel.Text = global::A.W.A(59001);
            this.btnLoansPanel.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnLoansPanel.Click += new System.EventHandler(this.LoansPanelButton_Click);
            // 
            // btnSortCustomFields
            // 
            UBB.TextHAlignAsString = global::A.W.A(2655);
            this.btnSortCustomFields.Appearance = UBB;
            this.btnSortCustomFields.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003ToolbarButton;
            this.btnSortCustomFields.Location = new System.Drawing.Point(0, 222);
            this.btnSortCustomFields.Name = global::A.W.A(179659);
            this.btnSortCustomFields.Size = new System.Drawing.Size(202, 27);
            this.btnSortCustomFields.TabIndex = 8;
            this.btnSortCustomFields.Text = global::A.W.A(59223);
            this.btnSortCustomFields.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnSortCustomFields.Visible = false;
            this.btnSortCustomFields.Click += new System.EventHandler(this.CustomFieldsPanelButton_Click);
            // 
            // btnOutsideServicePanel
            // 
            UBC.TextHAlignAsString = global::A.W.A(2655);
            this.btnOutsideServicePanel.Appearance = UBC;
            this.btnOutsideServicePanel.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003ToolbarButton;
            this.btnOutsideServicePanel.Location = new System.Drawing.Point(0, 194);
            this.btnOutsideServicePanel.Name = global::A.W.A(179698);
            this.btnOutsideServicePanel.Size = new System.Drawing.Size(202, 26);
            this.btnOutsideServicePanel.TabIndex = 7;
            this.btnOutsideServicePanel.Text = global::A.W.A(179741);
            this.btnOutsideServicePanel.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnOutsideServicePanel.Click += new System.EventHandler(this.OutsideServicePanelButton_Click);
            // 
            // btnExpensesPanel
            // 
            UBD.TextHAlignAsString = global::A.W.A(2655);
            this.btnExpensesPanel.Appearance = UBD;
            this.btnExpensesPanel.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003ToolbarButton;
            this.btnExpensesPanel.Location = new System.Drawing.Point(0, 166);
            this.btnExpensesPanel.Name = global::A.W.A(179816);
            this.btnExpensesPanel.Size = new System.Drawing.Size(202, 27);
            this.btnExpensesPanel.TabIndex = 6;
            this.btnExpensesPanel.Text = global::A.W.A(59109);
            this.btnExpensesPanel.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnExpensesPanel.Click += new System.EventHandler(this.ExpensesPanelButton_Click);
            // 
            // btnTasksPanel
            // 
            UBE.TextHAlignAsString = global::A.W.A(2655);
            this.btnTasksPanel.Appearance = UBE;
            this.btnTasksPanel.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003ToolbarButton;
            this.btnTasksPanel.Location = new System.Drawing.Point(0, 138);
            this.btnTasksPanel.Name = global::A.W.A(179847);
            this.btnTasksPanel.Size = new System.Drawing.Size(202, 27);
            this.btnTasksPanel.TabIndex = 5;
            this.btnTasksPanel.Text = global::A.W.A(179081);
            this.btnTasksPanel.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnTasksPanel.Click += new System.EventHandler(this.TasksPanelButton_Click);
            // 
            // btnScheduledUsersPanel
            // 
            UBF.TextHAlignAsString = global::A.W.A(2655);
            this.btnScheduledUsersPanel.Appearance = UBF;
            this.btnScheduledUsersPanel.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003ToolbarButton;
            this.btnScheduledUsersPanel.Location = new System.Drawing.Point(0, 111);
            this.btnScheduledUsersPanel.Name = global::A.W.A(179872);
            this.btnScheduledUsersPanel.Size = new System.Drawing.Size(202, 26);
            this.btnScheduledUsersPanel.TabIndex = 4;
            this.btnScheduledUsersPanel.Text = global::A.W.A(19854);
            this.btnScheduledUsersPanel.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnScheduledUsersPanel.Click += new System.EventHandler(this.ScheduledUsersPanelButton_Click);
            // 
            // btnTravelPanel
            // 
            UBG.TextHAlignAsString = global::A.W.A(2655);
            this.btnTravelPanel.Appearance = UBG;
            this.btnTravelPanel.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003ToolbarButton;
            this.btnTravelPanel.Location = new System.Drawing.Point(0, 83);
            this.btnTravelPanel.Name = global::A.W.A(179915);
            this.btnTravelPanel.Size = new System.Drawing.Size(202, 27);
            this.btnTravelPanel.TabIndex = 3;
            this.btnTravelPanel.Text = global::A.W.A(58889);
            this.btnTravelPanel.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnTravelPanel.Click += new System.EventHandler(this.TravelPanelButton_Click);
            // 
            // btnPartsPanel
            // 
            UBH.TextHAlignAsString = global::A.W.A(2655);
            this.btnPartsPanel.Appearance = UBH;
            this.btnPartsPanel.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003ToolbarButton;
            this.btnPartsPanel.Location = new System.Drawing.Point(0, 55);
            this.btnPartsPanel.Name = global::A.W.A(179944);
            this.btnPartsPanel.Size = new System.Drawing.Size(202, 27);
            this.btnPartsPanel.TabIndex = 2;
            this.btnPartsPanel.Text = global::A.W.A(34482);
            this.btnPartsPanel.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnPartsPanel.Click += new System.EventHandler(this.PartsPanelButton_Click);
            // 
            // btnUnitPanel
            // 
            UBI.TextHAlignAsString = global::A.W.A(2655);
            this.btnUnitPanel.Appearance = UBI;
            this.btnUnitPanel.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003ToolbarButton;
            this.btnUnitPanel.Location = new System.Drawing.Point(0, 28);
            this.btnUnitPanel.Name = global::A.W.A(179969);
            this.btnUnitPanel.Size = new System.Drawing.Size(202, 26);
            this.btnUnitPanel.TabIndex = 1;
            this.btnUnitPanel.Text = global::A.W.A(179588);
            this.btnUnitPanel.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnUnitPanel.Click += new System.EventHandler(this.UnitPanelButton_Click);
            // 
            // btnLaborPanel
            // 
            UBJ.TextHAlignAsString = global::A.W.A(2655);
            this.btnLaborPanel.Appearance = UBJ;
            this.btnLaborPanel.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003ToolbarButton;
            this.btnLaborPanel.Location = new System.Drawing.Point(0, 0);
            this.btnLaborPanel.Name = global::A.W.A(179992);
            this.btnLaborPanel.Size = new System.Drawing.Size(202, 27);
            this.btnLaborPanel.TabIndex = 0;
            this.btnLaborPanel.Text = global::A.W.A(34740);
            this.btnLaborPanel.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btnLaborPanel.Click += new System.EventHandler(this.LaborPanelButton_Click);
            // 
            // panelCustomFields
            // 
            this.panelCustomFields.Controls.Add(this.ultraGridCustomFields);
            this.panelCustomFields.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelCustomFields.Location = new System.Drawing.Point(212, 1443);
            this.panelCustomFields.Name = global::A.W.A(180019);
            this.panelCustomFields.Size = new System.Drawing.Size(802, 64);
            this.panelCustomFields.TabIndex = 15;
            this.panelCustomFields.Visible = false;
            // 
            // ultraGridCustomFields
            // 
            this.ultraGridCustomFields.Cursor = System.Windows.Forms.Cursors.Default;
            UFA.FontData.BoldAsString = global::A.W.A(34306);
            this.ultraGridCustomFields.DisplayLayout.CaptionAppearance = UFA;
            this.ultraGridCustomFields.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraGridCustomFields.Location = new System.Drawing.Point(0, 0);
            this.ultraGridCustomFields.Name = global::A.W.A(7338);
            this.ultraGridCustomFields.Size = new System.Drawing.Size(802, 64);
            this.ultraGridCustomFields.TabIndex = 1;
            this.ultraGridCustomFields.Tag = global::A.W.A(7011);
            this.ultraGridCustomFields.Text = global::A.W.A(7359);
            this.ultraGridCustomFields.AfterCellUpdate += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.ultraGridCustomFields_AfterCellUpdate);
            this.ultraGridCustomFields.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.ultraGridCustomFields_InitializeRow);
            this.ultraGridCustomFields.MouseEnterElement += new Infragistics.Win.UIElementEventHandler(this.E_MouseEnterElement);
            // 
            // splitter
            // 
            this.splitter.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.splitter.Location = new System.Drawing.Point(202, 594);
            this.splitter.MinSize = 50;
            this.splitter.Name = global::A.W.A(49019);
            this.splitter.Size = new System.Drawing.Size(10, 301);
            this.splitter.TabIndex = 16;
            this.splitter.TabStop = false;
            // 
            // panelMain
            // 
            this.panelMain.Controls.Add(this.panelLoans);
            this.panelMain.Controls.Add(this.panelCustomFields);
            this.panelMain.Controls.Add(this.panelUnit);
            this.panelMain.Controls.Add(this.panelTravel);
            this.panelMain.Controls.Add(this.panelTasks);
            this.panelMain.Controls.Add(this.panelScheduledUsers);
            this.panelMain.Controls.Add(this.panelOutsideService);
            this.panelMain.Controls.Add(this.panelExpenses);
            this.panelMain.Controls.Add(this.panelParts);
            this.panelMain.Controls.Add(this.panelLabor);
            this.panelMain.Controls.Add(this.splitter);
            this.panelMain.Controls.Add(this.panelButtons);
            this.panelMain.Controls.Add(this.panelItems);
            this.panelMain.Controls.Add(this.panelPreventiveMaintenance);
            this.panelMain.Controls.Add(this.panelQuote);
            this.panelMain.Controls.Add(this.panelService);
            this.panelMain.Controls.Add(this.panelHeader);
            this.panelMain.Cursor = System.Windows.Forms.Cursors.Default;
            this.panelMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelMain.Location = new System.Drawing.Point(0, 129);
            this.panelMain.Name = global::A.W.A(180076);
            this.panelMain.Size = new System.Drawing.Size(1014, 895);
            this.panelMain.TabIndex = 0;
            // 
            // panelLoans
            // 
            this.panelLoans.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelLoans.Controls.Add(this.gridLoans);
            this.panelLoans.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelLoans.Location = new System.Drawing.Point(212, 1507);
            this.panelLoans.Name = global::A.W.A(180125);
            this.panelLoans.Size = new System.Drawing.Size(802, 74);
            this.panelLoans.TabIndex = 17;
            this.panelLoans.Visible = false;
            // 
            // gridLoans
            // 
            this.gridLoans.Cursor = System.Windows.Forms.Cursors.Default;
            UFB.FontData.BoldAsString = global::A.W.A(34306);
            UFB.TextHAlignAsString = global::A.W.A(2655);
            this.gridLoans.DisplayLayout.CaptionAppearance = UFB;
            this.gridLoans.DisplayLayout.GroupByBox.Hidden = true;
            this.gridLoans.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gridLoans.Location = new System.Drawing.Point(0, 0);
            this.gridLoans.Name = global::A.W.A(180140);
            this.gridLoans.Size = new System.Drawing.Size(800, 72);
            this.gridLoans.TabIndex = 4;
            this.gridLoans.Text = global::A.W.A(59001);
            this.gridLoans.AfterCellUpdate += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.myLoanGridAfterCellUpdateHandler);
            this.gridLoans.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.myGridInitHandlerLoan);
            this.gridLoans.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.E_InitializeRow);
            this.gridLoans.AfterRowsDeleted += new System.EventHandler(this.myLoanGridChangedHandler);
            this.gridLoans.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.E_ClickCell);
            this.gridLoans.BeforeAutoSizeEdit += new Infragistics.Win.UltraWinGrid.CancelableAutoSizeEditEventHandler(this.AfterUltraGridRowSizingStart);
            this.gridLoans.BeforeRowInsert += new Infragistics.Win.UltraWinGrid.BeforeRowInsertEventHandler(this.myLoanGridBeforeRowInsertHandler);
            this.gridLoans.MouseEnterElement += new Infragistics.Win.UIElementEventHandler(this.E_MouseEnterElement);
            // 
            // errorProvider
            // 
            this.errorProvider.ContainerControl = this;
            // 
            // toolTipManager
            // 
            this.toolTipManager.ContainingControl = this;
            this.toolTipManager.DisplayStyle = Infragistics.Win.ToolTipDisplayStyle.Office2007;
            // 
            // dockAreaLeft
            // 
            this.dockAreaLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.dockAreaLeft.BackColor = System.Drawing.SystemColors.Control;
            this.dockAreaLeft.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this.dockAreaLeft.ForeColor = System.Drawing.SystemColors.ControlText;
            this.dockAreaLeft.Location = new System.Drawing.Point(0, 129);
            this.dockAreaLeft.Name = global::A.W.A(180157);
            this.dockAreaLeft.Size = new System.Drawing.Size(0, 895);
            this.dockAreaLeft.ToolbarsManager = this.utmGarroNex;
            // 
            // dockAreaRight
            // 
            this.dockAreaRight.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.dockAreaRight.BackColor = System.Drawing.SystemColors.Control;
            this.dockAreaRight.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this.dockAreaRight.ForeColor = System.Drawing.SystemColors.ControlText;
            this.dockAreaRight.Location = new System.Drawing.Point(1014, 129);
            this.dockAreaRight.Name = global::A.W.A(180234);
            this.dockAreaRight.Size = new System.Drawing.Size(0, 895);
            this.dockAreaRight.ToolbarsManager = this.utmGarroNex;
            // 
            // dockAreaTop
            // 
            this.dockAreaTop.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.dockAreaTop.BackColor = System.Drawing.SystemColors.Control;
            this.dockAreaTop.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this.dockAreaTop.ForeColor = System.Drawing.SystemColors.ControlText;
            this.dockAreaTop.Location = new System.Drawing.Point(0, 0);
            this.dockAreaTop.Name = global::A.W.A(180313);
            this.dockAreaTop.Size = new System.Drawing.Size(1014, 129);
            this.dockAreaTop.ToolbarsManager = this.utmGarroNex;
            // 
            // dockAreaBottom
            // 
            this.dockAreaBottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.dockAreaBottom.BackColor = System.Drawing.SystemColors.Control;
            this.dockAreaBottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this.dockAreaBottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this.dockAreaBottom.Location = new System.Drawing.Point(0, 1024);
            this.dockAreaBottom.Name = global::A.W.A(180388);
            this.dockAreaBottom.Size = new System.Drawing.Size(1014, 0);
            this.dockAreaBottom.ToolbarsManager = this.utmGarroNex;
            // 
            // utmGarroNex
            // 
            this.utmGarroNex.DesignerFlags = 1;
            this.utmGarroNex.DockWithinContainer = this;
            this.utmGarroNex.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.utmGarroNex.SettingsKey = global::A.W.A(180469);
            this.utmGarroNex.ShowFullMenusDelay = 500;
            UBK.DockedColumn = 0;
            UBK.DockedRow = 2;
            UBK.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            UBL,
            UBM,
            UBN,
            UBO,
            UBP,
            UBQ,
            UBR,
            UBS,
            UBT,
            UBU,
            UBV,
            UBW,
            UBX});
            UBK.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            UBK.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            UBK.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            UBK.Text = global::A.W.A(31590);
            UBY.DockedColumn = 0;
            UBY.DockedRow = 1;
            UCF.InstanceProps.RecentlyUsed = false;
            UBY.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            UBZ,
            UCA,
            UCB,
            UCC,
            UCD,
            UCE,
            UCF});
            UBY.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            UBY.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            UBY.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            UBY.Text = global::A.W.A(31698);
            UCG.DockedColumn = 1;
            UCG.DockedRow = 1;
            UCG.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            UCH});
            UCG.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            UCG.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            UCG.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            UCG.Text = global::A.W.A(31906);
            UCI.DockedColumn = 2;
            UCI.DockedRow = 1;
            UCI.FloatingSize = new System.Drawing.Size(135, 38);
            UCI.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            UCJ,
            UCK});
            UCI.Text = global::A.W.A(31994);
            UCL.DockedColumn = 1;
            UCL.DockedRow = 0;
            UCL.FloatingSize = new System.Drawing.Size(97, 20);
            UCL.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            UCM});
            UCL.Text = global::A.W.A(32148);
            UCN.DockedColumn = 0;
            UCN.DockedRow = 0;
            UCN.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            UCO});
            UCN.Text = global::A.W.A(32201);
            this.utmGarroNex.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            UBK,
            UBY,
            UCG,
            UCI,
            UCL,
            UCN});
            this.utmGarroNex.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            UCP.SharedPropsInternal.AccessibleDescription = global::A.W.A(7513);
            UCQ.Image = ((object)(global::A.B.SaveExit32));
            UCP.SharedPropsInternal.AppearancesLarge.Appearance = UCQ;
            UCR.Image = ((object)(global::A.B.SaveExit16));
            UCP.SharedPropsInternal.AppearancesSmall.Appearance = UCR;
            UCP.SharedPropsInternal.Caption = global::A.W.A(4730);
            UCT.Image = ((object)(global::A.B.Documents32));
            UCS.SharedPropsInternal.AppearancesLarge.Appearance = UCT;
            UCU.Image = ((object)(global::A.B.Documents16));
            UCS.SharedPropsInternal.AppearancesSmall.Appearance = UCU;
            UCS.SharedPropsInternal.Caption = global::A.W.A(4777);
            UCW.Image = ((object)(global::A.B.RecordHistory32));
            UCV.SharedPropsInternal.AppearancesLarge.Appearance = UCW;
            UCX.Image = ((object)(global::A.B.RecordHistory16));
            UCV.SharedPropsInternal.AppearancesSmall.Appearance = UCX;
            UCV.SharedPropsInternal.Caption = global::A.W.A(1468);
            UCY.SharedPropsInternal.Caption = global::A.W.A(5012);
            UCY.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            UCZ.SharedPropsInternal.Caption = global::A.W.A(5090);
            UCZ.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            UDB.Image = ((object)(global::A.B.ClientNotes32));
            UDA.SharedPropsInternal.AppearancesLarge.Appearance = UDB;
            UDC.Image = ((object)(global::A.B.ClientNotes16));
            UDA.SharedPropsInternal.AppearancesSmall.Appearance = UDC;
            UDA.SharedPropsInternal.Caption = global::A.W.A(4920);
            UDE.Image = ((object)(global::A.B.Contract32));
            UDD.SharedPropsInternal.AppearancesLarge.Appearance = UDE;
            UDF.Image = ((object)(global::A.B.Contract16));
            UDD.SharedPropsInternal.AppearancesSmall.Appearance = UDF;
            UDD.SharedPropsInternal.Caption = global::A.W.A(7021);
            UDH.Image = ((object)(global::A.B.Delete32));
            UDG.SharedPropsInternal.AppearancesLarge.Appearance = UDH;
            UDI.Image = ((object)(global::A.B.Delete16));
            UDG.SharedPropsInternal.AppearancesSmall.Appearance = UDI;
            UDG.SharedPropsInternal.Caption = global::A.W.A(5049);
            UDJ.SharedPropsInternal.Caption = global::A.W.A(31633);
            UDJ.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            UDL.Image = ((object)(global::A.B.PartToUsed32));
            UDK.SharedPropsInternal.AppearancesLarge.Appearance = UDL;
            UDM.Image = ((object)(global::A.B.PartToUsed16));
            UDK.SharedPropsInternal.AppearancesSmall.Appearance = UDM;
            UDK.SharedPropsInternal.Caption = global::A.W.A(32043);
            UDK.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
            UDO.Image = ((object)(global::A.B.WorkorderTypes32));
            UDN.SharedPropsInternal.AppearancesLarge.Appearance = UDO;
            UDP.Image = ((object)(global::A.B.WorkorderTypes16));
            UDN.SharedPropsInternal.AppearancesSmall.Appearance = UDP;
            UDN.SharedPropsInternal.Caption = global::A.W.A(31739);
            UDR.Image = ((object)(global::A.B.WorkorderStatuses32));
            UDQ.SharedPropsInternal.AppearancesLarge.Appearance = UDR;
            UDS.Image = ((object)(global::A.B.WorkorderStatuses16));
            UDQ.SharedPropsInternal.AppearancesSmall.Appearance = UDS;
            UDQ.SharedPropsInternal.Caption = global::A.W.A(31802);
            UDU.Image = ((object)(global::A.B.Priorities32));
            UDT.SharedPropsInternal.AppearancesLarge.Appearance = UDU;
            UDV.Image = ((object)(global::A.B.Priorities16));
            UDT.SharedPropsInternal.AppearancesSmall.Appearance = UDV;
            UDT.SharedPropsInternal.Caption = global::A.W.A(31861);
            UDX.Image = ((object)(global::A.B.Rates32));
            UDW.SharedPropsInternal.AppearancesLarge.Appearance = UDX;
            UDY.Image = ((object)(global::A.B.Rates16));
            UDW.SharedPropsInternal.AppearancesSmall.Appearance = UDY;
            UDW.SharedPropsInternal.Caption = global::A.W.A(31957);
            UEA.Image = ((object)(global::A.B.WOItemMove32));
            UDZ.SharedPropsInternal.AppearancesLarge.Appearance = UEA;
            UEB.Image = ((object)(global::A.B.WOItemMove16));
            UDZ.SharedPropsInternal.AppearancesSmall.Appearance = UEB;
            UDZ.SharedPropsInternal.Caption = global::A.W.A(172690);
            UED.Image = ((object)(global::A.B.UnitMeterReading32));
            UEC.SharedPropsInternal.AppearancesLarge.Appearance = UED;
            UEE.Image = ((object)(global::A.B.UnitMeterReading16));
            UEC.SharedPropsInternal.AppearancesSmall.Appearance = UEE;
            UEC.SharedPropsInternal.Caption = global::A.W.A(172868);
            UEG.Image = ((object)(global::A.B.ConvertScheduledUserToLabor32));
            UEF.SharedPropsInternal.AppearancesLarge.Appearance = UEG;
            UEH.Image = ((object)(global::A.B.ConvertScheduledUserToLabor16));
            UEF.SharedPropsInternal.AppearancesSmall.Appearance = UEH;
            UEF.SharedPropsInternal.Caption = global::A.W.A(32268);
            UEJ.Image = ((object)(global::A.B.WOItemCopy32));
            UEI.SharedPropsInternal.AppearancesLarge.Appearance = UEJ;
            UEK.Image = ((object)(global::A.B.WOItemCopy16));
            UEI.SharedPropsInternal.AppearancesSmall.Appearance = UEK;
            UEI.SharedPropsInternal.Caption = global::A.W.A(172779);
            UEM.Image = ((object)(global::A.B.Print32));
            UEL.SharedPropsInternal.AppearancesLarge.Appearance = UEM;
            UEN.Image = ((object)(global::A.B.Print16));
            UEL.SharedPropsInternal.AppearancesSmall.Appearance = UEN;
            UEL.SharedPropsInternal.Caption = global::A.W.A(4691);
            UEL.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            UEL.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            UEO});
            UEP.DisplayCheckmark = false;
            UEP.SharedPropsInternal.Caption = global::A.W.A(5176);
            UER.Image = ((object)(global::A.B.FollowUp32));
            UEQ.SharedPropsInternal.AppearancesLarge.Appearance = UER;
            UES.Image = ((object)(global::A.B.FollowUp16));
            UEQ.SharedPropsInternal.AppearancesSmall.Appearance = UES;
            UEQ.SharedPropsInternal.Caption = global::A.W.A(4855);
            UEQ.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            UEU.Image = ((object)(global::A.B.Wiki32));
            UET.SharedPropsInternal.AppearancesLarge.Appearance = UEU;
            UEV.Image = ((object)(global::A.B.Wiki16));
            UET.SharedPropsInternal.AppearancesSmall.Appearance = UEV;
            UET.SharedPropsInternal.Caption = global::A.W.A(4828);
            UEX.Image = ((object)(global::A.B.GenerateUnit32));
            UEW.SharedPropsInternal.AppearancesLarge.Appearance = UEX;
            UEY.Image = ((object)(global::A.B.GenerateUnit16));
            UEW.SharedPropsInternal.AppearancesSmall.Appearance = UEY;
            UEW.SharedPropsInternal.Caption = global::A.W.A(172929);
            UEZ.SharedPropsInternal.Caption = global::A.W.A(172643);
            UEZ.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            this.utmGarroNex.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            UCP,
            UCS,
            UCV,
            UCY,
            UCZ,
            UDA,
            UDD,
            UDG,
            UDJ,
            UDK,
            UDN,
            UDQ,
            UDT,
            UDW,
            UDZ,
            UEC,
            UEF,
            UEI,
            UEL,
            UEP,
            UEQ,
            UET,
            UEW,
            UEZ});
            this.utmGarroNex.UseLargeImagesOnToolbar = true;
            this.utmGarroNex.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.Toolbars_ToolClick);
            // 
            // WorkorderForm
            // 
            this.AllowDrop = true;
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.AutoScroll = true;
            this.ClientSize = new System.Drawing.Size(1014, 1024);
            this.Controls.Add(this.panelMain);
            this.Controls.Add(this.dockAreaLeft);
            this.Controls.Add(this.dockAreaRight);
            this.Controls.Add(this.dockAreaBottom);
            this.Controls.Add(this.dockAreaTop);
            this.helpProvider.SetHelpKeyword(this, "");
            this.helpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.MinimumSize = new System.Drawing.Size(614, 591);
            this.Name = global::A.W.A(180516);
            this.helpProvider.SetShowHelp(this, true);
            this.Closing += new System.ComponentModel.CancelEventHandler(this.FormCancelEvent);
            this.Load += new System.EventHandler(this.FormLoadEvent);
            this.SizeChanged += new System.EventHandler(this.FormResize);
            this.DragDrop += new System.Windows.Forms.DragEventHandler(this.myDragDropHandler);
            this.DragEnter += new System.Windows.Forms.DragEventHandler(this.myDragEnterHandler);
            this.panelHeader.ResumeLayout(false);
            this.panelHeaderRight.ResumeLayout(false);
            this.panelHeaderRight.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbq)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bwy)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bwu)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bxe)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridDatePicker)).EndInit();
            this.panelHeaderMiddle.ResumeLayout(false);
            this.panelHeaderMiddle.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cmbProject)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbCategory)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bwx)).EndInit();
            this.panelHeaderLeft.ResumeLayout(false);
            this.panelHeaderLeft.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cce)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbu)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbRegion)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bws)).EndInit();
            this.panelService.ResumeLayout(false);
            this.panelServiceRight.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.chkClosedReadOnly)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkClosed)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkServiceCompleted)).EndInit();
            this.panelServiceMiddle.ResumeLayout(false);
            this.panelServiceMiddle.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.bxm)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bxl)).EndInit();
            this.panelServiceLeft.ResumeLayout(false);
            this.panelServiceLeft.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cas)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbServiceStatus)).EndInit();
            this.panelQuote.ResumeLayout(false);
            this.panelQuoteRight.ResumeLayout(false);
            this.panelQuoteRight.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.byp)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.byo)).EndInit();
            this.panelQuoteMiddle.ResumeLayout(false);
            this.panelQuoteMiddle.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.byn)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bym)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbQuoteStatus)).EndInit();
            this.panelQuoteLeft.ResumeLayout(false);
            this.panelQuoteLeft.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cmbPreparedBy)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.byi)).EndInit();
            this.panelPreventiveMaintenance.ResumeLayout(false);
            this.panelPreventiveMaintenanceRight.ResumeLayout(false);
            this.panelPreventiveMaintenanceRight.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cmbPMStatus)).EndInit();
            this.panelPreventiveMaintenanceMiddle.ResumeLayout(false);
            this.panelPreventiveMaintenanceMiddle.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbj)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbDayOfWeek)).EndInit();
            this.panelPreventiveMaintenanceLeft.ResumeLayout(false);
            this.panelPreventiveMaintenanceLeft.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbg)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbe)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbf)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbb)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbc)).EndInit();
            this.panelItems.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gridItems)).EndInit();
            this.panelLabor.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gridLabor)).EndInit();
            this.panelParts.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gridPartRequests)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridParts)).EndInit();
            this.panelPartsToolbar.ResumeLayout(false);
            this.panelPartsToolbar.PerformLayout();
            this.panelExpenses.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGrid1)).EndInit();
            this.panelOutsideService.ResumeLayout(false);
            this.panelOutsideServiceRight.ResumeLayout(false);
            this.panelOutsideServiceRight.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cab)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bzz)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bzx)).EndInit();
            this.panelOutsideServiceMiddle.ResumeLayout(false);
            this.panelOutsideServiceMiddle.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.bzo)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bzq)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bzi)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbVendorSentVia)).EndInit();
            this.panelOutsideServiceLeft.ResumeLayout(false);
            this.panelOutsideServiceLeft.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.bzm)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bzk)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bzg)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbVendorSentTo)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bzf)).EndInit();
            this.panelScheduledUsers.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gridScheduledUsers)).EndInit();
            this.panelTasks.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.tasksugrid)).EndInit();
            this.panelTaskGroup.ResumeLayout(false);
            this.panelTaskGroup.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cmbTaskGroup)).EndInit();
            this.panelTravel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gridTravel)).EndInit();
            this.panelUnit.ResumeLayout(false);
            this.panelUnit.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.caj)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbUnitServiceType)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbUnit)).EndInit();
            this.panelButtons.ResumeLayout(false);
            this.panelCustomFields.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGridCustomFields)).EndInit();
            this.panelMain.ResumeLayout(false);
            this.panelLoans.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gridLoans)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.utmGarroNex)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
    }
}
