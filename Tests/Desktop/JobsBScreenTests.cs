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
            Assert.True(fx.Ui(() => ToolShown(f, "NewButton")));
        }

        [Fact]
        public void LocalesScreenListsLocales()
        {
            Form f = Navigate("glAcctg", "ExplorerBarItem_9");
            Assert.IsType<LocalesForm>(f);
            Assert.True(fx.Ui(() => Rows(f, "ultraGrid")) >= 1);
            Assert.True(fx.Ui(() => ToolShown(f, "ButtonNew") && ToolShown(f, "ButtonImport")));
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
            // Each offers its reports to the administrator, who holds the report right.
            Form subscriptions = Navigate("GarroNex_1", "NotifySubscriptions");
            Assert.IsType<NotifySubscriptionsForm>(subscriptions);
            Assert.True(fx.Ui(() => ToolShown(subscriptions, "DOWNLOADED_REPORTS")));
            Form log = Navigate("GarroNex_1", "NotifyDeliveryLog");
            Assert.IsType<NotifyDeliveryLogsForm>(log);
            Assert.True(fx.Ui(() => ToolShown(log, "printt")));
        }

        [Fact]
        public void RatesDialogListsAndSavesRates()
        {
            // A rate with a unit charge description and a client group: the grid shows the rate
            // with their names from the lists its load reads from the database.
            RateUnitChargeDescriptions ds = RateUnitChargeDescriptions.GetItems();
            RateUnitChargeDescription d = ds.Add();
            d.Name = Name("hour");
            ds.Save();
            ClientGroups gs = ClientGroups.GetItems();
            ClientGroup g = gs.Add();
            g.Name = Name("group");
            gs.Save();
            Rates rates = Rates.GetItems(true);
            Rate rate = rates.Add();
            rate.Name = Name("rate");
            rate.RateUnitChargeDescriptionID = d.ID;
            rate.ClientGroupID = g.ID;
            rates.Save();
            int errors = fx.UiErrors.Count;
            string unit = null, group = null;
            Modal<RatesForm, bool>(fx, () => { new RatesForm().ShowDialog(); return true; }, f =>
            {
                foreach (UltraGridRow r in DesktopFixture.Field<UltraGrid>(f, "grid").Rows)
                    if (rate.Name.Equals(r.Cells["Name"].Value))
                    {
                        unit = r.Cells["RateUnitChargeDescriptionID"].Text;
                        group = r.Cells["ClientGroupID"].Text;
                        r.Cells["Charge"].Value = 42.5m;
                    }
                // The report menu is offered at the rate right the administrator holds.
                Assert.True(ToolShown(f, "Toolbar.Popup.Caption"));
                f.Close();
            });
            Assert.Equal(d.Name, unit);
            Assert.Equal(g.Name, group);
            NoErrorsSince(fx, errors);
            decimal charge = 0;
            foreach (Rate r in Rates.GetItems(true)) if (r.ID == rate.ID) charge = r.Charge;
            Assert.Equal(42.5m, charge);
        }

        [Fact]
        public void TaxCodesDialogShowsAndSaves()
        {
            TaxCodes codes = TaxCodes.GetItems();
            TaxCode t = codes.Add();
            t.Name = Name("tax");
            t.TaxA = 0.07m;
            codes.Save();
            string added = Name("tax");
            object shown = null;
            int errors = fx.UiErrors.Count;
            // As the main window's menu opens it; a row added to its list is saved when it closes.
            Modal<TaxCodesForm, bool>(fx, () => { new TaxCodesForm().ShowDialog(); return true; }, f =>
            {
                foreach (UltraGridRow r in DesktopFixture.Field<UltraGrid>(f, "ultraGrid1").Rows)
                    if (t.Name.Equals(r.Cells["Name"].Value)) shown = r.Cells["TaxA"].Value;
                // The report menu is offered at the report right the administrator holds.
                Assert.True(ToolShown(f, "BANK_BUTTON_Reports"));
                TaxCode n = DesktopFixture.Field<TaxCodes>(f, "TaxCodesVariable").Add();
                n.Name = added;
                n.TaxB = 0.05m;
                f.Close();
            });
            Assert.Equal(0.07m, shown);
            NoErrorsSince(fx, errors);
            TaxCode saved = null;
            foreach (TaxCode c in TaxCodes.GetItems()) if (c.Name == added) saved = c;
            Assert.Equal(0.05m, saved.TaxB);
        }

        [Fact]
        public void TaxCodesDialogDeletesARowWhenItCloses()
        {
            TaxCodes codes = TaxCodes.GetItems();
            TaxCode t = codes.Add();
            t.Name = Name("tax");
            codes.Save();
            // A saved, non-default code deleted in the grid is gone once the dialog closes.
            Modal<TaxCodesForm, bool>(fx, () => { using (TaxCodesForm d = new TaxCodesForm()) d.ShowDialog(); return true; }, f =>
            {
                foreach (UltraGridRow r in DesktopFixture.Field<UltraGrid>(f, "ultraGrid1").Rows)
                    if (t.Name.Equals(r.Cells["Name"].Value)) { r.Delete(false); break; }
                f.Close();
            });
            foreach (TaxCode c in TaxCodes.GetItems()) Assert.NotEqual(t.Name, c.Name);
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

        [Fact]
        public void NotifySubscriptionEditorShowsASubscription()
        {
            // The editor asks the notification right, which the subscription checks, and lists
            // the subscription's deliveries by the user's delivery settings.
            NotifyDeliverySettings settings = NotifyDeliverySettings.GetItems(User.AdministratorID);
            NotifyDeliverySetting ds = settings.Add();
            ds.Name = Name("mail");
            ds.DeliveryMethod = NotifyDeliveryMethods.SMTP;
            ds.Address = "admin@example.test";
            settings.Save();
            NotifySubscription s = NotifySubscription.NewItem(User.AdministratorID);
            s.RootObjectType = RootObjectTypes.Memo;
            s.EventType = (int)MemoEvent.Created;
            s.Deliveries.Add(s.ID, ds.ID);
            s = (NotifySubscription)s.Save();
            int errors = fx.UiErrors.Count;
            Edit<NotifySubscriptionInfoForm>(fx, RootObjectTypes.NotifySubscription, s.ID, f =>
            {
                Assert.Equal(1, Rows(f, "_GridDetail"));
                Assert.True(ToolShown(f, "SaveAndExit"));
            });
            NoErrorsSince(fx, errors);
        }

        [Fact]
        public void DeliverySelectorClosedByItsWindowPicksNothing()
        {
            // The subscription editor's new delivery row opens the selector; a setting picked and
            // then left by closing the window is no pick, so no delivery is added.
            NotifyDeliverySettings settings = NotifyDeliverySettings.GetItems(User.AdministratorID);
            NotifyDeliverySetting ds = settings.Add();
            ds.Name = Name("mail");
            ds.DeliveryMethod = NotifyDeliveryMethods.SMTP;
            ds.Address = "admin@example.test";
            settings.Save();
            NotifySubscriptionDeliverySelector sel = new NotifySubscriptionDeliverySelector();
            sel.Subscription = NotifySubscription.NewItem(User.AdministratorID);
            int errors = fx.UiErrors.Count;
            Modal<NotifySubscriptionDeliverySelector, bool>(fx, () => { sel.ShowDialog(); return true; }, f =>
            {
                Enter(C(f, "_comboSub"), "Value", ds.ID);
                Assert.Equal(ds.ID, f.SelectedNotifySubscriptionDeliveryID);
                f.Close();
            });
            Assert.Equal(Guid.Empty, sel.SelectedNotifySubscriptionDeliveryID);
            NoErrorsSince(fx, errors);
        }

        [Fact]
        public void MemoComposerSendsAMemo()
        {
            // As the memo reader's reply tool opens it, with a new memo to the signed-in user.
            Memo m = Memo.NewItem();
            m.ToID = User.CurrentThreadUserID;
            string subject = Name("subject");
            int errors = fx.UiErrors.Count;
            Modal<MemoComposerForm, bool>(fx, () => { new MemoComposerForm() { MemoToEdit = m }.ShowDialog(); return true; }, f =>
            {
                Enter(C(f, "txtSubject"), "Text", subject);
                Enter(C(f, "txtMessage"), "Text", "JB message");
                Tool(f, "SaveAndExit");
            });
            NoErrorsSince(fx, errors);
            bool sent = false;
            foreach (MemoList.MemoListInfo i in MemoList.GetList(""))
                sent |= i.LT_Memo_Label_Subject.Display == subject && i.LT_Memo_Label_Message == "JB message";
            Assert.True(sent);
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
            // An adjustment gives the part its first warehouse inventory.
            Adjust(p, 5);
            PartByWarehouseInventories inv = PartByWarehouseInventories.GetItems(p.ID);
            inv[0].MinStockLevel = 8;
            inv.Save();
            int errors = fx.UiErrors.Count;
            Modal<PartByWarehouseInventoryForm, bool>(fx, () =>
            {
                // As the part editor's inventory tool opens it.
                PartByWarehouseInventoryForm f = new PartByWarehouseInventoryForm();
                f.PartInventoriesToEdit = PartByWarehouseInventories.GetItems(p.ID);
                f.PartNameToDisplay = p.PartNumber;
                f.ShowDialog();
                return true;
            }, f =>
            {
                UltraGrid g = DesktopFixture.Field<UltraGrid>(f, "_grid");
                Assert.Equal(1, g.Rows.Count);
                Assert.Equal(5m, g.Rows[0].Cells["QuantityOnHand"].Value);
                Assert.Equal(8m, g.Rows[0].Cells["MinStockLevel"].Value);
                Assert.True(ToolShown(f, "save-exit"));
            });
            NoErrorsSince(fx, errors);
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

        // A delivery setting of the signed-in user, by mail, with one day's event window set.
        static NotifyDeliverySetting NewDeliverySetting(DayOfWeek day, bool anyTimeOfDay, bool active)
        {
            NotifyDeliverySettings s = NotifyDeliverySettings.GetItems(User.CurrentThreadUserID);
            NotifyDeliverySetting n = s.Add();
            n.Name = Name("delivery");
            n.Address = "jb@example.com";
            n.EventWindows.AnyTime = false;
            n.EventWindows.SetEvent((int)day, anyTimeOfDay, active, DateTime.Today.AddHours(8), DateTime.Today.AddHours(17));
            s.Save();
            return n;
        }

        // Selects the setting's row in the delivery settings dialog's grid; the row, or null.
        static UltraGridRow SelectDeliverySetting(Form f, string name)
        {
            UltraGrid g = DesktopFixture.Field<UltraGrid>(f, "_FormGrid");
            foreach (UltraGridRow r in g.Rows)
                if (name.Equals(r.Cells["Name"].Value)) g.ActiveRow = r;
            return g.ActiveRow;
        }

        [Fact]
        public void NotifyDeliverySettingsDialogShows()
        {
            // A delivery setting of the signed-in user with its own event windows: the grid lists it
            // and selecting its row shows its windows in the day boxes.
            NotifyDeliverySetting n = NewDeliverySetting(DayOfWeek.Monday, true, false);
            int errors = fx.UiErrors.Count;
            Modal<NotifyDeliverySettingsForm, bool>(fx, () => { new NotifyDeliverySettingsForm().ShowDialog(); return true; }, f =>
            {
                Assert.NotNull(SelectDeliverySetting(f, n.Name));
                Assert.False(((Infragistics.Win.UltraWinEditors.UltraCheckEditor)C(f, "cbAnyTime")).Checked);
                Assert.False(((Infragistics.Win.UltraWinEditors.UltraCheckEditor)C(f, "cbMon")).Checked);
                Assert.True(((Infragistics.Win.UltraWinEditors.UltraCheckEditor)C(f, "cbTue")).Checked);
            });
            Assert.True(fx.UiErrors.Count == errors, "UI errors: " + string.Join(" | ", fx.UiErrors.GetRange(errors, fx.UiErrors.Count - errors)));
        }

        [Fact]
        public void NotifyDeliverySettingsDialogSavesADaysTimes()
        {
            // A delivery setting active on Tuesdays from 8 to 17: its row selected, times typed
            // under the columns headed Start Time and End Time and the dialog closed, which saves
            // it; reopened, the Tuesday pickers show the times.
            NotifyDeliverySetting n = NewDeliverySetting(DayOfWeek.Tuesday, false, true);
            DateTime start = DateTime.Today.AddHours(7.25), end = DateTime.Today.AddHours(18.5);
            string shown = null;
            for (int pass = 0; pass < 2; pass++)
                Modal<NotifyDeliverySettingsForm, bool>(fx, () => { new NotifyDeliverySettingsForm().ShowDialog(); return true; }, f =>
                {
                    SelectDeliverySetting(f, n.Name);
                    if (pass == 1) { shown = C(f, "dpTueStart").Text + " - " + C(f, "dpTueEnd").Text; return; }
                    foreach (Control l in DesktopFixture.All(f))
                        foreach (string p in new[] { "dpTueStart", "dpTueEnd" })
                            if ((l.Text == "Start Time" || l.Text == "End Time") && C(f, p).Left >= l.Left && C(f, p).Left < l.Right)
                                Enter(C(f, p), "Value", l.Text == "Start Time" ? start : end);
                    f.Close();
                });
            EventWindowSet.EventWindow saved = null;
            foreach (NotifyDeliverySetting x in NotifyDeliverySettings.GetItems(User.CurrentThreadUserID))
                if (x.ID == n.ID) saved = x.EventWindows.Events[(int)DayOfWeek.Tuesday];
            Assert.Equal(start.TimeOfDay, saved.StartTime.TimeOfDay);
            Assert.Equal(end.TimeOfDay, saved.EndTime.TimeOfDay);
            Assert.Equal(start.ToLongTimeString() + " - " + end.ToLongTimeString(), shown);
        }

        [Fact]
        public void NotifyDeliverySettingsDialogClosesWithInvalidDataOnYes()
        {
            // A setting's name cleared (a broken rule) and the dialog closed: it asks whether to
            // close and lose the changes; Yes closes it at once, unsaved.
            NotifyDeliverySetting n = NewDeliverySetting(DayOfWeek.Wednesday, true, true);
            int dialogs = fx.Dialogs.Count;
            Modal<NotifyDeliverySettingsForm, bool>(fx, () => { new NotifyDeliverySettingsForm().ShowDialog(); return true; }, f =>
            {
                SelectDeliverySetting(f, n.Name).Cells["Name"].Value = "";
                fx.DialogAnswer = DialogResult.Yes;
                f.Close();
            });
            Assert.Single(fx.Dialogs.GetRange(dialogs, fx.Dialogs.Count - dialogs), d => d.Contains("incomplete or invalid"));
            string saved = null;
            foreach (NotifyDeliverySetting x in NotifyDeliverySettings.GetItems(User.CurrentThreadUserID))
                if (x.ID == n.ID) saved = x.Name;
            Assert.Equal(n.Name, saved);
        }

        [Fact]
        public void LocaleEditorShowsAndSavesALocalesTexts()
        {
            // A locale other than the default, as the locales screen opens it: the administrator
            // holds the localized text right, so its texts can be edited, saved and deleted.
            LocalizedText t = LocalizedText.NewItem();
            t.Locale = "JB" + Guid.NewGuid().ToString("N").Substring(0, 8);
            t.Key = "JB.Label.Text";
            t.DisplayText = "first";
            t.Save();
            int errors = fx.UiErrors.Count;
            Modal<LocaleInfoForm, bool>(fx, () =>
            {
                LocaleInfoForm f = new LocaleInfoForm();
                f.LocaleToEdit = LocalizedTexts.GetItemsForLocale(t.Locale);
                f.ShowDialog();
                return true;
            }, f =>
            {
                UltraGridRow r = DesktopFixture.Field<UltraGrid>(f, "UltraGrid").Rows[0];
                Assert.Equal("first", r.Cells["DisplayText"].Value);
                Assert.True(ToolShown(f, "Delete"));
                r.Cells["DisplayText"].Value = "second";
                Tool(f, "Save");
            });
            Assert.Equal("second", LocalizedTexts.GetItemsForLocale(t.Locale)[0].DisplayText);

            // The default locale (English) is shown read-only.
            Modal<LocaleInfoForm, bool>(fx, () =>
            {
                LocaleInfoForm f = new LocaleInfoForm();
                f.LocaleToEdit = LocalizedTexts.GetItemsForLocale("English");
                f.ShowDialog();
                return true;
            }, f => Assert.False(ToolShown(f, "Save") || ToolShown(f, "Delete")));
            NoErrorsSince(fx, errors);
        }

        // An object with no fields yet, as the custom fields screen's Edit button opens it: its
        // first custom label in English and its ten default fields (not saved).
        static ObjectCustomFields NewCustomizableObject(out string obj)
        {
            obj = "JBco" + Guid.NewGuid().ToString("N").Substring(0, 8);
            LocalizedText t = LocalizedText.NewItem();
            t.Key = obj + ".Label.Custom1";
            t.Locale = "English";
            t.DisplayText = "JB label";
            t.Save();
            ObjectCustomFields fields = ObjectCustomFields.GetItems(obj);
            for (int i = 1; i <= 10; i++) fields.Add(obj, "CustomizableObjectsForm_cf_" + i.ToString("00"));
            return fields;
        }

        static bool OpenCustomFieldEditor(ObjectCustomFields fields, string obj)
        {
            CustomizableObjectInfoForm f = new CustomizableObjectInfoForm();
            f.ObjectCustomFieldsToEdit = fields;
            f.ObjectName = obj;
            f.ShowDialog();
            return true;
        }

        [Fact]
        public void CustomFieldEditorSavesAnObjectsFields()
        {
            // As the custom fields screen's Edit button opens an object with no fields yet: ten
            // default fields and the object's custom labels.
            string obj;
            ObjectCustomFields fields = NewCustomizableObject(out obj);
            int errors = fx.UiErrors.Count;
            Modal<CustomizableObjectInfoForm, bool>(fx, () => OpenCustomFieldEditor(fields, obj), f =>
            {
                Assert.True(ToolShown(f, "SaveAndExit"));
                DesktopFixture.Field<UltraGrid>(f, "uOCF").Rows[0].Cells["FieldType"].Value = FormFieldDataTypes.TrueFalse;
                Tool(f, "SaveAndExit");
            });
            Assert.Equal(FormFieldDataTypes.TrueFalse, ObjectCustomFields.GetItems(obj)[obj, "CustomizableObjectsForm_cf_01"].FieldType);
            NoErrorsSince(fx, errors);
        }

        [Fact]
        public void CustomFieldEditorAsksWhenALabelBreaksItsRules()
        {
            // A field type changed while a label has lost its locale: Save and Exit asks whether to
            // revert (answered No) and keeps the form open, saving neither list.
            string obj;
            ObjectCustomFields fields = NewCustomizableObject(out obj);
            fields = (ObjectCustomFields)fields.Save();
            int errors = fx.UiErrors.Count;
            Modal<CustomizableObjectInfoForm, bool>(fx, () => OpenCustomFieldEditor(fields, obj), f =>
            {
                DesktopFixture.Field<UltraGrid>(f, "uOCF").Rows[0].Cells["FieldType"].Value = FormFieldDataTypes.TrueFalse;
                DesktopFixture.Field<LocalizedTexts>(f, "mLT")[0].Locale = "";
                Tool(f, "SaveAndExit");
                Assert.True(f.Visible);
            });
            Assert.NotEqual(FormFieldDataTypes.TrueFalse, ObjectCustomFields.GetItems(obj)[obj, "CustomizableObjectsForm_cf_01"].FieldType);
            NoErrorsSince(fx, errors);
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
            }, f =>
            {
                Assert.Contains(m.Subject, AllText(f));
                Assert.True(ToolShown(f, "PopupMenuTool1"));
            });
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
