using System;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using GarroNex;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using Xunit;
using static GarroNex.Tests.Desktop.JobsBKit;

namespace GarroNex.Tests.Desktop
{
    // The main window's list area as the user sees it, and the jobs its lists lead to through the
    // shared helpers: a memo opened from the memo list, a record's link copied from its context
    // menu, a detailed report printed from a list.
    [Collection("Desktop")]
    public class MainWindowTests
    {
        readonly DesktopFixture fx;
        readonly Form1 main;
        public MainWindowTests(DesktopFixture fx) { this.fx = fx; main = fx.MainWindow(); }

        UltraGrid Grid { get { return DesktopFixture.Field<UltraGrid>(main.frmMainGrid, "grid"); } }

        // Shows a list in the main window as its explorer bar item does and returns the grid's row showing text.
        UltraGridRow ListRow(string group, string item, string text)
        {
            DesktopFixture.Call(main, "SelectServiceNodeToLoad", group, item, false);
            return Grid.Rows.Cast<UltraGridRow>().FirstOrDefault(r => r.Cells.Cast<UltraGridCell>().Any(x => Convert.ToString(x.Value) == text));
        }

        [Fact]
        public void ListAreaShowsTheGridNotTheMdiClient()
        {
            Client c = Client.NewItem();
            c.Name = Name("seen client");
            c = (Client)c.Save();
            Point onScreen = fx.Ui(() =>
            {
                UltraGridRow row = ListRow("glMaster", "ExplorerBarItem_0", c.Name);
                Assert.NotNull(row);
                main.BringToFront();
                return Grid.PointToScreen(new Point(Grid.Width / 2, Grid.Height / 2));
            });
            fx.Pump(500);
            // What the screen shows amid the grid: the grid, not the MdiClient of the MDI
            // container drawn over the list area.
            Color mdi = fx.Ui(() => main.Controls.OfType<MdiClient>().Single().BackColor);
            Color shown = fx.Ui(() =>
            {
                using (Bitmap b = new Bitmap(1, 1))
                {
                    using (Graphics g = Graphics.FromImage(b)) g.CopyFromScreen(onScreen, Point.Empty, b.Size);
                    return b.GetPixel(0, 0);
                }
            });
            Assert.NotEqual(mdi.ToArgb(), shown.ToArgb());
        }

        [Fact]
        public void ListFilteredOnAYesNoColumnIsFetchedAgain()
        {
            fx.Ui(() =>
            {
                ListRow("glService", "ExplorerBarItem_2", "");
                UltraGridColumn yesNo = Grid.DisplayLayout.Bands[0].Columns.Cast<UltraGridColumn>().First(c => c.DataType == typeof(bool) && !c.Hidden);
                // A filter "equals true" on a yes/no column, then the list is fetched with it.
                Grid.DisplayLayout.Bands[0].ColumnFilters[yesNo].FilterConditions.Add(FilterComparisionOperator.Equals, true);
                main.frmMainGrid.BindData(true);
                Assert.Contains("fcond", main.frmMainGrid.CurrentGridFilterCriteria);
            });
        }

        [Fact]
        public void ClickOnAListsColumnHeaderFetchesTheListAgain()
        {
            object before = fx.Ui(() =>
            {
                // The administrator has no stored layout for the list.
                ListRow("glMaster", "ExplorerBarItem_0", "");
                UltraGridColumn first = Grid.DisplayLayout.Bands[0].Columns.Cast<UltraGridColumn>().First(c => !c.Hidden);
                DataGridView view = Grid.Controls.OfType<DataGridView>().Single();
                DesktopFixture.Call(view, "OnColumnHeaderMouseClick", new DataGridViewCellMouseEventArgs(view.Columns[first.Key].Index, -1, 0, 0, new MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)));
                return Grid.DataSource;
            });
            fx.Pump(500);
            // The list sorts in the database: a header click fetches it again.
            Assert.NotSame(before, fx.Ui(() => Grid.DataSource));
        }

        [Fact]
        public void MemoListOpensTheMemoInTheReader()
        {
            Memo m = Memo.NewItem();
            m.Subject = Name("memo subject");
            m.Message = "JB memo message";
            m.ToID = User.CurrentThreadUserID;
            m.FromID = User.CurrentThreadUserID;
            m = (Memo)m.Save();
            string shown = null;
            // Return on the memo's row (MainGrid's key handler, Util.EditRecord).
            Modal<MemoReaderForm, bool>(fx, () =>
            {
                UltraGridRow row = ListRow("glNotify", "glCalendar", m.Subject);
                Assert.NotNull(row);
                Assert.Equal(RootObjectTypes.Memo, main.frmMainGrid.BaseObjectType);
                Grid.ActiveRow = row;
                DesktopFixture.Call(main.frmMainGrid, "grid_KeyUp", Grid, new KeyEventArgs(Keys.Return));
                return true;
            }, f => shown = AllText(f));
            Assert.Contains(m.Subject, shown);
            Assert.Contains(m.Message, shown);
        }

        [Fact]
        public void CopyLinkOfAClientPutsItsProgramLinkOnTheClipboard()
        {
            Client c = Client.NewItem();
            c.Name = Name("linked client");
            c = (Client)c.Save();
            string copied = fx.Ui(() =>
            {
                // Right click on the client's name cell in the client list: its context menu.
                ListRow("glMaster", "ExplorerBarItem_0", c.Name);
                UltraGridRow row = ListRow("glMaster", "ExplorerBarItem_0", c.Name);
                Assert.NotNull(row);
                UltraGridCell cell = row.Cells.Cast<UltraGridCell>().First(x => Convert.ToString(x.Value) == c.Name);
                // Shown again, the list keeps its columns.
                Assert.False(cell.Column.Hidden);
                cell.Activate();
                Rectangle r = cell.GetUIElement().Rect;
                DesktopFixture.Call(main.frmMainGrid, "grid_MouseDown", Grid, new MouseEventArgs(MouseButtons.Right, 1, r.X + r.Width / 2, r.Y + r.Height / 2, 0));
                ToolStripItem copy = OpenMenus().SelectMany(s => s.Items.Cast<ToolStripItem>())
                    .Last(i => i.Tag is ToolBase && ((ToolBase)i.Tag).Key == "CopyGarroNexLink");
                Clipboard.Clear();
                copy.PerformClick();
                ((ToolStripDropDown)copy.Owner).Close();
                return Clipboard.GetText();
            });
            Assert.Equal("GarroNex:" + (int)RootObjectTypes.Client + "," + c.ID, copied);
            // The link the program opens a record from (Form1_Load's command line, wiki links).
            TypeAndID back = TypeAndID.ParseAyaURL(copied);
            Assert.Equal(RootObjectTypes.Client, back.RootObjectType);
            Assert.Equal(c.ID, back.ID);
        }

        // The drop-downs on screen (Mono's ToolStripManager keeps every tool strip made).
        static ToolStrip[] OpenMenus()
        {
            var strips = (System.Collections.Generic.List<WeakReference>)typeof(ToolStripManager).GetField("toolstrips", BindingFlags.Static | BindingFlags.NonPublic).GetValue(null);
            lock (strips)
                return strips.Select(w => w.Target as ToolStripDropDown).Where(s => s != null && s.Visible).ToArray();
        }

        [Fact]
        public void DetailedReportOfAListShowsTheDetailedData()
        {
            Vendor v = Vendor.NewItem();
            v.Name = Name("detailed vendor");
            v.Notes = Name("vendor notes");
            v = (Vendor)v.Save();
            Report r = Report.NewItem();
            r.Name = Name("detailed vendor report");
            r.ReportKey = VendorListDetailed.ReportKey;
            r.SetReportContent(new System.IO.MemoryStream());
            r = (Report)r.Save();
            string shown = null;
            // The vendors list's print menu holds the detailed reports too (no summary mark);
            // picking one previews it with the detailed list of the vendors shown.
            Modal<Form, bool>(fx, () =>
            {
                Assert.NotNull(ListRow("glService", "ExplorerBarItem_2", v.Name));
                UltraToolbarsManager tbm = DesktopFixture.Field<UltraToolbarsManager>(main.frmMainGrid, "toolbarsManager");
                ListTool list = (ListTool)tbm.Tools["ReportsGenericButtonList"];
                ListToolItem item = list.ListToolItems.Cast<ListToolItem>().Single(x => x.Key == r.ID.ToString());
                list.SelectedItem = item;
                Assert.False(Util.ReportHandleToolClickIsSummary(list));
                typeof(ToolBase).GetMethod("RaiseClick", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(list, new object[] { item });
                return true;
            }, f => shown = AllText(f), f => f.GetType().Name == "PreviewForm");
            Assert.Contains(v.Name, shown);
            Assert.Contains(v.Notes, shown);
        }
    }
}
