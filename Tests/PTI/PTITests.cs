using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using GarroNex.PlugIn;
using GARRATO.GarroNex.BLL;
using PeachtreeAccounting;
using Xunit;
using static GarroNex.Tests.PluginDialogs;

namespace GarroNex.Tests.PTI
{
    // Plug-in GarroNex.PlugIn.PTI (Peachtree) loaded from the host's plug-in folder, against the Peachtree stand-in's
    // in-memory company (Connect.Company) and the database of DatabaseFixture. The database is
    // unlicensed, so the plug-in refuses its menus; each job is run from behind that check
    // through the plug-in's own Util, Map, MainForm and FixInvoiceProblems. Its cache readers find
    // records and fields by hidden-string names ("{#n}"), which name nothing the stand-in exports, and
    // its import files carry such names, so the stand-in can't read them: those steps are asserted as
    // they fail, and the jobs behind them run on cache rows laid out as the readers lay them out.
    [Collection("Database")]
    public class PTITests
    {
        static IGarroNexPlugin plugin;
        static Type util;
        static PeachwCompany pt;
        static Guid preStatus, postStatus;
        static Exception setupError;
        readonly string u = Guid.NewGuid().ToString("N").Substring(0, 8);

        public PTITests(DatabaseFixture db)
        {
            db.Use();
            if (plugin == null && setupError == null)
                try { Setup(); }
                catch (Exception e) { setupError = e; }
            if (setupError != null) throw new InvalidOperationException("PTI setup failed", setupError);
        }

        #region setup and helpers
        static void Setup()
        {
            // The plug-in's host (GarroNex.exe, for CopyableMessageBox) lives in the host's folder.
            string bin = Path.Combine(DatabaseFixture.RepoRoot, "bin");
            AppDomain.CurrentDomain.AssemblyResolve += (s, e) =>
                new AssemblyName(e.Name).Name == "GarroNex" ? Assembly.LoadFrom(Path.Combine(bin, "GarroNex.exe")) : null;
            pt = Connect.Company = new PeachwCompany { Name = "PT test company" };

            foreach (Type t in Assembly.LoadFrom(Path.Combine(bin, "plugins", "GarroNex.PlugIn.PTI.dll")).GetTypes())
                if (typeof(IGarroNexPlugin).IsAssignableFrom(t))
                {
                    plugin = (IGarroNexPlugin)Activator.CreateInstance(t);
                    util = t.Assembly.GetType("GarroNex.PlugIn.PTI.Util", true);
                    Assert.True(plugin.Initialize(new Version(7, 6, 0, 0), LocalizedTextTable.Load("English")));
                }
            if (plugin == null) throw new InvalidOperationException("PTI plug-in not found under " + bin);

            // The pre-flight check's steps as far as they go: the open company, the integration
            // record (made under the plug-in's own ID), the caches, and the settings its dialogs store.
            Assert.Equal("OK", U("PTValidate").ToString());
            Assert.Equal("OK", U("IntegrationObjectCheck").ToString());
            RefreshAsFarAsItGoes();
            U("PopulateAyaListCache");
            WorkorderStatuses ss = WorkorderStatuses.GetItems();
            WorkorderStatus pre = ss.Add(); pre.Name = "PTI ready"; pre.Active = true;
            WorkorderStatus post = ss.Add(); post.Name = "PTI invoiced"; post.Active = true;
            ss.Save();
            preStatus = WorkorderStatus.GetIDFromName(pre.Name);
            postStatus = WorkorderStatus.GetIDFromName(post.Name);
            Set(PDat, "PreWOStatus", AskStatus(util.Assembly.GetType("GarroNex.PlugIn.PTI.SetWOStatus", true), preStatus, true));
            Set(PDat, "PostWOStatus", AskStatus(util.Assembly.GetType("GarroNex.PlugIn.PTI.SetWOStatus", true), postStatus, false));
        }

        // The refresh command until it stops at the same step again (each cache table is made on
        // the first pass and its hidden sort expression may stop that pass), then the cache steps
        // the command never reaches behind the account step.
        static List<Exception> RefreshAsFarAsItGoes()
        {
            List<Exception> seen = new List<Exception>();
            for (int i = 0; i < 6; i++)
            {
                Exception e = null;
                Dialogs(() => e = Record.Exception(() => plugin.CommandSelectedForSingleObject("[20164]", RootObjectTypes.Nothing, null)));
                seen.Add(e);
                if (e == null || (i > 0 && e.StackTrace == seen[i - 1].StackTrace)) break;
            }
            foreach (string step in new[] { "CacheTaxes", "CacheTaxCodes", "CacheItemTaxTypes" })
                if (Record.Exception(() => U(step)) != null) U(step);
            return seen;
        }

        static void Set(object o, string name, object value) { o.GetType().GetProperty(name).SetValue(o, value, null); }

        // Calls a static member of the plug-in's Util (by name and argument count).
        static object U(string name, params object[] args)
        {
            MethodInfo m = util.GetMethods(BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Static).First(x => x.Name == name &&
                x.GetParameters().Length == args.Length);
            try { return m.Invoke(null, args); }
            catch (TargetInvocationException e) { throw e.InnerException; }
        }

        static object UF(string name)
        {
            FieldInfo f = util.GetField(name, BindingFlags.Public | BindingFlags.Static);
            return f != null ? f.GetValue(null) : util.GetProperty(name, BindingFlags.Public | BindingFlags.Static).GetValue(null, null);
        }

        static Integration PTI { get { return (Integration)UF("PTI"); } }
        static object PDat { get { return UF("PDat"); } }
        static DataTable PTClients { get { return (DataTable)UF("PTClients"); } }
        static DataTable PTVendors { get { return (DataTable)UF("PTVendors"); } }
        static DataTable PTItems { get { return (DataTable)UF("PTItems"); } }

        // Adds a cache row the way the cache readers lay it out: values by column position, the
        // rest blank (addresses as empty Util.Address values).
        static DataRow Row(DataTable t, params object[] values)
        {
            DataRow r = t.NewRow();
            for (int i = 0; i < t.Columns.Count; i++)
            {
                Type ct = t.Columns[i].DataType;
                object v = i < values.Length ? values[i] : ct == typeof(string) ? "" : Activator.CreateInstance(ct);
                if (ct.Name == "Address")
                {
                    v = Activator.CreateInstance(ct);
                    foreach (FieldInfo f in ct.GetFields()) f.SetValue(v, "");
                }
                r[i] = ct.IsEnum ? Enum.ToObject(ct, v) : v;
            }
            t.Rows.Add(r);
            return r;
        }

        static void ClearPT() { foreach (DataTable t in new[] { PTClients, PTVendors, PTItems }) t.Clear(); }

        static string Message(Form f)
        {
            FieldInfo t = f.GetType().GetField("m_Display", BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance) ??
                f.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
            return f.GetType().Name + " " + f.Text + ": " + (t != null ? t.GetValue(f) : string.Join(" ", All(f).Select(c => c.Text)));
        }

        // Runs a command; each modal window that it opens goes to answer (false: not handled), then
        // message boxes are answered OK / Yes and copyable boxes closed; returns what each said.
        static List<string> Dialogs(Action command, Func<Form, bool> answer = null)
        {
            List<string> seen = new List<string>(), problems = new List<string>();
            HashSet<Form> handled = new HashSet<Form>(Application.OpenForms.Cast<Form>());
            Timer t = new Timer();
            t.Interval = 150;
            t.Tick += (s, e) =>
            {
                Form f = Application.OpenForms.Cast<Form>().LastOrDefault(x => x.Visible && x.Modal && !handled.Contains(x));
                if (f == null) return;
                t.Stop();
                handled.Add(f);
                try
                {
                    seen.Add(Message(f));
                    if (answer != null && answer(f)) { }
                    else if (f.GetType().Name.Contains("MessageBox"))
                    {
                        Button b = All(f).OfType<Button>().FirstOrDefault(x => new[] { "OK", "Yes" }.Contains(x.Text.Replace("&", "")));
                        if (b != null) b.PerformClick(); else f.Close();
                    }
                    else
                    {
                        problems.Add("unexpected window " + Message(f));
                        f.Close();
                    }
                }
                catch (Exception ex) { problems.Add(ex.ToString()); f.Close(); }
                t.Start();
            };
            t.Start();
            try { command(); }
            finally { t.Stop(); t.Dispose(); }
            Assert.Empty(problems);
            return seen;
        }

        static bool Close(Form f) { f.Close(); return true; }

        // Calls a private method of a plug-in window.
        static object Call(object o, string name, params object[] args)
        {
            try { return o.GetType().GetMethod(name, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(o, args); }
            catch (TargetInvocationException e) { throw e.InnerException; }
        }

        // Clicks a tool (by key) on a window's toolbars and menus.
        static void Tool(Form f, string key)
        {
            IEnumerable<ToolStripItem> Items(ToolStripItemCollection c)
            {
                foreach (ToolStripItem i in c)
                {
                    yield return i;
                    ToolStripDropDownItem d = i as ToolStripDropDownItem;
                    if (d == null) continue;
                    // A popup menu's tools are laid in when it opens.
                    d.ShowDropDown();
                    d.HideDropDown();
                    foreach (ToolStripItem x in Items(d.DropDownItems)) yield return x;
                }
            }
            All(f).OfType<ToolStrip>().SelectMany(s => Items(s.Items))
                .First(i => i.Tag is Infragistics.Win.UltraWinToolbars.ToolBase && ((Infragistics.Win.UltraWinToolbars.ToolBase)i.Tag).Key == key).PerformClick();
        }

        static T Field<T>(object o, string name)
        {
            return (T)o.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(o);
        }

        // The map window as the main window's map tool opens it (modal); act runs inside it, then
        // it is closed.
        static void InMap(Action<Form> act)
        {
            Form map = (Form)Activator.CreateInstance(util.Assembly.GetType("GarroNex.PlugIn.PTI.Map"));
            try
            {
                Dialogs(() => map.ShowDialog(), f =>
                {
                    if (f != map) return false;
                    try { act(f); }
                    finally { f.Close(); }
                    return true;
                });
            }
            finally { map.Dispose(); }
        }

        // The plug-in's main window as its command on the program's main-window menu opens it;
        // errors its handlers raise are kept.
        static Form OpenMain(List<Exception> errors)
        {
            System.Threading.ThreadExceptionEventHandler h = (s, e) => errors.Add(e.Exception);
            Application.ThreadException += h;
            try { Dialogs(() => plugin.CommandSelectedForSingleObject("[20138]", RootObjectTypes.Nothing, null)); }
            finally { Application.ThreadException -= h; }
            return Application.OpenForms.Cast<Form>().Single(f => f.GetType().Name == "MainForm");
        }

        static Client NewClient(string name)
        {
            Client c = Client.NewItem();
            c.Name = name;
            return (Client)c.Save();
        }

        static string LastLog() { IntegrationLogList l = IntegrationLogList.GetList(); return l.Count == 0 ? "" : l[l.Count - 1].LogEntry; }

        // A completed service work order for the client, in the plug-in's "ready" status, with one part line.
        static Workorder NewWorkorder(Guid clientID, Guid partID, decimal price)
        {
            Workorder w = Workorder.NewItem(WorkorderTypes.Service);
            w.ClientID = clientID;
            w.WorkorderService.WorkorderStatusID = preStatus;
            WorkorderItem wi = w.WorkorderItems[0];
            wi.Summary = "PTI item";
            WorkorderItemPart wp = wi.Parts.Add(wi);
            wp.PartID = partID;
            wp.Quantity = 1;
            wp.Price = price;
            w.ServiceCompleted = true;
            return (Workorder)w.Save();
        }

        // The stand-in's refusal of a file the plug-in wrote: the text of the file it could not read.
        static string Unreadable(Exception e)
        {
            Assert.IsType<COMException>(e);
            return Unreadable(e.Message);
        }

        static string Unreadable(string message)
        {
            Match m = Regex.Match(message, "The import file (.*) could not be read: ");
            Assert.True(m.Success, message);
            return File.ReadAllText(m.Groups[1].Value);
        }
        #endregion

        [Fact]
        public void OpenMainWindow()
        {
            // With no maps the main window would ask for the first one in the map window first:
            // so a client is linked here.
            ClearPT();
            Row(PTClients, "MC-" + u, "PTI main " + u);
            ArrayList errs = new ArrayList();
            U("ImportPTCustomer", "MC-" + u, errs);
            Assert.Empty(errs);
            Guid c = PTI.Maps["MC-" + u, RootObjectTypes.Client].RootObjectID;
            Part p = Part.NewItem(); p.PartNumber = "PTM-" + u; p = (Part)p.Save();
            Workorder w = NewWorkorder(c, p.ID, 5m);

            // The program's main-window and service work order plug-in menus (as Form1 and
            // WorkorderForm build them) list the plug-in and stop at its id, a hidden string; its
            // options for each are refused by the licence check. Behind it, the command opens the
            // plug-in's main window.
            foreach (Tuple<RootObjectTypes, object> host in new[] { Tuple.Create(RootObjectTypes.Nothing, (object)null), Tuple.Create(w.RootObjectType, (object)w) })
            {
                Assert.Throws<FormatException>(() => HostMenu(plugin, host.Item1, host.Item2));
                List<GarroNexPluginMenuItem> menu = new List<GarroNexPluginMenuItem>();
                Assert.Contains(Dialogs(() => menu = plugin.SingleObjectMenuOptions(host.Item1, host.Item2)), s => s.Contains("[19982]"));
                Assert.Null(menu);
            }
            U("PopulateAyaListCache");
            List<Exception> errors = new List<Exception>();
            Form main = OpenMain(errors);
            try
            {
                Assert.Empty(errors);
                Assert.Equal("PTI (PT test company", main.Text);

                // Its list of orders to invoice: the order in the "ready" status under its client,
                // flagged for its unlinked part, which the log holds.
                DataSet rows = Field<DataSet>(main, "rowsDS");
                DataRow order = rows.Tables["WorkOrders"].Rows.Find(w.ID);
                Assert.False((bool)order["selected"]);
                Assert.Equal(c, (Guid)order.GetParentRow("ClientsWOsRelation")["selectID"]);
                Infragistics.Win.UltraWinGrid.UltraGrid grid = Field<Infragistics.Win.UltraWinGrid.UltraGrid>(main, "grid");
                Assert.True(grid.Visible);
                Infragistics.Win.UltraWinGrid.UltraGridRow cr = grid.Rows.Cast<Infragistics.Win.UltraWinGrid.UltraGridRow>()
                    .Single(r => (Guid)r.Cells["selectID"].Value == c);
                Infragistics.Win.UltraWinGrid.UltraGridRow or = cr.ChildBands[0].Rows.Cast<Infragistics.Win.UltraWinGrid.UltraGridRow>()
                    .Single(r => (Guid)r.Cells["WOID"].Value == w.ID);
                Assert.False((bool)or.Cells["selected"].Value);
                ArrayList log = Field<ArrayList>(main, "_BookingMismatches");
                Assert.Contains(log.Cast<object>(), m => (Guid)m.GetType().GetProperty("RootObjectID").GetValue(m, null) == p.ID);

                // Its invoice tool with the client selected: the flagged order is left out, no
                // invoice is made and the list is reloaded with the order still in it.
                cr.Selected = true;
                Dialogs(() => Tool(main, "btnCreateInvoices"));
                Assert.True(string.IsNullOrEmpty(Workorder.GetItem(w.ID).WorkorderService.InvoiceNumber));
                Assert.NotNull(Field<DataSet>(main, "rowsDS").Tables["WorkOrders"].Rows.Find(w.ID));
            }
            finally { Dialogs(() => main.Close()); main.Dispose(); }
        }

        [Fact]
        public void RefreshCaches()
        {
            // The stand-in exports each list the plug-in asks for; the readers then stop: every
            // pass ends at the account list, whose record has a hidden-string name (null node).
            List<Exception> seen = RefreshAsFarAsItGoes();
            Assert.IsType<NullReferenceException>(seen.Last());
            Assert.Contains("{#31017}", LastLog());
            Assert.NotNull(PTClients); Assert.NotNull(PTVendors); Assert.NotNull(PTItems);
            Assert.NotNull(UF("PTItemTaxTypes"));

            // A customer in the company is exported to the plug-in's file, where the reader's
            // hidden-string field paths are no XPath.
            pt.Add(PeachwIEObj.peachwIEObjCustomerList, 0, "CR-" + u, 1, "Refresh " + u);
            try
            {
                Exception e = Record.Exception(() => Dialogs(() => plugin.CommandSelectedForSingleObject("[20164]", RootObjectTypes.Nothing, null)));
                Assert.IsAssignableFrom<System.Xml.XPath.XPathException>(e);
                Assert.Contains("{#30417}", LastLog());
                Assert.Contains("CR-" + u, File.ReadAllText(Path.Combine(Path.GetTempPath(), "pt_customer.xml")));
            }
            finally { pt.Records(PeachwIEObj.peachwIEObjCustomerList).Clear(); RefreshAsFarAsItGoes(); }

            // The program's side of the caches.
            Client c = NewClient("Cache " + u);
            U("PopulateAyaListCache");
            Assert.True(((ClientPickList)UF("AyaClientList")).Contains(c.ID));
        }

        [Fact]
        public void MapImportsCustomersVendorsItems()
        {
            ClearPT();
            Row(PTClients, "C-" + u, "PT customer " + u);
            Row(PTVendors, "V-" + u, "PT vendor " + u);
            Row(PTItems, "I-" + u, "Item " + u, 1, DateTime.Now, 12.5m, 6m, "PT part " + u, 0m, "V-" + u);
            Row(PTItems, "R-" + u, "PT rate " + u, 2, DateTime.Now, 80m, 40m, "Hourly");
            ArrayList errs = new ArrayList();
            U("ImportPTCustomer", "C-" + u, errs);
            U("ImportPTVendor", "V-" + u, VendorTypes.Wholesaler, errs);
            U("ImportPTPart", "I-" + u, errs);
            U("ImportPTRate", "R-" + u, RateTypes.Service, Guid.Empty, errs);
            Assert.Empty(errs);

            Assert.Equal("C-" + u, PTI.Maps[ClientPickList.GetList().Cast<ClientPickList.ClientPickListInfo>().Single(x => x.Name == "PT customer " + u).ID].ForeignID);
            Guid vendor = PTI.Maps["V-" + u, RootObjectTypes.Vendor].RootObjectID;
            Assert.Equal(VendorTypes.Wholesaler, Vendor.GetItem(vendor).VendorType);
            Part part = Part.GetItem(PTI.Maps["I-" + u, RootObjectTypes.Part].RootObjectID);
            Assert.Equal("PT part " + u, part.Name);
            Assert.Equal(12.5m, part.Retail);
            Assert.Equal(vendor, part.WholesalerID);
            Assert.True(PTI.Maps.Contains("R-" + u, RootObjectTypes.Rate));

            // Importing again finds the client by name and refuses a second copy.
            U("ImportPTCustomer", "C-" + u, errs);
            Assert.Single(errs);
        }

        // Selects the record's row in the map window's program list and hands the selection to the
        // export that a drop on Peachtree's add row runs (the drop's payload, GridRowMoveData).
        static void Export(Form map, Guid id)
        {
            Infragistics.Win.UltraWinGrid.UltraGrid aya = Field<Infragistics.Win.UltraWinGrid.UltraGrid>(map, "aya");
            foreach (Infragistics.Win.UltraWinGrid.UltraGridRow r in aya.Rows)
                r.Selected = (Guid)r.Cells["id"].Value == id;
            Type data = util.Assembly.GetType("GarroNex.PlugIn.PTI.Map+GridRowMoveData");
            object rows = Activator.CreateInstance(data, aya, false);
            Assert.Single(((ICollection)data.GetProperty("Rows").GetValue(rows, null)).Cast<object>());
            Call(map, "ExportAyaItems", rows);
            Call(map, "Refresh_Grids");
        }

        static bool CloseCopyable(Form f) { return f.GetType().Name == "CopyableMessageBox" && Close(f); }

        [Fact]
        public void MapExportsClientsVendorsParts()
        {
            ClearPT();
            Client c = NewClient("Export client " + u);
            Vendor v = Vendor.NewItem(); v.Name = "Export vendor " + u; v.VendorType = VendorTypes.Wholesaler; v = (Vendor)v.Save();
            Part p = Part.NewItem(); p.PartNumber = "PTX-" + u; p = (Part)p.Save();
            U("PopulateAyaListCache");

            // In the map window the client, then (under the wholesalers' menu) the vendor are
            // exported: each is written to the plug-in's import file, which the stand-in can't read
            // (hidden-string element names), and the window reports it; nothing is added or linked.
            string client = null, vendor = null;
            List<string> part = null;
            InMap(map =>
            {
                client = Unreadable(Assert.Single(Dialogs(() => Export(map, c.ID), CloseCopyable)));
                Dialogs(() => Tool(map, "Wholesalers"));
                Assert.Equal("Aya Wholesalers To Peachtree Vendors", map.Text);
                vendor = Unreadable(Assert.Single(Dialogs(() => Export(map, v.ID), CloseCopyable)));

                // Parts are not exported: the window reports it.
                Dialogs(() => Tool(map, "parts"));
                part = Dialogs(() => Export(map, p.ID), CloseCopyable);
            });
            Assert.Contains("Export client " + u, client);
            Assert.Contains("Export vendor " + u, vendor);
            Assert.Contains(part, s => s.Contains("Export error: Map.ExportAyaItems: unsupported object type Part"));
            Assert.Empty(pt.Records(PeachwIEObj.peachwIEObjCustomerList));
            Assert.Empty(pt.Records(PeachwIEObj.peachwIEObjVendorList));
            Assert.False(PTI.Maps.Contains(c.ID));
            Assert.False(PTI.Maps.Contains(v.ID));
            Assert.False(PTI.Maps.Contains(p.ID));
        }

        [Fact]
        public void MapLinksByName()
        {
            ClearPT();
            Client c = NewClient("Link " + u);
            U("PopulateAyaListCache");
            List<string> said = null;
            Exception reload = null;
            InMap(map =>
            {
                // The map window lists the program's clients, this one unlinked.
                DataTable aya = Field<DataTable>(map, "ayatable");
                Assert.Contains(aya.Rows.Cast<DataRow>(), r => (Guid)r["id"] == c.ID && !(bool)r["linked"]);

                // Its auto link reads the Peachtree rows by plain column names ("name", "id") that
                // the cache tables don't have (their names are hidden strings): it reports the
                // error and links nothing, and the tool's reload of the lists stops at "id".
                Row(PTClients, "L-" + u, "Link " + u);
                said = Dialogs(() => reload = Record.Exception(() => Tool(map, "auto_link")), CloseCopyable);
            });
            Assert.Contains(said, s => s.Contains("An error occurred: ") && s.Contains("'name'"));
            Assert.Contains("'id'", Assert.IsAssignableFrom<ArgumentException>(reload).Message);
            Assert.False(PTI.Maps.Contains(c.ID));
        }

        [Fact]
        public void CreateInvoicesForWorkOrders()
        {
            ClearPT();
            Row(PTClients, "IC-" + u, "Invoice client " + u);
            Row(PTItems, "IP-" + u, "Invoice item " + u, 1, DateTime.Now, 20m, 10m, "Invoice part " + u);
            ArrayList errs = new ArrayList(), mm = new ArrayList();
            U("ImportPTCustomer", "IC-" + u, errs);
            U("ImportPTPart", "IP-" + u, errs);
            Assert.Empty(errs);
            Guid client = PTI.Maps["IC-" + u, RootObjectTypes.Client].RootObjectID;
            Workorder w = NewWorkorder(client, PTI.Maps["IP-" + u, RootObjectTypes.Part].RootObjectID, 20m);
            U("PopulateAyaListCache");
            Assert.True((bool)U("ScanLinksOK", w.ID, mm, new ArrayList()));

            // The invoice is written to the sales journal import file, which the stand-in can't
            // read: the error is reported and the order stays uninvoiced.
            U("Invoice", new ArrayList { w.ID }, errs);
            string file = Unreadable((string)Assert.Single(errs));
            Assert.Contains(">IC-" + u + "</CustomerID><sostinvoicenums>WO-" + w.WorkorderService.ServiceNumber + "</sostinvoicenums>", file);
            Assert.Contains(">IP-" + u + "</sItemNum>", file);
            Assert.False((bool)UF("invoiceGenerated"));
            Assert.Empty(pt.Records(PeachwIEObj.peachwIEObjSalesJournal));
            Workorder f = Workorder.GetItem(w.ID);
            Assert.Equal(preStatus, f.WorkorderService.WorkorderStatusID);
            Assert.True(string.IsNullOrEmpty(f.WorkorderService.InvoiceNumber));
        }

        // A loan with no charge is not billed, so no loan charge-as item is needed: the invoice is
        // written as for the part alone.
        [Fact]
        public void InvoiceWithAFreeLoan()
        {
            ClearPT();
            Row(PTClients, "LC-" + u, "Loan client " + u);
            Row(PTItems, "LP-" + u, "Loan item " + u, 1, DateTime.Now, 20m, 10m, "Loan part " + u);
            ArrayList errs = new ArrayList();
            U("ImportPTCustomer", "LC-" + u, errs);
            U("ImportPTPart", "LP-" + u, errs);
            Assert.Empty(errs);
            Workorder w = NewWorkorder(PTI.Maps["LC-" + u, RootObjectTypes.Client].RootObjectID, PTI.Maps["LP-" + u, RootObjectTypes.Part].RootObjectID, 20m);
            LoanItem li = LoanItem.NewItem(); li.Name = "PTI loan " + u; li.Serial = "PTL-" + u; li = (LoanItem)li.Save();
            WorkorderItemLoan ln = w.WorkorderItems[0].Loans.Add(w.WorkorderItems[0]);
            ln.LoanItemID = li.ID; ln.OutDate = DateTime.Now;
            w = (Workorder)w.Save();
            U("PopulateAyaListCache");
            Assert.True((bool)U("ScanLinksOK", w.ID, new ArrayList(), new ArrayList()));

            U("Invoice", new ArrayList { w.ID }, errs);
            Assert.Contains(">LP-" + u + "</sItemNum>", Unreadable((string)Assert.Single(errs)));
        }

        // A company with no items yet: the settings' charge-as dialog opens empty and is cancelled.
        [Fact]
        public void ChargeAsDialogOpensWithNoPeachtreeItems()
        {
            Type t = util.Assembly.GetType("GarroNex.PlugIn.PTI.SetPTChargeAs", true);
            Form f = (Form)Activator.CreateInstance(t);
            Set(f, "PTItems", PTItems.Clone());
            Set(f, "SelectedPTItem", "");
            DialogResult dr = DialogResult.None;
            try { Dialogs(() => dr = f.ShowDialog(), d => d == f && Close(d)); }
            finally { f.Dispose(); }
            Assert.Equal(DialogResult.Cancel, dr);
        }

        [Fact]
        public void ShowLogAndFixProblems()
        {
            ClearPT();
            Row(PTItems, "FP-" + u, "Fix item " + u, 1, DateTime.Now, 30m, 10m, "Fix part " + u);
            ArrayList errs = new ArrayList(), mm = new ArrayList();
            U("ImportPTPart", "FP-" + u, errs);
            Assert.Empty(errs);
            Client c = NewClient("Fix " + u);
            Workorder w = NewWorkorder(c.ID, PTI.Maps["FP-" + u, RootObjectTypes.Part].RootObjectID, 25m);
            U("PopulateAyaListCache");

            // The scan logs an unlinked client and a price that differs from Peachtree's.
            Assert.False((bool)U("ScanLinksOK", w.ID, mm, new ArrayList()));
            Assert.Equal(new[] { "NotLinkedToPT", "PriceDifferent" }, mm.Cast<object>().Select(m => m.GetType().GetProperty("Reason").GetValue(m, null).ToString()));

            // The main window lists the order, and its log tool opens the problem list. Its load
            // adds its button column and binds the list; the row handler then stops at the first
            // column it names by a hidden string (the reason), which the problem list doesn't have.
            List<Exception> errors = new List<Exception>();
            Form main = OpenMain(errors);
            try
            {
                Assert.Empty(errors);
                Assert.Contains(Field<ArrayList>(main, "_BookingMismatches").Cast<object>(),
                    m => (Guid)m.GetType().GetProperty("RootObjectID").GetValue(m, null) == c.ID);
                int listed = -1;
                System.Threading.ThreadExceptionEventHandler h = (s, e) => errors.Add(e.Exception);
                Application.ThreadException += h;
                try
                {
                    Dialogs(() => Tool(main, "btnShowLog"), f =>
                    {
                        if (f.GetType().Name != "FixInvoiceProblems") return false;
                        listed = Field<Infragistics.Win.UltraWinGrid.UltraGrid>(f, "grid").Rows.Count;
                        return Close(f);
                    });
                }
                finally { Application.ThreadException -= h; }
                Assert.Contains("[1033]", Assert.IsAssignableFrom<ArgumentException>(Assert.Single(errors)).Message);
                Assert.Equal(Field<ArrayList>(main, "_BookingMismatches").Count, listed);
            }
            finally { Dialogs(() => main.Close()); main.Dispose(); }

            // Its price fix sends the new price in an import file the stand-in can't read; the
            // cached price stays.
            Assert.Contains("FP-" + u, Unreadable(Record.Exception(() => U("ChangePTItemPrice", "FP-" + u, 25m))));
            Assert.Equal(30m, (decimal)PTItems.Rows.Find("FP-" + u)[4]);
        }
    }
}
