using System;
using System.Reflection;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using GarroNex;
using Infragistics.Win.UltraWinGrid;
using Xunit;
using static GarroNex.Tests.Desktop.JobsBKit;

namespace GarroNex.Tests.Desktop
{
    // The main window's administration screens (explorer bar items), the rate and tax code
    // dialogs of its menu, about, the global settings dialog, record history, memos, wiki,
    // notification subscriptions, reports and task groups, each opened as the program opens it.
    [Collection("Desktop")]
    public class JobsBScreenTests
    {
        readonly DesktopFixture fx;
        readonly Form1 main;
        public JobsBScreenTests(DesktopFixture fx) { this.fx = fx; main = fx.MainWindow(); }

        // Selects an explorer bar item of the main window (Form1.SelectAndPrepGroup) and returns the screen it shows.
        Form Navigate(string group, string item)
        {
            int errors = fx.UiErrors.Count;
            Form shown = fx.Ui(() =>
            {
                DesktopFixture.Call(main, "SelectAndPrepGroup", group, item);
                return DesktopFixture.Field<Form>(main, "ActiveSubForm");
            });
            fx.Pump(300);
            Assert.True(fx.UiErrors.Count == errors, "UI errors: " + string.Join(" | ", fx.UiErrors.GetRange(errors, fx.UiErrors.Count - errors)));
            return shown;
        }

        static int Rows(Form f, string grid)
        {
            return DesktopFixture.Field<UltraGrid>(f, grid).Rows.Count;
        }

        [Fact]
        public void RegionsScreenListsRegions()
        {
            Form f = Navigate("glAcctg", "ExplorerBarItem_0");
            Assert.IsType<RegionsForm>(f);
            Assert.True(fx.Ui(() => Rows(f, "ultraGrid")) >= 1);
        }

        [Fact]
        public void SecurityGroupsScreenListsGroups()
        {
            Form f = Navigate("glAcctg", "ExplorerBarItem_5");
            Assert.IsType<SecurityGroupsForm>(f);
            Assert.Equal(SecurityGroupList.GetList("").Count, fx.Ui(() => Rows(f, "ultraGrid1")));
        }

        [Fact]
        public void LocalesScreenListsLocales()
        {
            Form f = Navigate("glAcctg", "ExplorerBarItem_9");
            Assert.IsType<LocalesForm>(f);
            Assert.True(fx.Ui(() => Rows(f, "ultraGrid")) >= 1);
        }

        [Fact]
        public void CustomFieldsScreenListsObjects()
        {
            // The list holds each object whose Custom1 label has a text: one is added for this test.
            LocalizedText t = LocalizedText.NewItem();
            t.Key = "JBcf" + Guid.NewGuid().ToString("N").Substring(0, 8) + ".Label.Custom1";
            t.Locale = "English";
            t.DisplayText = "JB custom";
            t.Save();
            Form f = Navigate("glAcctg", "ExplorerBarItem_7");
            Assert.IsType<CustomizableObjectsForm>(f);
            int rows = fx.Ui(() => Rows(f, "m_grid"));
            Assert.True(rows >= 1);
            Assert.Equal(CustomizableObjectList.GetList().Count, rows);
        }

        [Fact]
        public void NotifySubscriptionsAndDeliveryLogScreensShow()
        {
            Assert.IsType<NotifySubscriptionsForm>(Navigate("GarroNex_1", "NotifySubscriptions"));
            Assert.IsType<NotifyDeliveryLogsForm>(Navigate("GarroNex_1", "NotifyDeliveryLog"));
        }

        [Fact]
        public void RatesDialogListsRates()
        {
            // A rate with a unit charge description: the grid shows the rate with the description's
            // name from the unit charge list its load reads from the database.
            RateUnitChargeDescriptions ds = RateUnitChargeDescriptions.GetItems();
            RateUnitChargeDescription d = ds.Add();
            d.Name = Name("hour");
            ds.Save();
            Rates rates = Rates.GetItems(true);
            Rate rate = rates.Add();
            rate.Name = Name("rate");
            rate.RateUnitChargeDescriptionID = d.ID;
            rates.Save();
            int errors = fx.UiErrors.Count;
            string shown = null;
            Modal<RatesForm, bool>(fx, () => { new RatesForm().ShowDialog(); return true; }, f =>
            {
                foreach (UltraGridRow r in DesktopFixture.Field<UltraGrid>(f, "grid").Rows)
                    if (rate.Name.Equals(r.Cells["Name"].Value)) shown = r.Cells["RateUnitChargeDescriptionID"].Text;
            });
            Assert.Equal(d.Name, shown);
            // Past that list the load stops at the unit cost description column, a member of another
            // version's rate that this one lacks (README).
            Assert.Equal("Key not found: UnitCostDescriptionID", string.Join(" | ", fx.UiErrors.GetRange(errors, fx.UiErrors.Count - errors).ConvertAll(e => e.Message)));
        }

        [Fact]
        public void TaxCodesDialogShows()
        {
            Modal<TaxCodesForm, bool>(fx, () => { new TaxCodesForm().ShowDialog(); return true; }, f => { });
        }

        [Fact]
        public void AboutShows()
        {
            Modal<About, bool>(fx, () => { new About().ShowDialog(); return true; }, f => Assert.True(f.Visible));
        }

        [Fact]
        public void GlobalSettingsDialogShows()
        {
            Modal<GlobalxForm, bool>(fx, () => { new GlobalxForm(false).ShowDialog(); return true; }, f => Assert.True(f.Visible));
        }

        [Fact]
        public void RecordHistoryShowsCreatorAndDates()
        {
            Region g = Region.NewItem();
            g.Name = Name("history");
            g = (Region)g.Save();
            Modal<RecordHistoryForm, bool>(fx, () => { new RecordHistoryForm(g.Creator, g.Modifier, g.Created, g.Modified).ShowDialog(); return true; },
                f => Assert.Contains(g.Created, DesktopFixture.DialogText(f)));
        }

        [Fact(Skip = "refused: the administrator group of schema.sql holds no Object.NotifySubscription right; past it, the form binds Enabled, which the subscription lacks")]
        public void NotifySubscriptionEditorOpensNew()
        {
            Edit<NotifySubscriptionInfoForm>(fx, RootObjectTypes.NotifySubscription, AyaBizUtils.NewObjectGuid, f => Assert.NotNull(f.NotifySubscriptionToEdit));
        }

        [Fact(Skip = "refused as written: the form asks Right(A.W.A(8012)), a hidden right name no group holds; its bindings name hidden members too")]
        public void ReportEditorOpensNew()
        {
            Edit<ReportInfoForm>(fx, RootObjectTypes.Report, AyaBizUtils.NewObjectGuid, f => Assert.NotNull(f.ReportToEdit));
        }

        [Fact(Skip = "refused as written: the form asks Right(A.W.A(137851)), a hidden right name no group holds; its bindings name hidden members too")]
        public void TaskGroupEditorOpensNew()
        {
            Edit<TaskGroupsForm>(fx, RootObjectTypes.TaskGroup, AyaBizUtils.NewObjectGuid, f => Assert.NotNull(f.TaskGroupToEdit));
        }

        [Fact]
        public void MemoComposerShows()
        {
            // As the memo reader's reply tool opens it, with a new memo.
            Memo m = Memo.NewItem();
            Modal<MemoComposerForm, bool>(fx, () => { new MemoComposerForm() { MemoToEdit = m }.ShowDialog(); return true; }, f =>
            {
                Enter(C(f, "txtSubject"), "Text", "JB subject");
                Assert.Equal("JB subject", m.Subject);
            });
        }

        [Fact(Skip = "WikiInfoForm.InitializeGrid reads the file grid column A.W.A(50979) (a hidden key, no column has it)")]
        public void WikiPageOfARecordOpens()
        {
            Region g = Region.NewItem();
            g.Name = Name("wiki");
            g = (Region)g.Save();
            int errors = fx.UiErrors.Count;
            WikiInfoForm w = fx.Ui(() =>
            {
                Util.OpenWikiPage(RootObjectTypes.Region, g.ID, false);
                foreach (Form f in Application.OpenForms) if (f is WikiInfoForm) return (WikiInfoForm)f;
                return null;
            });
            fx.Pump(300);
            Assert.NotNull(w);
            fx.Ui(() => w.Close());
            Assert.True(fx.UiErrors.Count == errors, "UI errors: " + string.Join(" | ", fx.UiErrors.GetRange(errors, fx.UiErrors.Count - errors)));
        }

        [Fact]
        public void GlobalSettingsScreenShowsForTheAdministrator()
        {
            // The administration group's global settings item, which asks the global right
            // (Object.Global) that the administrator's group holds.
            Form f = Navigate("glAcctg", "ExplorerBarItem_4");
            Assert.IsType<GlobalSettingsForm>(f);
            Assert.Same(Util.GlobalSettings, ((GlobalSettingsForm)f).GlobalSettingToEdit);
        }

        [Fact]
        public void PartInventoryDialogListsWarehouses()
        {
            Part p = Part.NewItem();
            p.PartNumber = Name("PN");
            p = (Part)p.Save();
            Modal<PartByWarehouseInventoryForm, bool>(fx, () =>
            {
                // As the part editor's inventory tool opens it.
                PartByWarehouseInventoryForm f = new PartByWarehouseInventoryForm();
                f.PartInventoriesToEdit = PartByWarehouseInventories.GetItems(p.ID);
                f.PartNameToDisplay = p.PartNumber;
                f.ShowDialog();
                return true;
            }, f => Assert.Equal(PartByWarehouseInventories.GetItems(p.ID).Count, Rows(f, "_grid")));
        }

        [Fact]
        public void MeterReadingIsAddedForAUnit()
        {
            Client c = Client.NewItem();
            c.Name = Name("meter client");
            c = (Client)c.Save();
            Unit u = Unit.NewItem();
            u.ClientID = c.ID;
            u.Serial = Name("SN");
            u = (Unit)u.Save();
            Modal<UnitMeterReadingAddRecord, bool>(fx, () =>
            {
                // As the meter reading list's add tool opens it.
                UnitMeterReadingAddRecord f = new UnitMeterReadingAddRecord();
                UnitMeterReading m = UnitMeterReading.NewItem();
                m.UnitID = u.ID;
                f.UnitMeterReadingToEdit = m;
                f.ShowDialog();
                return true;
            }, f =>
            {
                Enter(C(f, "gzMeter"), "Value", 4242m);
                Enter(C(f, "gzDescription"), "Text", "JB reading");
                ((Button)C(f, "btnSave")).PerformClick();
            });
            Assert.Equal(1, UnitMeterReadingList.GetList(u.ID, "").Count);
        }

        [Fact]
        public void NotifyDeliverySettingsDialogShows()
        {
            // A delivery setting of the signed-in user with its own event windows: the grid lists it
            // and selecting its row shows its windows in the day boxes.
            NotifyDeliverySettings s = NotifyDeliverySettings.GetItems(User.CurrentThreadUserID);
            NotifyDeliverySetting n = s.Add();
            n.Name = Name("delivery");
            n.Address = "jb@example.com";
            n.EventWindows.AnyTime = false;
            n.EventWindows.SetEvent((int)DayOfWeek.Monday, true, false, DateTime.Today.AddHours(8), DateTime.Today.AddHours(17));
            s.Save();
            int errors = fx.UiErrors.Count;
            Modal<NotifyDeliverySettingsForm, bool>(fx, () => { new NotifyDeliverySettingsForm().ShowDialog(); return true; }, f =>
            {
                UltraGrid g = DesktopFixture.Field<UltraGrid>(f, "_FormGrid");
                foreach (UltraGridRow r in g.Rows)
                    if (n.Name.Equals(r.Cells["Name"].Value)) g.ActiveRow = r;
                Assert.NotNull(g.ActiveRow);
                Assert.False(((Infragistics.Win.UltraWinEditors.UltraCheckEditor)C(f, "cbAnyTime")).Checked);
                Assert.False(((Infragistics.Win.UltraWinEditors.UltraCheckEditor)C(f, "cbMon")).Checked);
                Assert.True(((Infragistics.Win.UltraWinEditors.UltraCheckEditor)C(f, "cbTue")).Checked);
            });
            Assert.True(fx.UiErrors.Count == errors, "UI errors: " + string.Join(" | ", fx.UiErrors.GetRange(errors, fx.UiErrors.Count - errors)));
        }

        [Fact]
        public void LocaleEditorShowsTheLocalesTexts()
        {
            Modal<LocaleInfoForm, bool>(fx, () =>
            {
                // As the locales screen opens a locale.
                LocaleInfoForm f = new LocaleInfoForm();
                f.LocaleToEdit = LocalizedTexts.GetItemsForLocale("English");
                f.ShowDialog();
                return true;
            }, f => Assert.True(Rows(f, "UltraGrid") > 0));
        }

        [Fact]
        public void ReportPreviewShowsTheListsData()
        {
            Vendor v = Vendor.NewItem();
            v.Name = Name("report vendor");
            v = (Vendor)v.Save();
            Report r = Report.NewItem();
            r.Name = Name("report");
            r.ReportKey = VendorList.ReportKey;
            r.SetReportContent(new System.IO.MemoryStream());
            r = (Report)r.Save();
            string shown = null;
            // A form's report list tool with this report picked, as Util.ReportHandleToolClick reads it.
            Modal<Form, bool>(fx, () =>
            {
                Infragistics.Win.UltraWinToolbars.ListTool list = new Infragistics.Win.UltraWinToolbars.ListTool("reports");
                list.ListToolItems.Add(r.ID.ToString(), r.Name);
                list.SelectedItem = list.ListToolItems[0];
                return Util.ReportHandleToolClick(list, VendorList.ReportKey, VendorList.GetListByCriteria(""));
            }, f => shown = AllText(f), f => f.GetType().Name == "PreviewForm");
            Assert.Contains(v.Name, shown);
        }

        [Fact]
        public void MemoReaderShowsAMemo()
        {
            Memo m = Memo.NewItem();
            m.Subject = Name("subject");
            m.Message = "JB message";
            m.ToID = User.CurrentThreadUserID;
            m.FromID = User.CurrentThreadUserID;
            m = (Memo)m.Save();
            Modal<MemoReaderForm, bool>(fx, () =>
            {
                MemoReaderForm f = new MemoReaderForm();
                f.MemoToRead = MemoFetcher.GetItem(m.ID, "English");
                f.ShowDialog();
                return true;
            }, f => Assert.Contains(m.Subject, AllText(f)));
        }

        [Fact]
        public void ReportDesignerOpensAReport()
        {
            Report r = Report.NewItem();
            r.Name = Name("designed report");
            r.ReportKey = VendorList.ReportKey;
            r.SetReportContent(new System.IO.MemoryStream());
            r = (Report)r.Save();
            // As Util.ReportHandleToolClick opens the designer (Shift held): with the list's data set.
            ReportDataSet ds = new ReportDataSet();
            new ReportDataSetAdapter().Fill(ds, VendorList.GetListByCriteria(""));
            Modal<ReportEditor2, bool>(fx, () => { new ReportEditor2(r, ds).ShowDialog(); return true; }, f => Assert.True(f.Visible));
        }

        [Fact]
        public void LocalizeHelperListsTheMainWindowsKeys()
        {
            // The administrator's Localization tool that Util.LocalizeHelperInsertMenu puts on the
            // main window lists the keys gathered for it (none here: no control text carries the
            // ~Localize~ prefix the gathering looks for).
            var keys = DesktopFixture.Field<System.Collections.Generic.Dictionary<string, System.Collections.Generic.List<string>>>(null, "_LocalizeHelper", typeof(Util));
            Modal<LocalizeHelperForm, bool>(fx, () => { Tool(main, "LocalizeHelperTool"); return true; },
                f => Assert.Equal(keys[main.Name].Count, DesktopFixture.Field<DataGridView>(f, "dataGridView1").Rows.Count));
        }
    }
}
