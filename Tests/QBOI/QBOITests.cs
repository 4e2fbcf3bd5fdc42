using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using GarroNex.PlugIn;
using GARRATO.GarroNex.BLL;
using Infragistics.Win.UltraWinToolbars;
using Intuit.Ipp.Core;
using Intuit.Ipp.Data;
using Intuit.Ipp.DataService;
using Intuit.Ipp.QueryFilter;
using Intuit.Ipp.Security;
using Xunit;
using static GarroNex.Tests.PluginDialogs;

namespace GarroNex.Tests.QBOI
{
    // Plug-in GarroNex.PlugIn.QBOI (QuickBooks Online) loaded from the host's plug-in folder as the desktop loads a
    // plug-in, against the Intuit.Ipp stand-in's in-memory company (one realm per run, named in the
    // QBOI.tokens file beside the plug-in) and the database of DatabaseFixture. The database is
    // unlicensed, so the plug-in refuses its menus; each job is then run from behind that check:
    // the pre-flight check the menus run first, the menu commands through
    // CommandSelectedForSingleObject, its dialogs, and, where a hidden string stops a window, the
    // plug-in's code that window runs. Dialogs are answered by a timer inside their modal loops.
    [Collection("Database")]
    public class QBOITests
    {
        static IGarroNexPlugin plugin;
        static Type util;
        static DataService qb;
        static ServiceContext ctx;
        static Guid preStatus, postStatus;
        static Exception setupError;
        readonly string u = Guid.NewGuid().ToString("N").Substring(0, 8);

        public QBOITests(DatabaseFixture db)
        {
            db.Use();
            if (plugin == null && setupError == null)
                try { Setup(); }
                catch (Exception e) { setupError = e; }
            if (setupError != null) throw new InvalidOperationException("QBOI setup failed", setupError);
        }

        #region setup and helpers
        static void Setup()
        {
            string folder = Path.Combine(DatabaseFixture.RepoRoot, "bin", "plugins");
            string realm = "realm-" + Guid.NewGuid().ToString("N");
            File.WriteAllLines(Path.Combine(folder, "QBOI.tokens"), new[] { realm, "refresh-" + realm });
            ctx = new ServiceContext(realm, IntuitServicesType.QBO, new OAuth2RequestValidator("test-token"));
            qb = new DataService(ctx);
            CompanyInfo ci = Query<CompanyInfo>("SELECT * FROM CompanyInfo").Single();
            ci.CompanyName = "Test Company"; ci.Country = "CA";
            qb.Update(ci);
            Preferences pr = Query<Preferences>("SELECT * FROM Preferences").Single();
            pr.ProductAndServicesPrefs.QuantityOnHand = true;
            qb.Update(pr);
            qb.Add(new Account { Name = "Sales", AccountType = AccountTypeEnum.Income });
            qb.Add(new Account { Name = "Cost of sales", AccountType = AccountTypeEnum.CostofGoodsSold });
            qb.Add(new Account { Name = "Stock", AccountType = AccountTypeEnum.OtherCurrentAsset });
            qb.Add(new Term { Name = "Net 30" });
            qb.Add(new Intuit.Ipp.Data.TaxCode { Name = "GST", Taxable = true });

            WorkorderStatuses ss = WorkorderStatuses.GetItems();
            WorkorderStatus pre = ss.Add(); pre.Name = "QBOI ready " + realm.Substring(6, 8); pre.Active = true;
            WorkorderStatus post = ss.Add(); post.Name = "QBOI invoiced " + realm.Substring(6, 8); post.Active = true;
            ss.Save();
            preStatus = WorkorderStatus.GetIDFromName(pre.Name);
            postStatus = WorkorderStatus.GetIDFromName(post.Name);

            foreach (string f in Directory.GetFiles(folder, "GarroNex.PlugIn.QBOI.dll"))
            {
                Assembly a = Assembly.LoadFrom(f);
                util = a.GetType("GarroNex.PlugIn.QBOI.Util", true);
                foreach (Type t in a.GetTypes())
                    if (typeof(IGarroNexPlugin).IsAssignableFrom(t))
                    {
                        IGarroNexPlugin p = (IGarroNexPlugin)Activator.CreateInstance(t);
                        // As the host: its version and the user's language's text table.
                        Assert.True(p.Initialize(new Version(7, 6, 0, 0), LocalizedTextTable.Load("English")));
                        plugin = p;
                    }
            }
            if (plugin == null) throw new InvalidOperationException("QBOI plug-in not found under " + folder);

            // The settings the pre-flight check would ask for: the work order statuses through the
            // plug-in's status dialog, the terms in the plug-in's data (QDat) as its dialog sets them.
            U("IntegrationObjectCheck");
            object qdat = UF("QDat");
            qdat.GetType().GetProperty("PreWOStatus").SetValue(qdat, AskStatus(util.Assembly.GetType("GarroNex.PlugIn.QBOI.SetWOStatus", true), preStatus, true), null);
            qdat.GetType().GetProperty("PostWOStatus").SetValue(qdat, AskStatus(util.Assembly.GetType("GarroNex.PlugIn.QBOI.SetWOStatus", true), postStatus, false), null);
            qdat.GetType().GetProperty("TermsDefault").SetValue(qdat, Query<Term>("SELECT * FROM Term").Single().Id, null);
            U("SaveQBIData");

            // What the menus run once the licence lets them: the pre-flight check, which connects,
            // fills the caches, loads the integration record and checks the settings.
            object r = null;
            Dialogs(() => r = U("PreFlightCheck"));
            Assert.Equal("OK", r.ToString());
        }


        static List<T> Query<T>(string q) where T : IntuitEntity
        {
            return new QueryService<T>(ctx).ExecuteIdsQuery(q).ToList();
        }

        static T Find<T>(string field, string value) where T : IntuitEntity
        {
            return Query<T>("SELECT * FROM " + typeof(T).Name + " WHERE " + field + " = '" + value.Replace("'", "\\'") + "'").SingleOrDefault();
        }

        // Calls a static member of the plug-in's Util (by name and argument count).
        static object U(string name, params object[] args)
        {
            MethodInfo m = util.GetMethods(BindingFlags.Public | BindingFlags.Static).First(x => x.Name == name &&
                x.GetParameters().Length == args.Length &&
                x.GetParameters().Select((p, i) => args[i] == null || p.ParameterType.IsInstanceOfType(args[i])).All(b => b));
            try { return m.Invoke(null, args); }
            catch (TargetInvocationException e) { throw e.InnerException; }
        }

        static object UF(string name)
        {
            FieldInfo f = util.GetField(name, BindingFlags.Public | BindingFlags.Static);
            return f != null ? f.GetValue(null) : util.GetProperty(name, BindingFlags.Public | BindingFlags.Static).GetValue(null, null);
        }

        static bool IsLinked(Guid id) { return (bool)U("IsLinked", id); }

        // Clicks a tool (by key) on a window's toolbars and menus.
        static void Tool(Form f, string key)
        {
            IEnumerable<ToolStripItem> Items(ToolStripItemCollection c)
            {
                foreach (ToolStripItem i in c)
                {
                    yield return i;
                    ToolStripDropDownItem d = i as ToolStripDropDownItem;
                    if (d != null) foreach (ToolStripItem x in Items(d.DropDownItems)) yield return x;
                }
            }
            ToolStripItem item = All(f).OfType<ToolStrip>().SelectMany(s => Items(s.Items))
                .First(i => i.Tag is ToolBase && ((ToolBase)i.Tag).Key == key);
            item.PerformClick();
        }

        static Client NewClient(string name)
        {
            Client c = Client.NewItem();
            c.Name = name;
            return (Client)c.Save();
        }

        static Part NewPart(string number, decimal retail)
        {
            Part p = Part.NewItem();
            p.PartNumber = number;
            p.Name = "Part " + number;
            p.Retail = retail;
            p.Cost = retail / 2;
            return (Part)p.Save();
        }

        // A client and a part exported to QuickBooks by the plug-in (linked both ways).
        static Client ImportClient(Client c)
        {
            Assert.Equal(2, Dialogs(() => plugin.CommandSelectedForSingleObject("[19798]", RootObjectTypes.Client, c)).Count); // sure? done
            Assert.True(IsLinked(c.ID));
            return c;
        }

        // Imports a part with the accounts dialog answered: the named income, COGS and asset accounts.
        static Part ImportPart(Part p)
        {
            Assert.Equal(3, Dialogs(() => plugin.CommandSelectedForSingleObject("[19946]", RootObjectTypes.Part, p), f =>
            {
                if (f.Name != "SetQBImportInventoryAccounts") return false;
                ComboBox[] pickers = All(f).OfType<ComboBox>().ToArray();
                string[] names = { "Sales", "Cost of sales", "Stock", "GST" };
                for (int i = 0; i < 4; i++)
                    pickers[i].SelectedIndex = pickers[i].Items.Cast<DataRowView>().ToList().FindIndex(r => (string)r[1] == names[i]);
                return Press(f, "OK");
            }).Count); // sure? accounts, done
            Assert.True(IsLinked(p.ID));
            return p;
        }

        Client LinkedClient() { return ImportClient(NewClient("Linked client " + u)); }

        Part LinkedPart(decimal retail) { return ImportPart(NewPart("LP-" + u, retail)); }

        // A completed service work order of the client, with the part, in the plug-in's pre-invoice status.
        static Workorder ReadyWorkorder(Client c, Part p, decimal price)
        {
            Workorder w = Workorder.NewItem(WorkorderTypes.Service);
            w.ClientID = c.ID;
            w.WorkorderService.WorkorderStatusID = preStatus;
            WorkorderItem wi = w.WorkorderItems[0];
            wi.Summary = "QBOI item";
            WorkorderItemPart wp = wi.Parts.Add(wi);
            wp.PartID = p.ID;
            wp.Quantity = 2;
            wp.Price = price;
            w.ServiceCompleted = true;
            return (Workorder)w.Save();
        }

        #endregion

        [Fact]
        public void UnlicensedDatabaseRefusesTheMenus()
        {
            List<RootObjectTypes> types = new List<RootObjectTypes> { RootObjectTypes.Nothing, RootObjectTypes.Client, RootObjectTypes.Part };
            foreach (RootObjectTypes t in types)
            {
                List<GarroNexPluginMenuItem> single = null, list = null;
                Assert.Contains("[19340]", Dialogs(() => single = plugin.SingleObjectMenuOptions(t, null)).Single());
                Assert.Null(single);
                if (t != RootObjectTypes.Nothing)
                {
                    Assert.Contains("[19340]", Dialogs(() => list = plugin.MultipleObjectsMenuOptions(t)).Single());
                    Assert.Null(list);
                }
            }
            Assert.False(plugin.SingleObjectMenuShow(RootObjectTypes.Workorder));
            Assert.True(plugin.SingleObjectMenuShow(RootObjectTypes.Client));
        }

        // The main window's data set takes its culture from a hidden string, whose placeholder names
        // no culture: the window can't be built. What it runs on opening is tested from behind:
        // the pre-invoice list it fills, each order scanned for links (ScanLinksOK).
        [Fact]
        public void MainWindowIsRefusedByItsHiddenCultureAndItsListIsFilledFromBehind()
        {
            Exception e = Assert.ThrowsAny<System.Globalization.CultureNotFoundException>(() =>
                plugin.CommandSelectedForSingleObject("[19514]", RootObjectTypes.Nothing, null));
            Assert.Contains("[11058]", e.Message);
            Assert.False((bool)UF("bMainWindowOpen"));

            Client c = LinkedClient();
            Part p = LinkedPart(10m);
            Workorder w = ReadyWorkorder(c, p, 10m);
            object qdat = UF("QDat");
            Guid pre = (Guid)qdat.GetType().GetProperty("PreWOStatus").GetValue(qdat, null);
            Assert.Equal(preStatus, pre);
            Assert.Contains(WorkorderServiceBillableList.GetList(pre, true).Cast<WorkorderServiceBillableList.WorkorderServiceBillableListInfo>(), i => i.ID == w.ID);
            ArrayList mis = new ArrayList();
            Assert.True((bool)U("ScanLinksOK", w.ID, mis, new ArrayList()));
            Assert.Empty(mis);
        }

        [Fact]
        public void RefreshCachesReadsBothSides()
        {
            qb.Add(new Customer { DisplayName = "Cache customer " + u });
            Client c = NewClient("Cache client " + u);
            Dialogs(() => plugin.CommandSelectedForSingleObject("[19542]", RootObjectTypes.Nothing, null));
            Assert.Contains(((DataTable)UF("QBClients")).Rows.Cast<DataRow>(), r => (string)r["Name"] == "Cache customer " + u);
            Assert.Contains(((ClientPickList)UF("AyaClientList")).Cast<ClientPickList.ClientPickListInfo>(), i => i.ID == c.ID);
        }

        // The link dialog (the main window's map tool), its auto-link of same-named clients.
        [Fact]
        public void MapLinksSameNamedClients()
        {
            Customer cu = qb.Add(new Customer { DisplayName = "Mapped " + u });
            Client c = NewClient("Mapped " + u);
            Dialogs(() => plugin.CommandSelectedForSingleObject("[19542]", RootObjectTypes.Nothing, null));
            Form map = (Form)Activator.CreateInstance(util.Assembly.GetType("GarroNex.PlugIn.QBOI.Map"));
            Dialogs(() => map.ShowDialog(), f =>
            {
                if (f != map) return false;
                Tool(f, "btnMap");
                f.Close();
                return true;
            });
            map.Dispose();
            Assert.True(IsLinked(c.ID));
            Assert.Equal(cu.Id, ((Integration)UF("QBOIntegration")).Maps[c.ID].ForeignID);
        }

        [Fact]
        public void ImportClientCreatesACustomer()
        {
            Client c = NewClient("Imported client " + u);
            c.Phone1 = "555-0101";
            ImportClient((Client)c.Save());
            Customer cu = Find<Customer>("DisplayName", "Imported client " + u);
            Assert.Equal("555-0101", cu.PrimaryPhone.FreeFormNumber);
            Assert.Equal(cu.Id, ((Integration)UF("QBOIntegration")).Maps[c.ID].ForeignID);
        }

        [Fact]
        public void ImportPartCreatesAnItem()
        {
            Part p = ImportPart(NewPart("IP-" + u, 12.5m));
            Item it = Find<Item>("Name", "IP-" + u);
            Assert.Equal(ItemTypeEnum.Inventory, it.Type);
            Assert.Equal(12.5m, it.UnitPrice);
            Assert.Equal(it.Id, ((Integration)UF("QBOIntegration")).Maps[p.ID].ForeignID);
        }

        [Fact]
        public void UpdateClientEachSide()
        {
            Client c = LinkedClient();
            Customer cu = Find<Customer>("DisplayName", c.Name);
            cu.PrimaryPhone = new TelephoneNumber { FreeFormNumber = "555-0202" };
            qb.Update(cu);
            Assert.Equal(2, Dialogs(() => plugin.CommandSelectedForSingleObject("[19620]", RootObjectTypes.Client, c)).Count);
            Assert.Equal("555-0202", c.Phone1);

            c.Name = "Renamed client " + u;
            c = (Client)c.Save();
            Assert.Equal(2, Dialogs(() => plugin.CommandSelectedForSingleObject("[19698]", RootObjectTypes.Client, c)).Count);
            Assert.Equal(cu.Id, Find<Customer>("DisplayName", "Renamed client " + u).Id);
        }

        [Fact]
        public void UpdatePartEachSide()
        {
            Part p = LinkedPart(20m);
            Item it = Find<Item>("Name", p.PartNumber);
            it.UnitPrice = 22m;
            qb.Update(it);
            Assert.Equal(2, Dialogs(() => plugin.CommandSelectedForSingleObject("[19886]", RootObjectTypes.Part, p)).Count);
            Assert.Equal(22m, p.Retail);

            p.Retail = 25m;
            p = (Part)p.Save();
            Assert.Equal(2, Dialogs(() => plugin.CommandSelectedForSingleObject("[19915]", RootObjectTypes.Part, p)).Count);
            Assert.Equal(25m, Find<Item>("Id", it.Id).UnitPrice);
        }

        // The main window's invoice tools (behind its hidden culture): one selected order, then all
        // of a client's ready orders on one invoice, as InvoiceSelected hands them to Util.Invoice.
        [Fact]
        public void InvoiceSelectedAndAllWorkorders()
        {
            Client c = LinkedClient();
            Part p = LinkedPart(10m);
            Workorder w1 = ReadyWorkorder(c, p, 10m), w2 = ReadyWorkorder(c, p, 10m), w3 = ReadyWorkorder(c, p, 10m);
            string cid = Find<Customer>("DisplayName", c.Name).Id;
            ArrayList errors = new ArrayList();

            U("Invoice", new ArrayList { w1.ID }, errors);
            Assert.Empty(errors);
            Invoice inv = Query<Invoice>("SELECT * FROM Invoice WHERE CustomerRef = '" + cid + "'").Single();
            Assert.Equal(20m, inv.TotalAmt);
            Workorder f1 = Workorder.GetItem(w1.ID);
            Assert.Equal(postStatus, f1.WorkorderService.WorkorderStatusID);
            Assert.Equal(inv.DocNumber, f1.WorkorderService.InvoiceNumber);

            ArrayList all = new ArrayList(WorkorderServiceBillableList.GetList(preStatus, true)
                .Cast<WorkorderServiceBillableList.WorkorderServiceBillableListInfo>().Where(i => i.ClientID == c.ID).Select(i => (object)i.ID).ToList());
            Assert.Equal(2, all.Count);
            U("Invoice", all, errors);
            Assert.Empty(errors);
            List<Invoice> invs = Query<Invoice>("SELECT * FROM Invoice WHERE CustomerRef = '" + cid + "'");
            Assert.Equal(2, invs.Count);
            Assert.Equal(40m, invs.Single(i => i.Id != inv.Id).TotalAmt);
            Assert.Equal(postStatus, Workorder.GetItem(w2.ID).WorkorderService.WorkorderStatusID);
            Assert.Equal(postStatus, Workorder.GetItem(w3.ID).WorkorderService.WorkorderStatusID);
        }

        // An expense entered by a user deleted since, with the expense template naming its user:
        // the line names no one and the invoice is made.
        [Fact]
        public void InvoiceOfADeletedUsersExpense()
        {
            Client c = LinkedClient();
            User s = User.NewItem();
            s.FirstName = "Gone"; s.LastName = "Tech"; s.Initials = "GT"; s.Login = "g" + u; s.Password = "secret";
            s.MemberOfGroup = new Guid("{FF0DE42A-0EA0-429B-9643-64355703E8D1}");
            s = (User)s.Save();
            Workorder w = Workorder.NewItem(WorkorderTypes.Service);
            w.ClientID = c.ID;
            w.WorkorderService.WorkorderStatusID = preStatus;
            WorkorderItemMiscExpense e = w.WorkorderItems[0].Expenses.Add(w.WorkorderItems[0]);
            e.Name = "Parking"; e.UserID = s.ID;
            w.ServiceCompleted = true;
            w = (Workorder)w.Save();
            User.DeleteItem(s.ID);
            object qdat = UF("QDat");
            PropertyInfo t = qdat.GetType().GetProperty("InvoiceMiscExpenseTemplate");
            t.SetValue(qdat, "By **MISC_EXPENSE_FIELD_4", null);
            ArrayList errors = new ArrayList();
            try { U("Invoice", new ArrayList { w.ID }, errors); }
            finally { t.SetValue(qdat, "", null); }
            Assert.Empty(errors);
            string cid = Find<Customer>("DisplayName", c.Name).Id;
            Assert.Contains(Query<Invoice>("SELECT * FROM Invoice WHERE CustomerRef = '" + cid + "'").Single().Line, l => l.Description == "By -");
        }

        // A price that differs from the QuickBooks item's: the scan reports it. The problems dialog
        // (FixInvoiceProblems) keys its columns and resolutions by hidden strings, which name none of
        // the mismatch's fields nor the price dialog's choices, so it is run from behind: the price
        // dialog's "update the price in QuickBooks" choice, then what that choice does.
        [Fact]
        public void FixInvoiceProblemsUpdatesTheQuickBooksPrice()
        {
            Client c = LinkedClient();
            Part p = LinkedPart(10m);
            Workorder w = ReadyWorkorder(c, p, 14m);
            Dialogs(() => plugin.CommandSelectedForSingleObject("[19542]", RootObjectTypes.Nothing, null));
            ArrayList mis = new ArrayList(), overrides = new ArrayList();
            Assert.False((bool)U("ScanLinksOK", w.ID, mis, overrides));
            object m = Assert.Single(mis);
            Func<string, object> field = n => m.GetType().GetProperty(n).GetValue(m, null);
            Assert.Equal("PriceDifferent", field("Reason").ToString());
            Assert.Equal(14m, field("AyaPrice"));
            Assert.Equal(10m, field("QBPrice"));

            // The problem list as the main window's fix tool opens it: as the list is bound, its row
            // handler stops at the reason column it names by a hidden string ([2370]).
            Type ft = util.Assembly.GetType("GarroNex.PlugIn.QBOI.FixInvoiceProblems");
            Form fix = (Form)Activator.CreateInstance(ft);
            ft.GetProperty("MisMatches").SetValue(fix, mis, null);
            ft.GetProperty("PartPriceOverrides").SetValue(fix, overrides, null);
            List<Exception> stops = new List<Exception>();
            System.Threading.ThreadExceptionEventHandler h = (s, ev) => stops.Add(ev.Exception);
            Application.ThreadException += h;
            try
            {
                Exception ex = Record.Exception(() => Dialogs(() => fix.ShowDialog(), x =>
                {
                    if (x != fix) return false;
                    x.Close();
                    return true;
                }));
                if (ex != null) stops.Add(ex);
            }
            finally { Application.ThreadException -= h; fix.Dispose(); }
            Assert.Contains("[2370]", Assert.Single(stops).Message);

            Form fpd = (Form)Activator.CreateInstance(util.Assembly.GetType("GarroNex.PlugIn.QBOI.FixPriceDifference"));
            fpd.GetType().GetProperty("PriceDescription").SetValue(fpd, field("Name").ToString(), null);
            DialogResult dr = DialogResult.None;
            Dialogs(() => dr = fpd.ShowDialog(), f =>
            {
                if (f != fpd) return false;
                Infragistics.Win.UltraWinEditors.UltraOptionSet o = All(f).OfType<Infragistics.Win.UltraWinEditors.UltraOptionSet>().First();
                o.CheckedItem = o.Items.Cast<Infragistics.Win.ValueListItem>().First(i => (string)i.DataValue == "update");
                ((Button)All(f).First(x => x.Name == "oOK")).PerformClick();
                return true;
            });
            Assert.Equal(DialogResult.OK, dr);
            Assert.Equal("update", fpd.GetType().GetProperty("SelectedResolution").GetValue(fpd, null));
            fpd.Dispose();
            U("ChangeQBItemPrice", field("QBListID"), field("AyaPrice"));

            Assert.Equal(14m, Find<Item>("Name", p.PartNumber).UnitPrice);
            Dialogs(() => plugin.CommandSelectedForSingleObject("[19542]", RootObjectTypes.Nothing, null));
            Assert.True((bool)U("ScanLinksOK", w.ID, new ArrayList(), overrides));
        }
    }
}
