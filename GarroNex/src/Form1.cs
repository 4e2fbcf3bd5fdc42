/*
 * Main window form that holds, as fields, the toolbar, explorer bar, tree, docking, status strip,
 * timer and alert controls, and exposes the explorer bar and its three trees through read-only
 * properties. The constructor runs InitializeComponent and then stores a temp folder path in
 * Util.TempFolder. Dispose deletes that same folder before releasing the component container, so
 * the folder is tied to the form's lifetime.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinExplorerBar;
using Infragistics.Win.UltraWinTree;
using System.Reflection;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.Misc;
using GARRATO.GarroNex.BLL;
using GARRATO.WinForm.Controls;

namespace GarroNex
{
    public partial class Form1 : System.Windows.Forms.Form
    {
        /// <summary>
        /// The logger is named after the declaring type, found by reflection on the current method,
        /// so it keeps working if the class is renamed.
        /// </summary>
        private static readonly log4net.ILog _log = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType);

        /// <summary>
        /// Static, so one value is shared by every instance of this form.
        /// </summary>
        private static bool btnEditFilter = false;

        /// <summary>
        /// Public and defaults to false, so other code can set it on the form directly.
        /// </summary>
        public bool LicenseRequired = false;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager toolbarsManager;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea toolbarsDockAreaLeft;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea toolbarsDockAreaRight;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea toolbarsDockAreaBottom;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea toolbarsDockAreaTop;
        private System.Windows.Forms.Panel clientAreaPanel;
        private Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar explorerBar;
        private System.Windows.Forms.Panel clientFillPanel;
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Holds a single child form reference, so only one form is tracked as active at a time.
        /// </summary>
        private Form ActiveSubForm;
        private Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl calendarContainer;
        private System.Windows.Forms.Panel calendarPanel;
        private System.Windows.Forms.Panel calendarFillPanel;
        private System.Windows.Forms.Splitter calendarSplitter;
        private System.Windows.Forms.ImageList smallIcons;
        private System.Timers.Timer startupTimer;
        private Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl explorerContainer1;
        private Infragistics.Win.UltraWinTree.UltraTree explorerTree1;
        private Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl explorerContainer2;
        private Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl explorerContainer3;
        private Infragistics.Win.UltraWinTree.UltraTree explorerTree2;
        private Infragistics.Win.UltraWinTree.UltraTree explorerTree3;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor filterEditor;
        private MyDateNavigator dateNavigator;
        private Infragistics.Win.UltraWinDock.AutoHideControl autoHideControl;
        private Infragistics.Win.UltraWinDock.UltraDockManager dockManager;
        private Infragistics.Win.UltraWinDock.WindowDockingArea windowDockingArea;
        private Infragistics.Win.UltraWinDock.DockableWindow dockableWindow;
        private Infragistics.Win.UltraWinDock.UnpinnedTabArea unpinnedTabAreaLeft;
        private Infragistics.Win.UltraWinDock.UnpinnedTabArea unpinnedTabAreaTop;
        private Infragistics.Win.UltraWinDock.UnpinnedTabArea unpinnedTabAreaRight;
        private Infragistics.Win.UltraWinDock.UnpinnedTabArea unpinnedTabAreaBottom;
        private System.Windows.Forms.HelpProvider helpProvider;
        private StatusStrip statusStrip;
        private ToolStripStatusLabel statusLeftLabel;
        private ToolStripStatusLabel statusMiddleLabel;
        private Timer titleBarTimer;
        private ToolStripStatusLabel statusRightLabel;
        private Infragistics.Win.Misc.UltraDesktopAlert desktopAlert;
        /// <summary>
        /// Each Current...Form field holds at most one instance of its form type, and starts out
        /// null.
        /// </summary>
        private NotifySubscriptionsForm CurrentNotifySubscriptionsForm;
        private RegionsForm CurrentRegionsForm;
        private LocalesForm CurrentLocalesForm;
        private GlobalSettingsForm CurrentGlobalSettingsForm;
        private SecurityGroupsForm CurrentSecurityGroupsForm;
        private NotifyDeliveryLogsForm CurrentNotifyDeliveryLogsForm;
		private CustomizableObjectsForm CurrentCustomizableObjectsForm;
        public MainGrid frmMainGrid;
        public ScheduleFormEx frmMainSchedule;
        private DashboardForm CurrentDashboardForm;
        /// <summary>
        /// Both security group fields start as empty strings rather than null, so string operations
        /// on them do not need null checks.
        /// </summary>
        private string SecurityGroupToView = "";
        private string SecurityGroupToViewDesc = "";

        /// <summary>
        /// Plain instance flag that starts false.
        /// </summary>
        bool suppressRightAutoHideForm = false;
        private bool busy;
        private List<Guid> popUpIdList;
        private NotifyPopUpList notifyPopUpList;

        /// <summary>
        /// InitializeComponent must run first so that the designer fields exist before any other
        /// setup touches them.
        /// </summary>
        public Form1()
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            // Stores the path in the shared Util.TempFolder so that Dispose can later delete that
            // exact folder.
            Util.TempFolder = AyaBizUtils.TempFolderPath();
        }



        #region Get Methods


        #region ViewTrees
        /// <summary>
        /// Read-only accessor for the explorer bar, so callers can reach it without the private
        /// field being exposed for assignment.
        /// </summary>
        public Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar UltraExplorerBar1
        {
            get
            {
                return explorerBar;
            }
        }



        /// <summary>
        /// Maps the first explorer tree to the service role; explorerTree2 backs MainQuoteTree and
        /// explorerTree3 backs MainPMTree.
        /// </summary>
        public Infragistics.Win.UltraWinTree.UltraTree MainServiceTree
        {
            get
            {
                return explorerTree1;
            }
        }



        public Infragistics.Win.UltraWinTree.UltraTree MainQuoteTree
        {
            get
            {
                return explorerTree2;
            }
        }

        public Infragistics.Win.UltraWinTree.UltraTree MainPMTree
        {
            get
            {
                return explorerTree3;
            }
        }



        #endregion ViewTrees



        #endregion Get Methods



        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Runs before the disposing check, so the temp folder is deleted whether Dispose was
            // called explicitly or reached with disposing set to false.
            AyaBizUtils.TempFolderDelete(Util.TempFolder);
            // Managed components are released only when disposing is true, and the null check
            // covers a form whose container was never created.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            // Called last so the base Form finishes its own cleanup after this class's resources
            // are gone.
            base.Dispose(disposing);
        }

    }
}
