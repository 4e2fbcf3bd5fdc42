using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using GarroNex;
using GarroNex.PlugIn;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using Xunit;
using static GarroNex.Tests.Desktop.JobsBKit;

namespace GarroNex.Tests.Desktop
{
    // Warehouses, inventory adjustments, users, attached files, the licence view, the check for
    // updates, the plug-in menu, report printing and the main window's search box, each
    // reached as the program reaches it (Form1's tools and keys, MainGrid, Util.EditRecord), or
    // shown stopping where the program as shipped stops.
    [Collection("Desktop")]
    public class JobsCTests
    {
        readonly DesktopFixture fx;
        readonly Form1 main;
        public JobsCTests(DesktopFixture fx) { this.fx = fx; main = fx.MainWindow(); }

        UltraToolbarsManager MainTools { get { return DesktopFixture.Field<UltraToolbarsManager>(main, "toolbarsManager"); } }

        // Shows a list in the main window as its explorer bar item does and returns the grid's row showing text.
        UltraGridRow ListRow(string group, string item, string text)
        {
            DesktopFixture.Call(main, "SelectServiceNodeToLoad", group, item, false);
            UltraGrid grid = DesktopFixture.Field<UltraGrid>(main.frmMainGrid, "grid");
            return grid.Rows.Cast<UltraGridRow>().FirstOrDefault(r => r.Cells.Cast<UltraGridCell>().Any(x => Convert.ToString(x.Value) == text));
        }

        static System.Collections.Generic.List<IGarroNexPlugin> Plugins { get { return DesktopFixture.Field<System.Collections.Generic.List<IGarroNexPlugin>>(null, "GarroNexPlugins", typeof(Util)); } }
        static LocalizedTextTable ControlText { get { return DesktopFixture.Field<LocalizedTextTable>(null, "_ControlText", typeof(Util)); } }

        string NewErrors(int from)
        {
            lock (fx.UiErrors) return string.Join(" | ", fx.UiErrors.Skip(from).Select(x => x.GetType().Name + ": " + x.Message));
        }

        [Fact]
        public void WarehouseListHidesTheInternalFieldsAndStopsAtAHiddenKey()
        {
            // Form1's warehouse tool (A.W.A(57775)) opens the pick list dialog over the warehouses.
            // Giving it the list hides the internal columns the warehouses have
            // (Util.GridHideEditableBizObjectInternalFields); then the dialog cuts its right's name
            // from the list's key at a hidden separator (A.W.A(78267)), which the key does not
            // hold, so it stops there before it shows.
            GenericListForm f = null;
            Exception e = Assert.ThrowsAny<Exception>(() => fx.Ui(() =>
            {
                f = new GenericListForm();
                f.GridDataSource = PartWarehouses.GetItems(true);
                f.ShowDialog();
            }));
            Assert.IsType<ArgumentOutOfRangeException>(e.InnerException);
            Assert.True(fx.Ui(() => DesktopFixture.Field<UltraGrid>(f, "grid").DisplayLayout.Bands[0].Columns["ID"].Hidden));
            fx.Ui(() => f.Dispose());
        }

        [Fact]
        public void InventoryAdjustmentIsListedAndHasNoEditor()
        {
            Part p = Part.NewItem();
            p.PartNumber = Name("PN");
            p = (Part)p.Save();
            PartInventoryAdjustment a = Adjust(p, 5);
            int dialogs = fx.Dialogs.Count, errors = fx.UiErrors.Count;
            fx.Ui(() =>
            {
                // The inventory adjustments item of the explorer bar's inventory group.
                UltraGridRow row = ListRow("glService", "ExplorerBarItem_1", a.ReasonForAdjustment);
                Assert.NotNull(row);
                Assert.Equal(RootObjectTypes.PartInventoryAdjustment, main.frmMainGrid.BaseObjectType);
                // Return on the row opens its record (MainGrid's key handler, Util.EditRecord):
                // this version ships no inventory adjustment editor, so nothing opens.
                UltraGrid grid = DesktopFixture.Field<UltraGrid>(main.frmMainGrid, "grid");
                grid.ActiveRow = row;
                DesktopFixture.Call(main.frmMainGrid, "grid_KeyUp", grid, new KeyEventArgs(Keys.Return));
                Assert.False(Util.EditRecord(RootObjectTypes.PartInventoryAdjustment, a.ID));
            });
            Assert.Equal(dialogs, fx.Dialogs.Count);
            Assert.Equal("", NewErrors(errors));
        }

        [Fact]
        public void UserIsListedAndHasNoEditor()
        {
            User admin = User.GetItem(User.AdministratorID);
            int dialogs = fx.Dialogs.Count, errors = fx.UiErrors.Count;
            fx.Ui(() =>
            {
                // The users item of the explorer bar's staff group lists the administrator.
                DesktopFixture.Call(main, "SelectServiceNodeToLoad", "glParts", "ExplorerBarItem_0", false);
                Assert.Equal(RootObjectTypes.User, main.frmMainGrid.BaseObjectType);
                UltraGrid grid = DesktopFixture.Field<UltraGrid>(main.frmMainGrid, "grid");
                UltraGridRow row = grid.Rows.Cast<UltraGridRow>().FirstOrDefault(r => r.Cells.Cast<UltraGridCell>().Any(x => Convert.ToString(x.Value).Contains(admin.LastName)));
                Assert.NotNull(row);
                // Return on the row opens its record (MainGrid's key handler, Util.EditRecord):
                // this version ships no user editor (only its password and skills sub-forms, which
                // nothing opens), so nothing opens.
                grid.ActiveRow = row;
                DesktopFixture.Call(main.frmMainGrid, "grid_KeyUp", grid, new KeyEventArgs(Keys.Return));
                Assert.False(Util.EditRecord(RootObjectTypes.User, admin.ID));
            });
            Assert.Equal(dialogs, fx.Dialogs.Count);
            Assert.Equal("", NewErrors(errors));
        }

        [Fact]
        public void AttachedWikiFileOpensFromItsRecord()
        {
            Region g = Region.NewItem();
            g.Name = Name("file region");
            g = (Region)g.Save();
            WikiPage page = WikiPage.GetItem(new TypeAndID(RootObjectTypes.Region, g.ID));
            page = (WikiPage)page.Save();
            AyaFile file = AyaFile.NewItem();
            file.RootObjectID = page.ID;
            file.RootObjectType = RootObjectTypes.WikiPage;
            file.Name = Name("notes").Replace(' ', '_') + ".txt";
            file.FileType = AyaFileType.WikiFile;
            file.SetContent(System.Text.Encoding.UTF8.GetBytes("first"));
            file = (AyaFile)file.Save();
            string onDisk = Path.Combine(Util.TempFolder, file.Name);
            // As the wiki page's file grid opens a file (Util.EditRecord): the file is written to
            // the temporary folder and handed to the desktop's opener (Process.Start); then the
            // update prompt asks whether to store the edited file. Where no program opens files
            // (no xdg-open, as on this test machine) Mono runs the file itself, which is refused,
            // and the prompt never comes.
            bool opener = new[] { "xdg-open", "gnome-open", "kfmclient" }.Any(n =>
                (Environment.GetEnvironmentVariable("PATH") ?? "").Split(':').Any(d => File.Exists(Path.Combine(d, n))));
            try
            {
                if (!opener)
                {
                    Exception e = Assert.ThrowsAny<Exception>(() => fx.Ui(() => Util.EditRecord(RootObjectTypes.AyaFile, file.ID)));
                    Assert.IsType<System.ComponentModel.Win32Exception>(e.InnerException);
                    Assert.Equal("first", File.ReadAllText(onDisk));
                    return;
                }
                Modal<WikiFileUpdatePrompt, bool>(fx, () => Util.EditRecord(RootObjectTypes.AyaFile, file.ID), f =>
                {
                    Assert.Equal("first", File.ReadAllText(onDisk));
                    File.WriteAllText(onDisk, "second");
                    f.DialogResult = DialogResult.OK;
                });
                Assert.Equal("second", new StreamReader(AyaFile.GetItem(file.ID).GetContent()).ReadToEnd());
            }
            finally { File.Delete(onDisk); }
        }

        [Fact]
        public void WikiPageShowsEachRecordLinkByItsName()
        {
            Region a = Region.NewItem();
            a.Name = Name("first linked region");
            a = (Region)a.Save();
            Region b = Region.NewItem();
            b.Name = Name("second");
            b = (Region)b.Save();
            TypeAndID ta = new TypeAndID(RootObjectTypes.Region, a.ID), tb = new TypeAndID(RootObjectTypes.Region, b.ID);
            string la = ta.ToAyaURL(), lb = tb.ToAyaURL();
            fx.Ui(() =>
            {
                // A page viewed (not edited) shows each record link as the record's name, the link
                // kept hidden after it (FormatData, as the page's load runs it; Mono's rich text
                // box drops hidden text).
                using (WikiInfoForm f = new WikiInfoForm(false))
                {
                    RichTextBox rtf = (RichTextBox)C(f, "rtfContent");
                    rtf.Text = "See " + la + " and " + lb + " here.";
                    typeof(WikiInfoForm).GetField("_HandleLinks", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(f, true);
                    DesktopFixture.Call(f, "FormatData");
                    Assert.Equal("See " + NameFetcher.GetItem(ta).RecordName + " and " + NameFetcher.GetItem(tb).RecordName + " here.",
                        rtf.Text.Replace("#" + la, "").Replace("#" + lb, ""));
                }
            });
        }

        [Fact]
        public void LicenceViewShowsTheDatabaseHasNoKey()
        {
            // Form1's licence tool (A.W.A(58483)) opens GlobalxForm, which shows AyaBizUtils.View().
            Modal<GlobalxForm, bool>(fx, () => { new GlobalxForm(false).ShowDialog(); return true; }, f =>
            {
                string text = C(f, "txtLicenseControl").Text;
                Assert.Equal(AyaBizUtils.View(), text);
                Assert.Contains("No licence key", text);
            });
        }

        [Fact]
        public void CheckForUpdatesToolIsKeyedByAHiddenString()
        {
            // OnToolbarToolClick runs the update check for the tool keyed A.W.A(58328); the main
            // window's tools carry the designer's plain keys, so no tool reaches it.
            fx.Ui(() =>
            {
                Assert.True(MainTools.Tools.Count > 0);
                Assert.DoesNotContain(MainTools.Tools.Cast<ToolBase>(), t => t.Key == DesktopFixture.Hidden(58328));
            });
        }

        [Fact]
        public void PluginMenuListsWhatTheHostLoads()
        {
            // LoadPluginsEx looks in the folder and for the pattern that hidden strings name: it
            // loads nothing, so the main window gets no plug-in menu (A.W.A(165822)).
            fx.Ui(() =>
            {
                Assert.Empty(Plugins);
                Assert.False(Util.pluginsLoaded);
                Assert.False(MainTools.Tools.Exists(DesktopFixture.Hidden(165822)));
            });

            // A plug-in loaded as LoadPluginsEx loads one (from the build's plug-in folder) and
            // initialized with the host's version is listed on the menu of a list; clicking it
            // passes the trial and lockout refusals (no trial here) and stops at the entry's key,
            // which the hidden prefix A.W.A(165908) leaves without the '|' that
            // PluginMenuToolClick splits it by.
            string folder = Path.Combine(DatabaseFixture.RepoRoot, "bin", "plugins");
            IGarroNexPlugin csv = null;
            foreach (Type t in Assembly.LoadFrom(Path.Combine(folder, "GarroNex.PlugIn.ImportExportCSV.dll")).GetTypes())
                if (typeof(IGarroNexPlugin).IsAssignableFrom(t)) csv = (IGarroNexPlugin)Activator.CreateInstance(t);
            Assert.NotNull(csv);
            try
            {
                fx.Ui(() =>
                {
                    Assert.True(csv.Initialize(typeof(Form1).Assembly.GetName().Version, ControlText));
                    Plugins.Add(csv);
                    Util.pluginsLoaded = true;
                    using (UltraToolbarsManager tbm = new UltraToolbarsManager())
                    {
                        tbm.Toolbars.Add("main");
                        Util.PluginInsertMenu(tbm, new Util.PluginMenuOptionData(false, RootObjectTypes.Client, null, null));
                        PopupMenuTool menu = (PopupMenuTool)tbm.Tools[DesktopFixture.Hidden(165822)];
                        ToolBase entry = menu.Tools.Cast<ToolBase>().Single();
                        Assert.Equal(csv.PluginName, entry.SharedProps.Caption);
                        Assert.Equal(DesktopFixture.Hidden(165908) + csv.PluginID, entry.Key);
                        Exception e = Assert.ThrowsAny<Exception>(() =>
                            typeof(ToolBase).GetMethod("RaiseClick", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(tbm.Tools[entry.Key], new object[] { null }));
                        Assert.IsType<IndexOutOfRangeException>(e.InnerException);
                    }
                });
            }
            finally
            {
                fx.Ui(() => { Util.UnloadPluginsEx(); });
            }
        }

        [Fact]
        public void ListOffersThePluginMenuWithItsTypeAndSelection()
        {
            // With a plug-in loaded, the main window's client list (MainGrid) carries the plug-in
            // menu for its records; PluginMenuOptionClick sends a chosen command with the grid's
            // type, selected IDs and list object, which the menu's data holds.
            Client c = Client.NewItem();
            c.Name = Name("plug-in list client");
            c = (Client)c.Save();
            IGarroNexPlugin csv = null;
            foreach (Type t in Assembly.LoadFrom(Path.Combine(DatabaseFixture.RepoRoot, "bin", "plugins", "GarroNex.PlugIn.ImportExportCSV.dll")).GetTypes())
                if (typeof(IGarroNexPlugin).IsAssignableFrom(t)) csv = (IGarroNexPlugin)Activator.CreateInstance(t);
            UltraToolbarsManager tbm = DesktopFixture.Field<UltraToolbarsManager>(main.frmMainGrid, "toolbarsManager");
            try
            {
                fx.Ui(() =>
                {
                    Assert.True(csv.Initialize(typeof(Form1).Assembly.GetName().Version, ControlText));
                    Plugins.Add(csv);
                    Util.pluginsLoaded = true;
                    UltraGridRow row = ListRow("glMaster", "ExplorerBarItem_0", c.Name);
                    DesktopFixture.Field<UltraGrid>(main.frmMainGrid, "grid").ActiveRow = row;
                    Util.PluginMenuOptionData pmod = (Util.PluginMenuOptionData)tbm.Tools[DesktopFixture.Hidden(165822)].SharedProps.Tag;
                    Assert.False(pmod.bIsSingleObject);
                    Assert.Equal(RootObjectTypes.Client, pmod.oType);
                    MainGrid mg = Assert.IsType<MainGrid>(pmod.oAyaObject);
                    Assert.Equal(c.ID, mg.SelectedIDList.Single());
                });
            }
            finally
            {
                fx.Ui(() => { Util.PluginRemoveMenu(tbm); Util.UnloadPluginsEx(); });
            }
        }

        [Fact]
        public void ReportOfAListPrintsThroughThePreview()
        {
            Vendor v = Vendor.NewItem();
            v.Name = Name("printed vendor");
            v = (Vendor)v.Save();
            Report r = Report.NewItem();
            r.Name = Name("vendor report");
            r.ReportKey = VendorList.ReportKey;
            r.SetReportContent(new MemoryStream());
            r = (Report)r.Save();
            string shown = null;
            // The vendors list of the main window: its print menu lists the list's reports
            // (Util.ReportFillList); picking one previews it (Util.ReportHandleToolClick).
            Modal<Form, bool>(fx, () =>
            {
                Assert.NotNull(ListRow("glService", "ExplorerBarItem_2", v.Name));
                UltraToolbarsManager tbm = DesktopFixture.Field<UltraToolbarsManager>(main.frmMainGrid, "toolbarsManager");
                Assert.True(tbm.Tools["PrintButton"].SharedProps.Visible);
                ListTool list = (ListTool)tbm.Tools["ReportsGenericButtonList"];
                ListToolItem item = list.ListToolItems.Cast<ListToolItem>().Single(x => x.Key == r.ID.ToString());
                list.SelectedItem = item;
                typeof(ToolBase).GetMethod("RaiseClick", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(list, new object[] { item });
                return true;
            }, f => shown = AllText(f), f => f.GetType().Name == "PreviewForm");
            Assert.Contains(v.Name, shown);
        }

        [Fact]
        public void SearchBoxOpensTheWorkorderItFinds()
        {
            Client c = Client.NewItem();
            c.Name = Name("search client");
            c = (Client)c.Save();
            Workorder w = Workorder.NewItem(WorkorderTypes.Service);
            w.ClientID = c.ID;
            w = (Workorder)w.Save();
            int number = Workorder.GetItem(w.ID).WorkorderService.ServiceNumber;
            var search = DesktopFixture.Field<Infragistics.Win.UltraWinEditors.UltraTextEditor>(main, "filterEditor");

            // A number no work order has: the search box says so.
            int dialogs = fx.Dialogs.Count;
            fx.Ui(() =>
            {
                search.Text = "99999999";
                DesktopFixture.Call(main, "OnSearchKeyDown", search, new KeyEventArgs(Keys.Return));
            });
            string expected = string.Format(ControlText.GetLocalizedText(DesktopFixture.Hidden(51667)), "99999999");
            Assert.Contains(fx.Dialogs.Skip(dialogs), d => d.EndsWith(": " + expected));

            // The work order's number: it is opened through Util.EditRecord, whose work order
            // screen cannot be constructed (its designer builds a Guid from a hidden string).
            Exception e = Assert.ThrowsAny<Exception>(() => fx.Ui(() =>
            {
                search.Text = number.ToString();
                DesktopFixture.Call(main, "OnSearchKeyDown", search, new KeyEventArgs(Keys.Return));
            }));
            Assert.IsType<FormatException>(e.InnerException.InnerException);
        }
    }
}
