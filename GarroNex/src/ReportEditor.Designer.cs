namespace GarroNex
    {
    partial class ReportEditor
        {
        private System.ComponentModel.IContainer components = null;

        #region Windows Form Designer generated code

        private void InitializeComponent()
            {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ReportEditor));
            this.xrDesignPanel1 = new DevExpress.XtraReports.UserDesigner.XRDesignPanel();
            this.xrDesignBarManager1 = new DevExpress.XtraReports.UserDesigner.XRDesignBarManager();
            this.designBarMainMenu = new DevExpress.XtraReports.UserDesigner.DesignBar();
            this.barSubItemFile = new DevExpress.XtraBars.BarSubItem();
            this.commandBarItemNew = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemNewWizard = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemOpen = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.btnSave = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.btnSaveAs = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.btnDelete = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemExit = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.barSubItemEdit = new DevExpress.XtraBars.BarSubItem();
            this.commandBarItemUndo = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemRedo = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemCut = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemCopy = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemPaste = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemDelete = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemSelectAll = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.barSubItemView = new DevExpress.XtraBars.BarSubItem();
            this.barReportTabButtonsListItem1 = new DevExpress.XtraReports.UserDesigner.BarReportTabButtonsListItem();
            this.barSubItemToolbars = new DevExpress.XtraBars.BarSubItem();
            this.xrBarToolbarsListItem1 = new DevExpress.XtraReports.UserDesigner.XRBarToolbarsListItem();
            this.barSubItemWindows = new DevExpress.XtraBars.BarSubItem();
            this.barDockPanelsListItem1 = new DevExpress.XtraReports.UserDesigner.BarDockPanelsListItem();
            this.barSubItemFormat = new DevExpress.XtraBars.BarSubItem();
            this.commandColorBarItemForeColor = new DevExpress.XtraReports.UserDesigner.CommandColorBarItem();
            this.commandColorBarItemBackColor = new DevExpress.XtraReports.UserDesigner.CommandColorBarItem();
            this.barSubItemFont = new DevExpress.XtraBars.BarSubItem();
            this.commandBarItemFontBold = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemFontItalic = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemFontUnderline = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.barSubItemJustify = new DevExpress.XtraBars.BarSubItem();
            this.commandBarItemJustifyLeft = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemJustifyCenter = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemJustifyRight = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemJustifyJustify = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.barSubItemAlign = new DevExpress.XtraBars.BarSubItem();
            this.commandBarItemAlignLeft = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemAlignVerticalCenters = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemAlignRight = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemAlignTop = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemAlignHorizontalCenters = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemAlignBottom = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemAlignToGrid = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.barSubItemMakeSameSize = new DevExpress.XtraBars.BarSubItem();
            this.commandBarItemSizeToControlWidth = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemSizeToGrid = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemSizeToControlHeight = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemSizeToControl = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.barSubItemHorizontalSpacing = new DevExpress.XtraBars.BarSubItem();
            this.commandBarItemHorizSpaceMakeEqual = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemHorizSpaceIncrease = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemHorizSpaceDecrease = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemHorizSpaceConcatenate = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.barSubItemVerticalSpacing = new DevExpress.XtraBars.BarSubItem();
            this.commandBarItemVertSpaceMakeEqual = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemVertSpaceIncrease = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemVertSpaceDecrease = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemVertSpaceConcatenate = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.barSubItemCenterInForm = new DevExpress.XtraBars.BarSubItem();
            this.commandBarItemCenterHorizontally = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemCenterVertically = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.barSubItemOrder = new DevExpress.XtraBars.BarSubItem();
            this.commandBarItemBringToFront = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.commandBarItemSendToBack = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.designBarToolbar = new DevExpress.XtraReports.UserDesigner.DesignBar();
            this.designBarFormatting = new DevExpress.XtraReports.UserDesigner.DesignBar();
            this.barEditItemFontName = new DevExpress.XtraBars.BarEditItem();
            this.recentlyUsedItemsComboBoxFontName = new DevExpress.XtraReports.UserDesigner.RecentlyUsedItemsComboBox();
            this.barEditItemFontSize = new DevExpress.XtraBars.BarEditItem();
            this.designRepositoryItemComboBoxFontSize = new DevExpress.XtraReports.UserDesigner.DesignRepositoryItemComboBox();
            this.designBarLayout = new DevExpress.XtraReports.UserDesigner.DesignBar();
            this.designBarStatus = new DevExpress.XtraReports.UserDesigner.DesignBar();
            this.barStaticItemHint = new DevExpress.XtraBars.BarStaticItem();
            this.designBarZoom = new DevExpress.XtraReports.UserDesigner.DesignBar();
            this.commandBarItemZoomOut = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.xrZoomBarEditItem1 = new DevExpress.XtraReports.UserDesigner.XRZoomBarEditItem();
            this.designRepositoryItemComboBoxZoom = new DevExpress.XtraReports.UserDesigner.DesignRepositoryItemComboBox();
            this.commandBarItemZoomIn = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            this.barDockControlTop = new DevExpress.XtraBars.BarDockControl();
            this.barDockControlBottom = new DevExpress.XtraBars.BarDockControl();
            this.barDockControlLeft = new DevExpress.XtraBars.BarDockControl();
            this.barDockControlRight = new DevExpress.XtraBars.BarDockControl();
            this.xrDesignDockManager1 = new DevExpress.XtraReports.UserDesigner.XRDesignDockManager();
            this.panelContainer1 = new DevExpress.XtraBars.Docking.DockPanel();
            this.reportExplorerDockPanel1 = new DevExpress.XtraReports.UserDesigner.ReportExplorerDockPanel();
            this.reportExplorerDockPanel1_Container = new DevExpress.XtraReports.UserDesigner.DesignControlContainer();
            this.fieldlist = new DevExpress.XtraReports.UserDesigner.FieldListDockPanel();
            this.fieldlist_Container = new DevExpress.XtraReports.UserDesigner.DesignControlContainer();
            this.toolBoxDockPanel1 = new DevExpress.XtraReports.UserDesigner.ToolBoxDockPanel();
            this.toolBoxDockPanel1_Container = new DevExpress.XtraReports.UserDesigner.DesignControlContainer();
            this.propertyGridDockPanel1 = new DevExpress.XtraReports.UserDesigner.PropertyGridDockPanel();
            this.propertyGridDockPanel1_Container = new DevExpress.XtraReports.UserDesigner.DesignControlContainer();
            this.mnuDelete = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
            ((System.ComponentModel.ISupportInitialize)(this.xrDesignPanel1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.xrDesignBarManager1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.recentlyUsedItemsComboBoxFontName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.designRepositoryItemComboBoxFontSize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.designRepositoryItemComboBoxZoom)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.xrDesignDockManager1)).BeginInit();
            this.panelContainer1.SuspendLayout();
            this.reportExplorerDockPanel1.SuspendLayout();
            this.fieldlist.SuspendLayout();
            this.toolBoxDockPanel1.SuspendLayout();
            this.propertyGridDockPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // xrDesignPanel1
            // 
            this.xrDesignPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.xrDesignPanel1.Location = new System.Drawing.Point(200, 94);
            this.xrDesignPanel1.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
            this.xrDesignPanel1.Name = "xrDesignPanel1";
            this.xrDesignPanel1.Padding = new System.Windows.Forms.Padding(1);
            this.xrDesignPanel1.Size = new System.Drawing.Size(632, 424);
            this.xrDesignPanel1.TabIndex = 0;
            this.xrDesignPanel1.ReportStateChanged += new DevExpress.XtraReports.UserDesigner.ReportStateEventHandler(this.xrDesignPanel1_ReportStateChanged);
            // 
            // xrDesignBarManager1
            // 
            this.xrDesignBarManager1.Bars.AddRange(new DevExpress.XtraBars.Bar[] {
            this.designBarMainMenu,
            this.designBarToolbar,
            this.designBarFormatting,
            this.designBarLayout,
            this.designBarStatus,
            this.designBarZoom});
            this.xrDesignBarManager1.DockControls.Add(this.barDockControlTop);
            this.xrDesignBarManager1.DockControls.Add(this.barDockControlBottom);
            this.xrDesignBarManager1.DockControls.Add(this.barDockControlLeft);
            this.xrDesignBarManager1.DockControls.Add(this.barDockControlRight);
            this.xrDesignBarManager1.DockManager = this.xrDesignDockManager1;
            this.xrDesignBarManager1.FontNameBox = this.recentlyUsedItemsComboBoxFontName;
            this.xrDesignBarManager1.FontNameEdit = this.barEditItemFontName;
            this.xrDesignBarManager1.FontSizeBox = this.designRepositoryItemComboBoxFontSize;
            this.xrDesignBarManager1.FontSizeEdit = this.barEditItemFontSize;
            this.xrDesignBarManager1.Form = this;
            this.xrDesignBarManager1.FormattingToolbar = this.designBarFormatting;
            this.xrDesignBarManager1.HintStaticItem = this.barStaticItemHint;
            this.xrDesignBarManager1.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("xrDesignBarManager1.ImageStream")));
            this.xrDesignBarManager1.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.barEditItemFontName,
            this.barEditItemFontSize,
            this.commandBarItemFontBold,
            this.commandBarItemFontItalic,
            this.commandBarItemFontUnderline,
            this.commandColorBarItemForeColor,
            this.commandColorBarItemBackColor,
            this.commandBarItemJustifyLeft,
            this.commandBarItemJustifyCenter,
            this.commandBarItemJustifyRight,
            this.commandBarItemJustifyJustify,
            this.commandBarItemAlignToGrid,
            this.commandBarItemAlignLeft,
            this.commandBarItemAlignVerticalCenters,
            this.commandBarItemAlignRight,
            this.commandBarItemAlignTop,
            this.commandBarItemAlignHorizontalCenters,
            this.commandBarItemAlignBottom,
            this.commandBarItemSizeToControlWidth,
            this.commandBarItemSizeToGrid,
            this.commandBarItemSizeToControlHeight,
            this.commandBarItemSizeToControl,
            this.commandBarItemHorizSpaceMakeEqual,
            this.commandBarItemHorizSpaceIncrease,
            this.commandBarItemHorizSpaceDecrease,
            this.commandBarItemHorizSpaceConcatenate,
            this.commandBarItemVertSpaceMakeEqual,
            this.commandBarItemVertSpaceIncrease,
            this.commandBarItemVertSpaceDecrease,
            this.commandBarItemVertSpaceConcatenate,
            this.commandBarItemCenterHorizontally,
            this.commandBarItemCenterVertically,
            this.commandBarItemBringToFront,
            this.commandBarItemSendToBack,
            this.commandBarItemNew,
            this.commandBarItemOpen,
            this.btnSave,
            this.commandBarItemCut,
            this.commandBarItemCopy,
            this.commandBarItemPaste,
            this.commandBarItemUndo,
            this.commandBarItemRedo,
            this.barStaticItemHint,
            this.barSubItemFile,
            this.barSubItemEdit,
            this.barSubItemView,
            this.barReportTabButtonsListItem1,
            this.barSubItemToolbars,
            this.xrBarToolbarsListItem1,
            this.barSubItemWindows,
            this.barDockPanelsListItem1,
            this.barSubItemFormat,
            this.barSubItemFont,
            this.barSubItemJustify,
            this.barSubItemAlign,
            this.barSubItemMakeSameSize,
            this.barSubItemHorizontalSpacing,
            this.barSubItemVerticalSpacing,
            this.barSubItemCenterInForm,
            this.barSubItemOrder,
            this.commandBarItemNewWizard,
            this.btnSaveAs,
            this.commandBarItemExit,
            this.commandBarItemDelete,
            this.commandBarItemSelectAll,
            this.commandBarItemZoomOut,
            this.xrZoomBarEditItem1,
            this.commandBarItemZoomIn,
            this.btnDelete,
            this.mnuDelete});
            this.xrDesignBarManager1.LayoutToolbar = this.designBarLayout;
            this.xrDesignBarManager1.MainMenu = this.designBarMainMenu;
            this.xrDesignBarManager1.MaxItemId = 70;
            this.xrDesignBarManager1.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.recentlyUsedItemsComboBoxFontName,
            this.designRepositoryItemComboBoxFontSize,
            this.designRepositoryItemComboBoxZoom});
            this.xrDesignBarManager1.StatusBar = this.designBarStatus;
            this.xrDesignBarManager1.Toolbar = this.designBarToolbar;
            this.xrDesignBarManager1.XRDesignPanel = this.xrDesignPanel1;
            this.xrDesignBarManager1.ZoomItem = this.xrZoomBarEditItem1;
            // 
            // designBarMainMenu
            // 
            this.designBarMainMenu.BarName = "Main Menu";
            this.designBarMainMenu.DockCol = 0;
            this.designBarMainMenu.DockRow = 0;
            this.designBarMainMenu.DockStyle = DevExpress.XtraBars.BarDockStyle.Top;
            this.designBarMainMenu.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemFile),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemEdit),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemView),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemFormat)});
            this.designBarMainMenu.OptionsBar.MultiLine = true;
            this.designBarMainMenu.OptionsBar.UseWholeRow = true;
            this.designBarMainMenu.Text = "Main Menu";
            // 
            // barSubItemFile
            // 
            this.barSubItemFile.Caption = "&File";
            this.barSubItemFile.Id = 43;
            this.barSubItemFile.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.None, false, this.commandBarItemNew, false),
            new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.None, false, this.commandBarItemNewWizard, false),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemOpen),
            new DevExpress.XtraBars.LinkPersistInfo(this.btnSave, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.btnSaveAs),
            new DevExpress.XtraBars.LinkPersistInfo(this.btnDelete, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemExit)});
            this.barSubItemFile.Name = "barSubItemFile";
            // 
            // commandBarItemNew
            // 
            this.commandBarItemNew.Caption = "&New";
            this.commandBarItemNew.Hint = "Create a new blank report";
            this.commandBarItemNew.Id = 34;
            this.commandBarItemNew.ImageIndex = 9;
            this.commandBarItemNew.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.N));
            this.commandBarItemNew.Name = "commandBarItemNew";
            this.commandBarItemNew.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
            // 
            // commandBarItemNewWizard
            // 
            this.commandBarItemNewWizard.Caption = "New with &Wizard...";
            this.commandBarItemNewWizard.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.NewReportWizard;
            this.commandBarItemNewWizard.Hint = "Create a new report using the wizard";
            this.commandBarItemNewWizard.Id = 60;
            this.commandBarItemNewWizard.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.W));
            this.commandBarItemNewWizard.Name = "commandBarItemNewWizard";
            // 
            // commandBarItemOpen
            // 
            this.commandBarItemOpen.Caption = "&Open...";
            this.commandBarItemOpen.Hint = "Open a report";
            this.commandBarItemOpen.Id = 35;
            this.commandBarItemOpen.ImageIndex = 10;
            this.commandBarItemOpen.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.O));
            this.commandBarItemOpen.Name = "commandBarItemOpen";
            this.commandBarItemOpen.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
            // 
            // btnSave
            // 
            this.btnSave.Caption = "&Save";
            this.btnSave.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.SaveFile;
            this.btnSave.Enabled = false;
            this.btnSave.Hint = "Save the report";
            this.btnSave.Id = 36;
            this.btnSave.ImageIndex = 11;
            this.btnSave.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.S));
            this.btnSave.Name = "btnSave";
            this.btnSave.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btnSave_Click);
            // 
            // btnSaveAs
            // 
            this.btnSaveAs.Caption = "Save &As...";
            this.btnSaveAs.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.SaveFileAs;
            this.btnSaveAs.Enabled = false;
            this.btnSaveAs.Hint = "Save the report under a new name";
            this.btnSaveAs.Id = 61;
            this.btnSaveAs.Name = "btnSaveAs";
            this.btnSaveAs.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btnSaveAs_Click);
            // 
            // btnDelete
            // 
            this.btnDelete.Caption = "Delete this report";
            this.btnDelete.Glyph = Properties.Resources.Delete16;
            this.btnDelete.Id = 68;
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btnDelete_Click);
            // 
            // commandBarItemExit
            // 
            this.commandBarItemExit.Caption = "E&xit";
            this.commandBarItemExit.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.Exit;
            this.commandBarItemExit.Hint = "Close the designer";
            this.commandBarItemExit.Id = 62;
            this.commandBarItemExit.Name = "commandBarItemExit";
            // 
            // barSubItemEdit
            // 
            this.barSubItemEdit.Caption = "&Edit";
            this.barSubItemEdit.Id = 44;
            this.barSubItemEdit.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemUndo, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemRedo),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemCut, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemCopy),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemPaste),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemDelete),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemSelectAll, true)});
            this.barSubItemEdit.Name = "barSubItemEdit";
            // 
            // commandBarItemUndo
            // 
            this.commandBarItemUndo.Caption = "&Undo";
            this.commandBarItemUndo.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.Undo;
            this.commandBarItemUndo.Enabled = false;
            this.commandBarItemUndo.Hint = "Undo the last operation";
            this.commandBarItemUndo.Id = 40;
            this.commandBarItemUndo.ImageIndex = 15;
            this.commandBarItemUndo.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Z));
            this.commandBarItemUndo.Name = "commandBarItemUndo";
            // 
            // commandBarItemRedo
            // 
            this.commandBarItemRedo.Caption = "&Redo";
            this.commandBarItemRedo.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.Redo;
            this.commandBarItemRedo.Enabled = false;
            this.commandBarItemRedo.Hint = "Redo the last operation";
            this.commandBarItemRedo.Id = 41;
            this.commandBarItemRedo.ImageIndex = 16;
            this.commandBarItemRedo.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Y));
            this.commandBarItemRedo.Name = "commandBarItemRedo";
            // 
            // commandBarItemCut
            // 
            this.commandBarItemCut.Caption = "Cu&t";
            this.commandBarItemCut.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.Cut;
            this.commandBarItemCut.Enabled = false;
            this.commandBarItemCut.Hint = "Remove the selected controls and copy them to the clipboard";
            this.commandBarItemCut.Id = 37;
            this.commandBarItemCut.ImageIndex = 12;
            this.commandBarItemCut.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.X));
            this.commandBarItemCut.Name = "commandBarItemCut";
            // 
            // commandBarItemCopy
            // 
            this.commandBarItemCopy.Caption = "&Copy";
            this.commandBarItemCopy.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.Copy;
            this.commandBarItemCopy.Enabled = false;
            this.commandBarItemCopy.Hint = "Copy the selected controls to the clipboard";
            this.commandBarItemCopy.Id = 38;
            this.commandBarItemCopy.ImageIndex = 13;
            this.commandBarItemCopy.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.C));
            this.commandBarItemCopy.Name = "commandBarItemCopy";
            // 
            // commandBarItemPaste
            // 
            this.commandBarItemPaste.Caption = "&Paste";
            this.commandBarItemPaste.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.Paste;
            this.commandBarItemPaste.Enabled = false;
            this.commandBarItemPaste.Hint = "Add controls from the clipboard";
            this.commandBarItemPaste.Id = 39;
            this.commandBarItemPaste.ImageIndex = 14;
            this.commandBarItemPaste.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.V));
            this.commandBarItemPaste.Name = "commandBarItemPaste";
            // 
            // commandBarItemDelete
            // 
            this.commandBarItemDelete.Caption = "&Delete";
            this.commandBarItemDelete.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.Delete;
            this.commandBarItemDelete.Enabled = false;
            this.commandBarItemDelete.Hint = "Delete the selected controls";
            this.commandBarItemDelete.Id = 63;
            this.commandBarItemDelete.Name = "commandBarItemDelete";
            // 
            // commandBarItemSelectAll
            // 
            this.commandBarItemSelectAll.Caption = "Select &All";
            this.commandBarItemSelectAll.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.SelectAll;
            this.commandBarItemSelectAll.Enabled = false;
            this.commandBarItemSelectAll.Hint = "Select all controls in the report";
            this.commandBarItemSelectAll.Id = 64;
            this.commandBarItemSelectAll.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.A));
            this.commandBarItemSelectAll.Name = "commandBarItemSelectAll";
            // 
            // barSubItemView
            // 
            this.barSubItemView.Caption = "&View";
            this.barSubItemView.Id = 45;
            this.barSubItemView.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.barReportTabButtonsListItem1),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemToolbars, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemWindows, true)});
            this.barSubItemView.Name = "barSubItemView";
            // 
            // barReportTabButtonsListItem1
            // 
            this.barReportTabButtonsListItem1.Caption = "Tab Buttons";
            this.barReportTabButtonsListItem1.Id = 46;
            this.barReportTabButtonsListItem1.Name = "barReportTabButtonsListItem1";
            // 
            // barSubItemToolbars
            // 
            this.barSubItemToolbars.Caption = "&Toolbars";
            this.barSubItemToolbars.Id = 47;
            this.barSubItemToolbars.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.xrBarToolbarsListItem1)});
            this.barSubItemToolbars.Name = "barSubItemToolbars";
            // 
            // xrBarToolbarsListItem1
            // 
            this.xrBarToolbarsListItem1.Caption = "&Toolbars";
            this.xrBarToolbarsListItem1.Id = 48;
            this.xrBarToolbarsListItem1.Name = "xrBarToolbarsListItem1";
            // 
            // barSubItemWindows
            // 
            this.barSubItemWindows.Caption = "&Windows";
            this.barSubItemWindows.Id = 49;
            this.barSubItemWindows.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.barDockPanelsListItem1)});
            this.barSubItemWindows.Name = "barSubItemWindows";
            // 
            // barDockPanelsListItem1
            // 
            this.barDockPanelsListItem1.Caption = "&Windows";
            this.barDockPanelsListItem1.Id = 50;
            this.barDockPanelsListItem1.Name = "barDockPanelsListItem1";
            this.barDockPanelsListItem1.ShowCustomizationItem = false;
            this.barDockPanelsListItem1.ShowDockPanels = true;
            this.barDockPanelsListItem1.ShowToolbars = false;
            // 
            // barSubItemFormat
            // 
            this.barSubItemFormat.Caption = "Fo&rmat";
            this.barSubItemFormat.Id = 51;
            this.barSubItemFormat.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandColorBarItemForeColor),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandColorBarItemBackColor),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemFont, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemJustify),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemAlign, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemMakeSameSize),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemHorizontalSpacing, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemVerticalSpacing),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemCenterInForm, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemOrder, true)});
            this.barSubItemFormat.Name = "barSubItemFormat";
            // 
            // commandColorBarItemForeColor
            // 
            this.commandColorBarItemForeColor.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.DropDown;
            this.commandColorBarItemForeColor.Caption = "For&eground Color";
            this.commandColorBarItemForeColor.CloseSubMenuOnClick = false;
            this.commandColorBarItemForeColor.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.ForeColor;
            this.commandColorBarItemForeColor.Enabled = false;
            this.commandColorBarItemForeColor.Glyph = ((System.Drawing.Image)(resources.GetObject("commandColorBarItemForeColor.Glyph")));
            this.commandColorBarItemForeColor.Hint = "Set the foreground color of the control";
            this.commandColorBarItemForeColor.Id = 5;
            this.commandColorBarItemForeColor.Name = "commandColorBarItemForeColor";
            // 
            // commandColorBarItemBackColor
            // 
            this.commandColorBarItemBackColor.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.DropDown;
            this.commandColorBarItemBackColor.Caption = "Bac&kground Color";
            this.commandColorBarItemBackColor.CloseSubMenuOnClick = false;
            this.commandColorBarItemBackColor.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.BackColor;
            this.commandColorBarItemBackColor.Enabled = false;
            this.commandColorBarItemBackColor.Glyph = ((System.Drawing.Image)(resources.GetObject("commandColorBarItemBackColor.Glyph")));
            this.commandColorBarItemBackColor.Hint = "Set the background color of the control";
            this.commandColorBarItemBackColor.Id = 6;
            this.commandColorBarItemBackColor.Name = "commandColorBarItemBackColor";
            // 
            // barSubItemFont
            // 
            this.barSubItemFont.Caption = "&Font";
            this.barSubItemFont.Id = 52;
            this.barSubItemFont.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemFontBold, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemFontItalic),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemFontUnderline)});
            this.barSubItemFont.Name = "barSubItemFont";
            // 
            // commandBarItemFontBold
            // 
            this.commandBarItemFontBold.Caption = "&Bold";
            this.commandBarItemFontBold.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.FontBold;
            this.commandBarItemFontBold.Enabled = false;
            this.commandBarItemFontBold.Hint = "Make the font bold";
            this.commandBarItemFontBold.Id = 2;
            this.commandBarItemFontBold.ImageIndex = 0;
            this.commandBarItemFontBold.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.B));
            this.commandBarItemFontBold.Name = "commandBarItemFontBold";
            // 
            // commandBarItemFontItalic
            // 
            this.commandBarItemFontItalic.Caption = "&Italic";
            this.commandBarItemFontItalic.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.FontItalic;
            this.commandBarItemFontItalic.Enabled = false;
            this.commandBarItemFontItalic.Hint = "Make the font italic";
            this.commandBarItemFontItalic.Id = 3;
            this.commandBarItemFontItalic.ImageIndex = 1;
            this.commandBarItemFontItalic.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.I));
            this.commandBarItemFontItalic.Name = "commandBarItemFontItalic";
            // 
            // commandBarItemFontUnderline
            // 
            this.commandBarItemFontUnderline.Caption = "&Underline";
            this.commandBarItemFontUnderline.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.FontUnderline;
            this.commandBarItemFontUnderline.Enabled = false;
            this.commandBarItemFontUnderline.Hint = "Underline the font";
            this.commandBarItemFontUnderline.Id = 4;
            this.commandBarItemFontUnderline.ImageIndex = 2;
            this.commandBarItemFontUnderline.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.U));
            this.commandBarItemFontUnderline.Name = "commandBarItemFontUnderline";
            // 
            // barSubItemJustify
            // 
            this.barSubItemJustify.Caption = "&Justify";
            this.barSubItemJustify.Id = 53;
            this.barSubItemJustify.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemJustifyLeft, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemJustifyCenter),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemJustifyRight),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemJustifyJustify)});
            this.barSubItemJustify.Name = "barSubItemJustify";
            // 
            // commandBarItemJustifyLeft
            // 
            this.commandBarItemJustifyLeft.Caption = "&Left";
            this.commandBarItemJustifyLeft.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.JustifyLeft;
            this.commandBarItemJustifyLeft.Enabled = false;
            this.commandBarItemJustifyLeft.Hint = "Align the control's text to the left";
            this.commandBarItemJustifyLeft.Id = 7;
            this.commandBarItemJustifyLeft.ImageIndex = 5;
            this.commandBarItemJustifyLeft.Name = "commandBarItemJustifyLeft";
            // 
            // commandBarItemJustifyCenter
            // 
            this.commandBarItemJustifyCenter.Caption = "&Center";
            this.commandBarItemJustifyCenter.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.JustifyCenter;
            this.commandBarItemJustifyCenter.Enabled = false;
            this.commandBarItemJustifyCenter.Hint = "Align the control's text to the center";
            this.commandBarItemJustifyCenter.Id = 8;
            this.commandBarItemJustifyCenter.ImageIndex = 6;
            this.commandBarItemJustifyCenter.Name = "commandBarItemJustifyCenter";
            // 
            // commandBarItemJustifyRight
            // 
            this.commandBarItemJustifyRight.Caption = "&Right";
            this.commandBarItemJustifyRight.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.JustifyRight;
            this.commandBarItemJustifyRight.Enabled = false;
            this.commandBarItemJustifyRight.Hint = "Align the control's text to the right";
            this.commandBarItemJustifyRight.Id = 9;
            this.commandBarItemJustifyRight.ImageIndex = 7;
            this.commandBarItemJustifyRight.Name = "commandBarItemJustifyRight";
            // 
            // commandBarItemJustifyJustify
            // 
            this.commandBarItemJustifyJustify.Caption = "&Justify";
            this.commandBarItemJustifyJustify.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.JustifyJustify;
            this.commandBarItemJustifyJustify.Enabled = false;
            this.commandBarItemJustifyJustify.Hint = "Justify the control's text";
            this.commandBarItemJustifyJustify.Id = 10;
            this.commandBarItemJustifyJustify.ImageIndex = 8;
            this.commandBarItemJustifyJustify.Name = "commandBarItemJustifyJustify";
            // 
            // barSubItemAlign
            // 
            this.barSubItemAlign.Caption = "&Align";
            this.barSubItemAlign.Id = 54;
            this.barSubItemAlign.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignLeft, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignVerticalCenters),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignRight),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignTop, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignHorizontalCenters),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignBottom),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignToGrid, true)});
            this.barSubItemAlign.Name = "barSubItemAlign";
            // 
            // commandBarItemAlignLeft
            // 
            this.commandBarItemAlignLeft.Caption = "&Lefts";
            this.commandBarItemAlignLeft.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.AlignLeft;
            this.commandBarItemAlignLeft.Enabled = false;
            this.commandBarItemAlignLeft.Hint = "Left align the selected controls";
            this.commandBarItemAlignLeft.Id = 12;
            this.commandBarItemAlignLeft.ImageIndex = 18;
            this.commandBarItemAlignLeft.Name = "commandBarItemAlignLeft";
            // 
            // commandBarItemAlignVerticalCenters
            // 
            this.commandBarItemAlignVerticalCenters.Caption = "&Centers";
            this.commandBarItemAlignVerticalCenters.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.AlignVerticalCenters;
            this.commandBarItemAlignVerticalCenters.Enabled = false;
            this.commandBarItemAlignVerticalCenters.Hint = "Align the centers of the selected controls vertically";
            this.commandBarItemAlignVerticalCenters.Id = 13;
            this.commandBarItemAlignVerticalCenters.ImageIndex = 19;
            this.commandBarItemAlignVerticalCenters.Name = "commandBarItemAlignVerticalCenters";
            // 
            // commandBarItemAlignRight
            // 
            this.commandBarItemAlignRight.Caption = "&Right";
            this.commandBarItemAlignRight.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.AlignRight;
            this.commandBarItemAlignRight.Enabled = false;
            this.commandBarItemAlignRight.Hint = "Right align the selected controls";
            this.commandBarItemAlignRight.Id = 14;
            this.commandBarItemAlignRight.ImageIndex = 20;
            this.commandBarItemAlignRight.Name = "commandBarItemAlignRight";
            // 
            // commandBarItemAlignTop
            // 
            this.commandBarItemAlignTop.Caption = "&Tops";
            this.commandBarItemAlignTop.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.AlignTop;
            this.commandBarItemAlignTop.Enabled = false;
            this.commandBarItemAlignTop.Hint = "Align the tops of the selected controls";
            this.commandBarItemAlignTop.Id = 15;
            this.commandBarItemAlignTop.ImageIndex = 21;
            this.commandBarItemAlignTop.Name = "commandBarItemAlignTop";
            // 
            // commandBarItemAlignHorizontalCenters
            // 
            this.commandBarItemAlignHorizontalCenters.Caption = "&Middles";
            this.commandBarItemAlignHorizontalCenters.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.AlignHorizontalCenters;
            this.commandBarItemAlignHorizontalCenters.Enabled = false;
            this.commandBarItemAlignHorizontalCenters.Hint = "Align the centers of the selected controls horizontally";
            this.commandBarItemAlignHorizontalCenters.Id = 16;
            this.commandBarItemAlignHorizontalCenters.ImageIndex = 22;
            this.commandBarItemAlignHorizontalCenters.Name = "commandBarItemAlignHorizontalCenters";
            // 
            // commandBarItemAlignBottom
            // 
            this.commandBarItemAlignBottom.Caption = "&Bottoms";
            this.commandBarItemAlignBottom.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.AlignBottom;
            this.commandBarItemAlignBottom.Enabled = false;
            this.commandBarItemAlignBottom.Hint = "Align the bottoms of the selected controls";
            this.commandBarItemAlignBottom.Id = 17;
            this.commandBarItemAlignBottom.ImageIndex = 23;
            this.commandBarItemAlignBottom.Name = "commandBarItemAlignBottom";
            // 
            // commandBarItemAlignToGrid
            // 
            this.commandBarItemAlignToGrid.Caption = "to &Grid";
            this.commandBarItemAlignToGrid.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.AlignToGrid;
            this.commandBarItemAlignToGrid.Enabled = false;
            this.commandBarItemAlignToGrid.Hint = "Align the positions of the selected controls to the grid";
            this.commandBarItemAlignToGrid.Id = 11;
            this.commandBarItemAlignToGrid.ImageIndex = 17;
            this.commandBarItemAlignToGrid.Name = "commandBarItemAlignToGrid";
            // 
            // barSubItemMakeSameSize
            // 
            this.barSubItemMakeSameSize.Caption = "&Make Same Size";
            this.barSubItemMakeSameSize.Id = 55;
            this.barSubItemMakeSameSize.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemSizeToControlWidth, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemSizeToGrid),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemSizeToControlHeight),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemSizeToControl)});
            this.barSubItemMakeSameSize.Name = "barSubItemMakeSameSize";
            // 
            // commandBarItemSizeToControlWidth
            // 
            this.commandBarItemSizeToControlWidth.Caption = "&Width";
            this.commandBarItemSizeToControlWidth.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.SizeToControlWidth;
            this.commandBarItemSizeToControlWidth.Enabled = false;
            this.commandBarItemSizeToControlWidth.Hint = "Make the selected controls have the same width";
            this.commandBarItemSizeToControlWidth.Id = 18;
            this.commandBarItemSizeToControlWidth.ImageIndex = 24;
            this.commandBarItemSizeToControlWidth.Name = "commandBarItemSizeToControlWidth";
            // 
            // commandBarItemSizeToGrid
            // 
            this.commandBarItemSizeToGrid.Caption = "Size to Gri&d";
            this.commandBarItemSizeToGrid.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.SizeToGrid;
            this.commandBarItemSizeToGrid.Enabled = false;
            this.commandBarItemSizeToGrid.Hint = "Size the selected controls to the grid";
            this.commandBarItemSizeToGrid.Id = 19;
            this.commandBarItemSizeToGrid.ImageIndex = 25;
            this.commandBarItemSizeToGrid.Name = "commandBarItemSizeToGrid";
            // 
            // commandBarItemSizeToControlHeight
            // 
            this.commandBarItemSizeToControlHeight.Caption = "&Height";
            this.commandBarItemSizeToControlHeight.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.SizeToControlHeight;
            this.commandBarItemSizeToControlHeight.Enabled = false;
            this.commandBarItemSizeToControlHeight.Hint = "Make the selected controls have the same height";
            this.commandBarItemSizeToControlHeight.Id = 20;
            this.commandBarItemSizeToControlHeight.ImageIndex = 26;
            this.commandBarItemSizeToControlHeight.Name = "commandBarItemSizeToControlHeight";
            // 
            // commandBarItemSizeToControl
            // 
            this.commandBarItemSizeToControl.Caption = "&Both";
            this.commandBarItemSizeToControl.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.SizeToControl;
            this.commandBarItemSizeToControl.Enabled = false;
            this.commandBarItemSizeToControl.Hint = "Make the selected controls the same size";
            this.commandBarItemSizeToControl.Id = 21;
            this.commandBarItemSizeToControl.ImageIndex = 27;
            this.commandBarItemSizeToControl.Name = "commandBarItemSizeToControl";
            // 
            // barSubItemHorizontalSpacing
            // 
            this.barSubItemHorizontalSpacing.Caption = "&Horizontal Spacing";
            this.barSubItemHorizontalSpacing.Id = 56;
            this.barSubItemHorizontalSpacing.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemHorizSpaceMakeEqual, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemHorizSpaceIncrease),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemHorizSpaceDecrease),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemHorizSpaceConcatenate)});
            this.barSubItemHorizontalSpacing.Name = "barSubItemHorizontalSpacing";
            // 
            // commandBarItemHorizSpaceMakeEqual
            // 
            this.commandBarItemHorizSpaceMakeEqual.Caption = "Make &Equal";
            this.commandBarItemHorizSpaceMakeEqual.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.HorizSpaceMakeEqual;
            this.commandBarItemHorizSpaceMakeEqual.Enabled = false;
            this.commandBarItemHorizSpaceMakeEqual.Hint = "Make the spacing between the selected controls equal";
            this.commandBarItemHorizSpaceMakeEqual.Id = 22;
            this.commandBarItemHorizSpaceMakeEqual.ImageIndex = 28;
            this.commandBarItemHorizSpaceMakeEqual.Name = "commandBarItemHorizSpaceMakeEqual";
            // 
            // commandBarItemHorizSpaceIncrease
            // 
            this.commandBarItemHorizSpaceIncrease.Caption = "&Increase";
            this.commandBarItemHorizSpaceIncrease.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.HorizSpaceIncrease;
            this.commandBarItemHorizSpaceIncrease.Enabled = false;
            this.commandBarItemHorizSpaceIncrease.Hint = "Increase the spacing between the selected controls";
            this.commandBarItemHorizSpaceIncrease.Id = 23;
            this.commandBarItemHorizSpaceIncrease.ImageIndex = 29;
            this.commandBarItemHorizSpaceIncrease.Name = "commandBarItemHorizSpaceIncrease";
            // 
            // commandBarItemHorizSpaceDecrease
            // 
            this.commandBarItemHorizSpaceDecrease.Caption = "&Decrease";
            this.commandBarItemHorizSpaceDecrease.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.HorizSpaceDecrease;
            this.commandBarItemHorizSpaceDecrease.Enabled = false;
            this.commandBarItemHorizSpaceDecrease.Hint = "Decrease the spacing between the selected controls";
            this.commandBarItemHorizSpaceDecrease.Id = 24;
            this.commandBarItemHorizSpaceDecrease.ImageIndex = 30;
            this.commandBarItemHorizSpaceDecrease.Name = "commandBarItemHorizSpaceDecrease";
            // 
            // commandBarItemHorizSpaceConcatenate
            // 
            this.commandBarItemHorizSpaceConcatenate.Caption = "&Remove";
            this.commandBarItemHorizSpaceConcatenate.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.HorizSpaceConcatenate;
            this.commandBarItemHorizSpaceConcatenate.Enabled = false;
            this.commandBarItemHorizSpaceConcatenate.Hint = "Remove the spacing between the selected controls";
            this.commandBarItemHorizSpaceConcatenate.Id = 25;
            this.commandBarItemHorizSpaceConcatenate.ImageIndex = 31;
            this.commandBarItemHorizSpaceConcatenate.Name = "commandBarItemHorizSpaceConcatenate";
            // 
            // barSubItemVerticalSpacing
            // 
            this.barSubItemVerticalSpacing.Caption = "&Vertical Spacing";
            this.barSubItemVerticalSpacing.Id = 57;
            this.barSubItemVerticalSpacing.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemVertSpaceMakeEqual, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemVertSpaceIncrease),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemVertSpaceDecrease),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemVertSpaceConcatenate)});
            this.barSubItemVerticalSpacing.Name = "barSubItemVerticalSpacing";
            // 
            // commandBarItemVertSpaceMakeEqual
            // 
            this.commandBarItemVertSpaceMakeEqual.Caption = "Make &Equal";
            this.commandBarItemVertSpaceMakeEqual.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.VertSpaceMakeEqual;
            this.commandBarItemVertSpaceMakeEqual.Enabled = false;
            this.commandBarItemVertSpaceMakeEqual.Hint = "Make the spacing between the selected controls equal";
            this.commandBarItemVertSpaceMakeEqual.Id = 26;
            this.commandBarItemVertSpaceMakeEqual.ImageIndex = 32;
            this.commandBarItemVertSpaceMakeEqual.Name = "commandBarItemVertSpaceMakeEqual";
            // 
            // commandBarItemVertSpaceIncrease
            // 
            this.commandBarItemVertSpaceIncrease.Caption = "&Increase";
            this.commandBarItemVertSpaceIncrease.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.VertSpaceIncrease;
            this.commandBarItemVertSpaceIncrease.Enabled = false;
            this.commandBarItemVertSpaceIncrease.Hint = "Increase the spacing between the selected controls";
            this.commandBarItemVertSpaceIncrease.Id = 27;
            this.commandBarItemVertSpaceIncrease.ImageIndex = 33;
            this.commandBarItemVertSpaceIncrease.Name = "commandBarItemVertSpaceIncrease";
            // 
            // commandBarItemVertSpaceDecrease
            // 
            this.commandBarItemVertSpaceDecrease.Caption = "&Decrease";
            this.commandBarItemVertSpaceDecrease.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.VertSpaceDecrease;
            this.commandBarItemVertSpaceDecrease.Enabled = false;
            this.commandBarItemVertSpaceDecrease.Hint = "Decrease the spacing between the selected controls";
            this.commandBarItemVertSpaceDecrease.Id = 28;
            this.commandBarItemVertSpaceDecrease.ImageIndex = 34;
            this.commandBarItemVertSpaceDecrease.Name = "commandBarItemVertSpaceDecrease";
            // 
            // commandBarItemVertSpaceConcatenate
            // 
            this.commandBarItemVertSpaceConcatenate.Caption = "&Remove";
            this.commandBarItemVertSpaceConcatenate.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.VertSpaceConcatenate;
            this.commandBarItemVertSpaceConcatenate.Enabled = false;
            this.commandBarItemVertSpaceConcatenate.Hint = "Remove the spacing between the selected controls";
            this.commandBarItemVertSpaceConcatenate.Id = 29;
            this.commandBarItemVertSpaceConcatenate.ImageIndex = 35;
            this.commandBarItemVertSpaceConcatenate.Name = "commandBarItemVertSpaceConcatenate";
            // 
            // barSubItemCenterInForm
            // 
            this.barSubItemCenterInForm.Caption = "&Center in Form";
            this.barSubItemCenterInForm.Id = 58;
            this.barSubItemCenterInForm.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemCenterHorizontally, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemCenterVertically)});
            this.barSubItemCenterInForm.Name = "barSubItemCenterInForm";
            // 
            // commandBarItemCenterHorizontally
            // 
            this.commandBarItemCenterHorizontally.Caption = "&Horizontally";
            this.commandBarItemCenterHorizontally.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.CenterHorizontally;
            this.commandBarItemCenterHorizontally.Enabled = false;
            this.commandBarItemCenterHorizontally.Hint = "Horizontally center the selected controls within a band";
            this.commandBarItemCenterHorizontally.Id = 30;
            this.commandBarItemCenterHorizontally.ImageIndex = 36;
            this.commandBarItemCenterHorizontally.Name = "commandBarItemCenterHorizontally";
            // 
            // commandBarItemCenterVertically
            // 
            this.commandBarItemCenterVertically.Caption = "&Vertically";
            this.commandBarItemCenterVertically.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.CenterVertically;
            this.commandBarItemCenterVertically.Enabled = false;
            this.commandBarItemCenterVertically.Hint = "Vertically center the selected controls within a band";
            this.commandBarItemCenterVertically.Id = 31;
            this.commandBarItemCenterVertically.ImageIndex = 37;
            this.commandBarItemCenterVertically.Name = "commandBarItemCenterVertically";
            // 
            // barSubItemOrder
            // 
            this.barSubItemOrder.Caption = "&Order";
            this.barSubItemOrder.Id = 59;
            this.barSubItemOrder.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemBringToFront, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemSendToBack)});
            this.barSubItemOrder.Name = "barSubItemOrder";
            // 
            // commandBarItemBringToFront
            // 
            this.commandBarItemBringToFront.Caption = "&Bring to Front";
            this.commandBarItemBringToFront.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.BringToFront;
            this.commandBarItemBringToFront.Enabled = false;
            this.commandBarItemBringToFront.Hint = "Bring the selected controls to the front";
            this.commandBarItemBringToFront.Id = 32;
            this.commandBarItemBringToFront.ImageIndex = 38;
            this.commandBarItemBringToFront.Name = "commandBarItemBringToFront";
            // 
            // commandBarItemSendToBack
            // 
            this.commandBarItemSendToBack.Caption = "&Send to Back";
            this.commandBarItemSendToBack.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.SendToBack;
            this.commandBarItemSendToBack.Enabled = false;
            this.commandBarItemSendToBack.Hint = "Move the selected controls to the back";
            this.commandBarItemSendToBack.Id = 33;
            this.commandBarItemSendToBack.ImageIndex = 39;
            this.commandBarItemSendToBack.Name = "commandBarItemSendToBack";
            // 
            // designBarToolbar
            // 
            this.designBarToolbar.BarName = "Toolbar";
            this.designBarToolbar.DockCol = 0;
            this.designBarToolbar.DockRow = 1;
            this.designBarToolbar.DockStyle = DevExpress.XtraBars.BarDockStyle.Top;
            this.designBarToolbar.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemNew),
            new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.None, false, this.commandBarItemOpen, false),
            new DevExpress.XtraBars.LinkPersistInfo(this.btnSave),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemCut, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemCopy),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemPaste),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemUndo, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemRedo)});
            this.designBarToolbar.Text = "Toolbar";
            // 
            // designBarFormatting
            // 
            this.designBarFormatting.BarName = "Formatting Toolbar";
            this.designBarFormatting.DockCol = 1;
            this.designBarFormatting.DockRow = 1;
            this.designBarFormatting.DockStyle = DevExpress.XtraBars.BarDockStyle.Top;
            this.designBarFormatting.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.barEditItemFontName),
            new DevExpress.XtraBars.LinkPersistInfo(this.barEditItemFontSize),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemFontBold),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemFontItalic),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemFontUnderline),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandColorBarItemForeColor, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandColorBarItemBackColor),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemJustifyLeft, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemJustifyCenter),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemJustifyRight),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemJustifyJustify)});
            this.designBarFormatting.Text = "Formatting Toolbar";
            // 
            // barEditItemFontName
            // 
            this.barEditItemFontName.Caption = "Font Name";
            this.barEditItemFontName.Edit = this.recentlyUsedItemsComboBoxFontName;
            this.barEditItemFontName.Hint = "Font Name";
            this.barEditItemFontName.Id = 0;
            this.barEditItemFontName.Name = "barEditItemFontName";
            this.barEditItemFontName.Width = 120;
            // 
            // recentlyUsedItemsComboBoxFontName
            // 
            this.recentlyUsedItemsComboBoxFontName.AutoHeight = false;
            this.recentlyUsedItemsComboBoxFontName.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.recentlyUsedItemsComboBoxFontName.DropDownRows = 12;
            this.recentlyUsedItemsComboBoxFontName.Name = "recentlyUsedItemsComboBoxFontName";
            // 
            // barEditItemFontSize
            // 
            this.barEditItemFontSize.Caption = "Font Size";
            this.barEditItemFontSize.Edit = this.designRepositoryItemComboBoxFontSize;
            this.barEditItemFontSize.Hint = "Font Size";
            this.barEditItemFontSize.Id = 1;
            this.barEditItemFontSize.Name = "barEditItemFontSize";
            // 
            // designRepositoryItemComboBoxFontSize
            // 
            this.designRepositoryItemComboBoxFontSize.AutoHeight = false;
            this.designRepositoryItemComboBoxFontSize.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.designRepositoryItemComboBoxFontSize.Name = "designRepositoryItemComboBoxFontSize";
            // 
            // designBarLayout
            // 
            this.designBarLayout.BarName = "Layout Toolbar";
            this.designBarLayout.DockCol = 0;
            this.designBarLayout.DockRow = 2;
            this.designBarLayout.DockStyle = DevExpress.XtraBars.BarDockStyle.Top;
            this.designBarLayout.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignToGrid),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignLeft, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignVerticalCenters),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignRight),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignTop, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignHorizontalCenters),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignBottom),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemSizeToControlWidth, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemSizeToGrid),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemSizeToControlHeight),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemSizeToControl),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemHorizSpaceMakeEqual, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemHorizSpaceIncrease),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemHorizSpaceDecrease),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemHorizSpaceConcatenate),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemVertSpaceMakeEqual, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemVertSpaceIncrease),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemVertSpaceDecrease),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemVertSpaceConcatenate),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemCenterHorizontally, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemCenterVertically),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemBringToFront, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemSendToBack)});
            this.designBarLayout.Text = "Layout Toolbar";
            // 
            // designBarStatus
            // 
            this.designBarStatus.BarName = "Status Bar";
            this.designBarStatus.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom;
            this.designBarStatus.DockCol = 0;
            this.designBarStatus.DockRow = 0;
            this.designBarStatus.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom;
            this.designBarStatus.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.barStaticItemHint)});
            this.designBarStatus.OptionsBar.AllowQuickCustomization = false;
            this.designBarStatus.OptionsBar.DrawDragBorder = false;
            this.designBarStatus.OptionsBar.UseWholeRow = true;
            this.designBarStatus.Text = "Status Bar";
            // 
            // barStaticItemHint
            // 
            this.barStaticItemHint.AutoSize = DevExpress.XtraBars.BarStaticItemSize.Spring;
            this.barStaticItemHint.Id = 42;
            this.barStaticItemHint.Name = "barStaticItemHint";
            this.barStaticItemHint.TextAlignment = System.Drawing.StringAlignment.Near;
            this.barStaticItemHint.Width = 32;
            // 
            // designBarZoom
            // 
            this.designBarZoom.BarName = "Zoom Toolbar";
            this.designBarZoom.DockCol = 1;
            this.designBarZoom.DockRow = 2;
            this.designBarZoom.DockStyle = DevExpress.XtraBars.BarDockStyle.Top;
            this.designBarZoom.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemZoomOut),
            new DevExpress.XtraBars.LinkPersistInfo(this.xrZoomBarEditItem1),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemZoomIn)});
            this.designBarZoom.Text = "Zoom Toolbar";
            // 
            // commandBarItemZoomOut
            // 
            this.commandBarItemZoomOut.Caption = "Zoom Out";
            this.commandBarItemZoomOut.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.ZoomOut;
            this.commandBarItemZoomOut.Enabled = false;
            this.commandBarItemZoomOut.Hint = "Zoom out the design surface";
            this.commandBarItemZoomOut.Id = 65;
            this.commandBarItemZoomOut.ImageIndex = 40;
            this.commandBarItemZoomOut.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Subtract));
            this.commandBarItemZoomOut.Name = "commandBarItemZoomOut";
            // 
            // xrZoomBarEditItem1
            // 
            this.xrZoomBarEditItem1.Caption = "Zoom";
            this.xrZoomBarEditItem1.Edit = this.designRepositoryItemComboBoxZoom;
            this.xrZoomBarEditItem1.Enabled = false;
            this.xrZoomBarEditItem1.Hint = "Select or input the zoom factor";
            this.xrZoomBarEditItem1.Id = 66;
            this.xrZoomBarEditItem1.Name = "xrZoomBarEditItem1";
            this.xrZoomBarEditItem1.Width = 70;
            // 
            // designRepositoryItemComboBoxZoom
            // 
            this.designRepositoryItemComboBoxZoom.AutoComplete = false;
            this.designRepositoryItemComboBoxZoom.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.designRepositoryItemComboBoxZoom.Name = "designRepositoryItemComboBoxZoom";
            // 
            // commandBarItemZoomIn
            // 
            this.commandBarItemZoomIn.Caption = "Zoom In";
            this.commandBarItemZoomIn.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.ZoomIn;
            this.commandBarItemZoomIn.Enabled = false;
            this.commandBarItemZoomIn.Hint = "Zoom in the design surface";
            this.commandBarItemZoomIn.Id = 67;
            this.commandBarItemZoomIn.ImageIndex = 41;
            this.commandBarItemZoomIn.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Add));
            this.commandBarItemZoomIn.Name = "commandBarItemZoomIn";
            // 
            // barDockControlTop
            // 
            this.barDockControlTop.CausesValidation = false;
            this.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top;
            this.barDockControlTop.Location = new System.Drawing.Point(0, 0);
            this.barDockControlTop.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
            this.barDockControlTop.Size = new System.Drawing.Size(832, 94);
            // 
            // barDockControlBottom
            // 
            this.barDockControlBottom.CausesValidation = false;
            this.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.barDockControlBottom.Location = new System.Drawing.Point(0, 518);
            this.barDockControlBottom.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
            this.barDockControlBottom.Size = new System.Drawing.Size(832, 28);
            // 
            // barDockControlLeft
            // 
            this.barDockControlLeft.CausesValidation = false;
            this.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left;
            this.barDockControlLeft.Location = new System.Drawing.Point(0, 94);
            this.barDockControlLeft.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
            this.barDockControlLeft.Size = new System.Drawing.Size(0, 424);
            // 
            // barDockControlRight
            // 
            this.barDockControlRight.CausesValidation = false;
            this.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right;
            this.barDockControlRight.Location = new System.Drawing.Point(832, 94);
            this.barDockControlRight.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
            this.barDockControlRight.Size = new System.Drawing.Size(0, 424);
            // 
            // xrDesignDockManager1
            // 
            this.xrDesignDockManager1.Form = this;
            this.xrDesignDockManager1.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("xrDesignDockManager1.ImageStream")));
            this.xrDesignDockManager1.RootPanels.AddRange(new DevExpress.XtraBars.Docking.DockPanel[] {
            this.panelContainer1});
            this.xrDesignDockManager1.TopZIndexControls.AddRange(new string[] {
            "DevExpress.XtraBars.BarDockControl",
            "System.Windows.Forms.StatusBar",
            "DevExpress.XtraBars.Ribbon.RibbonStatusBar",
            "DevExpress.XtraBars.Ribbon.RibbonControl"});
            this.xrDesignDockManager1.XRDesignPanel = this.xrDesignPanel1;
            // 
            // panelContainer1
            // 
            this.panelContainer1.ActiveChild = this.reportExplorerDockPanel1;
            this.panelContainer1.Controls.Add(this.reportExplorerDockPanel1);
            this.panelContainer1.Controls.Add(this.fieldlist);
            this.panelContainer1.Controls.Add(this.toolBoxDockPanel1);
            this.panelContainer1.Controls.Add(this.propertyGridDockPanel1);
            this.panelContainer1.Dock = DevExpress.XtraBars.Docking.DockingStyle.Left;
            this.panelContainer1.FloatVertical = true;
            this.panelContainer1.ID = new System.Guid("a1c3e0b2-4f5d-4c8e-9b7a-2d6f1e3c5a01");
            this.panelContainer1.ImageIndex = 2;
            this.panelContainer1.Location = new System.Drawing.Point(0, 94);
            this.panelContainer1.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
            this.panelContainer1.Name = "panelContainer1";
            this.panelContainer1.OriginalSize = new System.Drawing.Size(200, 200);
            this.panelContainer1.Size = new System.Drawing.Size(200, 424);
            this.panelContainer1.Tabbed = true;
            this.panelContainer1.Text = "panelContainer1";
            // 
            // reportExplorerDockPanel1
            // 
            this.reportExplorerDockPanel1.Controls.Add(this.reportExplorerDockPanel1_Container);
            this.reportExplorerDockPanel1.Dock = DevExpress.XtraBars.Docking.DockingStyle.Fill;
            this.reportExplorerDockPanel1.ID = new System.Guid("d4f6b3e5-7c8a-4fbb-8ead-5a9c4b6f8d04");
            this.reportExplorerDockPanel1.ImageIndex = 2;
            this.reportExplorerDockPanel1.Location = new System.Drawing.Point(4, 24);
            this.reportExplorerDockPanel1.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
            this.reportExplorerDockPanel1.Name = "reportExplorerDockPanel1";
            this.reportExplorerDockPanel1.OriginalSize = new System.Drawing.Size(256, 343);
            this.reportExplorerDockPanel1.Size = new System.Drawing.Size(192, 366);
            this.reportExplorerDockPanel1.Text = "Report Explorer";
            this.reportExplorerDockPanel1.XRDesignPanel = this.xrDesignPanel1;
            // 
            // reportExplorerDockPanel1_Container
            // 
            this.reportExplorerDockPanel1_Container.Location = new System.Drawing.Point(0, 0);
            this.reportExplorerDockPanel1_Container.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
            this.reportExplorerDockPanel1_Container.Name = "reportExplorerDockPanel1_Container";
            this.reportExplorerDockPanel1_Container.Size = new System.Drawing.Size(192, 366);
            this.reportExplorerDockPanel1_Container.TabIndex = 0;
            // 
            // fieldlist
            // 
            this.fieldlist.Controls.Add(this.fieldlist_Container);
            this.fieldlist.Dock = DevExpress.XtraBars.Docking.DockingStyle.Fill;
            this.fieldlist.ID = new System.Guid("e5a7c4f6-8d9b-4acc-9fbe-6bad5c7a9e05");
            this.fieldlist.ImageIndex = 0;
            this.fieldlist.Location = new System.Drawing.Point(4, 24);
            this.fieldlist.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
            this.fieldlist.Name = "fieldlist";
            this.fieldlist.OriginalSize = new System.Drawing.Size(256, 343);
            this.fieldlist.Size = new System.Drawing.Size(192, 366);
            this.fieldlist.Text = "Field List";
            this.fieldlist.XRDesignPanel = this.xrDesignPanel1;
            // 
            // fieldlist_Container
            // 
            this.fieldlist_Container.Location = new System.Drawing.Point(0, 0);
            this.fieldlist_Container.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
            this.fieldlist_Container.Name = "fieldlist_Container";
            this.fieldlist_Container.Size = new System.Drawing.Size(192, 366);
            this.fieldlist_Container.TabIndex = 0;
            // 
            // toolBoxDockPanel1
            // 
            this.toolBoxDockPanel1.Controls.Add(this.toolBoxDockPanel1_Container);
            this.toolBoxDockPanel1.Dock = DevExpress.XtraBars.Docking.DockingStyle.Fill;
            this.toolBoxDockPanel1.FloatVertical = true;
            this.toolBoxDockPanel1.ID = new System.Guid("c3e5a2d4-6b7f-4eaa-9d9c-4f8b3a5e7c03");
            this.toolBoxDockPanel1.ImageIndex = 3;
            this.toolBoxDockPanel1.Location = new System.Drawing.Point(4, 24);
            this.toolBoxDockPanel1.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
            this.toolBoxDockPanel1.Name = "toolBoxDockPanel1";
            this.toolBoxDockPanel1.OriginalSize = new System.Drawing.Size(256, 343);
            this.toolBoxDockPanel1.Size = new System.Drawing.Size(192, 366);
            this.toolBoxDockPanel1.Text = "Tool Box";
            this.toolBoxDockPanel1.XRDesignPanel = this.xrDesignPanel1;
            // 
            // toolBoxDockPanel1_Container
            // 
            this.toolBoxDockPanel1_Container.Location = new System.Drawing.Point(0, 0);
            this.toolBoxDockPanel1_Container.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
            this.toolBoxDockPanel1_Container.Name = "toolBoxDockPanel1_Container";
            this.toolBoxDockPanel1_Container.Size = new System.Drawing.Size(192, 366);
            this.toolBoxDockPanel1_Container.TabIndex = 0;
            // 
            // propertyGridDockPanel1
            // 
            this.propertyGridDockPanel1.Controls.Add(this.propertyGridDockPanel1_Container);
            this.propertyGridDockPanel1.Dock = DevExpress.XtraBars.Docking.DockingStyle.Fill;
            this.propertyGridDockPanel1.ID = new System.Guid("b2d4f1c3-5a6e-4d9f-8c8b-3e7a2f4d6b02");
            this.propertyGridDockPanel1.ImageIndex = 1;
            this.propertyGridDockPanel1.Location = new System.Drawing.Point(4, 24);
            this.propertyGridDockPanel1.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
            this.propertyGridDockPanel1.Name = "propertyGridDockPanel1";
            this.propertyGridDockPanel1.OriginalSize = new System.Drawing.Size(256, 343);
            this.propertyGridDockPanel1.Size = new System.Drawing.Size(192, 366);
            this.propertyGridDockPanel1.Text = "Property Grid";
            this.propertyGridDockPanel1.XRDesignPanel = this.xrDesignPanel1;
            // 
            // propertyGridDockPanel1_Container
            // 
            this.propertyGridDockPanel1_Container.Location = new System.Drawing.Point(0, 0);
            this.propertyGridDockPanel1_Container.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
            this.propertyGridDockPanel1_Container.Name = "propertyGridDockPanel1_Container";
            this.propertyGridDockPanel1_Container.Size = new System.Drawing.Size(192, 366);
            this.propertyGridDockPanel1_Container.TabIndex = 0;
            // 
            // mnuDelete
            // 
            this.mnuDelete.Caption = "Delete this report";
            this.mnuDelete.Id = 69;
            this.mnuDelete.Name = "mnuDelete";
            this.mnuDelete.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.DeleteMenuItem_Click);
            // 
            // ReportEditor
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(832, 546);
            this.Controls.Add(this.xrDesignPanel1);
            this.Controls.Add(this.panelContainer1);
            this.Controls.Add(this.barDockControlLeft);
            this.Controls.Add(this.barDockControlRight);
            this.Controls.Add(this.barDockControlBottom);
            this.Controls.Add(this.barDockControlTop);
            this.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
            this.Name = "ReportEditor";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmMain_Closing);
            this.Load += new System.EventHandler(this.frmMain_Load);
            ((System.ComponentModel.ISupportInitialize)(this.xrDesignPanel1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.xrDesignBarManager1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.recentlyUsedItemsComboBoxFontName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.designRepositoryItemComboBoxFontSize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.designRepositoryItemComboBoxZoom)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.xrDesignDockManager1)).EndInit();
            this.panelContainer1.ResumeLayout(false);
            this.reportExplorerDockPanel1.ResumeLayout(false);
            this.fieldlist.ResumeLayout(false);
            this.toolBoxDockPanel1.ResumeLayout(false);
            this.propertyGridDockPanel1.ResumeLayout(false);
            this.ResumeLayout(false);

            }

        #endregion

        private DevExpress.XtraReports.UserDesigner.XRDesignPanel xrDesignPanel1;
        private DevExpress.XtraReports.UserDesigner.XRDesignBarManager xrDesignBarManager1;
        private DevExpress.XtraReports.UserDesigner.DesignBar designBarMainMenu;
        private DevExpress.XtraBars.BarSubItem barSubItemFile;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemNew;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemNewWizard;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemOpen;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem btnSave;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem btnSaveAs;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemExit;
        private DevExpress.XtraBars.BarSubItem barSubItemEdit;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemUndo;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemRedo;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemCut;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemCopy;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemPaste;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemDelete;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemSelectAll;
        private DevExpress.XtraBars.BarSubItem barSubItemView;
        private DevExpress.XtraReports.UserDesigner.BarReportTabButtonsListItem barReportTabButtonsListItem1;
        private DevExpress.XtraBars.BarSubItem barSubItemToolbars;
        private DevExpress.XtraReports.UserDesigner.XRBarToolbarsListItem xrBarToolbarsListItem1;
        private DevExpress.XtraBars.BarSubItem barSubItemWindows;
        private DevExpress.XtraReports.UserDesigner.BarDockPanelsListItem barDockPanelsListItem1;
        private DevExpress.XtraBars.BarSubItem barSubItemFormat;
        private DevExpress.XtraReports.UserDesigner.CommandColorBarItem commandColorBarItemForeColor;
        private DevExpress.XtraReports.UserDesigner.CommandColorBarItem commandColorBarItemBackColor;
        private DevExpress.XtraBars.BarSubItem barSubItemFont;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemFontBold;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemFontItalic;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemFontUnderline;
        private DevExpress.XtraBars.BarSubItem barSubItemJustify;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemJustifyLeft;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemJustifyCenter;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemJustifyRight;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemJustifyJustify;
        private DevExpress.XtraBars.BarSubItem barSubItemAlign;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemAlignLeft;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemAlignVerticalCenters;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemAlignRight;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemAlignTop;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemAlignHorizontalCenters;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemAlignBottom;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemAlignToGrid;
        private DevExpress.XtraBars.BarSubItem barSubItemMakeSameSize;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemSizeToControlWidth;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemSizeToGrid;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemSizeToControlHeight;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemSizeToControl;
        private DevExpress.XtraBars.BarSubItem barSubItemHorizontalSpacing;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemHorizSpaceMakeEqual;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemHorizSpaceIncrease;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemHorizSpaceDecrease;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemHorizSpaceConcatenate;
        private DevExpress.XtraBars.BarSubItem barSubItemVerticalSpacing;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemVertSpaceMakeEqual;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemVertSpaceIncrease;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemVertSpaceDecrease;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemVertSpaceConcatenate;
        private DevExpress.XtraBars.BarSubItem barSubItemCenterInForm;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemCenterHorizontally;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemCenterVertically;
        private DevExpress.XtraBars.BarSubItem barSubItemOrder;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemBringToFront;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemSendToBack;
        private DevExpress.XtraReports.UserDesigner.DesignBar designBarToolbar;
        private DevExpress.XtraReports.UserDesigner.DesignBar designBarFormatting;
        private DevExpress.XtraBars.BarEditItem barEditItemFontName;
        private DevExpress.XtraReports.UserDesigner.RecentlyUsedItemsComboBox recentlyUsedItemsComboBoxFontName;
        private DevExpress.XtraBars.BarEditItem barEditItemFontSize;
        private DevExpress.XtraReports.UserDesigner.DesignRepositoryItemComboBox designRepositoryItemComboBoxFontSize;
        private DevExpress.XtraReports.UserDesigner.DesignBar designBarLayout;
        private DevExpress.XtraReports.UserDesigner.DesignBar designBarStatus;
        private DevExpress.XtraBars.BarStaticItem barStaticItemHint;
        private DevExpress.XtraReports.UserDesigner.DesignBar designBarZoom;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemZoomOut;
        private DevExpress.XtraReports.UserDesigner.XRZoomBarEditItem xrZoomBarEditItem1;
        private DevExpress.XtraReports.UserDesigner.DesignRepositoryItemComboBox designRepositoryItemComboBoxZoom;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemZoomIn;
        private DevExpress.XtraBars.BarDockControl barDockControlTop;
        private DevExpress.XtraBars.BarDockControl barDockControlBottom;
        private DevExpress.XtraBars.BarDockControl barDockControlLeft;
        private DevExpress.XtraBars.BarDockControl barDockControlRight;
        private DevExpress.XtraReports.UserDesigner.XRDesignDockManager xrDesignDockManager1;
        private DevExpress.XtraReports.UserDesigner.ToolBoxDockPanel toolBoxDockPanel1;
        private DevExpress.XtraReports.UserDesigner.DesignControlContainer toolBoxDockPanel1_Container;
        private DevExpress.XtraReports.UserDesigner.ReportExplorerDockPanel reportExplorerDockPanel1;
        private DevExpress.XtraReports.UserDesigner.DesignControlContainer reportExplorerDockPanel1_Container;
        private DevExpress.XtraReports.UserDesigner.FieldListDockPanel fieldlist;
        private DevExpress.XtraReports.UserDesigner.DesignControlContainer fieldlist_Container;
        private DevExpress.XtraReports.UserDesigner.PropertyGridDockPanel propertyGridDockPanel1;
        private DevExpress.XtraReports.UserDesigner.DesignControlContainer propertyGridDockPanel1_Container;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem btnDelete;
        private DevExpress.XtraBars.Docking.DockPanel panelContainer1;
        private DevExpress.XtraReports.UserDesigner.CommandBarItem mnuDelete;
        }
    }
