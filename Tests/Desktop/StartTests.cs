using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using GarroNex;
using Infragistics.Win.UltraWinGrid;
using Xunit;

namespace GarroNex.Tests.Desktop
{
    // The desktop program's start (MyApp: splash, Form1, login dialog, checks after login) and the
    // main window's own jobs: explorer bar, toolbars, search box, the lists of each record type
    // (Form1's navigation into MainGrid) and opening a record from a list (Util.EditRecord).
    [Collection("Desktop")]
    public class StartTests
    {
        readonly DesktopFixture desk;
        public StartTests(DesktopFixture desk) { this.desk = desk; }

        [Fact]
        public void WrongPasswordIsRefusedAndTheLoginAsksAgain()
        {
            int logins = 0;
            string refused = ": " + DesktopFixture.Hidden(67711);
            List<string> seen = desk.RunStart(f =>
            {
                if (!(f is GarroNex.Login)) return false;
                // first try with a wrong password; then the login dialog comes again and is left open
                return ++logins > 1 || DesktopFixture.SignIn(f, "admin", "wrong");
            }, s => logins >= 2, 120000);
            Assert.Contains(seen, d => d.EndsWith(refused));
            Assert.True(seen.FindIndex(d => d.EndsWith(refused)) < seen.FindLastIndex(d => d.StartsWith(new GarroNex.Login("", "").Text + ":")));
        }

        // Run in a process of its own (scripts/build-and-test.sh): the licence check's Application.Exit,
        // run on the start's thread, closes the forms of every thread.
        [Fact]
        public void AdminSignsInAndTheLicenceCheckRefusesWithNoKey()
        {
            string licence = ": " + DesktopFixture.Hidden(67788) + DesktopFixture.Hidden(68663);
            List<string> seen = desk.RunStart(f => DesktopFixture.SignIn(f, "admin", "admin"), s => s.Exists(d => d.EndsWith(licence)), 180000);
            // signed in: the plug-in folder (a hidden name) is reported missing, as LoadPluginsEx does
            Assert.Contains(seen, d => d.Contains(DesktopFixture.Hidden(165047)));
            // then CheckPGPValid: no licence in the database, the administrator is offered the licence
            // form (answered Cancel here) and the program ends
            Assert.Contains(seen, d => d.EndsWith(licence));
        }

        [Fact]
        public void MainWindowOpensWithExplorerBarToolbarsAndSearchBox()
        {
            Form1 main = desk.MainWindow();
            desk.Ui(() =>
            {
                Assert.True(main.Visible);
                var bar = main.UltraExplorerBar1;
                Assert.True(bar.Groups.Count > 0);
                Assert.Contains(bar.Groups.Cast<Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup>(), g => g.Visible);
                Assert.NotNull(bar.SelectedGroup);
                var tbm = DesktopFixture.Field<Infragistics.Win.UltraWinToolbars.UltraToolbarsManager>(main, "toolbarsManager");
                Assert.True(tbm.Toolbars.Count > 0);
                Assert.True(tbm.Tools.Count > 0);
                var search = DesktopFixture.Field<Infragistics.Win.UltraWinEditors.UltraTextEditor>(main, "filterEditor");
                Assert.NotNull(search);
                // the status bar names the signed-in user
                Assert.Equal(System.Threading.Thread.CurrentPrincipal.Identity.Name,
                    DesktopFixture.Field<ToolStripStatusLabel>(main, "statusLeftLabel").Text);
            });
        }

        // Form1.SelectServiceNodeToLoad's group and item keys of each list that MainGrid shows.
        public static IEnumerable<object[]> Lists()
        {
            yield return new object[] { "GarroNex_0", "GarroNex_0", typeof(WorkorderServiceScheduledUserList) };
            yield return new object[] { "GarroNex_0", "ExplorerBarItem_1", typeof(ScheduleMarkerList) };
            yield return new object[] { "GarroNex_0", "ExplorerBarItem_2", typeof(WorkorderPMList) };
            yield return new object[] { "GarroNex_0", "ExplorerBarItem_4", typeof(UnitList) };
            yield return new object[] { "glSchedule", "ExplorerBarItem_0", typeof(WorkorderServiceList) };
            yield return new object[] { "glSchedule", "ExplorerBarItem_1", typeof(WorkorderQuoteList) };
            yield return new object[] { "glSchedule", "ExplorerBarItem_2", typeof(WorkorderServiceItemList) };
            yield return new object[] { "glSchedule", "ExplorerBarItem_6", typeof(WorkorderItemPartRequestList) };
            yield return new object[] { "glSchedule", "ExplorerBarItem_8", typeof(ProjectList) };
            yield return new object[] { "glMaster", "ExplorerBarItem_0", typeof(ClientList) };
            yield return new object[] { "glMaster", "ExplorerBarItem_1", typeof(ClientServiceRequestList) };
            yield return new object[] { "glMaster", "ExplorerBarItem_2", typeof(ContractList) };
            yield return new object[] { "glService", "ExplorerBarItem_0", typeof(PartList) };
            yield return new object[] { "glService", "ExplorerBarItem_1", typeof(PartInventoryAdjustmentList) };
            yield return new object[] { "glService", "ExplorerBarItem_2", typeof(VendorList) };
            yield return new object[] { "glService", "ExplorerBarItem_6", typeof(PartWarehouseInventoryList) };
            yield return new object[] { "glParts", "ExplorerBarItem_0", typeof(UserList) };
            yield return new object[] { "glNotify", "glCalendar", typeof(MemoList) };
        }

        [Theory]
        [MemberData(nameof(Lists))]
        public void MainGridListsTheRecordsOfEachType(string group, string item, Type listType)
        {
            Form1 main = desk.MainWindow();
            desk.Clear();
            desk.Ui(() =>
            {
                Assert.True((bool)DesktopFixture.Call(main, "SelectServiceNodeToLoad", group, item, false));
                Assert.Same(main.frmMainGrid, DesktopFixture.Field<Form>(main, "ActiveSubForm"));
                UltraGrid grid = DesktopFixture.Field<UltraGrid>(main.frmMainGrid, "grid");
                Assert.IsType(listType, grid.DataSource);
                var fetch = listType.GetMethod("GetList", new[] { typeof(string) }) ?? listType.GetMethod("GetListByCriteria", new[] { typeof(string) });
                int inDb = ((System.Collections.ICollection)fetch.Invoke(null, new object[] { main.frmMainGrid.CurrentGridFilterCriteria })).Count;
                Assert.Equal(inDb, grid.Rows.Count);
            });
            Assert.Empty(desk.UiErrors);
        }

        [Fact]
        public void ClientListShowsANewClientAndOpensItsEditor()
        {
            string name = "Desk client " + Guid.NewGuid().ToString("N").Substring(0, 8);
            Client c = Client.NewItem();
            c.Name = name;
            c = (Client)c.Save();

            Form1 main = desk.MainWindow();
            desk.Clear();
            string opened = null;
            desk.OnDialog = f =>
            {
                if (f.GetType().Name != "ClientInfoForm") return false;
                opened = DesktopFixture.DialogText(f);
                f.DialogResult = DialogResult.Cancel;
                return true;
            };
            try
            {
                desk.Ui(() =>
                {
                    DesktopFixture.Call(main, "SelectServiceNodeToLoad", "glMaster", "ExplorerBarItem_0", false);
                    UltraGrid grid = DesktopFixture.Field<UltraGrid>(main.frmMainGrid, "grid");
                    UltraGridRow row = grid.Rows.Cast<UltraGridRow>().FirstOrDefault(r => r.Cells.Cast<UltraGridCell>().Any(x => Convert.ToString(x.Value) == name));
                    Assert.NotNull(row);
                    grid.ActiveRow = row;
                    Assert.Equal(new List<Guid> { c.ID }, main.frmMainGrid.SelectedIDList);
                    // Return on the active row opens its record, as MainGrid's key handler does
                    DesktopFixture.Call(main.frmMainGrid, "grid_KeyUp", grid, new KeyEventArgs(Keys.Return));
                });
            }
            finally { desk.OnDialog = null; }
            Assert.Empty(desk.UiErrors);
            Assert.NotNull(opened);
            Assert.Contains(name, opened);
        }

        [Fact]
        public void NewClientHotkeyOpensTheClientEditor()
        {
            Form1 main = desk.MainWindow();
            // Control+Shift+C typed on the main window (Form1.ProcessCmdKey, Util.HotKeys) opens a
            // new client's editor. The keys are typed through the X server (xdotool, with the
            // pointer over the main window), since the hotkeys read the keyboard's modifier state,
            // and the UI thread's own message loop takes them.
            bool opened = false, isNew = false, closing = false;
            int tries = 0;
            desk.OnDialog = f =>
            {
                if (!(f is ClientInfoForm)) return false;
                if (!opened) isNew = ((ClientInfoForm)f).ClientToEdit.IsNew;
                opened = true;
                // closed from a posted call, as JobsBKit.Modal closes its forms
                if (!closing && f.Visible && !f.IsDisposed)
                {
                    closing = true;
                    f.BeginInvoke((MethodInvoker)delegate
                    {
                        try { if (++tries > 8) f.Dispose(); else f.DialogResult = DialogResult.Cancel; }
                        finally { closing = false; }
                    });
                }
                return true;
            };
            desk.DialogAnswer = DialogResult.No;
            try
            {
                // the main window on top and given the X input focus (windows other tests left may cover it)
                string window = desk.Ui(() => { main.TopMost = true; main.Activate(); return main.Handle.ToInt64().ToString(); });
                for (int attempt = 0; attempt < 3 && !opened; attempt++)
                {
                    System.Drawing.Point c = desk.Ui(() => main.PointToScreen(new System.Drawing.Point(main.ClientSize.Width / 2, main.ClientSize.Height / 2)));
                    Process.Start(new ProcessStartInfo("xdotool", "mousemove " + c.X + " " + c.Y + " windowfocus " + window + " sleep 0.3 key --delay 50 ctrl+shift+c") { UseShellExecute = false }).WaitForExit();
                    DateTime until = DateTime.Now.AddSeconds(10);
                    while (DateTime.Now < until && (!opened || desk.Ui(() => Application.OpenForms.Cast<Form>().Any(f => f is ClientInfoForm))))
                        System.Threading.Thread.Sleep(200);
                }
            }
            finally { desk.OnDialog = null; desk.DialogAnswer = DialogResult.Cancel; desk.Ui(() => main.TopMost = false); }
            Assert.True(opened, "no client editor opened; UI errors: " + string.Join(" | ", desk.UiErrors.Select(x => x.Message)));
            Assert.True(isNew);
        }
    }
}
