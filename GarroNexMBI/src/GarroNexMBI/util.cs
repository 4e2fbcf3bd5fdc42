// Shared helpers of the mobile pages (missing from the first commit; written from its callers):
// request parsing, the current user and settings, localized text, links and menus, pick lists
// for combos, value parsing, and the read-only view of a record (ro.aspx).
using System;
using System.Data;
using System.Globalization;
using System.Text;
using System.Threading;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using GARRATO.GarroNex.BLL;

namespace GarroNexMBI
{
    public static class util
    {
        /// <summary>
        /// Session key under which CurrentUser keeps the loaded user for the rest of the session.
        /// </summary>
        private const string SK_USER = "util.CurrentUser";
        /// <summary>
        /// Prefix of the application-wide cache keys for localized text tables; the language is
        /// appended, so all sessions using one language share one table.
        /// </summary>
        private const string CK_LOCALETEXT = "util.LocaleText.";

        #region Request
        /// <summary>The application's root address, ending in "/".</summary>
        public static string BaseURL
        {
            get
            {
                // A site at the root gives "/" and is returned as is; a virtual directory such as
                // "/mbi" becomes "/mbi/", so callers can append page names directly.
                string p = HttpContext.Current.Request.ApplicationPath ?? "/";
                return p.EndsWith("/") ? p : p + "/";
            }
        }

        public static Guid GetIDFromRequest(HttpRequest r)
        {
            // A missing or malformed "id" gives Guid.Empty rather than an exception, so callers
            // must treat Guid.Empty as "no record".
            return ParseGuid(r.QueryString["id"]);
        }

        public static string GetCMDFromRequest(HttpRequest r)
        {
            // Returns an empty string when the parameter is absent, so callers never receive null.
            return r.QueryString["cmd"] ?? "";
        }

        public static string GetReturnToUrlFromRequest(HttpRequest r)
        {
            return r.QueryString["returnto"] ?? "";
        }

        /// <summary>Goes to the url; an empty url goes back to the last list page (else the schedule).</summary>
        public static void Redirect(HttpSessionState session, HttpResponse response, string url)
        {
            // IsEmpty also accepts a null session value. With no url and nothing stored, a site
            // under "/mbi" is sent to "/mbi/schedule.aspx".
            if (IsEmpty(url))
                url = IsEmpty(session[SessionKeys.LastMonitorPage]) ? BaseURL + "schedule.aspx" : session[SessionKeys.LastMonitorPage].ToString();
            response.Redirect(url);
        }
        #endregion

        #region User, settings and locale
        public static Guid CurrentUserID
        {
            get { return User.CurrentThreadUserID; }
        }

        /// <summary>The logged in user, read once per session.</summary>
        public static User CurrentUser
        {
            get
            {
                HttpContext ctx = HttpContext.Current;
                User u = null;
                // Without an HTTP context or session, nothing is cached and the user is loaded
                // from the business layer on every read.
                if (ctx != null && ctx.Session != null) u = ctx.Session[SK_USER] as User;
                // The user is reloaded both when nothing is cached and when the cached user is not
                // the thread's current user, so a different login in the same session never sees
                // the previous user.
                if (u == null || u.ID != CurrentUserID)
                {
                    u = User.GetItem(CurrentUserID);
                    if (ctx != null && ctx.Session != null) ctx.Session[SK_USER] = u;
                }
                return u;
            }
        }

        public static GARRATO.GarroNex.BLL.Global GlobalSettings
        {
            get { return AyaBizUtils.GlobalSettings; }
        }

        public static string LocaleText(string key)
        {
            if (string.IsNullOrEmpty(key)) return "";
            // Both "LT:O.Memo" and "O.Memo" look up the key "O.Memo".
            if (key.StartsWith("LT:")) key = key.Substring(3);
            string lang = User.CurrentUserLanguage;
            LocalizedTextTable t = HttpRuntime.Cache[CK_LOCALETEXT + lang] as LocalizedTextTable;
            // The table is loaded once per language; two concurrent first requests may both load
            // it, and the later Insert replaces the earlier entry.
            if (t == null)
            {
                t = LocalizedTextTable.Load(lang);
                HttpRuntime.Cache.Insert(CK_LOCALETEXT + lang, t);
            }
            return t.GetLocalizedText(key);
        }

        /// <summary>Replaces every "LT:key" text of the control and its children by its localized text.</summary>
        public static void Localize(Control c)
        {
            ITextControl t = c as ITextControl;
            // The text, button and title checks run one after another. Once a text has been
            // replaced it no longer starts with "LT:", so a control matching two checks is
            // translated only once.
            if (t != null && t.Text != null && t.Text.StartsWith("LT:")) t.Text = LocaleText(t.Text);
            IButtonControl b = c as IButtonControl;
            if (b != null && b.Text != null && b.Text.StartsWith("LT:")) b.Text = LocaleText(b.Text);
            Page p = c as Page;
            if (p != null && p.Title != null && p.Title.StartsWith("LT:")) p.Title = LocaleText(p.Title);
            // Recursion covers the whole control tree below c, depth first.
            foreach (Control child in c.Controls) Localize(child);
        }

        /// <summary>Disables every input of the control and its children.</summary>
        public static void SetReadOnly(Control c)
        {
            WebControl w = c as WebControl;
            // Only text boxes, list controls, button controls and check boxes are disabled; labels
            // and other controls stay as they are. Children are still visited even when their
            // parent is not disabled.
            if (w != null && (w is TextBox || w is ListControl || w is IButtonControl || w is CheckBox)) w.Enabled = false;
            foreach (Control child in c.Controls) SetReadOnly(child);
        }
        #endregion

        #region Parsing
        public static bool IsEmpty(object o)
        {
            // DBNull and any object whose text is empty count as empty, as well as null.
            return o == null || o == DBNull.Value || o.ToString().Length == 0;
        }

        public static Guid ParseGuid(string s)
        {
            Guid g;
            // Null, empty and unparsable text all give Guid.Empty.
            if (string.IsNullOrEmpty(s) || !Guid.TryParse(s, out g)) return Guid.Empty;
            return g;
        }

        public static decimal ParseDecimal(TextBox t)
        {
            decimal d;
            // The TryParse result is ignored: on failure d is left at 0, so empty or invalid text
            // reads as 0. Parsing follows the thread culture and NumberStyles.Any, so currency
            // symbols and group separators are accepted.
            decimal.TryParse(t.Text, NumberStyles.Any, Thread.CurrentThread.CurrentCulture, out d);
            return d;
        }

        /// <summary>A date box's value as the business objects take it: a DateTime, or an empty string for none.</summary>
        public static object ParseDateToDbValue(TextBox t)
        {
            DateTime d;
            if (DateTime.TryParse(t.Text, Thread.CurrentThread.CurrentCulture, DateTimeStyles.None, out d)) return d;
            // An empty string, not null, marks "no date".
            return "";
        }

        /// <summary>Text for html: encoded, line breaks kept.</summary>
        public static string StringWebify(string s)
        {
            if (string.IsNullOrEmpty(s)) return "";
            // Encoding runs before the replacements so the inserted <br/> tags stay markup. "\r\n"
            // is replaced before "\n" so that a Windows line break becomes a single <br/> with no
            // carriage return left behind.
            return HttpUtility.HtmlEncode(s).Replace("\r\n", "<br/>").Replace("\n", "<br/>");
        }
        #endregion

        #region Pick lists
        /// <summary>A pick list as a table (columns ID, NAME); the record's current id stays in it.</summary>
        public static DataTable GetDataBiz(string listName, Guid id, bool allowEmpty, Guid contractID, object selected, bool activeOnly)
        {
            DataTable dt = new DataTable();
            dt.Columns.Add("ID", typeof(Guid));
            dt.Columns.Add("NAME", typeof(string));
            // The list name is lowercased, and a contract id is appended after a colon, so "Rates"
            // with a contract becomes "rates:" followed by that contract's id.
            string key = (listName ?? "").ToLowerInvariant();
            if (contractID != Guid.Empty) key += ":" + contractID.ToString();
            System.Collections.Generic.Dictionary<Guid, string> list = PickListFactory.GetList("", key, allowEmpty, activeOnly, false);
            foreach (System.Collections.Generic.KeyValuePair<Guid, string> kv in list)
                dt.Rows.Add(kv.Key, kv.Key == Guid.Empty ? "" : kv.Value);
            // When the record's current id is not in the fetched list, it is added with its own
            // name, so a combo bound to this table can still show it as selected.
            if (id != Guid.Empty && !list.ContainsKey(id)) dt.Rows.Add(id, PickListFactory.GetItemName(id, key));
            return dt;
        }
        #endregion

        #region Links and menu
        /// <summary>A link to the read-only view of a record (ro.aspx), with an access key when one is given.</summary>
        public static string GetRoLink(string accessKey, Guid id, RootObjectTypes type, string text)
        {
            StringBuilder sb = new StringBuilder();
            // The enum name written as "t" is what GetRoPageFromRequest parses back. The "&amp;"
            // is the HTML-encoded "&" inside the attribute.
            sb.Append("<a href=\"").Append(BaseURL).Append("ro.aspx?t=").Append(type.ToString()).Append("&amp;id=").Append(id.ToString()).Append("\"");
            if (!string.IsNullOrEmpty(accessKey)) sb.Append(" accesskey=\"").Append(HttpUtility.HtmlAttributeEncode(accessKey)).Append("\"");
            sb.Append(">");
            // With accessKey "1" and text "Acme", the link reads "[1] Acme"; empty text is shown
            // as "-".
            if (!string.IsNullOrEmpty(accessKey)) sb.Append("[").Append(HttpUtility.HtmlEncode(accessKey)).Append("]&nbsp;");
            sb.Append(HttpUtility.HtmlEncode(string.IsNullOrEmpty(text) ? "-" : text)).Append("</a>");
            return sb.ToString();
        }

        /// <summary>A link to the status page of a work order item, showing the item's status.</summary>
        public static string GetWOItemStatusLink(Guid workorderItemID)
        {
            // The link text is the localized label of the status field.
            return "<a href=\"" + BaseURL + "status.aspx?id=" + workorderItemID.ToString() + "\">" + HttpUtility.HtmlEncode(LocaleText("WorkorderItem.Label.WorkorderStatusID")) + "</a>";
        }

        /// <summary>The menu of the mobile pages; the current page shows as plain text.</summary>
        public static string PageMenu(string current)
        {
            StringBuilder sb = new StringBuilder();
            // Each item's name is compared with current, so "schedule", "memos" or "newmemo"
            // renders that entry as plain text.
            MenuItem(sb, current, "schedule", "schedule.aspx", LocaleText("MySchedule"));
            sb.Append(" | ");
            MenuItem(sb, current, "memos", "ro.aspx?t=Memo", LocaleText("O.Memo"));
            sb.Append(" | ");
            // Every call builds the new-memo link with a new-object id from AyaBizUtils, under a
            // query parameter named by a string-table entry.
            MenuItem(sb, current, "newmemo", "memoedit.aspx?" + Counting.StringTable.GetString(2032) + "=" + AyaBizUtils.NewObjectGuid.ToString(), LocaleText("UI.Toolbar.New"));
            return sb.ToString();
        }

        private static void MenuItem(StringBuilder sb, string current, string name, string url, string text)
        {
            // The current entry is HTML-encoded just like the link text.
            if (name == current) sb.Append(HttpUtility.HtmlEncode(text));
            else sb.Append("<a href=\"").Append(BaseURL).Append(url).Append("\">").Append(HttpUtility.HtmlEncode(text)).Append("</a>");
        }
        #endregion

        #region Read-only view of a record
        /// <summary>The html and title of the read-only view of the record named by the request (t = type, id).</summary>
        public static void GetRoPageFromRequest(HttpSessionState session, HttpRequest request, ref string sOut, ref string sTitle)
        {
            RootObjectTypes type;
            // "t" must name a RootObjectTypes member; a missing or unknown value throws before any
            // output is built.
            if (!Enum.TryParse(request.QueryString["t"] ?? "", out type))
                throw new ApplicationException("Unknown record type");
            // A missing id is meaningful only for Memo, where it selects the memo list.
            Guid id = GetIDFromRequest(request);
            StringBuilder sb = new StringBuilder();
            // The "memos" menu entry appears as plain text only on the memo list view.
            sb.Append(PageMenu(type == RootObjectTypes.Memo && id == Guid.Empty ? "memos" : "")).Append("<hr />");
            switch (type)
            {
                // All three types go through RoWorkorder, which resolves the owning work order.
                case RootObjectTypes.WorkorderItemScheduledUser:
                case RootObjectTypes.WorkorderItem:
                case RootObjectTypes.Workorder:
                    sTitle = RoWorkorder(sb, type, id);
                    break;
                case RootObjectTypes.Client:
                    sTitle = RoClient(sb, id);
                    break;
                case RootObjectTypes.ScheduleMarker:
                    sTitle = RoEvent(sb, id);
                    break;
                case RootObjectTypes.Memo:
                    sTitle = id == Guid.Empty ? RoMemoList(sb) : RoMemo(sb, id);
                    break;
                default:
                    throw new ApplicationException("Unsupported record type " + type.ToString());
            }
            // The ref outputs are assigned only after rendering succeeds; an exception leaves both
            // unchanged.
            sOut = sb.ToString();
        }

        private static void Field(StringBuilder sb, string labelKey, string value)
        {
            // Null or empty values write nothing, not even the label.
            if (string.IsNullOrEmpty(value)) return;
            sb.Append("<b>").Append(HttpUtility.HtmlEncode(LocaleText(labelKey))).Append("</b>: ").Append(StringWebify(value)).Append("<br />");
        }

        private static string RoWorkorder(StringBuilder sb, RootObjectTypes type, Guid id)
        {
            // A work order id is fetched directly; an item or scheduled-user id is resolved
            // through its owning work order.
            Workorder wo = type == RootObjectTypes.Workorder ? Workorder.GetItem(id) : Workorder.GetWorkorderByRelative(type, id);
            string title = LocaleText("O.Workorder") + " " + wo.WorkorderService.ServiceNumber.ToString();
            sb.Append("<big>").Append(HttpUtility.HtmlEncode(title)).Append("</big><br />");
            // The client link is written only when a client is set.
            if (wo.ClientID != Guid.Empty)
                sb.Append(GetRoLink("", wo.ClientID, RootObjectTypes.Client, Client.GetItemNoMRU(wo.ClientID).Name)).Append("<br />");
            Field(sb, "Workorder.Label.Summary", wo.Summary);
            // Only the scheduled-user view offers labor creation; sched2labor.aspx receives the
            // scheduled user's id, which is the id that page looks up.
            if (type == RootObjectTypes.WorkorderItemScheduledUser)
                sb.Append("<a href=\"").Append(BaseURL).Append("sched2labor.aspx?id=").Append(id.ToString()).Append("\">")
                  .Append(HttpUtility.HtmlEncode(LocaleText("O.WorkorderItemLabor"))).Append("</a><br />");
            sb.Append("<a href=\"").Append(BaseURL).Append("sign.aspx?id=").Append(wo.ID.ToString()).Append("\">")
              .Append(HttpUtility.HtmlEncode(LocaleText("WorkorderService.Label.Signature"))).Append("</a><br />");
            foreach (WorkorderItem wi in wo.WorkorderItems)
            {
                sb.Append("<hr />");
                Field(sb, "WorkorderItem.Label.Summary", wi.Summary);
                sb.Append(GetWOItemStatusLink(wi.ID)).Append("<br />");
                foreach (WorkorderItemLabor l in wi.Labors)
                {
                    // The "g29" format drops trailing zeros from the decimal quantity, so 1.50
                    // shows as "1.5". Convert.ToString formats the start date in the current
                    // culture.
                    sb.Append("<a href=\"").Append(BaseURL).Append("labor.aspx?").Append(Counting.StringTable.GetString(2032)).Append("=").Append(l.ID.ToString()).Append("\">")
                      .Append(HttpUtility.HtmlEncode(LocaleText("O.WorkorderItemLabor") + " " + Convert.ToString(l.ServiceStartDate) + " " + l.ServiceRateQuantity.ToString("g29")))
                      .Append("</a><br />");
                }
                // The command value comes from a string-table entry and is URL-encoded; the item
                // id goes with it, so the new labor belongs to this item.
                sb.Append("<a href=\"").Append(BaseURL).Append("cmd.aspx?cmd=").Append(HttpUtility.UrlEncode(Counting.StringTable.GetString(1))).Append("&amp;id=").Append(wi.ID.ToString()).Append("\">")
                  .Append(HttpUtility.HtmlEncode(LocaleText("UI.Toolbar.New") + " " + LocaleText("O.WorkorderItemLabor"))).Append("</a><br />");
            }
            return title;
        }

        private static string RoClient(StringBuilder sb, Guid id)
        {
            Client c = Client.GetItemNoMRU(id);
            // The client name serves as both the heading and the page title.
            sb.Append("<big>").Append(HttpUtility.HtmlEncode(c.Name)).Append("</big><br />");
            Field(sb, "Client.Label.Contact", c.Contact);
            Field(sb, "Client.Label.Email", c.Email);
            Field(sb, "Client.Label.Notes", c.Notes);
            Field(sb, "Client.Label.TechNotes", c.TechNotes);
            return c.Name;
        }

        private static string RoEvent(StringBuilder sb, Guid id)
        {
            ScheduleMarker m = ScheduleMarker.GetItem(id);
            sb.Append("<big>").Append(HttpUtility.HtmlEncode(m.Name)).Append("</big><br />");
            // Dates are converted with the current culture; a value that converts to an empty
            // string is skipped by Field.
            Field(sb, "ScheduleMarker.Label.StartDate", Convert.ToString(m.StartDate));
            Field(sb, "ScheduleMarker.Label.StopDate", Convert.ToString(m.StopDate));
            Field(sb, "ScheduleMarker.Label.Notes", m.Notes);
            return m.Name;
        }

        private static string RoMemoList(StringBuilder sb)
        {
            foreach (MemoList.MemoListInfo i in MemoList.GetList(""))
            {
                // Each memo links to its own read-only view, followed by its sender.
                sb.Append(GetRoLink("", i.ID, RootObjectTypes.Memo, i.LT_Memo_Label_Subject.Display))
                  .Append(" ").Append(HttpUtility.HtmlEncode(i.LT_Memo_Label_FromID.Display)).Append("<br />");
            }
            return LocaleText("O.Memo");
        }

        private static string RoMemo(StringBuilder sb, Guid id)
        {
            MemoFetcher m = MemoFetcher.GetItem(id, CurrentUser.DefaultLanguage);
            // The memo is flagged as read before it is shown, and only if it has not been viewed
            // yet.
            if (!m.Viewed) Memo.FlagMessageRead(id);
            sb.Append("<big>").Append(HttpUtility.HtmlEncode(m.Subject)).Append("</big><br />");
            Field(sb, "Memo.Label.FromID", m.From);
            Field(sb, "Memo.Label.Sent", m.Created);
            sb.Append(StringWebify(m.Message)).Append("<br /><hr />");
            // The reply link opens the memo editor with this memo's id.
            sb.Append("<a href=\"").Append(BaseURL).Append("memoedit.aspx?").Append(Counting.StringTable.GetString(2032)).Append("=").Append(id.ToString()).Append("\">")
              .Append(HttpUtility.HtmlEncode(LocaleText("Memo.Label.Command.Reply"))).Append("</a>");
            return m.Subject;
        }
        #endregion
    }
}
