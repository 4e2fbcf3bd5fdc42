// Stand-in for QBSessionManager of Interop.QBFC7 (QuickBooks desktop's request/response SDK), written
// from the calls of GarroNex.PlugIn.QBI. QuickBooks itself cannot be had: the session manager talks
// to QBCompany, an in-memory company file that keeps what it is sent (customers, vendors, items,
// accounts, classes, terms, templates, invoices) and answers queries from it. Tests reach it through
// QBSessionManager.Company (replace it to start afresh; Add preloads lists that the plug-in only reads).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Runtime.InteropServices;

namespace Interop.QBFC7
{
    public class QBSessionManager
    {
        /// <summary>The company file every session opens.</summary>
        public static QBCompany Company = new QBCompany();

        bool connected, session;

        static COMException Fail(string message) { return new COMException(message, unchecked((int)0x80040400)); }

        public void OpenConnection(string appID, string appName) { OpenConnection2(appID, appName, ENConnectionType.ctLocalQBD); }

        /// <summary>
        /// The connection type is accepted but ignored, so every connection behaves as a local one;
        /// the SDK uses it to choose how QuickBooks is reached, such as locally, remotely or by
        /// launching its user interface.
        /// </summary>
        public void OpenConnection2(string appID, string appName, ENConnectionType connType)
        {
            if (connected) throw Fail("The connection is already open.");
            if (string.IsNullOrEmpty(appName)) throw Fail("The application name may not be empty.");
            connected = true;
        }

        /// <summary>
        /// The open mode is ignored here, whereas the SDK passes it on so QuickBooks opens the file
        /// single-user, multi-user or in whichever mode it can.
        /// </summary>
        public void BeginSession(string qbFile, ENOpenMode reqFileMode)
        {
            if (!connected) throw Fail("BeginSession needs an open connection.");
            if (session) throw Fail("A session is already open.");
            if (!string.IsNullOrEmpty(qbFile) && !string.Equals(qbFile, Company.CompanyFile, StringComparison.OrdinalIgnoreCase))
                throw new COMException("Could not open the company file " + qbFile + ".", -2147220472);
            session = true;
        }

        public void EndSession()
        {
            if (!session) throw Fail("No session is open.");
            session = false;
        }

        public void CloseConnection() { session = false; connected = false; }

        public string[] QBXMLVersionsForSession
        {
            get { if (!session) throw Fail("No session is open."); return (string[])Company.QBXMLVersions.Clone(); }
        }

        public string GetCurrentCompanyFileName()
        {
            if (!session) throw Fail("No session is open.");
            return Company.CompanyFile;
        }

        /// <summary>
        /// The country argument is ignored here; the SDK uses it to pick the country edition of
        /// qbXML that the request is built for.
        /// </summary>
        public IMsgSetRequest CreateMsgSetRequest(string country, short qbXMLMajorVersion, short qbXMLMinorVersion)
        {
            Dictionary<string, object> data = new Dictionary<string, object>();
            data[QBMsgSet.Key] = new QBMsgSet { Version = qbXMLMajorVersion + "." + qbXMLMinorVersion };
            return QBView.Make<IMsgSetRequest>(data, false);
        }

        public IMsgSetResponse DoRequests(IMsgSetRequest request)
        {
            if (!session) throw Fail("DoRequests needs an open session.");
            QBView view = QBView.Of(request);
            Dictionary<string, object> data = (Dictionary<string, object>)view.Data;
            QBMsgSet set = (QBMsgSet)data[QBMsgSet.Key];
            if (!Company.QBXMLVersions.Contains(set.Version))
                throw Fail("This company file does not support qbXML version " + set.Version + ".");
            ENRqOnError onError = ENRqOnError.roeStop;
            object attributes;
            if (data.TryGetValue("Attributes", out attributes) && ((Dictionary<string, object>)attributes).ContainsKey("OnError"))
                onError = (ENRqOnError)((Dictionary<string, object>)attributes)["OnError"];
            return Company.Process(set, onError);
        }
    }

    public class QBSessionManagerClass : QBSessionManager { }

    /// <summary>The requests of one message set, in order.</summary>
    internal sealed class QBMsgSet
    {
        internal const string Key = "#msgset";
        internal string Version;
        internal readonly List<KeyValuePair<string, Dictionary<string, object>>> Requests = new List<KeyValuePair<string, Dictionary<string, object>>>();

        internal object Append(string kind, Type type)
        {
            Dictionary<string, object> rq = new Dictionary<string, object>();
            Requests.Add(new KeyValuePair<string, Dictionary<string, object>>(kind, rq));
            return QBView.Make(type, rq, false);
        }
    }

    /// <summary>
    /// An in-memory QuickBooks company file. Each list (Customer, Vendor, ItemService, ItemInventory,
    /// ItemNonInventory, ItemOtherCharge, ItemInventoryAssembly, Account, Class, Template, StandardTerms,
    /// DateDrivenTerms, Invoice) holds its records as the elements they were added with, plus ListID (TxnID
    /// for invoices), EditSequence, TimeCreated, TimeModified, IsActive and FullName set here.
    /// </summary>
    public sealed class QBCompany
    {
        static readonly string[] ItemLists = { "ItemService", "ItemInventory", "ItemNonInventory", "ItemOtherCharge", "ItemInventoryAssembly" };
        static readonly string[] TermsLists = { "StandardTerms", "DateDrivenTerms" };
        static readonly string[] NameLists = { "Customer", "Vendor" };

        readonly Dictionary<string, List<Dictionary<string, object>>> lists = new Dictionary<string, List<Dictionary<string, object>>>();
        int lastID, lastRefNumber;

        public string CompanyFile = "";
        public string CompanyName = "";
        /// <summary>The qbXML versions this company file accepts (those of the SDK 7.0 interop).</summary>
        public string[] QBXMLVersions = { "1.0", "1.1", "2.0", "2.1", "3.0", "4.0", "4.1", "5.0", "6.0", "7.0" };

        /// <summary>
        /// Adds a record to a list as an add request would, e.g. Add("Template", "Name", "Invoice B",
        /// "TemplateType", ENTemplateType.ttInvoice); nested members by dotted path
        /// ("ORSalesPurchase.SalesOrPurchase.ORPrice.Price", 40.0). Returns the new ListID.
        /// </summary>
        public string Add(string list, params object[] pathsAndValues)
        {
            Dictionary<string, object> rq = new Dictionary<string, object>();
            for (int i = 0; i + 1 < pathsAndValues.Length; i += 2)
            {
                string[] path = ((string)pathsAndValues[i]).Split('.');
                Dictionary<string, object> e = rq;
                for (int p = 0; p < path.Length - 1; p++)
                {
                    object child;
                    if (!e.TryGetValue(path[p], out child))
                        e[path[p]] = child = new Dictionary<string, object>();
                    e = (Dictionary<string, object>)child;
                }
                e[path[path.Length - 1]] = pathsAndValues[i + 1];
            }
            Dictionary<string, object> rs = Run(list + "Add", rq);
            if ((int)rs["StatusCode"] != 0)
                throw new InvalidOperationException((string)rs["StatusMessage"]);
            Dictionary<string, object> rec = Records(list).Last();
            return (string)(rec.ContainsKey("ListID") ? rec["ListID"] : rec["TxnID"]);
        }

        /// <summary>The records of a list as they are kept (read them, don't change them).</summary>
        public List<Dictionary<string, object>> Records(string list)
        {
            List<Dictionary<string, object>> l;
            if (!lists.TryGetValue(list, out l))
                lists[list] = l = new List<Dictionary<string, object>>();
            return l;
        }

        internal IMsgSetResponse Process(QBMsgSet set, ENRqOnError onError)
        {
            List<object> responses = new List<object>();
            lock (this)
            {
                foreach (KeyValuePair<string, Dictionary<string, object>> rq in set.Requests)
                {
                    Dictionary<string, object> rs = Run(rq.Key, rq.Value);
                    responses.Add(rs);
                    if ((string)rs["StatusSeverity"] == "Error" && onError != ENRqOnError.roeContinue)
                        break;
                }
            }
            Dictionary<string, object> msg = new Dictionary<string, object>();
            msg["ResponseList"] = responses;
            return QBView.Make<IMsgSetResponse>(msg, true);
        }

        static Dictionary<string, object> Status(int code, string severity, string message, object detail)
        {
            return new Dictionary<string, object> { { "StatusCode", code }, { "StatusSeverity", severity }, { "StatusMessage", message }, { "Detail", detail } };
        }

        static Dictionary<string, object> Error(int code, string message) { return Status(code, "Error", message, null); }

        static Type RetType(string name) { return typeof(QBCompany).Assembly.GetType("Interop.QBFC7.I" + name, true); }

        Dictionary<string, object> Run(string kind, Dictionary<string, object> rq)
        {
            if (kind.EndsWith("Query"))
                return Query(kind.Substring(0, kind.Length - 5), rq);
            string list = kind.Substring(0, kind.Length - 3);
            bool isTxn = list == "Invoice";
            string idKey = isTxn ? "TxnID" : "ListID";
            Dictionary<string, object> rec;
            string problem = ResolveRefs(rq, kind);
            if (problem != null)
                return Error(3140, problem);
            if (kind.EndsWith("Add"))
            {
                string name = rq.ContainsKey("Name") ? Convert.ToString(rq["Name"]) : null;
                if (name != null && FindByName(list, name) != null)
                    return Error(3100, "The name \"" + name + "\" of the list element is already in use.");
                // The record copies the add request's own elements, so a returned invoice keeps
                // its lines under ORInvoiceLineAddList. QuickBooks returns them as
                // ORInvoiceLineRetList, and reading that member from a returned invoice here gives
                // null.
                rec = Clone(rq);
                rec[idKey] = (++lastID).ToString("X") + "-" + DateTime.Now.Ticks.ToString(CultureInfo.InvariantCulture).Substring(0, 10);
                rec["TimeCreated"] = DateTime.Now;
                if (name != null)
                    rec["FullName"] = name;
                if (!isTxn && !rec.ContainsKey("IsActive"))
                    rec["IsActive"] = true;
                if (isTxn)
                {
                    if (!rec.ContainsKey("RefNumber"))
                        rec["RefNumber"] = (++lastRefNumber).ToString(CultureInfo.InvariantCulture);
                    rec["TxnNumber"] = lastID;
                }
                Records(list).Add(rec);
            }
            else
            {
                string id = rq.ContainsKey(idKey) ? Convert.ToString(rq[idKey]) : "";
                rec = Records(list).FirstOrDefault(r => (string)r[idKey] == id);
                if (rec == null)
                    return Error(3120, "Object \"" + id + "\" specified in the request cannot be found.");
                if (!rq.ContainsKey("EditSequence") || Convert.ToString(rq["EditSequence"]) != (string)rec["EditSequence"])
                    return Error(3200, "The provided edit sequence \"" + (rq.ContainsKey("EditSequence") ? rq["EditSequence"] : "") + "\" is out-of-date.");
                if (rq.ContainsKey("Name"))
                {
                    Dictionary<string, object> other = FindByName(list, Convert.ToString(rq["Name"]));
                    if (other != null && other != rec)
                        return Error(3100, "The name \"" + rq["Name"] + "\" of the list element is already in use.");
                    rec["FullName"] = rq["Name"];
                }
                Merge(rq, rec);
            }
            rec["EditSequence"] = lastID++.ToString(CultureInfo.InvariantCulture);
            rec["TimeModified"] = DateTime.Now;
            if (isTxn)
                Total(rec);
            return Status(0, "Info", "Status OK", QBView.Make(RetType(list + "Ret"), Clone(rec), true));
        }

        Dictionary<string, object> Query(string what, Dictionary<string, object> rq)
        {
            List<object> found = new List<object>();
            Type listType;
            if (what == "Company")
            {
                Dictionary<string, object> info = new Dictionary<string, object>();
                if (!string.IsNullOrEmpty(CompanyName))
                    info["CompanyName"] = CompanyName;
                return Status(0, "Info", "Status OK", QBView.Make<ICompanyRet>(info, true));
            }
            if (what == "Item" || what == "Terms")
            {
                foreach (string list in what == "Item" ? ItemLists : TermsLists)
                    foreach (Dictionary<string, object> r in Select(list, rq))
                    {
                        Dictionary<string, object> or = new Dictionary<string, object>();
                        if (what == "Item")
                            or["ortype"] = Enum.Parse(typeof(ENORItemRet), "orir" + list + "Ret");
                        or[list + "Ret"] = r;
                        found.Add(or);
                    }
                listType = RetType("OR" + what + "RetList");
            }
            else
            {
                found.AddRange(Select(what, rq));
                listType = RetType(what + "RetList");
            }
            if (found.Count == 0)
                return Status(1, "Info", "A query request did not find a matching object in QuickBooks", null);
            return Status(0, "Info", "Status OK", QBView.Make(listType, found, true));
        }

        // The records of one list that a query's ListIDList or filters pick, as copies (only the
        // elements of IncludeRetElementList when it is given).
        IEnumerable<Dictionary<string, object>> Select(string list, Dictionary<string, object> rq)
        {
            Dictionary<string, object> orQuery = rq.Where(p => p.Key.StartsWith("OR") && p.Key.EndsWith("Query")).Select(p => p.Value).FirstOrDefault() as Dictionary<string, object>;
            Dictionary<string, object> filter = orQuery == null ? null : orQuery.Where(p => p.Key.EndsWith("Filter")).Select(p => p.Value).FirstOrDefault() as Dictionary<string, object>;
            List<object> ids = orQuery != null && orQuery.ContainsKey("ListIDList") ? (List<object>)orQuery["ListIDList"] : null;
            List<object> include = rq.ContainsKey("IncludeRetElementList") ? (List<object>)rq["IncludeRetElementList"] : null;
            ENActiveStatus active = filter != null && filter.ContainsKey("ActiveStatus") ? (ENActiveStatus)filter["ActiveStatus"] : ENActiveStatus.asActiveOnly;
            Dictionary<string, object> range = Path(filter, "ORNameFilter", "NameRangeFilter");
            string from = range != null && range.ContainsKey("FromName") ? (string)range["FromName"] : null;
            string to = range != null && range.ContainsKey("ToName") ? (string)range["ToName"] : null;
            foreach (Dictionary<string, object> r in Records(list))
            {
                string name = r.ContainsKey("FullName") ? (string)r["FullName"] : "";
                if (ids != null && ids.Count > 0)
                {
                    if (!ids.Contains(r["ListID"]))
                        continue;
                }
                else
                {
                    bool isActive = !r.ContainsKey("IsActive") || Convert.ToBoolean(r["IsActive"]);
                    if ((active == ENActiveStatus.asActiveOnly && !isActive) || (active == ENActiveStatus.asInactiveOnly && isActive))
                        continue;
                    if (from != null && string.CompareOrdinal(name, from) < 0)
                        continue;
                    if (to != null && string.CompareOrdinal(name, to) > 0 && !name.StartsWith(to, StringComparison.Ordinal))
                        continue;
                }
                Dictionary<string, object> copy = Clone(r);
                if (include != null && include.Count > 0)
                    foreach (string k in copy.Keys.ToList())
                        if (!include.Contains(k))
                            copy.Remove(k);
                yield return copy;
            }
        }

        static Dictionary<string, object> Path(Dictionary<string, object> e, params string[] names)
        {
            foreach (string n in names)
            {
                object child;
                if (e == null || !e.TryGetValue(n, out child))
                    return null;
                e = child as Dictionary<string, object>;
            }
            return e;
        }

        // Names are unique within a list; the item lists share one, so do the terms lists and the
        // name lists (customers and vendors).
        Dictionary<string, object> FindByName(string list, string name)
        {
            // QuickBooks also keeps employees and other names in the same unique name list as
            // customers and vendors; this stub checks only customers and vendors.
            IEnumerable<string> scope = ItemLists.Contains(list) ? ItemLists : TermsLists.Contains(list) ? TermsLists : NameLists.Contains(list) ? NameLists : new[] { list };
            return scope.SelectMany(l => Records(l)).FirstOrDefault(r => r.ContainsKey("FullName") && string.Equals((string)r["FullName"], name, StringComparison.OrdinalIgnoreCase));
        }

        // Every xxxRef of a request must name an existing record; its ListID and FullName are filled in.
        // A ref whose ListID was set empty counts as not given.
        string ResolveRefs(Dictionary<string, object> e, string kind)
        {
            foreach (KeyValuePair<string, object> p in e.ToList())
            {
                Dictionary<string, object> child = p.Value as Dictionary<string, object>;
                if (p.Value is List<object>)
                {
                    foreach (Dictionary<string, object> item in ((List<object>)p.Value).OfType<Dictionary<string, object>>())
                    {
                        string s = ResolveRefs(item, kind);
                        if (s != null) return s;
                    }
                }
                else if (child != null && p.Key.EndsWith("Ref"))
                {
                    string id = child.ContainsKey("ListID") ? Convert.ToString(child["ListID"]) : null;
                    string name = child.ContainsKey("FullName") ? Convert.ToString(child["FullName"]) : null;
                    if (string.IsNullOrEmpty(id) && string.IsNullOrEmpty(name))
                    {
                        e.Remove(p.Key);
                        continue;
                    }
                    Dictionary<string, object> target = lists.Values.SelectMany(l => l).FirstOrDefault(r =>
                        r.ContainsKey("ListID") && (string.IsNullOrEmpty(id) ? (string)r["FullName"] == name : (string)r["ListID"] == id));
                    if (target == null)
                        return "There is an invalid reference to QuickBooks " + p.Key.Substring(0, p.Key.Length - 3) + " \"" + (id ?? name) + "\" in the " + kind + ".";
                    child["ListID"] = target["ListID"];
                    if (target.ContainsKey("FullName"))
                        child["FullName"] = target["FullName"];
                }
                else if (child != null)
                {
                    string s = ResolveRefs(child, kind);
                    if (s != null) return s;
                }
            }
            return null;
        }

        // A mod sets only the members it carries; its elements are named as the record's with "Mod" after.
        static void Merge(Dictionary<string, object> mod, Dictionary<string, object> rec)
        {
            foreach (KeyValuePair<string, object> p in mod)
            {
                if (p.Key == "ListID" || p.Key == "TxnID" || p.Key == "EditSequence")
                    continue;
                string k = p.Value is Dictionary<string, object> && p.Key.EndsWith("Mod") ? p.Key.Substring(0, p.Key.Length - 3) : p.Key;
                object old;
                if (p.Value is Dictionary<string, object> && rec.TryGetValue(k, out old) && old is Dictionary<string, object>)
                    Merge((Dictionary<string, object>)p.Value, (Dictionary<string, object>)old);
                else
                    rec[k] = CloneValue(p.Value);
            }
        }

        // Line amounts (quantity times rate where no amount was given) and the invoice's subtotal.
        static void Total(Dictionary<string, object> invoice)
        {
            // Only Subtotal is worked out here; no sales tax, total or balance remaining is set.
            // QuickBooks returns those on an invoice as well.
            double subtotal = 0;
            object lines;
            if (invoice.TryGetValue("ORInvoiceLineAddList", out lines))
                foreach (Dictionary<string, object> or in ((List<object>)lines).OfType<Dictionary<string, object>>())
                {
                    Dictionary<string, object> line = Path(or, "InvoiceLineAdd");
                    if (line == null)
                        continue;
                    Dictionary<string, object> rate = Path(line, "ORRatePriceLevel");
                    if (!line.ContainsKey("Amount") && rate != null && rate.ContainsKey("Rate"))
                        line["Amount"] = Math.Round((line.ContainsKey("Quantity") ? Convert.ToDouble(line["Quantity"]) : 1) * Convert.ToDouble(rate["Rate"]), 2);
                    if (line.ContainsKey("Amount"))
                        subtotal += Convert.ToDouble(line["Amount"]);
                }
            invoice["Subtotal"] = subtotal;
        }

        static Dictionary<string, object> Clone(Dictionary<string, object> e)
        {
            Dictionary<string, object> c = new Dictionary<string, object>();
            foreach (KeyValuePair<string, object> p in e)
                if (!p.Key.StartsWith("#"))
                    c[p.Key] = CloneValue(p.Value);
            return c;
        }

        static object CloneValue(object v)
        {
            if (v is Dictionary<string, object>)
                return Clone((Dictionary<string, object>)v);
            if (v is List<object>)
                return ((List<object>)v).Select(CloneValue).ToList();
            return v;
        }
    }
}
