/*
 * Drives the CSV import and export plug-in through its own entry points, as the desktop host
 * would, against the shared test database. Each test builds its own CSV file with the Csv and
 * WriteCsv helpers, runs one plug-in command inside WithDialogs, and answers each dialog that
 * opens in order. Imports end in a result log, which the tests check for per-line errors and a
 * final count before reading the saved records back. Exports are answered with a save dialog, and
 * the tests then check the written file line by line. The plug-in instance is loaded once and
 * shared by every test. Its static option and licence fields are changed by reflection and put
 * back in finally blocks.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using GarroNex.PlugIn;
using GARRATO.GarroNex.BLL;
using Xunit;
using static GarroNex.Tests.PluginDialogs;

namespace GarroNex.Tests.ImportExportCSV
{
    // Plug-in GarroNex.PlugIn.ImportExportCSV driven as the desktop host drives it: loaded from the host's plug-in folder the way
    // Util.LoadPluginsEx finds it, initialized, and given the menu commands; its dialogs are worked by a
    // timer inside their modal loops (needs an X display, e.g. xvfb-run). Each job reads or writes a
    // CSV file of the test's own on the database of DatabaseFixture.
    [Collection("Database")]
    public class ImportExportCSVTests
    {
        /// <summary>
        /// Static because xUnit builds a new class instance for each test; the plug-in is loaded
        /// and initialized once per process and then reused, so static state inside it carries over
        /// between tests.
        /// </summary>
        static IGarroNexPlugin plugin;
        /// <summary>
        /// Eight hex characters from a fresh GUID. Appended to every name, number and serial, they
        /// keep a test's records apart from those of earlier runs on the same database, so the
        /// "already exists" lines in a log come only from the test's own duplicates.
        /// </summary>
        readonly string u = Guid.NewGuid().ToString("N").Substring(0, 8);
        readonly string dir;

        public ImportExportCSVTests(DatabaseFixture db)
        {
            db.Use();
            // A temporary folder per test instance, named with the same suffix, holds both the CSV
            // files written for imports and the files exports save.
            dir = Path.Combine(Path.GetTempPath(), "iecsv-" + u);
            Directory.CreateDirectory(dir);
            // The first test to run loads the plug-in; later tests find the static field set.
            if (plugin == null) plugin = LoadPlugin();
        }

        // As LoadPluginsEx loads a plug-in, from the folder the build puts it in.
        static IGarroNexPlugin LoadPlugin()
        {
            string folder = Path.Combine(DatabaseFixture.RepoRoot, "bin", "plugins");
            // The pattern has no wildcards, so at most that one file is enumerated.
            foreach (string f in Directory.GetFiles(folder, "GarroNex.PlugIn.ImportExportCSV.dll"))
                foreach (Type t in Assembly.LoadFrom(f).GetTypes())
                    if (typeof(IGarroNexPlugin).IsAssignableFrom(t))
                    {
                        IGarroNexPlugin p = (IGarroNexPlugin)Activator.CreateInstance(t);
                        // A plug-in type with another name ends the search of that assembly, and
                        // the method then falls through to the exception.
                        if (p.PluginName != "ImportExport.csv") break;
                        // Initialize must return true, or the plug-in is not usable and the test
                        // class fails at construction.
                        Assert.True(p.Initialize(new Version(7, 6, 0, 0), AyaBizUtils.LocaleText));
                        return p;
                    }
            throw new InvalidOperationException("ImportExport.csv plug-in not found under " + folder);
        }

        #region helpers
        static string Csv(params string[] fields)
        {
            // Quotes a field only when it holds a comma or a double quote, doubling any inner
            // quotes: Beta, quoted x becomes "Beta, quoted x" and second "one" becomes "second
            // ""one""", while a plain field is written as it is.
            return string.Join(",", fields.Select(s => s.Contains(",") || s.Contains("\"") ? "\"" + s.Replace("\"", "\"\"") + "\"" : s));
        }

        string WriteCsv(string name, params string[] lines)
        {
            string f = Path.Combine(dir, name);
            // Lines are joined with CRLF, and a CRLF also ends the last line.
            File.WriteAllText(f, string.Join("\r\n", lines) + "\r\n");
            return f;
        }

        // Runs a host command; each dialog that opens is handed to the next step (a dialog left
        // over, such as an error message, fails the test).
        static void WithDialogs(Action command, params Action<Form>[] steps)
        {
            int i = 0;
            List<string> problems = new List<string>();
            DateTime until = DateTime.Now.AddSeconds(60);
            // A Windows Forms timer ticks through the UI thread's message loop. Its ticks
            // therefore still run while command() is blocked inside a dialog's modal loop, and
            // this is how the steps reach each dialog.
            Timer t = new Timer();
            t.Interval = 200;
            t.Tick += (s, e) =>
            {
                // Takes the last visible form in Application.OpenForms. When nothing is showing,
                // the tick does nothing and the timer keeps running.
                Form f = Application.OpenForms.Cast<Form>().LastOrDefault(x => x.Visible);
                if (f == null) return;
                // Stopped while a step runs, so that a step whose click opens a nested modal loop
                // cannot be entered again by the next tick.
                t.Stop();
                try
                {
                    // Steps are used strictly in order, one per dialog. Once the steps run out or
                    // 60 seconds have passed, any dialog is recorded as unexpected, with its text
                    // and its controls' text, and closed.
                    if (i < steps.Length && DateTime.Now < until) steps[i++](f);
                    else
                    {
                        problems.Add("unexpected dialog " + f.Text + ": " + string.Join(" ", All(f).Select(c => c.Text)));
                        f.Close();
                    }
                }
                catch (Exception ex)
                {
                    // A failing step is recorded rather than thrown, because an exception here
                    // would escape from inside the modal loop; the form is closed so that
                    // command() can return.
                    problems.Add(ex.ToString());
                    f.Close();
                }
                t.Start();
            };
            t.Start();
            try { command(); }
            finally { t.Stop(); t.Dispose(); }
            Assert.Empty(problems);
            // Every step must have been used: a command that opened fewer dialogs than expected
            // fails here.
            Assert.Equal(steps.Length, i);
        }

        // Runs one import as the main window's plug-in menu offers it (Form1: RootObjectTypes.Nothing)
        // and answers its result log.
        string Import(string commandKey, string file)
        {
            var menu = HostMenu(plugin, RootObjectTypes.Nothing, null);
            // The command must be among the menu options offered for that host context before it
            // is run.
            Assert.Contains(plugin.SingleObjectMenuOptions(menu.oType, menu.oAyaObject), m => m.CommandKey == commandKey);
            string log = null;
            WithDialogs(() => plugin.CommandSelectedForSingleObject(commandKey, menu.oType, menu.oAyaObject), f =>
            {
                // The import dialog is found by control names: the path goes into txtFile, and
                // txtLog is read immediately after btnImport is clicked, so the log returned is
                // whatever the click left in it.
                All(f).First(c => c.Name == "txtFile").Text = file;
                ((Button)All(f).First(c => c.Name == "btnImport")).PerformClick();
                log = All(f).First(c => c.Name == "txtLog").Text;
                f.Close();
            });
            return log;
        }

        // Answers the save dialog with the given file.
        static Action<Form> SaveAs(string file)
        {
            return f =>
            {
                // The file name box is taken as the first combo box with the DropDown style, and
                // the button is found by its "Save" text.
                ComboBox name = All(f).OfType<ComboBox>().First(c => c.DropDownStyle == ComboBoxStyle.DropDown);
                name.Text = file;
                ((Button)All(f).First(c => c is Button && c.Text == "Save")).PerformClick();
            };
        }

        static void Has(string log, string expected)
        {
            Assert.True(log.Contains(expected), "expected \"" + expected + "\" in the log:\n" + log);
        }

        static string[] ReadLines(string file)
        {
            // Blank lines are dropped, so a trailing line break does not change the line counts
            // the export tests assert.
            return File.ReadAllLines(file).Where(l => l != "").ToArray();
        }

        // One pick-list import: two names (one quoted with a comma), an empty name, a duplicate.
        void ImportNames(string commandKey, Func<string, bool> exists)
        {
            string a = "Alpha " + u, b = "Beta, quoted " + u;
            string f = WriteCsv(commandKey + ".csv", "Name,Description", Csv(a, "first"), Csv(b, "second \"one\""), Csv("", "no name"), Csv(a, "again"));
            string log = Import(commandKey, f);
            Has(log, "Line 4: ERROR Name is empty");
            Has(log, "Line 5: " + a + " already exists, skipped");
            Has(log, "Added 2, updated 0, skipped 1, errors 1");
            Assert.True(exists(a));
            Assert.True(exists(b));
        }

        Client NewClient(string name)
        {
            Client c = Client.NewItem();
            c.Name = name;
            c.MailToAddress.City = "Springfield";
            c.Phone1 = "555-0100";
            // Notes holding both quotes and a comma make the export tests check CSV quoting. The
            // Springfield city is the field DuplicateImportOptions expects to survive an update.
            c.Notes = "Note with \"quotes\", and a comma";
            return (Client)c.Save();
        }
        #endregion

        /// <summary>
        /// 27 columns, the order ClientRow's indices follow: Name 0, MailCity 2, Phone1 13,
        /// EmailAddress 18, GeneralNotes 21.
        /// </summary>
        static readonly string ClientHeader = "Name,MailAddress,MailCity,MailStateProvince,MailCountry,MailPostal,DeliveryAddress,DeliveryCity," +
            "DeliveryStateProvince,DeliveryCountry,DeliveryPostal,Contact,ContactNotes,Phone1,Phone2,Phone3,Phone4,Phone5,EmailAddress," +
            "AccountNumber,WebSite,GeneralNotes,TechNotes,PopupNotes,ClientGroup,DispatchZone,Region";

        static string ClientRow(string name, string city, string phone, string notes)
        {
            string[] r = new string[27];
            for (int i = 0; i < r.Length; i++) r[i] = "";
            // Every other column is left as an empty string, so each row has all 27 fields.
            r[0] = name; r[2] = city; r[13] = phone; r[18] = "info@example.com"; r[21] = notes;
            return Csv(r);
        }

        [Fact]
        public void ImportClients()
        {
            string a = "Acme Tools, Ltd " + u, b = "Bolt " + u;
            string f = WriteCsv("clients.csv", ClientHeader,
                ClientRow(a, "Springfield", "555-0101", "Says \"hi\", often"),
                ClientRow(b, "Shelbyville", "555-0102", ""),
                ClientRow("", "Nowhere", "", ""),
                ClientRow(b, "Elsewhere", "", ""));
            string log = Import("MAIN_CLIENTS", f);
            Has(log, "Line 4: ERROR Name is empty");
            Has(log, "Line 5: " + b + " already exists, skipped");
            Has(log, "Added 2, updated 0, skipped 1, errors 1");

            // The client's ID is looked up by name through GuidFetcher, with the table and column
            // names given.
            Client c = Client.GetItemNoMRU(GuidFetcher.GetItem("ACLIENT", "ANAME", a));
            Assert.Equal("Springfield", c.MailToAddress.City);
            Assert.Equal("555-0101", c.Phone1);
            Assert.Equal("info@example.com", c.Email);
            // GeneralNotes in the file lands in the client's Notes, and the doubled quotes are
            // read back as single ones.
            Assert.Equal("Says \"hi\", often", c.Notes);
            Assert.Equal("Shelbyville", Client.GetItemNoMRU(GuidFetcher.GetItem("ACLIENT", "ANAME", b)).MailToAddress.City);
        }

        [Fact]
        public void ImportParts()
        {
            string header = "Name,Number,UnitOfMeasure,Cost,Retail,Category,UPC,TrackSerialNumber,WholeSaler,WholeSalerNumber," +
                            "AlternativeWholeSaler,AlternativeWholeSalerNumber,Manufacturer,ManufacturerNumber,Notes";
            string f = WriteCsv("parts.csv", header,
                Csv("Widget, large", "W-" + u, "", "12.50", "19.99", "", "012345", "false", "", "", "", "", "", "", "Fits \"most\" things"),
                Csv("No number", "", "", "1", "2", "", "", "", "", "", "", "", "", "", ""));
            string log = Import("MAIN_PARTS", f);
            Has(log, "Line 3: ERROR Number is empty");
            Has(log, "Added 1, updated 0, skipped 0, errors 1");

            // Parts are found again by the part number written to the file.
            Part p = Part.GetItemMRU(Part.GetIDFromPartNumber("W-" + u), false);
            Assert.Equal("Widget, large", p.Name);
            Assert.Equal(12.50m, p.Cost);
            Assert.Equal(19.99m, p.Retail);
            Assert.Equal("012345", p.UPC);
            Assert.Equal("Fits \"most\" things", p.Notes);
        }

        [Fact]
        public void ImportUnits()
        {
            Client owner = NewClient("Unit owner, " + u);
            string f = WriteCsv("units.csv", "Serial,Client,UnitModel,Notes,PurchasedFromVendor,SalesReceiptNumber,PurchasedDate,Description,Metered,WarrantyLength",
                Csv("SN-" + u, owner.Name, "", "Bought \"used\"", "", "R-1", "2020-03-15", "Pump, main", "true", "12"),
                Csv("", owner.Name, ""),
                Csv("SN2-" + u, "No such client " + u, ""));
            string log = Import("MAIN_UNITS", f);
            Has(log, "Line 3: ERROR Serial is empty");
            // A client name that matches no client is an error for that row, reported with its
            // serial.
            Has(log, "Line 4: ERROR SN2-" + u + ": client \"No such client " + u + "\" not found");
            Has(log, "Added 1, updated 0, skipped 0, errors 2");

            Unit unit = Unit.GetItemMRU(GuidFetcher.GetItem("AUNIT", "ASERIAL", "SN-" + u), false);
            Assert.Equal(owner.ID, unit.ClientID);
            Assert.Equal("Pump, main", unit.Description);
            Assert.Equal("Bought \"used\"", unit.Notes);
            Assert.True(unit.Metered);
            Assert.Equal(new DateTime(2020, 3, 15), (DateTime)unit.PurchasedDate);
        }

        [Fact]
        public void ImportRates()
        {
            string a = "Travel, far " + u;
            string f = WriteCsv("rates.csv", "Name,Description,AccountNumber,Cost,Charge,ContractRate,RateType,UnitChargeDescription,ClientGroup,Region",
                Csv(a, "Per \"km\"", "4000", "0.30", "0.55", "false", "Travel"),
                Csv("", "no name", "", "1", "2"),
                Csv("Odd " + u, "", "", "1", "2", "false", "Sometimes"));
            string log = Import("MAIN_RATES", f);
            Has(log, "Line 3: ERROR Name is empty");
            // The third row's RateType is neither Service nor Travel; only the substring is
            // checked, not the line number.
            Has(log, "is not Service or Travel");
            Has(log, "Added 1, updated 0, skipped 0, errors 2");

            // Rates are fetched as a collection and indexed by name.
            Rate r = Rates.GetItems(false)[a];
            Assert.NotNull(r);
            Assert.Equal(RateTypes.Travel, r.RateType);
            Assert.Equal(0.55m, r.Charge);
            Assert.Equal("Per \"km\"", r.Description);
        }

        [Fact]
        public void ImportPartAssemblies()
        {
            // The pick-list imports share ImportNames and differ only in the command key and in
            // how a name is looked up afterwards.
            ImportNames("MAIN_ASSEMBLIES", n => PartAssembly.GetIDFromName(n) != Guid.Empty);
        }

        [Fact]
        public void ImportPartCategories()
        {
            ImportNames("MAIN_PART_CATEGORY", n => PartCategory.GetIDFromName(n) != Guid.Empty);
        }

        [Fact]
        public void ImportPriorities()
        {
            ImportNames("MAIN_PRIORITIES", n => Priority.GetIDFromName(n) != Guid.Empty);
        }

        [Fact]
        public void ImportUnitServiceTypes()
        {
            ImportNames("MAIN_UNIT_SERVICE_TYPES", n => UnitServiceType.GetIDFromName(n) != Guid.Empty);
        }

        [Fact]
        public void ImportWorkorderStatuses()
        {
            ImportNames("MAIN_WORKORDER_STATUS", n => WorkorderStatus.GetIDFromName(n) != Guid.Empty);
        }

        [Fact]
        public void ImportWorkorderCategories()
        {
            ImportNames("MAIN_WORKORDER_CATEGORY", n => WorkorderCategories.GetItems().Cast<WorkorderCategory>().Any(c => c.Name == n));
        }

        [Fact]
        public void ImportWorkorderItemTypes()
        {
            ImportNames("MAIN_WORKORDER_ITEM_TYPES", n => WorkorderItemTypes.GetItems().Cast<WorkorderItemType>().Any(c => c.Name == n));
        }

        // The duplicate-import options are a licensed feature: on an unlicensed database
        // (PluginAllowed refuses) the menu does not offer them and duplicates are skipped. Behind
        // that answer, the options command stores the chosen fields in the plug-in's integration
        // record, and a duplicate client then gets those fields from the file.
        [Fact]
        public void DuplicateImportOptions()
        {
            // Unlicensed, the options command is not in the menu, though the tests below still run
            // it directly.
            Assert.DoesNotContain(plugin.SingleObjectMenuOptions(RootObjectTypes.Nothing, null), m => m.CommandKey == "OPTIONS");
            Client c = NewClient("Dupe " + u);
            string f = WriteCsv("dupe.csv", ClientHeader, ClientRow(c.Name, "Capital City", "555-0199", ""));
            // With no options in effect, a row naming an existing client is skipped and nothing
            // else is counted.
            Has(Import("MAIN_CLIENTS", f), "Added 0, updated 0, skipped 1, errors 0");

            // The plug-in's Util class is reached by reflection for its static IntegrationID,
            // LicensedMode and Options fields.
            Type util = plugin.GetType().Assembly.GetType("GarroNex.PlugIn.ImportExportCSV.Util", true);
            WithDialogs(() => plugin.CommandSelectedForSingleObject("OPTIONS", RootObjectTypes.Nothing, null), d =>
            {
                // The options dialog edits a settings object through a PropertyGrid; the property
                // is set on that object directly, and OK stores it.
                object o = All(d).OfType<PropertyGrid>().Single().SelectedObject;
                o.GetType().GetProperty("ClientPhoneNumbers").SetValue(o, true, null);
                ((Button)All(d).First(x => x.Text == "OK")).PerformClick();
            });
            // The chosen option is stored as XML in the plug-in's integration record.
            Assert.Contains("<ClientPhoneNumbers>true</ClientPhoneNumbers>", Integration.GetItem((Guid)util.GetField("IntegrationID").GetValue(null)).AIObject.ToString());

            // LicensedMode is forced on only for the next import and reset in finally, because the
            // plug-in instance and its static fields are shared with every other test.
            util.GetField("LicensedMode").SetValue(null, true);
            try { Has(Import("MAIN_CLIENTS", f), "Added 0, updated 1, skipped 0, errors 0"); }
            finally { util.GetField("LicensedMode").SetValue(null, false); }
            Client d2 = Client.GetItemNoMRU(c.ID);
            Assert.Equal("555-0199", d2.Phone1);
            // Only the chosen field is taken from the file: Phone1 becomes 555-0199, while the
            // city stays Springfield even though the file says Capital City.
            Assert.Equal("Springfield", d2.MailToAddress.City);
        }

        // A rate field chosen in the options is read back from the integration record when the
        // options are next loaded (a new start of the program), so a duplicate rate gets it.
        [Fact]
        public void DuplicateRateOptionsKeptInTheRecord()
        {
            string a = "Kept " + u;
            Has(Import("MAIN_RATES", WriteCsv("r1.csv", "Name,Description,AccountNumber,Cost,Charge", Csv(a, "", "", "1", "2"))), "Added 1");
            Type util = plugin.GetType().Assembly.GetType("GarroNex.PlugIn.ImportExportCSV.Util", true);
            WithDialogs(() => plugin.CommandSelectedForSingleObject("OPTIONS", RootObjectTypes.Nothing, null), d =>
            {
                object o = All(d).OfType<PropertyGrid>().Single().SelectedObject;
                o.GetType().GetProperty("RateCharge").SetValue(o, true, null);
                ((Button)All(d).First(x => x.Text == "OK")).PerformClick();
            });
            // Clearing the cached Options makes the next import load them again from the
            // integration record, which is what this test checks.
            util.GetField("Options").SetValue(null, null);
            util.GetField("LicensedMode").SetValue(null, true);
            try { Has(Import("MAIN_RATES", WriteCsv("r2.csv", "Name,Description,AccountNumber,Cost,Charge", Csv(a, "", "", "1", "7.5"))), "Added 0, updated 1"); }
            finally { util.GetField("LicensedMode").SetValue(null, false); }
            // The duplicate row's charge of 7.5 replaced the first import's 2, so the option was
            // read back.
            Assert.Equal(7.5m, Rates.GetItems(false)[a].Charge);
        }

        [Fact]
        public void ExportSelectedClients()
        {
            Client a = NewClient("Export one, " + u);
            Client b = NewClient("Export two " + u);
            NewClient("Not selected " + u);
            string file = Path.Combine(dir, "clients-out.csv");
            // Only the two IDs passed are exported; the third client is there to show that
            // unselected records stay out.
            WithDialogs(() => plugin.CommandSelectedForList("EXPORT_SELECTED", RootObjectTypes.Client, new List<Guid> { a.ID, b.ID }, null), SaveAs(file));

            string[] lines = ReadLines(file);
            Assert.Equal(3, lines.Length);
            Assert.Equal(ClientHeader, lines[0]);
            // A name with a comma is written quoted, while the one without is written bare.
            Assert.StartsWith("\"Export one, " + u + "\",", lines[1]);
            Assert.Contains("Springfield", lines[1]);
            // Doubled quotes inside a quoted field, as in the Csv helper.
            Assert.Contains("\"Note with \"\"quotes\"\", and a comma\"", lines[1]);
            Assert.StartsWith("Export two " + u + ",", lines[2]);
            Assert.DoesNotContain(lines, l => l.Contains("Not selected"));
        }

        [Fact]
        public void ExportSinglePart()
        {
            Part p = Part.NewItem();
            p.PartNumber = "EX-" + u;
            p.Name = "Gasket, round";
            p.Cost = 2.25m;
            p.Retail = 4.5m;
            p = (Part)p.Save();
            string file = Path.Combine(dir, "part-out.csv");
            WithDialogs(() => plugin.CommandSelectedForSingleObject("EXPORT_SELECTED", RootObjectTypes.Part, p), SaveAs(file));

            string[] lines = ReadLines(file);
            Assert.Equal(2, lines.Length);
            Assert.StartsWith("Name,Number,UnitOfMeasure,Cost,Retail,", lines[0]);
            string start = "\"Gasket, round\",EX-" + u + ",";
            Assert.StartsWith(start, lines[1]);
            // Splitting on commas after the known start is possible because the fields up to
            // Retail hold no commas. rest[0] is UnitOfMeasure, rest[1] Cost and rest[2] Retail.
            string[] rest = lines[1].Substring(start.Length).Split(',');
            // Parsed with the invariant culture, so the export is expected to write a period as
            // the decimal point.
            Assert.Equal(2.25m, decimal.Parse(rest[1], System.Globalization.CultureInfo.InvariantCulture));
            Assert.Equal(4.5m, decimal.Parse(rest[2], System.Globalization.CultureInfo.InvariantCulture));
        }

        [Fact]
        public void ExportSelectedUnits()
        {
            Client owner = NewClient("Owner " + u);
            Unit unit = Unit.NewItem();
            unit.Serial = "EXU-" + u;
            unit.ClientID = owner.ID;
            unit.Description = "Boiler, gas";
            unit = (Unit)unit.Save();
            string file = Path.Combine(dir, "units-out.csv");
            WithDialogs(() => plugin.CommandSelectedForList("EXPORT_SELECTED", RootObjectTypes.Unit, new List<Guid> { unit.ID }, null), SaveAs(file));

            string[] lines = ReadLines(file);
            Assert.Equal(2, lines.Length);
            Assert.StartsWith("Serial,Client,UnitModel,", lines[0]);
            // The Client column holds the owner's name rather than its ID.
            Assert.StartsWith("EXU-" + u + ",Owner " + u + ",", lines[1]);
            Assert.Contains("\"Boiler, gas\"", lines[1]);
        }
    }
}
