/*
 * Shows one business-layer list in a grid, chosen by a list key that ListTypes maps to a list type
 * whose static members are reached by reflection. ShowList first saves the outgoing key's layout.
 * It then binds the type's empty list so the saved layout can be restored, sets up the print and
 * plug-in menus, and calls BindData, which turns the grid's sorts and filters into XML and fetches
 * the real list. Sort and filter changes, Refresh, work order updates and edits made through
 * opened records all return through BindData. Every caller opens grid.BeginUpdate first, and
 * BindData's EndUpdate closes it. The layout is saved again when the form closes.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;

namespace GarroNex
{
    /// <summary>
    /// The main window's list screen: one grid that shows the list of the record type picked in
    /// the explorer bar. Written from its callers (Form1, Util, the work order forms). Each list
    /// key names one of the business layer's list objects, which all offer the same static
    /// members (GetList or GetListByCriteria taking the grid's sort and filter XML,
    /// GetEmptyList, BaseObjectType, IDField, ReportKey, DetailedReportKey); sorting and
    /// filtering are done by the database, as in the sibling list forms (RegionsForm,
    /// ServiceBankForm), and a record opens through Util.EditRecord.
    /// </summary>
    public class MainGrid : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components;
        private UltraGrid grid;
        private UltraToolbarsManager toolbarsManager;
        private UltraToolbarsDockArea dockAreaTop;

        /// <summary>List key of the explorer bar item => list object type of the business layer.</summary>
        private static readonly Dictionary<string, Type> ListTypes = new Dictionary<string, Type>
        {
            { "GenSchedule", typeof(WorkorderServiceScheduledUserList) },
            { "GenTechnicianSchedule", typeof(WorkorderServiceScheduledUserList) },
            { "GenAppointment", typeof(ScheduleMarkerList) },
            { "GenCalendarEvent", typeof(ScheduleMarkerList) },
            { "GenSchedulePreAppointments", typeof(WorkorderPMList) },
            { "GenUnit", typeof(UnitList) },
            { "GenWorkorder", typeof(WorkorderServiceList) },
            { "GenWorkorderQuote", typeof(WorkorderQuoteList) },
            { "GenWorkorderItem", typeof(WorkorderServiceItemList) },
            { "GenPartsRequest", typeof(WorkorderItemPartRequestList) },
            { "GenProject", typeof(ProjectList) },
            { "GenCustomer", typeof(ClientList) },
            { "GenCustomerServiceHistory", typeof(ClientServiceRequestList) },
            { "GenContract", typeof(ContractList) },
            { "GenInventory", typeof(PartList) },
            { "GenInventoryInout", typeof(PartInventoryAdjustmentList) },
            { "GenPartsInventoryCategory", typeof(PartWarehouseInventoryList) },
            { "GenVendor", typeof(VendorList) },
            { "GenUser", typeof(UserList) },
            { "GenTechnician", typeof(UserList) },
            { "GarroNex_0", typeof(MemoList) },
            { "glNotification", typeof(MemoList) },
        };

        /// <summary>
        /// Empty until ShowList first runs, which tells ShowList and MainGrid_Closing that there is
        /// no layout to save.
        /// </summary>
        private string listKey = "";
        /// <summary>
        /// Null when the key is not in ListTypes; BaseObjectType, StaticValue and BindData then
        /// fall back to defaults or do nothing.
        /// </summary>
        private Type listType;
        /// <summary>
        /// Replaced by each BindData fetch; it stays empty until the first fetch.
        /// </summary>
        private string currentGridFilterCriteria = "";

        public MainGrid()
        {
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            grid = new UltraGrid();
            toolbarsManager = new UltraToolbarsManager(components);
            dockAreaTop = new UltraToolbarsDockArea();
            UltraToolbar listToolbar = new UltraToolbar("MainGridToolbar");
            ButtonTool refresh = new ButtonTool("Refresh");
            ButtonTool columns = new ButtonTool("Columns");
            PopupMenuTool print = new PopupMenuTool("PrintButton");
            ListTool reports = new ListTool("ReportsGenericButtonList");
            ((System.ComponentModel.ISupportInitialize)(grid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(toolbarsManager)).BeginInit();
            SuspendLayout();
            refresh.SharedPropsInternal.Caption = "Refresh";
            columns.SharedPropsInternal.Caption = "Columns";
            print.SharedPropsInternal.Caption = "PrintButton";
            print.Tools.AddRange(new ToolBase[] { new ListTool("ReportsGenericButtonList") });
            reports.DisplayCheckmark = false;
            listToolbar.DockedColumn = 0;
            listToolbar.DockedRow = 0;
            listToolbar.NonInheritedTools.AddRange(new ToolBase[] { new PopupMenuTool("PrintButton"), new ButtonTool("Refresh"), new ButtonTool("Columns") });
            listToolbar.Text = "MainGridToolbar";
            toolbarsManager.DockWithinContainer = this;
            toolbarsManager.Tools.AddRange(new ToolBase[] { refresh, columns, print, reports });
            toolbarsManager.Toolbars.AddRange(new UltraToolbar[] { listToolbar });
            toolbarsManager.ToolClick += new ToolClickEventHandler(toolbarsManager_ToolClick);
            dockAreaTop.DockedPosition = DockedPosition.Top;
            dockAreaTop.Dock = DockStyle.Top;
            dockAreaTop.Name = "MainGrid_Toolbars_Dock_Area_Top";
            dockAreaTop.ToolbarsManager = toolbarsManager;
            grid.Dock = DockStyle.Fill;
            grid.Name = "grid";
            grid.Text = "";
            grid.InitializeLayout += new InitializeLayoutEventHandler(grid_InitializeLayout);
            grid.ClickCellButton += new CellEventHandler(grid_ClickCellButton);
            grid.BeforeSortChange += new BeforeSortChangeEventHandler(grid_BeforeSortChange);
            grid.BeforeRowFilterChanged += new BeforeRowFilterChangedEventHandler(grid_BeforeRowFilterChanged);
            grid.AfterRowFilterChanged += new AfterRowFilterChangedEventHandler(grid_AfterRowFilterChanged);
            grid.BeforeRowFilterDropDown += new BeforeRowFilterDropDownEventHandler(grid_BeforeRowFilterDropDown);
            grid.KeyUp += new KeyEventHandler(grid_KeyUp);
            grid.MouseDown += new MouseEventHandler(grid_MouseDown);
            ClientSize = new Size(800, 500);
            Controls.Add(grid);
            Controls.Add(dockAreaTop);
            FormBorderStyle = FormBorderStyle.None;
            Name = "MainGrid";
            Text = "MainGrid";
            Closing += new System.ComponentModel.CancelEventHandler(MainGrid_Closing);
            ((System.ComponentModel.ISupportInitialize)(grid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(toolbarsManager)).EndInit();
            ResumeLayout(false);
        }
        #endregion

        #region Public members
        /// <summary>Root object type of the records the list shows.</summary>
        public RootObjectTypes BaseObjectType
        {
            get
            {
                if (listType == null)
                    return RootObjectTypes.Nothing;
                // Reads the type's static BaseObjectType property; a type without that property
                // gives Nothing.
                return (RootObjectTypes)StaticValue("BaseObjectType", RootObjectTypes.Nothing);
            }
        }

        /// <summary>The list object the grid shows.</summary>
        public object ListObject
        {
            get { return grid.DataSource; }
        }

        /// <summary>The sort and filter XML the current list was fetched with.</summary>
        public string CurrentGridFilterCriteria
        {
            get { return currentGridFilterCriteria; }
        }

        /// <summary>IDs of the selected rows' records, or of the active row when none is selected.</summary>
        public List<Guid> SelectedIDList
        {
            get
            {
                List<Guid> ids = new List<Guid>();
                foreach (UltraGridRow r in grid.Selected.Rows)
                {
                    // Empty IDs and repeats are dropped, so two selected rows of the same record
                    // give one entry.
                    Guid id = RowID(r);
                    if (id != Guid.Empty && !ids.Contains(id))
                        ids.Add(id);
                }
                // The active row is used only when no selected row gave an ID; the result can
                // still be empty.
                if (ids.Count == 0 && grid.ActiveRow != null && RowID(grid.ActiveRow) != Guid.Empty)
                    ids.Add(RowID(grid.ActiveRow));
                return ids;
            }
        }

        /// <summary>
        /// Shows the list of one key. With useCache the list already shown for the same key stays
        /// as it is; otherwise it is fetched again.
        /// </summary>
        public void ShowList(string key, bool useCache)
        {
            // The cached list is reused only while the same key is still bound: the grid is shown
            // again with no fetch and no layout save.
            if (useCache && key == listKey && grid.DataSource != null)
            {
                Visible = true;
                return;
            }
            // Saves the outgoing list's layout under its own key before listKey is replaced.
            if (listKey != "" && grid.DataSource != null)
                Util.SaveGridLayout(listKey, "", "", grid);

            listKey = key ?? "";
            // An unknown key leaves listType null: the grid gets no data source, the print button
            // is hidden and BindData fetches nothing.
            ListTypes.TryGetValue(listKey, out listType);
            Text = Util._ControlText.GetLocalizedText(listKey);
            grid.Text = Text;

            // The empty list gives the grid its columns, so the saved layout (with the user's
            // sorts and filters) can be put back before the real fetch reads them.
            grid.DataSource = listType == null ? null : CallStatic("GetEmptyList");
            if (listType != null)
                Util.FetchGridLayout(listKey, "", grid);

            string reportKey = (string)StaticValue("ReportKey", "");
            // Printing needs report rights of at least 2 and a report key from the list type;
            // otherwise the print button is hidden.
            if (AyaBizUtils.Right("Object.Report") < 2 || reportKey == "")
                toolbarsManager.Tools["PrintButton"].SharedProps.Visible = false;
            else
            {
                toolbarsManager.Tools["PrintButton"].SharedProps.Visible = true;
                Util.ReportFillList(toolbarsManager.Tools["ReportsGenericButtonList"], reportKey, (string)StaticValue("DetailedReportKey", ""));
            }

            // The list's plug-in menu: Util.PluginMenuOptionClick sends its commands with this
            // grid's type, selected IDs and list.
            Util.PluginInsertMenu(toolbarsManager, new Util.PluginMenuOptionData(false, BaseObjectType, this, null));

            // Opened here and closed by the EndUpdate in BindData.
            grid.BeginUpdate();
            BindData(false);
            Visible = true;
        }

        /// <summary>
        /// Fetches the list again with the grid's sorts and filters. With KeepPosition the row at
        /// the same place is made active again afterwards.
        /// </summary>
        public void BindData(bool KeepPosition)
        {
            // The position is remembered by index, not by record, so after a refetch the row at
            // that index may be a different record.
            int rowIndex = grid.ActiveRow == null ? -1 : grid.ActiveRow.Index;
            Cursor.Current = Cursors.WaitCursor;
            bool filtered = false;
            // Without a list type or grid bands nothing is fetched and the previous criteria stay;
            // the title, filtered style and EndUpdate still run.
            if (listType != null && grid.DisplayLayout.Bands.Count > 0)
            {
                // The helper sets filtered by reference, and that value is passed on to
                // SetGridFilteredStyle.
                currentGridFilterCriteria = Util.GetGridSortAndFilterXML(grid.DisplayLayout.Bands[0], false, ref filtered);
                grid.DataSource = FetchList(currentGridFilterCriteria);
            }
            grid.Text = Text;
            Util.SetGridFilteredStyle(grid, filtered);
            grid.EndUpdate();
            // Checked against the new row count: if the list shrank below the old index, the
            // active row is not moved.
            if (KeepPosition && rowIndex >= 0 && rowIndex < grid.Rows.Count)
                grid.ActiveRow = grid.Rows[rowIndex];
            Cursor.Current = Cursors.Default;
        }

        /// <summary>A work order editor closed: lists of work orders show its changes.</summary>
        public void w_WorkorderUpdated(object sender, EventArgs e)
        {
            // Does nothing for a disposed form or an unknown list.
            if (IsDisposed || listType == null)
                return;
            string name = listType.Name;
            // Only lists whose type name has one of these prefixes are fetched again. For example,
            // WorkorderServiceList or ScheduleMarkerList refreshes, while PartList stays as it is.
            if (name.StartsWith("Workorder") || name.StartsWith("ScheduleMarker") || name.StartsWith("ClientServiceRequest"))
            {
                grid.BeginUpdate();
                BindData(true);
            }
        }
        #endregion

        #region List object access
        private object FetchList(string xmlCriteria)
        {
            // Prefers a static GetList(string) and falls back to GetListByCriteria(string); both
            // receive the sort and filter XML.
            MethodInfo m = listType.GetMethod("GetList", BindingFlags.Public | BindingFlags.Static, null, new Type[] { typeof(string) }, null)
                ?? listType.GetMethod("GetListByCriteria", BindingFlags.Public | BindingFlags.Static, null, new Type[] { typeof(string) }, null);
            try
            {
                return m.Invoke(null, new object[] { xmlCriteria });
            }
            catch (TargetInvocationException ex)
            {
                // Reflection wraps an error thrown inside the fetch; its inner exception is
                // reported, and the empty list is bound instead so the grid keeps its columns.
                Util.ReportSQLError(ex.InnerException ?? ex);
                return CallStatic("GetEmptyList");
            }
        }

        private object CallStatic(string method)
        {
            // Only a public static method with no parameters is found; a missing method gives null
            // rather than an error.
            MethodInfo m = listType.GetMethod(method, BindingFlags.Public | BindingFlags.Static, null, Type.EmptyTypes, null);
            return m == null ? null : m.Invoke(null, null);
        }

        private object StaticValue(string property, object fallback)
        {
            if (listType == null)
                return fallback;
            // A missing property gives the fallback, just as an unknown list type does; for
            // example, a type without ReportKey gives "".
            PropertyInfo p = listType.GetProperty(property, BindingFlags.Public | BindingFlags.Static);
            return p == null ? fallback : p.GetValue(null, null);
        }

        /// <summary>ID of a row's record, read from the list's ID column (or the one another ID property names).</summary>
        private Guid RowID(UltraGridRow r, string idProperty = "IDField")
        {
            // idProperty names a static property that holds a column key: IDField for the row's
            // own record, IDFieldDetailed for the detailed reports.
            string idField = (string)StaticValue(idProperty, "");
            if (r == null || idField == "" || !r.Band.Columns.Exists(idField))
                return Guid.Empty;
            object v = r.Cells[idField].Value;
            // A name-value cell carries its Guid in Value and a plain Guid cell is used as it is;
            // any other content, or a missing column, gives Guid.Empty.
            if (v is GridNameValueCellItem)
                return ((GridNameValueCellItem)v).Value;
            if (v is Guid)
                return (Guid)v;
            return Guid.Empty;
        }
        #endregion

        #region Grid events
        private void grid_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            Util.PrepareGrid(grid);
            Util.LocalizeGrid(grid);
            Util.GridStyler(grid);
            foreach (UltraGridColumn c in e.Layout.Bands[0].Columns)
            {
                // Cells are never edited in place; changes go through the record editors that
                // OpenRecord and grid_KeyUp open.
                c.CellActivation = Activation.NoEdit;
                // A cell that names a record is a button: a click opens it, a right click shows its menu.
                if (c.DataType == typeof(GridNameValueCellItem))
                    c.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Button;
                if (Util.PrivateColumns != null && Util.PrivateColumns.Contains(c.Key))
                    c.Hidden = true;
            }
        }

        private void grid_BeforeRowFilterDropDown(object sender, BeforeRowFilterDropDownEventArgs e)
        {
            Util.SetCustomFilters(e);
        }

        // Sorting is done by the database: the new sort is read from the grid when it fetches.
        private void grid_BeforeSortChange(object sender, BeforeSortChangeEventArgs e)
        {
            grid.BeginUpdate();
            // The fetch is queued with BeginInvoke so it runs after this Before event has finished
            // and the grid holds the new sort that BindData reads.
            BeginInvoke(new MethodInvoker(delegate { BindData(false); }));
        }

        private void grid_BeforeRowFilterChanged(object sender, BeforeRowFilterChangedEventArgs e)
        {
            // Paired with AfterRowFilterChanged, whose BindData refetches with the new filter and
            // ends this update.
            grid.BeginUpdate();
        }

        private void grid_AfterRowFilterChanged(object sender, AfterRowFilterChangedEventArgs e)
        {
            BindData(false);
        }

        private void grid_ClickCellButton(object sender, CellEventArgs e)
        {
            // A name button opens the record it names, which can be of a different type than the
            // list's own records.
            OpenRecord(e.Cell.Value as GridNameValueCellItem, e.Cell.Row.Index);
        }

        private void grid_KeyUp(object sender, KeyEventArgs e)
        {
            // Space or Return opens the active name cell's record if there is one; otherwise it
            // opens the active row's own record as BaseObjectType.
            if (e.KeyCode != Keys.Space && e.KeyCode != Keys.Return)
                return;
            UltraGridCell cell = grid.ActiveCell;
            if (cell != null && cell.Value is GridNameValueCellItem)
            {
                e.Handled = true;
                OpenRecord((GridNameValueCellItem)cell.Value, cell.Row.Index);
            }
            else if (grid.ActiveRow != null && RowID(grid.ActiveRow) != Guid.Empty)
            {
                e.Handled = true;
                // When EditRecord returns true, the list is fetched again and the row position is
                // kept.
                if (Util.EditRecord(BaseObjectType, RowID(grid.ActiveRow)))
                {
                    grid.BeginUpdate();
                    BindData(true);
                }
            }
        }

        private void grid_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button != MouseButtons.Right)
                return;
            // Only a right click on a name button shows a menu, and that menu is for the record
            // the button names.
            GridNameValueCellItem gnv = Util.NameValueButtonRightClicked(grid, e);
            if (gnv != null)
                Util.DisplayObjectContextMenu(gnv.RootObjectType, gnv.Value, this);
        }

        private void OpenRecord(GridNameValueCellItem gnv, int rowIndex)
        {
            // An empty cell, or one whose ID is empty, opens nothing.
            if (gnv == null || gnv.Value == Guid.Empty)
                return;
            if (Util.EditRecord(gnv.RootObjectType, gnv.Value))
            {
                grid.BeginUpdate();
                BindData(true);
            }
        }
        #endregion

        #region Toolbar
        private void toolbarsManager_ToolClick(object sender, ToolClickEventArgs e)
        {
            switch (e.Tool.Key)
            {
                case "Refresh":
                    grid.BeginUpdate();
                    BindData(true);
                    break;
                case "Columns":
                    // With no bands there are no columns to choose from, so the selector is not
                    // shown.
                    if (grid.DisplayLayout.Bands.Count == 0)
                        break;
                    UtilGridColumnSelector sel = new UtilGridColumnSelector();
                    sel.BandToEdit = grid.DisplayLayout.Bands[0];
                    sel.ShowDialog(this);
                    sel.Dispose();
                    break;
                case "ReportsGenericButtonList":
                    // Summary layouts print the list the grid is bound to, as it stands.
                    if (Util.ReportHandleToolClickIsSummary(e.Tool))
                        Util.ReportHandleToolClick(e.Tool, (string)StaticValue("ReportKey", ""), grid.DataSource);
                    else
                    {
                        // The detailed layouts read the detailed data of the records the rows show.
                        string detailedKey = (string)StaticValue("DetailedReportKey", "");
                        // Collects IDs from every row in grid.Rows, not only the selected ones,
                        // dropping empty IDs and repeats.
                        List<Guid> ids = new List<Guid>();
                        foreach (UltraGridRow r in grid.Rows)
                        {
                            Guid id = RowID(r, "IDFieldDetailed");
                            if (id != Guid.Empty && !ids.Contains(id))
                                ids.Add(id);
                        }
                        Util.ReportHandleToolClick(e.Tool, detailedKey, ListFactory.GetList(detailedKey, "", -1, ids));
                    }
                    break;
            }
        }
        #endregion

        private void MainGrid_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // The same save as in ShowList, so the last list's layout, sorts and filters are kept
            // under its key.
            if (listKey != "" && grid.DataSource != null)
                Util.SaveGridLayout(listKey, "", "", grid);
        }
    }
}
