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
using Interop.QBFC7;
using Xunit;
using static GarroNex.Tests.PluginDialogs;

namespace GarroNex.Tests.QBI
{
    // Plug-in GarroNex.PlugIn.QBI (QuickBooks desktop) loaded from the host's plug-in folder, against the QBFC
    // stand-in's in-memory company (QBSessionManager.Company) and the database of DatabaseFixture.
    // The database is unlicensed, so the plug-in refuses its menus; its integration ID (Util.QBID,
    // a Guid parsed from a hidden string) can't be parsed, so its pre-flight check stops there.
    // Each job is run from behind both: the integration record the check would load is made here
    // under a test ID and handed to Util, then the menu commands, windows and Util jobs run.
    [Collection("Database")]
    public class QBITests
    {
        static IGarroNexPlugin plugin;
        static Type util;
        static QBCompany qb;
        static Guid preStatus, postStatus;
        static string income, cogs, asset, terms;
        static Exception setupError, firstRefreshError;
        readonly string u = Guid.NewGuid().ToString("N").Substring(0, 8);

        public QBITests(DatabaseFixture db)
        {
            db.Use();
            if (plugin == null && setupError == null)
                try { Setup(); }
                catch (Exception e) { setupError = e; }
            if (setupError != null) throw new InvalidOperationException("QBI setup failed", setupError);
        }

        #region setup and helpers
        static void Setup()
        {
            // The plug-in's host (GarroNex.exe, for CopyableMessageBox) lives in the host's folder.
            string bin = Path.Combine(DatabaseFixture.RepoRoot, "bin");
            AppDomain.CurrentDomain.AssemblyResolve += (s, e) =>
                new AssemblyName(e.Name).Name == "GarroNex" ? Assembly.LoadFrom(Path.Combine(bin, "GarroNex.exe")) : null;

            qb = QBSessionManager.Company = new QBCompany { CompanyName = "Test Company", CompanyFile = "" };
            income = qb.Add("Account", "Name", "Sales", "AccountType", ENAccountType.atIncome);
            cogs = qb.Add("Account", "Name", "Cost of sales", "AccountType", ENAccountType.atCostOfGoodsSold);
            asset = qb.Add("Account", "Name", "Stock", "AccountType", ENAccountType.atOtherCurrentAsset);
            terms = qb.Add("StandardTerms", "Name", "Net 30");
            qb.Add("Class", "Name", "Service");
            qb.Add("Template", "Name", "Service invoice", "TemplateType", ENTemplateType.ttInvoice);

            WorkorderStatuses ss = WorkorderStatuses.GetItems();
            WorkorderStatus pre = ss.Add(); pre.Name = "QBI ready"; pre.Active = true;
            WorkorderStatus post = ss.Add(); post.Name = "QBI invoiced"; post.Active = true;
            ss.Save();
            preStatus = WorkorderStatus.GetIDFromName(pre.Name);
            postStatus = WorkorderStatus.GetIDFromName(post.Name);

            foreach (Type t in Assembly.LoadFrom(Path.Combine(bin, "plugins", "GarroNex.PlugIn.QBI.dll")).GetTypes())
                if (typeof(IGarroNexPlugin).IsAssignableFrom(t))
                {
                    plugin = (IGarroNexPlugin)Activator.CreateInstance(t);
                    util = t.Assembly.GetType("GarroNex.PlugIn.QBI.Util", true);
                    Assert.True(plugin.Initialize(new Version(7, 6, 0, 0), LocalizedTextTable.Load("English")));
                }
            if (plugin == null) throw new InvalidOperationException("QBI plug-in not found under " + bin);

            // The pre-flight check's first step: the connection, company and qbXML version.
            Assert.Equal("OK", U("QBValidate").ToString());
            // Its integration record, as IntegrationObjectCheck makes it, under a test ID, with the
            // settings its dialogs (ValidateSettings, the account dialogs) would store.
            Integration qbi = Integration.NewItem(Guid.NewGuid());
            qbi.Active = true;
            qbi.Name = "QBI test";
            qbi.AppVersion = "7.6";
            object qdat = Activator.CreateInstance(util.Assembly.GetType("GarroNex.PlugIn.QBI.QBIDataEx"));
            Set(qdat, "PreWOStatus", AskStatus(util.Assembly.GetType("GarroNex.PlugIn.QBI.SetWOStatus", true), preStatus, true));
            Set(qdat, "PostWOStatus", AskStatus(util.Assembly.GetType("GarroNex.PlugIn.QBI.SetWOStatus", true), postStatus, false));
            Set(qdat, "TermsDefault", terms);
            Set(qdat, "QBInventoryIncomeAccountReference", income);
            Set(qdat, "QBInventoryCOGSAccountRef", cogs);
            Set(qdat, "QBInventoryAssetAccountRef", asset);
            Set(qdat, "QBServiceIncomeAccountRef", income);
            qbi.AIObject = qdat.GetType().GetProperty("XMLData").GetValue(qdat, null);
            util.GetField("QBI").SetValue(null, qbi.Save());
            util.GetField("QDat").SetValue(null, qdat);
            // The first cache refresh stops at the item table's hidden sort expression; the table
            // is kept, so the next refresh fills it.
            firstRefreshError = Assert.ThrowsAny<Exception>(() => Refresh());
            Refresh();
        }

        static void Set(object o, string name, object value) { o.GetType().GetProperty(name).SetValue(o, value, null); }

        // Calls a static member of the plug-in's Util (by name and argument count).
        static object U(string name, params object[] args)
        {
            MethodInfo m = util.GetMethods(BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Static).First(x => x.Name == name &&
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

        static Integration QBI { get { return (Integration)UF("QBI"); } }
        static object QDat { get { return UF("QDat"); } }
        static bool IsLinked(Guid id) { return (bool)U("IsLinked", id); }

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

        static Dictionary<string, object> Rec(string list, string name)
        {
            return qb.Records(list).Single(r => (string)r["FullName"] == name);
        }

        static void Refresh() { Dialogs(() => plugin.CommandSelectedForSingleObject("[18489]", RootObjectTypes.Nothing, null)); }

        static string ListID(Guid id) { return QBI.Maps[id].ForeignID; }

        // The map window's link step (CreateNewReference, then SaveIntegration) on a map whose
        // constructor has not run: it throws on a hidden sort expression.
        static void Link(Guid id, RootObjectTypes type, string qbId, string name)
        {
            Type mt = util.Assembly.GetType("GarroNex.PlugIn.QBI.Map");
            object map = System.Runtime.Serialization.FormatterServices.GetUninitializedObject(mt);
            GC.SuppressFinalize(map);
            try
            {
                mt.GetMethod("CreateNewReference", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(map, new object[] { id, type, qbId, name });
                mt.GetMethod("SaveIntegration", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(map, null);
            }
            catch (TargetInvocationException e) { throw e.InnerException; }
        }

        // A QuickBooks customer imported by the map's import step: a new client, linked.
        Client LinkedClient()
        {
            string id = qb.Add("Customer", "Name", "Customer " + u, "Phone", "555-0100");
            Refresh();
            ArrayList errors = new ArrayList();
            U("ImportQBCustomer", id, errors);
            Assert.Empty(errors);
            return Client.GetItem(QBI.Maps.Cast<IntegrationMap>().Single(m => m.ForeignID == id).RootObjectID);
        }

        // A QuickBooks inventory item and a part linked to it.
        Part LinkedPart(double qbPrice)
        {
            Part p = NewPart("LP-" + u, (decimal)qbPrice);
            string id = qb.Add("ItemInventory", "Name", "QI-" + u, "SalesPrice", qbPrice, "PurchaseCost", qbPrice / 2,
                "IncomeAccountRef.ListID", income, "COGSAccountRef.ListID", cogs, "AssetAccountRef.ListID", asset);
            Refresh();
            Link(p.ID, RootObjectTypes.Part, id, p.PartNumber);
            return p;
        }

        static Workorder ReadyWorkorder(Client c, Part p, decimal price)
        {
            Workorder w = Workorder.NewItem(WorkorderTypes.Service);
            w.ClientID = c.ID;
            w.WorkorderService.WorkorderStatusID = preStatus;
            WorkorderItem wi = w.WorkorderItems[0];
            wi.Summary = "QBI item";
            WorkorderItemPart wp = wi.Parts.Add(wi);
            wp.PartID = p.ID;
            wp.Quantity = 2;
            wp.Price = price;
            w.ServiceCompleted = true;
            return (Workorder)w.Save();
        }
        #endregion

        // Menus are refused on an unlicensed database; the pre-flight check connects and reads the
        // company, then stops at the integration ID (a Guid parsed from a hidden string).
        [Fact]
        public void UnlicensedMenusAndThePreFlightCheckStopAtTheirChecks()
        {
            Client c = NewClient("Menu client " + u);
            List<GarroNexPluginMenuItem> single = null, list = null;
            Assert.Contains("[18305]", Dialogs(() => single = plugin.SingleObjectMenuOptions(RootObjectTypes.Client, c)).Single());
            Assert.Contains("[18305]", Dialogs(() => list = plugin.MultipleObjectsMenuOptions(RootObjectTypes.Part)).Single());
            Assert.Null(single);
            Assert.Null(list);
            Assert.True(plugin.SingleObjectMenuShow(RootObjectTypes.Part));
            Assert.False(plugin.SingleObjectMenuShow(RootObjectTypes.Workorder));

            Assert.Throws<FormatException>(() => U("PreFlightCheck"));
            Assert.Equal("Test Company", UF("QCompanyName"));
            Assert.Equal(7.0, (double)UF("QVersion"));
            object qbi = QBI;
            util.GetField("QBI").SetValue(null, null);
            try { Assert.Throws<FormatException>(() => U("IntegrationObjectCheck")); }
            finally { util.GetField("QBI").SetValue(null, qbi); }
        }

        [Fact]
        public void MainWindowListsTheReadyWorkorders()
        {
            Workorder w = ReadyWorkorder(LinkedClient(), LinkedPart(10), 10m);
            plugin.CommandSelectedForSingleObject("[18463]", RootObjectTypes.Nothing, null);
            Application.DoEvents();
            Form main = Application.OpenForms.Cast<Form>().SingleOrDefault(f => f.Name == "MainForm");
            Assert.True(main != null, string.Join(",", Application.OpenForms.Cast<Form>().Select(f => f.GetType().Name + "/" + f.Name + "/" + f.Visible)));
            Assert.True((bool)UF("bMainWindowOpen"));
            Assert.Equal("QuickBooks - Test Company", main.Text);
            DataTable list = (DataTable)main.GetType().GetField("workorders", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(main);
            Assert.True(list.Rows.Cast<DataRow>().Any(r => (Guid)r["ID"] == w.ID), string.Join(",", list.Rows.Cast<DataRow>().Select(r => r["Number"] + "/" + r["Client"] + "/" + r["Ready"])) + " w=" + w.WorkorderService.ServiceNumber);
            Assert.True((bool)list.Rows.Cast<DataRow>().Single(r => (Guid)r["ID"] == w.ID)["Ready"]);
            main.Close();
            Assert.False((bool)UF("bMainWindowOpen"));
        }

        [Fact]
        public void RefreshCachesReadsBothSides()
        {
            Assert.Contains("38256", firstRefreshError.Message);
            string cid = qb.Add("Customer", "Name", "Cache customer " + u);
            string vid = qb.Add("Vendor", "Name", "Cache vendor " + u);
            string iid = qb.Add("ItemService", "Name", "Cache service " + u, "ORSalesPurchase.SalesOrPurchase.ORPrice.Price", 40.0);
            Client c = NewClient("Cache client " + u);
            Refresh();
            Assert.Equal("Cache customer " + u, ((DataTable)UF("QBClients")).Rows.Find(cid)["Name"]);
            Assert.Equal("Cache vendor " + u, ((DataTable)UF("QBVendors")).Rows.Find(vid)["Name"]);
            Assert.Equal(40m, ((DataTable)UF("QBItems")).Rows.Find(iid)["[17172]"]);
            Assert.Contains(((ClientPickList)UF("AyaClientList")).Cast<ClientPickList.ClientPickListInfo>(), i => i.ID == c.ID);
        }

        // The map window can't be built (hidden sort expression); its import, link and export steps
        // run from behind: customers and vendors import; items link, but their import (as parts or
        // rates) reads plain column names from the item cache, whose columns are hidden strings.
        [Fact]
        public void MapImportsAndLinks()
        {
            Exception e = Assert.Throws<TargetInvocationException>(() => Activator.CreateInstance(util.Assembly.GetType("GarroNex.PlugIn.QBI.Map")));
            Assert.Contains("17474", e.InnerException.Message);

            string vid = qb.Add("Vendor", "Name", "Vendor " + u, "Phone", "555-0300", "Email", "v@example.com");
            string sid = qb.Add("ItemService", "Name", "Service " + u, "ORSalesPurchase.SalesOrPurchase.ORPrice.Price", 40.0);
            Refresh();
            Client c = LinkedClient();
            Assert.Equal("555-0100", c.Phone1);
            ArrayList errors = new ArrayList();
            U("ImportQBVendor", vid, VendorTypes.Wholesaler, errors);
            Assert.Empty(errors);
            Vendor v = Vendor.GetItem(QBI.Maps.Cast<IntegrationMap>().Single(m => m.ForeignID == vid).RootObjectID);
            Assert.Equal("Vendor " + u, v.Name);
            Assert.Equal("555-0300", v.Phone1);

            Assert.Contains("'Name'", Assert.Throws<ArgumentException>(() => U("ImportQBRate", sid, RateTypes.Service, Guid.Empty, errors)).Message);
            Part p = LinkedPart(10);
            Assert.True(IsLinked(p.ID));
            Assert.Contains("'Name'", Assert.Throws<ArgumentException>(() => U("ImportQBPart", ListID(p.ID), errors)).Message);

            // The other way (the map's export step): a rate becomes a service item; a vendor's
            // export stops at a hidden-string column of the vendor cache.
            Rates rates = Rates.GetItems(true);
            Rate rate = rates.Add();
            rate.Name = "Rate " + u;
            rate.Charge = 75m;
            rates.Save();
            Guid rid = Rates.GetItems(true).Cast<Rate>().Single(x => x.Name == "Rate " + u).ID;
            U("ImportAyaRate", rid, RatePickList.GetList(false), errors);
            Assert.Empty(errors);
            Assert.Equal(75.0, ((Dictionary<string, object>)((Dictionary<string, object>)((Dictionary<string, object>)qb.Records("ItemService")
                .Single(r => (string)r["ListID"] == ListID(rid))["ORSalesPurchase"])["SalesOrPurchase"])["ORPrice"])["Price"]);
            Vendor av = Vendor.NewItem();
            av.Name = "Export vendor " + u;
            av = (Vendor)av.Save();
            U("ImportAyaVendor", av.ID, errors);
            Assert.Contains("'[8340]'", (string)errors.Cast<object>().Single());
        }

        // From QuickBooks: the client takes the customer's details (the host saves it). To
        // QuickBooks: the cache update writes a hidden-string column the customer cache lacks.
        [Fact]
        public void UpdateClientEachSide()
        {
            Client c = LinkedClient();
            Dictionary<string, object> cu = qb.Records("Customer").Single(r => (string)r["ListID"] == ListID(c.ID));
            cu["Phone"] = "555-0199";
            Assert.Equal(2, Dialogs(() => plugin.CommandSelectedForSingleObject("[18567]", RootObjectTypes.Client, c)).Count);
            Assert.Equal("555-0199", c.Phone1);

            c.Phone1 = "555-0222";
            c = (Client)c.Save();
            List<string> seen = Dialogs(() => plugin.CommandSelectedForSingleObject("[18645]", RootObjectTypes.Client, c));
            Assert.Contains(seen, s => s.Contains("'[38195]'"));
            Assert.Equal("555-0199", cu["Phone"]);
        }

        // To QuickBooks: the item takes the part's number and price. From QuickBooks: the part
        // refresh reads plain column names from the item cache, whose columns are hidden strings.
        [Fact]
        public void UpdatePartEachSide()
        {
            Part p = LinkedPart(10);
            p.Retail = 15m;
            p = (Part)p.Save();
            Assert.Equal(2, Dialogs(() => plugin.CommandSelectedForSingleObject("[18834]", RootObjectTypes.Part, p)).Count);
            Dictionary<string, object> it = qb.Records("ItemInventory").Single(r => (string)r["ListID"] == ListID(p.ID));
            Assert.Equal(15.0, it["SalesPrice"]);
            Assert.Equal(p.PartNumber, it["FullName"]);

            Exception e = null;
            Dialogs(() => e = Assert.Throws<ArgumentException>(() => plugin.CommandSelectedForSingleObject("[18805]", RootObjectTypes.Part, p)));
            Assert.Contains("'Name'", e.Message);
        }

        // A part becomes an inventory item with the accounts the dialog picks; a client's export
        // stops at a hidden-string column of the customer cache, before anything is sent.
        [Fact]
        public void ImportClientAndPart()
        {
            Part p = NewPart("IP-" + u, 12.5m);
            Assert.Equal(3, Dialogs(() => plugin.CommandSelectedForSingleObject("[18865]", RootObjectTypes.Part, p),
                f => f.Name == "SetQBImportInventoryAccounts" && Press(f, "OK")).Count);
            Assert.True(IsLinked(p.ID));
            Dictionary<string, object> it = qb.Records("ItemInventory").Single(r => (string)r["ListID"] == ListID(p.ID));
            Assert.Equal("IP-" + u, it["FullName"]);
            Assert.Equal(12.5, it["SalesPrice"]);
            Assert.Equal(income, ((Dictionary<string, object>)it["IncomeAccountRef"])["ListID"]);

            // What the client command runs (its error list goes to the host's CopyableMessageBox).
            Client c = NewClient("Export client " + u);
            int before = qb.Records("Customer").Count;
            ArrayList errors = new ArrayList();
            U("ImportAyaClient", c.ID, errors);
            Assert.Contains("'[8340]'", (string)errors.Cast<object>().Single());
            Assert.False(IsLinked(c.ID));
            Assert.Equal(before, qb.Records("Customer").Count);
        }

        [Fact]
        public void InvoiceAWorkorder()
        {
            Client c = LinkedClient();
            Part p = LinkedPart(10);
            Workorder w = ReadyWorkorder(c, p, 10m);
            // The main window's "Invoice selected" tool on the order's row.
            plugin.CommandSelectedForSingleObject("[18463]", RootObjectTypes.Nothing, null);
            Form main = Application.OpenForms.Cast<Form>().Single(x => x.Name == "MainForm");
            DataGridView grid = All(main).OfType<DataGridView>().Single();
            Application.DoEvents();
            grid.ClearSelection();
            grid.Rows.Cast<DataGridViewRow>().Single(r => (Guid)((DataRowView)r.DataBoundItem)["ID"] == w.ID).Selected = true;
            Dialogs(() => All(main).OfType<ToolStrip>().Single().Items.Cast<ToolStripItem>().Single(i => i.Text == "Invoice selected").PerformClick());
            main.Close();
            Dictionary<string, object> inv = qb.Records("Invoice").Single(r => (string)((Dictionary<string, object>)r["CustomerRef"])["ListID"] == ListID(c.ID));
            Assert.Equal(20.0, inv["Subtotal"]);
            Workorder f = Workorder.GetItem(w.ID);
            Assert.Equal(postStatus, f.WorkorderService.WorkorderStatusID);
            Assert.Equal(inv["RefNumber"].ToString(), f.WorkorderService.InvoiceNumber);
        }

        // A price that differs from the QuickBooks item's: the scan reports it. The main window's
        // fix tool opens the problem list, whose row handler stops at the reason column it names
        // by a hidden string ([991]) as the list is bound; what its price resolutions run is run
        // from behind: an override lets the order's price stand, "change the QuickBooks price"
        // sets the item's price.
        [Fact]
        public void ScanAndFixInvoiceProblems()
        {
            Part p = LinkedPart(10);
            Workorder w = ReadyWorkorder(LinkedClient(), p, 14m);
            plugin.CommandSelectedForSingleObject("[18463]", RootObjectTypes.Nothing, null);
            Form main = Application.OpenForms.Cast<Form>().Single(x => x.Name == "MainForm");
            List<Exception> stops = new List<Exception>();
            System.Threading.ThreadExceptionEventHandler h = (s, e) => stops.Add(e.Exception);
            Application.ThreadException += h;
            try
            {
                Exception e = Record.Exception(() => Dialogs(() => All(main).OfType<ToolStrip>().Single().Items.Cast<ToolStripItem>()
                    .Single(i => i.Text == "Fix invoice problems").PerformClick(), f =>
                    {
                        if (f.Name != "FixInvoiceProblems") return false;
                        f.Close();
                        return true;
                    }));
                if (e != null) stops.Add(e);
            }
            finally { Application.ThreadException -= h; main.Close(); }
            Assert.Contains("[991]", Assert.Single(stops).Message);

            ArrayList mis = new ArrayList(), overrides = new ArrayList();
            Assert.False((bool)U("ScanLinksOK", w.ID, mis, overrides));
            object m = mis.Cast<object>().Single();
            Func<string, object> mm = n => m.GetType().GetProperty(n).GetValue(m, null);
            Assert.Equal("PriceDifferent", mm("Reason").ToString());
            Assert.Equal(10m, mm("QBPrice"));
            Assert.Equal(14m, mm("AyaPrice"));

            overrides.Add(mm("WorkorderItemPartID"));
            Assert.True((bool)U("ScanLinksOK", w.ID, new ArrayList(), overrides));

            U("ChangeQBItemPrice", (string)mm("QBListID"), 14m);
            Assert.Equal(14.0, qb.Records("ItemInventory").Single(r => (string)r["ListID"] == ListID(p.ID))["SalesPrice"]);
            Refresh();
            Assert.True((bool)U("ScanLinksOK", w.ID, new ArrayList(), new ArrayList()));
        }
    }
}
