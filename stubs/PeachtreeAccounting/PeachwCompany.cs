// Stand-in for the company data and the import/export objects of the Peachtree accounting program's
// COM automation (PeachtreeAccounting), written from the calls of GarroNex.PlugIn.PTI. A record is a
// set of field ids with their values (several values for a field of repeated lines); the layouts say
// where each field id stands in the program's XML files. Fields whose element the plug-in names in plain
// text sit there; every other field is written as Field<id>.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Xml;

namespace PeachtreeAccounting
{
    /// <summary>An open company: its lists and journal, kept in memory.</summary>
    public class PeachwCompany
    {
        public bool IsOpen = true;
        public string Name = "Company";
        public string GUID = Guid.NewGuid().ToString("B").ToUpperInvariant();
        public string Path = System.IO.Path.GetTempPath();
        public string ProductVersion = typeof(PeachwCompany).Assembly.GetName().Version.ToString();

        readonly Dictionary<PeachwIEObj, List<Dictionary<int, string[]>>> data = new Dictionary<PeachwIEObj, List<Dictionary<int, string[]>>>();

        public List<Dictionary<int, string[]>> Records(PeachwIEObj obj)
        {
            List<Dictionary<int, string[]>> l;
            if (!data.TryGetValue(obj, out l)) data[obj] = l = new List<Dictionary<int, string[]>>();
            return l;
        }

        /// <summary>The list record whose ID (field 0) is id, or null.</summary>
        public Dictionary<int, string[]> Find(PeachwIEObj obj, string id)
        {
            return Records(obj).FirstOrDefault(r => r.ContainsKey(0) && string.Equals(r[0][0], id, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>Adds a record from pairs of field id and value (a string, or a string[] for repeated lines).</summary>
        public Dictionary<int, string[]> Add(PeachwIEObj obj, params object[] fieldsAndValues)
        {
            Dictionary<int, string[]> r = new Dictionary<int, string[]>();
            for (int i = 0; i + 1 < fieldsAndValues.Length; i += 2)
                r[(int)fieldsAndValues[i]] = fieldsAndValues[i + 1] as string[] ?? new[] { Convert.ToString(fieldsAndValues[i + 1]) };
            Records(obj).Add(r);
            return r;
        }
    }

    /// <summary>Where an object's records and fields stand in the XML files.</summary>
    internal class PeachwLayout
    {
        public string Root, Record;
        public bool Keyed = true;   // list records are found by their ID (field 0); journal entries are added
        public Dictionary<int, string> Paths = new Dictionary<int, string>();

        public string PathOf(int field) { string p; return Paths.TryGetValue(field, out p) ? p : "Field" + field; }

        static PeachwLayout Make(string root, string record, string paths)
        {
            PeachwLayout l = new PeachwLayout { Root = root, Record = record };
            foreach (string p in paths.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
                l.Paths[int.Parse(p.Substring(0, p.IndexOf('=')))] = p.Substring(p.IndexOf('=') + 1);
            return l;
        }

        public static PeachwLayout For(PeachwIEObj obj)
        {
            switch (obj)
            {
                case PeachwIEObj.peachwIEObjCustomerList:
                    return Make("PqDataFile", "CUSTOMER_payee__DN", "5=CUSTOMER_payee/address1;6=CUSTOMER_payee/address2;7=CUSTOMER_payee/city;8=CUSTOMER_payee/state;9=CUSTOMER_payee/zip;10=CUSTOMER_payee/country;314=CUSTOMER_payee/acctno");
                case PeachwIEObj.peachwIEObjVendorList:
                    return Make("PqDataFile", "VENDOR_payee__DN", "134=VENDOR_payee/address1;135=VENDOR_payee/address2;136=VENDOR_payee/city;137=VENDOR_payee/state;138=VENDOR_payee/zip;139=VENDOR_payee/country;17=VENDOR_payee/acctno");
                case PeachwIEObj.peachwIEObjInventoryItemsList:
                    return Make("PqDataFile", "Item", "7=PEACHWITEM_CLASS/Peachtree_PriceSchedLink[@key='1']/Price");
                case PeachwIEObj.peachwIEObjSalesTaxAuthorities:
                    return Make("PqDataFile", "SALESTAXAUTHORITY_AUTHORITY__DN", "");
                case PeachwIEObj.peachwIEObjSalesTaxCodes:
                    return Make("PqDataFile", "TAXITEM_INDEX__DN", "2=Authorities/Authority*/ID");
                case PeachwIEObj.peachwIEObjSalesJournal:
                    PeachwLayout j = Make("PqRqDataFile", "Receivables", "0=CustomerID;2=sostinvoicenums;3=InvoiceDate;23=GLAcctToDebitID;15=sInvoiceRefNum;51=sMemo");
                    j.Keyed = false;
                    foreach (int f in new[] { 58, 36, 37, 38, 39, 40, 41, 42, 76, 47 })
                        j.Paths[f] = "SalesLines/SalesLine*/Field" + f;
                    j.Paths[58] = "SalesLines/SalesLine*/InvoiceNum";
                    j.Paths[36] = "SalesLines/SalesLine*/iCounter";
                    j.Paths[38] = "SalesLines/SalesLine*/sItemNum";
                    j.Paths[40] = "SalesLines/SalesLine*/sLinkToAccount";
                    j.Paths[41] = "SalesLines/SalesLine*/dUnitPrice";
                    return j;
                case PeachwIEObj.peachwIEObjChartOfAccounts:
                    return Make("PqDataFile", "Account", "");
                default:
                    return Make("PqDataFile", "ItemTaxType", "");
            }
        }

        // A path step: an element name, optionally [@attr='value'], optionally * (one element per value).
        static readonly Regex Step = new Regex(@"^(?<name>[^\[*]+)(\[@(?<attr>\w+)='(?<val>[^']*)'\])?(?<rep>\*)?$");

        /// <summary>The field's values in a record element, or null when the field is absent.</summary>
        public static string[] Read(XmlElement rec, string path)
        {
            int star = path.IndexOf('*');
            if (star < 0)
            {
                XmlNode n = rec.SelectSingleNode(path);
                return n == null ? null : new[] { n.InnerText };
            }
            string rest = path.Substring(star + 1).TrimStart('/');
            XmlNodeList lines = rec.SelectNodes(path.Substring(0, star));
            if (lines.Count == 0) return null;
            return lines.Cast<XmlNode>().Select(l => rest == "" ? l.InnerText : (l.SelectSingleNode(rest) == null ? "" : l.SelectSingleNode(rest).InnerText)).ToArray();
        }

        /// <summary>Writes the field's values into a record element (value i into repeated element i).</summary>
        public static void Write(XmlElement rec, string path, string[] values)
        {
            for (int i = 0; i < values.Length; i++)
            {
                if (values[i] == null || (values.Length > 1 && values[i] == "")) continue;
                XmlElement at = rec;
                foreach (string s in path.Split('/'))
                {
                    Match m = Step.Match(s);
                    string name = m.Groups["name"].Value, attr = m.Groups["attr"].Value, val = m.Groups["val"].Value;
                    List<XmlElement> same = at.ChildNodes.OfType<XmlElement>().Where(e => e.Name == name && (attr == "" || e.GetAttribute(attr) == val)).ToList();
                    int want = m.Groups["rep"].Success ? i : 0;
                    while (same.Count <= want)
                    {
                        XmlElement e = at.OwnerDocument.CreateElement(name);
                        if (attr != "") e.SetAttribute(attr, val);
                        at.AppendChild(e);
                        same.Add(e);
                    }
                    at = same[want];
                }
                at.InnerText = values[i];
            }
        }
    }

    /// <summary>The exporter and importer of one object type (IExport, IImport2).</summary>
    internal class PeachwIE : IExport, IImport2
    {
        readonly PeachwCompany company;
        readonly PeachwIEObj obj;
        readonly PeachwLayout layout;
        readonly List<int> fields = new List<int>();
        string filename;

        public PeachwIE(PeachwCompany company, PeachwIEObj obj)
        {
            this.company = company; this.obj = obj; layout = PeachwLayout.For(obj);
        }

        static COMException Fail(string message) { return new COMException(message, unchecked((int)0x80004005)); }

        public void ClearExportFieldList() { fields.Clear(); }
        public void AddToExportFieldList(int field) { if (!fields.Contains(field)) fields.Add(field); }
        public void ClearImportFieldList() { fields.Clear(); }
        public void AddToImportFieldList(int field) { if (!fields.Contains(field)) fields.Add(field); }
        public void SetFileType(PeachwIEFileType type) { }
        public void SetFilename(string filename) { this.filename = filename; }

        public void Export()
        {
            if (string.IsNullOrEmpty(filename)) throw Fail("No file name was set for the export.");
            if (fields.Count == 0) throw Fail("The export field list is empty.");
            XmlDocument doc = new XmlDocument();
            doc.AppendChild(doc.CreateXmlDeclaration("1.0", "UTF-8", null));
            XmlElement root = doc.CreateElement(layout.Root);
            root.SetAttribute("FileVersion", "2.1");
            doc.AppendChild(root);
            foreach (Dictionary<int, string[]> r in company.Records(obj))
            {
                XmlElement rec = doc.CreateElement(layout.Record);
                root.AppendChild(rec);
                foreach (int f in fields)
                    if (r.ContainsKey(f)) PeachwLayout.Write(rec, layout.PathOf(f), r[f]);
            }
            doc.Save(filename);
        }

        public void Import()
        {
            if (string.IsNullOrEmpty(filename)) throw Fail("No file name was set for the import.");
            XmlDocument doc = new XmlDocument();
            doc.XmlResolver = null;
            try { doc.Load(filename); }
            catch (Exception ex) { throw Fail("The import file " + filename + " could not be read: " + ex.Message); }

            foreach (XmlElement rec in doc.GetElementsByTagName(layout.Record).OfType<XmlElement>().ToList())
            {
                Dictionary<int, string[]> r;
                if (layout.Keyed)
                {
                    string[] id = PeachwLayout.Read(rec, layout.PathOf(0));
                    if (id == null || id[0].Trim() == "") throw Fail("A record of " + filename + " has no ID.");
                    r = company.Find(obj, id[0].Trim()) ?? company.Add(obj, 0, id[0].Trim());
                }
                else
                {
                    string[] customer = PeachwLayout.Read(rec, layout.PathOf(0));
                    if (customer == null || company.Find(PeachwIEObj.peachwIEObjCustomerList, customer[0]) == null)
                        throw Fail("The customer ID " + (customer == null ? "" : customer[0]) + " does not exist.");
                    r = company.Add(obj);
                }
                foreach (int f in fields)
                {
                    if (layout.Keyed && f == 0) continue;
                    string[] v = PeachwLayout.Read(rec, layout.PathOf(f));
                    if (v != null) r[f] = v;
                }
            }
        }
    }
}
