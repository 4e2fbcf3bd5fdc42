/*
 * Builds a borderless dashboard of read-only two-column grids: the myPanel group sits in layout
 * column 0 and the compPanel group in column 1, below a row of three command buttons. On load the
 * code styles labels, panels and grids according to their Tag strings, can start a five-minute
 * refresh timer, and then calls GetDashBoard. GetDashBoard fetches one DashBoardInfo into the
 * shared myData field, binds each list to its grid, hides sections whose flag is false and
 * re-spans the layout columns. A cell click reads the hidden ID column: a row with an empty Guid
 * opens a filtered list in the main form, using criteria from myData keyed by the grid's Tag, and
 * any other row opens that record for editing. The buttons and the timer all end by calling
 * GetDashBoard again.
 */
#region Using directives

using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using GARRATO.GarroNex.BLL;
using CSLA;
using log4net;


#endregion

namespace GarroNex
{
    /// <summary>
    /// Dashboard main form
    /// </summary>
    public partial class DashboardForm : System.Windows.Forms.Form
    {

        #region Constructors

        /// <summary>
        /// Constructor
        /// </summary>
        public DashboardForm()
        {
            //Init the controls
            InitializeComponent();
        }
        #endregion


        #region Form_Load
        /// <summary>
        /// Runs once when the form loads; every later refresh goes through GetDashBoard only.
        /// </summary>
        private void DashBoard_Load(object sender, System.EventArgs e)
        {
            helpProvider1.HelpNamespace = Util.BaseHelpUrl + "Dashboard/Dashboard_topic.htm";
            Cursor.Current = Cursors.WaitCursor;

            // The form stays hidden while styling, data binding and localization rearrange its
            // controls, and is shown again at the end.
            this.Visible = false;

            // Styling must run before GetDashBoard, because DesignZebraStyle creates the ID and
            // NAME columns that the bound lists fill.
            DesignStyles();
            // This local shadows the designer field of the same name, which holds the negated
            // value; here true means lite mode, and lite mode never starts the timer.
            bool lite = GARRATO.GarroNex.BLL.AyaBizUtils.Lite;
            if (!lite)
            {

                if (GARRATO.GarroNex.BLL.AyaBizUtils.GlobalSettings.MainGridAutoRefresh)
                {

                    // 1000 * 60 * 5 = 300000 ms between ticks.
                    timer1.Interval = (1000 * 60 * 5); //five minutes
                    timer1.Enabled = true;
                    timer1.Start();

                }
            }



            GetDashBoard();


            // Localization runs after the data load and before the form becomes visible.
            Util.Localize(this);


            Cursor.Current = Cursors.Default;
            this.Visible = true;
        }

        private void DashBoard_Closing(object sender, CancelEventArgs e)
        {
            // Mirrors the check in DashBoard_Load: the timer is only stopped in the mode where it
            // could have been started.
            bool lite = GARRATO.GarroNex.BLL.AyaBizUtils.Lite;
            if (!lite)
            {
                timer1.Stop();
                timer1.Enabled = false;

            }
        }


        #endregion


        #region GetDataFromBLL
        /// <summary>
        /// Rebuilds the whole dashboard from a fresh DashBoardInfo; it is called from load, the
        /// buttons and the timer tick.
        /// </summary>
        private void GetDashBoard()
        {

            Cursor.Current = Cursors.WaitCursor;
            // myData is replaced on every refresh, so grid_CellClick always looks up ListCriteria
            // in the most recent result. The localized text for the "LocationNone" key is passed
            // through to the BLL.
            myData = GARRATO.GarroNex.BLL.DashBoardInfo.Get(Util._ControlText.GetLocalizedText("LocationNone"));

            //Set top label
            label10.Text = myData.CurrentCompanyOrRegionName;
            
            //Hide/show sections
            myOverDuePanel.Visible = myData.HasMyOverdueList;
            // Each section follows the same pattern: visibility comes from its Has flag, and the
            // DataSource is assigned only when that flag is true, so a hidden grid keeps whatever
            // it was last bound to.
            if (myData.HasMyOverdueList)
                myOverdueDataGridView.DataSource = myData.myOverdueList;


            newMemosPanel.Visible = myData.HasMyNewMemoList;
            if (myData.HasMyNewMemoList)
                memosDataGridView.DataSource = myData.myNewMemosList;

            

            myRemindersPanel.Visible = myData.HasMyReminderList;
            if (myData.HasMyReminderList)
                remindersDataGridView.DataSource = myData.myRemindersList;
            

            myServiceRateSummaryPanel.Visible = myData.HasMyServiceRateSummaryList;
            if (myData.HasMyServiceRateSummaryList)
                myServiceRateSummaryDataGridView.DataSource = myData.myServiceRateSummaryList;


            myScheduledPanel.Visible = myData.HasMyScheduledList;
            if (myData.HasMyScheduledList)
                myScheduledDataGridView.DataSource = myData.myScheduledList;


            compNotAssignedPanel.Visible = myData.HasCompNotAssignedList;
            if (myData.HasCompNotAssignedList)
                compNotAssignedGrid.DataSource = myData.compNotAssignedList;

            compNewServiceRequestsPanel.Visible = myData.HasCompServiceRequestList;
            if (myData.HasCompServiceRequestList)
                compNewServiceRequestsDataGrid.DataSource = myData.compServiceRequestsList;


            compScheduled.Visible = myData.HasCompScheduledList;
            if (myData.HasCompScheduledList)
                compScheduledGrid.DataSource = myData.compScheduledList;

            compOverdueServicePanel.Visible = myData.HasCompOverdueList;
            if (myData.HasCompOverdueList)
                compOverdueServiceRatesGrid.DataSource = myData.compOverdueList;


            compServiceRatePanel.Visible = myData.HasCompServiceRateSummaryList;
            if (myData.HasCompServiceRateSummaryList)
                compServiceRateGrid.DataSource = myData.compServiceRateSummaryList;


            //Determine visibility
            if (myData.MyPanelVisible && myData.CompPanelVisible)
            {
                //show both
                panelLayout.SetColumn(compPanel, 1);
                // The span is reset to 1 because an earlier refresh may have widened this panel to
                // span both columns.
                panelLayout.SetColumnSpan(compPanel, 1);
                compPanel.Visible = true;
                panelLayout.SetColumn(myPanel, 0);
                panelLayout.SetColumnSpan(myPanel, 1);
                myPanel.Visible = true;
            }
            else if (!myData.MyPanelVisible)
            {
                //Might need to widen comp panel one if myPanel not visible
                compPanel.Visible = true;
                // When MyPanelVisible is false, the site panel is shown and stretched across both
                // columns whatever CompPanelVisible says.
                myPanel.Visible = false;
                panelLayout.SetColumn(compPanel, 0);
                panelLayout.SetColumnSpan(compPanel, 2);

            }
            else
            {
                //widen
                myPanel.Visible = true;
                // Reached only when MyPanelVisible is true and CompPanelVisible is false, so the
                // personal panel takes the full width.
                compPanel.Visible = false;
                panelLayout.SetColumn(myPanel, 0);
                panelLayout.SetColumnSpan(myPanel, 2);
            }

            // Grid heights are set after binding, because they depend on the row counts that
            // binding produces.
            AutoSizeGrids();

            Cursor.Current = Cursors.Default;
        }
        #endregion


        #region Zebra setup
        /// <summary>
        ///  Sets label fonts, sizes the dashboard panels
        ///  and styles the grids
        /// </summary>
        private void DesignStyles()
        {
            // Fonts and panel sizing are applied by walking the whole control tree from the form,
            // so any label or panel is picked up by its Tag, not by its name.
            DesignStyles(this);
            AutoSizeDashPanel(this);

            DesignZebraStyle(myOverdueDataGridView, true);
            DesignZebraStyle(myScheduledDataGridView, true);
            // The two service rate summary grids get plain text styling; every other grid gets
            // link colour and a hand cursor. The CellClick handler is still attached to all ten.
            DesignZebraStyle(myServiceRateSummaryDataGridView, false);
            DesignZebraStyle(remindersDataGridView, true);
            DesignZebraStyle(memosDataGridView, true);
            DesignZebraStyle(compNewServiceRequestsDataGrid, true);
            DesignZebraStyle(compScheduledGrid, true);
            DesignZebraStyle(compNotAssignedGrid, true);
            DesignZebraStyle(compOverdueServiceRatesGrid, true);
            DesignZebraStyle(compServiceRateGrid, false);
        }


        /// <summary>
        /// Recursive: the label check runs first, then every child is visited, so nested panels at
        /// any depth are covered.
        /// </summary>
        private void DesignStyles(Control p)
        {
            if (p is Label)
            {

                if (p.Tag != null)
                {
                    string tag = p.Tag.ToString();
                    // A "labelbig" tag gives 17 pt bigFont and a "label" tag gives 14 pt subFont,
                    // replacing the fonts set in the designer; labels with any other tag or none
                    // are left alone.
                    if (tag == "labelbig")
                    {
                        p.Font = bigFont;
                        p.ForeColor = bigColor;
                    }
                    else if (tag == "label")
                    {
                        p.Font = subFont;
                        p.ForeColor = subColor;
                    }
                }
            }

            foreach (Control i in p.Controls)
            {
                DesignStyles(i);
            }
        }

        /// <summary>
        /// Sets up the two column (hidden ID, NAME) layout of a dashboard grid
        /// </summary>
        /// <param name="dgv"></param>
        /// <param name="LinkStyle"></param>
        private void DesignZebraStyle(DataGridView dgv, bool LinkStyle)
        {

            // Turning off auto-generation restricts a bound list to the two columns defined here
            // and prevents extra columns for each property.
            dgv.AutoGenerateColumns = false;
            // Columns[0] and Columns[1] are used below, so ColumnCount must be set first.
            dgv.ColumnCount = 2;
            dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            dgv.ColumnHeadersVisible = false;


            dgv.DefaultCellStyle.Font = myFont;

            if (LinkStyle)
            {
                dgv.DefaultCellStyle.ForeColor = linkColor;
                dgv.Cursor = System.Windows.Forms.Cursors.Hand;
            }
            else
            {
                dgv.DefaultCellStyle.ForeColor = System.Drawing.SystemColors.WindowText;
                dgv.Cursor = System.Windows.Forms.Cursors.Default;
            }// if isLinkStyle

            dgv.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders;
            // Selection colours equal the normal colours, so a clicked row shows no highlight.
            dgv.DefaultCellStyle.SelectionForeColor = dgv.DefaultCellStyle.ForeColor;
            dgv.DefaultCellStyle.SelectionBackColor = dgv.DefaultCellStyle.BackColor;

            dgv.RowHeadersVisible = false;
            dgv.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            dgv.MultiSelect = false;
            // grid_CellClick finds the row's target by this column name "ID"; its bound value must
            // be a TypeAndID for the click to work.
            dgv.Columns[0].Name="ID";
            dgv.Columns[0].DataPropertyName = "ID";
            dgv.Columns[0].Visible = false;

            dgv.Columns[1].Name = "NAME";
            // The visible column binds to a property named "item" on each list row.
            dgv.Columns[1].DataPropertyName="item";


            // The handler is added on each call, and this method is called only from DesignStyles
            // during load.
            dgv.CellClick += new DataGridViewCellEventHandler(grid_CellClick);

        }


        #region Autosize dash panels

        #region Autosize designer panels           
        /// <summary>
        /// Recursive over the control tree: only Panels tagged "panel" change, getting 10 px
        /// padding and AutoSize, which combines with the designer's GrowAndShrink so each section
        /// fits its label and grid.
        /// </summary>
        private void AutoSizeDashPanel(System.Windows.Forms.Control container)
        {
            if (container is Panel)
            {

                if (container.Tag != null)
                {
                    string tag = container.Tag.ToString();
                    if (tag == "panel")
                    {

                        Panel p = container as Panel;
                        p.Padding = new Padding(10);
                        p.AutoSize = true;

                    }//if tag litera p
                }// if tag !=null

            }

            // and the controls
            foreach (System.Windows.Forms.Control x in container.Controls)
            {
                AutoSizeDashPanel(x);
            }// end forloop
        }



        #endregion


        private void AutoSizeGrids()
        {
            AutoSizeGrid(myOverdueDataGridView);
            AutoSizeGrid(myScheduledDataGridView);
            AutoSizeGrid(myServiceRateSummaryDataGridView);
            AutoSizeGrid(remindersDataGridView);
            AutoSizeGrid(memosDataGridView);
            AutoSizeGrid(compNewServiceRequestsDataGrid);
            AutoSizeGrid(compScheduledGrid);
            AutoSizeGrid(compNotAssignedGrid);
            AutoSizeGrid(compOverdueServiceRatesGrid);
            AutoSizeGrid(compServiceRateGrid);

        }

        /// <summary>
        /// The height covers the data rows plus one spare row height; for example, 3 rows of 22 px
        /// give (3 + 1) * 22 = 88 px. With no rows the designer height stays in place.
        /// </summary>
        private void AutoSizeGrid(DataGridView dgv)
        {

            if (dgv.Rows.Count > 0)
                dgv.Height = (dgv.Rows.Count + 1) * dgv.Rows[0].Height;
        }

        #endregion

        #endregion



        #region Event handlers
        /// <summary>
        /// Handles clicks from every dashboard grid; the grid's Tag string decides what an empty-ID
        /// row opens.
        /// </summary>
        private void grid_CellClick(
            System.Object sender,
            System.Windows.Forms.DataGridViewCellEventArgs e)
        {

            DataGridView myGridCalling = sender as DataGridView;

            // The hidden ID cell carries a TypeAndID object, not a bare Guid.
            GARRATO.GarroNex.BLL.TypeAndID obj =
            myGridCalling.Rows[e.RowIndex].Cells["ID"].Value as GARRATO.GarroNex.BLL.TypeAndID;

            // An empty Guid marks a row that opens a list rather than a record; the list's filter
            // comes from myData.ListCriteria under the same key as the grid's Tag.
            if (obj.ID == Guid.Empty)
            {
                switch (myGridCalling.Tag.ToString())
                {
                    // All five workorder-type grids share the WorkorderServiceList layout and
                    // differ only in the criteria stored under their tag.
                    case "MyOverdue":
                    case "MyScheduled":
                    case "CompanyNotAssigned":
                    case "CompanyOverdue":
                    case "CompanyNext":
                        Util._MainForm.ForceNavPaneTreesUpdate();
                        // The substitute criteria are stored on the grid layout before the main
                        // form is asked to load the node.
                        Util._GridLayouts["WorkorderServiceList"].SubstituteCriteria = myData.ListCriteria[myGridCalling.Tag.ToString()];
                        Util._MainForm.SelectServiceNodeToLoad("Service", "WorkorderServiceListNode", true);
                        Util._MainForm.UltraExplorerBar1.SelectedGroup = Util._MainForm.UltraExplorerBar1.Groups["Service"];
                        Util._MainForm.MainServiceTree.Nodes["ServiceRecords"].Nodes["Workorders"].Nodes["WorkorderServiceListNode"].Selected = true;
                        break;
                    case "CompanyNewServiceRequests":
                        Util._GridLayouts["ClientServiceRequestList"].SubstituteCriteria = myData.ListCriteria[myGridCalling.Tag.ToString()];
                        Util._MainForm.SelectServiceNodeToLoad("Clients", "Site new service requests", true);
                        Util._MainForm.UltraExplorerBar1.SelectedGroup = Util._MainForm.UltraExplorerBar1.Groups["Clients"];
                        break;
                    case "MyNewMemos":
                        Util._GridLayouts["MemoList"].SubstituteCriteria = myData.ListCriteria[myGridCalling.Tag.ToString()];
                        Util._MainForm.SelectServiceNodeToLoad("Memo", "New memos sent to last job role/department", true);
                        Util._MainForm.UltraExplorerBar1.SelectedGroup = Util._MainForm.UltraExplorerBar1.Groups["Memo"];
                        break;
                }// myGridCalling.tag
                // Grids whose tags have no case here (Reminders, MyServiceRateSummary,
                // CompServiceRate) do nothing on an empty-ID row.
                return;
            }


            // A non-empty ID opens that record through the shared editor dispatcher.
            Util.EditRecord(obj);


        }


        #endregion


        #region Commands

        /// <summary>
        /// A client is chosen first; a chosen template then decides which NewItem overload builds
        /// the unsaved workorder.
        /// </summary>
        private void btnAddWorkorder_Click(object sender, System.EventArgs e)
        {
            //Get client
            ClientSelector sel = new ClientSelector(GARRATO.GarroNex.BLL.WorkorderTypes.TemplateService);
            DialogResult dr = sel.ShowDialog();
            // Cancelling the selector leaves the dashboard unchanged and skips the refresh.
            if (dr == DialogResult.Cancel) return;

            //Get new workorder unsaved
            GARRATO.GarroNex.BLL.Workorder wo = null;

            try
            {
                // An empty SelectedTemplateID means no template, so a plain service workorder is
                // created.
                if (sel.SelectedTemplateID != Guid.Empty)
                {
                    wo = GARRATO.GarroNex.BLL.Workorder.NewItem(sel.SelectedTemplateID, sel.SelectedClientID);
                }
                else
                {
                    wo = GARRATO.GarroNex.BLL.Workorder.NewItem(GARRATO.GarroNex.BLL.WorkorderTypes.Service);
                }
            }
            catch (GARRATO.GarroNex.BLL.TrialException)
            {
                // A TrialException shows the restricted prompt and creates no workorder.
                Util.PromptRestricted();

                return;
            }
            catch (System.Security.SecurityException se)
            {
                // A SecurityException shows its own message and ends the command.
                DialogResult dRes = MessageBox.Show(se.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Information);

                return;
            }

            //Set the workorder's client to the one we already selected to rpovide default info from
            wo.ClientID = sel.SelectedClientID;

            // The selector is disposed only after its SelectedClientID has been copied to the
            // workorder.
            sel.Dispose();

            bool lite = GARRATO.GarroNex.BLL.AyaBizUtils.Lite;
            // In lite mode the editor is modal, so the refresh below runs after it closes;
            // otherwise the editor is modeless and the refresh runs as soon as it is shown.
            if (lite)
            {
                WorkorderFormLite WOForm = new WorkorderFormLite();
                WOForm.WorkorderToEdit = wo;
                DialogResult DR = WOForm.ShowDialog();
                WOForm.Dispose();

            }
            else
            {
                //Go to edit view
                WorkorderForm WOForm = new WorkorderForm();
                WOForm.WorkorderToEdit = wo;
                WOForm.Show();
            }//lite

            //refresh dash
            GetDashBoard();

        }

        private void btnAddScheduledService_Click(object sender, System.EventArgs e)
        {
            // NewObjectGuid asks the editor for a new workorder; the dashboard reloads only when
            // EditRecord returns true.
            if (Util.EditRecord(GARRATO.GarroNex.BLL.RootObjectTypes.Workorder, GARRATO.GarroNex.BLL.AyaBizUtils.NewObjectGuid))
            {
                GetDashBoard();
            }

        }




        /// <summary>
        /// Manual reload that uses the same path as the timer.
        /// </summary>
        private void btnRefreshDashboard_Click(object sender, System.EventArgs e)
        {
            GetDashBoard();
        }
        #endregion

        #region Timer
        /// <summary>
        /// Fires every 300000 ms once DashBoard_Load has started the timer; that only happens
        /// outside lite mode.
        /// </summary>
        private void timer1_Tick(object sender, EventArgs e)
        {
            // The timer is stopped before the refresh so a slow load cannot stack further ticks.
            // It restarts only while MainGridAutoRefresh is still set, also when the refresh throws,
            // so turning the setting off ends auto refresh until the form loads again.
            timer1.Stop();
            if (GARRATO.GarroNex.BLL.AyaBizUtils.GlobalSettings.MainGridAutoRefresh)
            {
                try
                {
                    GetDashBoard();
                }
                finally
                {
                    timer1.Start();
                }
            }
        }
        #endregion




    }
}
