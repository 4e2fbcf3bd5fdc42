// Part of the stand-in for the QuickBooks Online SDK (Intuit.Ipp), written from the calls in
// GarroNex.PlugIn.QBOI: the in-memory company of one realm. It keeps what it is sent (copies, so the
// caller's objects stay its own), assigns Ids and SyncTokens, applies sparse updates, refuses what the
// service refuses (duplicate names, stale SyncTokens, unknown references) and reads the IDS query
// subset the plug-in sends: SELECT * | fields FROM Entity [WHERE f = 'x' | f IN ('a','b') | f LIKE '%x%'
// | f < > <= >= v [AND …]] [ORDERBY f [ASC|DESC]] [STARTPOSITION n] [MAXRESULTS m].
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Text.RegularExpressions;
using Intuit.Ipp.Data;
using ValidationException = Intuit.Ipp.Exception.ValidationException;

namespace Intuit.Ipp
{
    internal sealed class Company
    {
        // One company per realm for the whole process, so every ServiceContext of a realm sees the same data.
        private static readonly Dictionary<string, Company> realms = new Dictionary<string, Company>();

        private readonly Dictionary<Type, List<IntuitEntity>> tables = new Dictionary<Type, List<IntuitEntity>>();
        private readonly Dictionary<Type, int> lastIds = new Dictionary<Type, int>();
        private int lastDocNumber = 1000;

        /// <summary>
        /// A new realm here holds only a default Preferences record and a CompanyInfo with no
        /// name/value pairs. A real QuickBooks Online company already has its settings, chart of
        /// accounts and other lists, and its data lives on the service, not in this process's
        /// memory.
        /// </summary>
        private Company()
        {
            Store(new Preferences { TaxPrefs = new TaxPrefs(), ProductAndServicesPrefs = new ProductAndServicesPrefs() });
            Store(new CompanyInfo { NameValue = new NameValue[0] });
        }

        internal static Company For(Intuit.Ipp.Core.ServiceContext context)
        {
            if (context == null)
                throw new ArgumentNullException("serviceContext");
            var validator = context.RequestValidator as Intuit.Ipp.Security.OAuth2RequestValidator;
            // Any non-empty access token is accepted here. The token is never checked with
            // Intuit's authorization server, whereas the service refuses an expired or unknown
            // token.
            if (validator == null || string.IsNullOrEmpty(validator.AccessToken))
                throw new Intuit.Ipp.Exception.InvalidTokenException("Unauthorized: no access token");
            if (string.IsNullOrEmpty(context.RealmId))
                throw new Intuit.Ipp.Exception.IdsException("No realm id given", "400", "Intuit.Ipp");
            lock (realms)
            {
                Company c;
                if (!realms.TryGetValue(context.RealmId, out c))
                    realms[context.RealmId] = c = new Company();
                return c;
            }
        }

        #region Add, update, delete, find

        internal T Add<T>(T entity) where T : IntuitEntity
        {
            if (entity == null)
                throw new ArgumentNullException("entity");
            lock (this)
            {
                var rec = (IntuitEntity)Clone(entity);
                rec.sparse = false;
                rec.sparseSpecified = false;
                Check(rec);
                var inv = rec as Invoice;
                if (inv != null && string.IsNullOrEmpty(inv.DocNumber))
                    inv.DocNumber = (++lastDocNumber).ToString(CultureInfo.InvariantCulture);
                Store(rec);
                return (T)Clone(rec);
            }
        }

        internal T Update<T>(T entity) where T : IntuitEntity
        {
            if (entity == null)
                throw new ArgumentNullException("entity");
            lock (this)
            {
                var table = Table(entity.GetType());
                int ix = IndexOf(table, entity);
                IntuitEntity old = table[ix];
                IntuitEntity rec = entity.sparse ? Merge((IntuitEntity)Clone(old), entity) : (IntuitEntity)Clone(entity);
                rec.Id = old.Id;
                rec.sparse = false;
                rec.sparseSpecified = false;
                Check(rec);
                rec.SyncToken = (int.Parse(old.SyncToken, CultureInfo.InvariantCulture) + 1).ToString(CultureInfo.InvariantCulture);
                rec.MetaData = new ModificationMetaData { CreateTime = old.MetaData.CreateTime, LastUpdatedTime = DateTime.Now };
                Totals(rec);
                table[ix] = rec;
                return (T)Clone(rec);
            }
        }

        /// <summary>Transactions are removed; list records are made inactive, as the service does.</summary>
        internal T Delete<T>(T entity) where T : IntuitEntity
        {
            if (entity == null)
                throw new ArgumentNullException("entity");
            lock (this)
            {
                var table = Table(entity.GetType());
                int ix = IndexOf(table, entity);
                IntuitEntity old = table[ix];
                PropertyInfo active = old.GetType().GetProperty("Active");
                if (active == null)
                {
                    table.RemoveAt(ix);
                    return (T)Clone(old);
                }
                active.SetValue(old, false, null);
                old.SyncToken = (int.Parse(old.SyncToken, CultureInfo.InvariantCulture) + 1).ToString(CultureInfo.InvariantCulture);
                old.MetaData.LastUpdatedTime = DateTime.Now;
                return (T)Clone(old);
            }
        }

        internal T FindById<T>(T entity) where T : IntuitEntity
        {
            if (entity == null)
                throw new ArgumentNullException("entity");
            lock (this)
            {
                IntuitEntity rec = Table(entity.GetType()).FirstOrDefault(e => e.Id == entity.Id);
                if (rec == null)
                    throw new ValidationException("Object Not Found: " + entity.GetType().Name + " " + entity.Id, "610");
                return (T)Clone(rec);
            }
        }

        private int IndexOf(List<IntuitEntity> table, IntuitEntity entity)
        {
            int ix = table.FindIndex(e => e.Id == entity.Id);
            if (string.IsNullOrEmpty(entity.Id) || ix < 0)
                throw new ValidationException("Object Not Found: " + entity.GetType().Name + " " + entity.Id, "610");
            if (entity.SyncToken != table[ix].SyncToken)
                throw new ValidationException("Stale Object Error: You and " + entity.GetType().Name + " " + entity.Id + " were working on this at the same time", "5010");
            return ix;
        }

        private void Store(IntuitEntity rec)
        {
            Type t = rec.GetType();
            int id;
            lastIds.TryGetValue(t, out id);
            lastIds[t] = ++id;
            rec.Id = id.ToString(CultureInfo.InvariantCulture);
            rec.SyncToken = "0";
            rec.MetaData = new ModificationMetaData { CreateTime = DateTime.Now, LastUpdatedTime = DateTime.Now };
            Totals(rec);
            Table(t).Add(rec);
        }

        private List<IntuitEntity> Table(Type t)
        {
            List<IntuitEntity> table;
            if (!tables.TryGetValue(t, out table))
                tables[t] = table = new List<IntuitEntity>();
            return table;
        }

        private static void Totals(IntuitEntity rec)
        {
            var inv = rec as Invoice;
            if (inv == null)
                return;
            // TotalAmt is the sum of the sales item line amounts only. The service's total also
            // takes in sales tax and the deduction of discount lines, so a taxed or discounted
            // invoice totals differently in this stub.
            inv.TotalAmt = inv.Line == null ? 0 : inv.Line.Where(l => l != null && l.DetailType == LineDetailTypeEnum.SalesItemLineDetail).Sum(l => l.Amount);
            inv.TotalAmtSpecified = true;
        }

        #endregion

        #region Rules

        private void Check(IntuitEntity rec)
        {
            // Names: required, and unique within the list (customers and vendors share one name space).
            PropertyInfo np = rec.GetType().GetProperty(rec is NameBase ? "DisplayName" : "Name");
            if (np != null)
            {
                string name = (string)np.GetValue(rec, null);
                if (string.IsNullOrWhiteSpace(name))
                    throw new ValidationException("Required param missing, need to supply the required value for the API: " + np.Name, "2020");
                IEnumerable<IntuitEntity> others = rec is NameBase ? Table(typeof(Customer)).Concat(Table(typeof(Vendor))) : Table(rec.GetType());
                if (others.Any(o => !(o.Id == rec.Id && o.GetType() == rec.GetType()) && string.Equals((string)o.GetType().GetProperty(np.Name).GetValue(o, null), name, StringComparison.OrdinalIgnoreCase)))
                    throw new ValidationException("Duplicate Name Exists Error: The name supplied already exists. : " + name, "6240");
            }
            var inv = rec as Invoice;
            if (inv != null && (inv.CustomerRef == null || inv.Line == null || inv.Line.Length == 0))
                throw new ValidationException("Required param missing: an invoice needs CustomerRef and Line", "2020");
            CheckRefs(rec);
        }

        /// <summary>Every reference the record holds must name a record of the company.</summary>
        private void CheckRefs(object o)
        {
            if (o == null || o is string || o.GetType().IsValueType)
                return;
            var arr = o as Array;
            if (arr != null)
            {
                foreach (object x in arr)
                    CheckRefs(x);
                return;
            }
            foreach (PropertyInfo p in Props(o.GetType()))
            {
                object v = p.GetValue(o, null);
                var r = v as ReferenceType;
                if (r == null)
                {
                    if (p.PropertyType == typeof(object) || !p.PropertyType.IsValueType)
                        CheckRefs(v);
                    continue;
                }
                Type target = RefTarget(p.Name);
                if (target != null && !string.IsNullOrEmpty(r.Value) && !Table(target).Any(e => e.Id == r.Value))
                    throw new ValidationException("Invalid Reference Id: " + p.Name + " " + r.Value + " does not exist", "2500");
            }
        }

        private static Type RefTarget(string refName)
        {
            if (refName == "CustomerRef") return typeof(Customer);
            if (refName == "ItemRef") return typeof(Item);
            if (refName == "ClassRef") return typeof(Class);
            if (refName == "SalesTermRef" || refName == "TermRef") return typeof(Term);
            if (refName.EndsWith("AccountRef", StringComparison.Ordinal)) return typeof(Account);
            return null; // tax codes are not checked: a US company's lines carry the fixed codes TAX / NON
        }

        /// <summary>A sparse update changes only what was sent: references that are set and values
        /// that are flagged Specified (or differ from those of a new record).</summary>
        private static IntuitEntity Merge(IntuitEntity stored, IntuitEntity sent)
        {
            Type t = stored.GetType();
            object fresh = Activator.CreateInstance(sent.GetType());
            foreach (PropertyInfo p in Props(sent.GetType()))
            {
                if (p.Name == "Id" || p.Name == "SyncToken" || p.Name == "MetaData" || p.Name.StartsWith("sparse", StringComparison.Ordinal) || p.Name.EndsWith("Specified", StringComparison.Ordinal))
                    continue;
                object v = p.GetValue(sent, null);
                PropertyInfo flag = t.GetProperty(p.Name + "Specified");
                bool isSent;
                if (!p.PropertyType.IsValueType)
                    isSent = v != null;
                else
                    isSent = (flag != null && (bool)flag.GetValue(sent, null)) || !v.Equals(p.GetValue(fresh, null));
                if (!isSent)
                    continue;
                p.SetValue(stored, Clone(v), null);
                if (flag != null)
                    flag.SetValue(stored, true, null);
            }
            return stored;
        }

        #endregion

        #region Query

        private static readonly Regex QueryRx = new Regex(
            @"^\s*SELECT\s+(?<sel>.+?)\s+FROM\s+(?<ent>\w+)(?:\s+WHERE\s+(?<where>.+?))?(?:\s+ORDER\s*BY\s+(?<ord>[\w.]+)(?:\s+(?<dir>ASC|DESC))?)?(?:\s+STARTPOSITION\s+(?<sp>\d+))?(?:\s+MAXRESULTS\s+(?<mr>\d+))?\s*;?\s*$",
            RegexOptions.IgnoreCase | RegexOptions.Singleline);

        private sealed class Condition
        {
            public string Field;
            public string Op;
            public List<string> Values = new List<string>();
        }

        internal ReadOnlyCollection<T> Query<T>(string query) where T : IntuitEntity
        {
            Match m = QueryRx.Match(query ?? "");
            if (!m.Success)
                throw new ValidationException("QueryParserError: Encountered an error parsing the query: " + query, "4000");
            Type t = typeof(IntuitEntity).Assembly.GetTypes().FirstOrDefault(x => typeof(IntuitEntity).IsAssignableFrom(x) && !x.IsAbstract && string.Equals(x.Name, m.Groups["ent"].Value, StringComparison.OrdinalIgnoreCase));
            if (t == null || !typeof(T).IsAssignableFrom(t))
                throw new ValidationException("QueryValidationError: Invalid entity name: " + m.Groups["ent"].Value, "4001");
            List<Condition> where = m.Groups["where"].Success ? ParseWhere(m.Groups["where"].Value) : new List<Condition>();

            lock (this)
            {
                IEnumerable<IntuitEntity> rows = Table(t).Where(e => where.All(c => Test(e, c)));
                if (m.Groups["ord"].Success)
                {
                    string ord = m.Groups["ord"].Value;
                    var ordered = rows.ToList();
                    ordered = m.Groups["dir"].Value.Equals("DESC", StringComparison.OrdinalIgnoreCase)
                        ? ordered.OrderByDescending(e => Value(e, ord), ValueComparer.Instance).ToList()
                        : ordered.OrderBy(e => Value(e, ord), ValueComparer.Instance).ToList();
                    rows = ordered;
                }
                int start = m.Groups["sp"].Success ? Math.Max(1, int.Parse(m.Groups["sp"].Value, CultureInfo.InvariantCulture)) : 1;
                int max = m.Groups["mr"].Success ? Math.Min(1000, int.Parse(m.Groups["mr"].Value, CultureInfo.InvariantCulture)) : 100;
                string sel = m.Groups["sel"].Value.Trim();
                return rows.Skip(start - 1).Take(max).Select(e => (T)(sel == "*" ? Clone(e) : Project(e, sel))).ToList().AsReadOnly();
            }
        }

        /// <summary>SELECT f1,f2: a record holding only its Id and the fields named.</summary>
        private static object Project(IntuitEntity e, string select)
        {
            var r = (IntuitEntity)Activator.CreateInstance(e.GetType());
            r.Id = e.Id;
            foreach (string f in select.Split(',').Select(s => s.Trim()))
            {
                PropertyInfo p = e.GetType().GetProperty(f, BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase);
                if (p == null)
                    throw new ValidationException("QueryValidationError: property '" + f + "' is not queryable", "4001");
                p.SetValue(r, Clone(p.GetValue(e, null)), null);
            }
            return r;
        }

        private static List<Condition> ParseWhere(string text)
        {
            List<KeyValuePair<string, bool>> tk = Tokens(text); // token text, quoted
            var list = new List<Condition>();
            int i = 0;
            Func<KeyValuePair<string, bool>> next = () =>
            {
                if (i >= tk.Count)
                    throw new ValidationException("QueryParserError: unexpected end of WHERE clause: " + text, "4000");
                return tk[i++];
            };
            while (i < tk.Count)
            {
                var c = new Condition { Field = next().Key, Op = next().Key.ToUpperInvariant() };
                if (c.Op == "IN")
                {
                    if (next().Key != "(")
                        throw new ValidationException("QueryParserError: IN needs a list: " + text, "4000");
                    for (var v = next(); v.Value || v.Key != ")"; v = next())
                        if (v.Value || v.Key != ",")
                            c.Values.Add(v.Key);
                }
                else if (c.Op == "=" || c.Op == "<" || c.Op == ">" || c.Op == "<=" || c.Op == ">=" || c.Op == "LIKE")
                    c.Values.Add(next().Key);
                else
                    throw new ValidationException("QueryParserError: unknown operator " + c.Op + ": " + text, "4000");
                list.Add(c);
                if (i < tk.Count && !next().Key.Equals("AND", StringComparison.OrdinalIgnoreCase))
                    throw new ValidationException("QueryParserError: only AND joins conditions: " + text, "4000");
            }
            return list;
        }

        private static List<KeyValuePair<string, bool>> Tokens(string s)
        {
            var tk = new List<KeyValuePair<string, bool>>();
            int i = 0;
            while (i < s.Length)
            {
                char ch = s[i];
                if (char.IsWhiteSpace(ch)) { i++; continue; }
                if (ch == '\'')
                {
                    var sb = new StringBuilder();
                    for (i++; i < s.Length && s[i] != '\''; i++)
                    {
                        if (s[i] == '\\' && i + 1 < s.Length)
                            i++;
                        sb.Append(s[i]);
                    }
                    i++;
                    tk.Add(new KeyValuePair<string, bool>(sb.ToString(), true));
                }
                else if (ch == '(' || ch == ')' || ch == ',' || ch == '=')
                {
                    tk.Add(new KeyValuePair<string, bool>(ch.ToString(), false));
                    i++;
                }
                else if (ch == '<' || ch == '>')
                {
                    bool eq = i + 1 < s.Length && s[i + 1] == '=';
                    tk.Add(new KeyValuePair<string, bool>(s.Substring(i, eq ? 2 : 1), false));
                    i += eq ? 2 : 1;
                }
                else
                {
                    int b = i;
                    while (i < s.Length && !char.IsWhiteSpace(s[i]) && "(),='<>".IndexOf(s[i]) < 0)
                        i++;
                    tk.Add(new KeyValuePair<string, bool>(s.Substring(b, i - b), false));
                }
            }
            return tk;
        }

        private static bool Test(IntuitEntity e, Condition c)
        {
            object v = Value(e, c.Field);
            switch (c.Op)
            {
                case "IN": return c.Values.Any(x => Compare(v, x) == 0);
                case "LIKE":
                    return v != null && Regex.IsMatch(Convert.ToString(v, CultureInfo.InvariantCulture),
                        "^" + Regex.Escape(c.Values[0]).Replace("%", ".*") + "$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
                case "=": return Compare(v, c.Values[0]) == 0;
                case "<": return v != null && Compare(v, c.Values[0]) < 0;
                case ">": return v != null && Compare(v, c.Values[0]) > 0;
                case "<=": return v != null && Compare(v, c.Values[0]) <= 0;
                default: return v != null && Compare(v, c.Values[0]) >= 0;
            }
        }

        /// <summary>The value at a field path such as DisplayName or MetaData.LastUpdatedTime; a reference gives its Value.</summary>
        private static object Value(object o, string path)
        {
            foreach (string part in path.Split('.'))
            {
                if (o == null)
                    return null;
                PropertyInfo p = o.GetType().GetProperty(part, BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase);
                if (p == null)
                    throw new ValidationException("QueryValidationError: property '" + path + "' is not queryable", "4001");
                o = p.GetValue(o, null);
            }
            var r = o as ReferenceType;
            return r != null ? r.Value : o;
        }

        private static int Compare(object v, string literal)
        {
            if (v == null)
                return -1;
            long a, b;
            if (v is string && long.TryParse((string)v, out a) && long.TryParse(literal, out b))
                return a.CompareTo(b); // Ids are numbers held as strings
            if (v is string)
                return string.Compare((string)v, literal, StringComparison.OrdinalIgnoreCase);
            if (v is Enum)
                return string.Compare(v.ToString(), literal, StringComparison.OrdinalIgnoreCase);
            if (v is bool)
                return ((bool)v).CompareTo(bool.Parse(literal));
            if (v is DateTime)
                return ((DateTime)v).CompareTo(DateTime.Parse(literal, CultureInfo.InvariantCulture));
            return Convert.ToDecimal(v, CultureInfo.InvariantCulture).CompareTo(decimal.Parse(literal, NumberStyles.Float, CultureInfo.InvariantCulture));
        }

        private sealed class ValueComparer : IComparer<object>
        {
            internal static readonly ValueComparer Instance = new ValueComparer();
            public int Compare(object a, object b)
            {
                if (a == null || b == null)
                    return a == null ? (b == null ? 0 : -1) : 1;
                if (a is string || a is Enum)
                    return string.Compare(a.ToString(), b.ToString(), StringComparison.OrdinalIgnoreCase);
                return ((IComparable)a).CompareTo(b);
            }
        }

        #endregion

        #region Copies

        private static IEnumerable<PropertyInfo> Props(Type t)
        {
            return t.GetProperties(BindingFlags.Public | BindingFlags.Instance).Where(p => p.CanRead && p.CanWrite && p.GetIndexParameters().Length == 0);
        }

        /// <summary>A deep copy of an entity (or of any part of one).</summary>
        private static object Clone(object o)
        {
            if (o == null || o is string || o.GetType().IsValueType)
                return o;
            var arr = o as Array;
            if (arr != null)
            {
                Array c = Array.CreateInstance(arr.GetType().GetElementType(), arr.Length);
                for (int i = 0; i < arr.Length; i++)
                    c.SetValue(Clone(arr.GetValue(i)), i);
                return c;
            }
            object copy = Activator.CreateInstance(o.GetType());
            foreach (PropertyInfo p in Props(o.GetType()))
                p.SetValue(copy, Clone(p.GetValue(o, null)), null);
            return copy;
        }

        #endregion
    }
}
