using System;
using System.Collections.Specialized;
using System.IO;
using System.Reflection;
using System.Security.Principal;
using System.Threading;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Xml;
using FirebirdSql.Data.FirebirdClient;
using GARRATO.GarroNex.BLL;

namespace GarroNex.Tests.MBI
{
    // Test data and page running for the mobile web app's tests (GarroNexMBI).
    //
    // The licence allows no schedulable user (every check answers as unlicensed): saving one is
    // refused, and while one is active the business layer refuses to fetch work orders. So the
    // test's technician is saved as a non-schedulable user; the login rule's test makes it
    // schedulable in the database for its own span only (SetTechSchedulable). The login page refuses every login under the licence
    // check, so the page tests log in at the business layer and keep the principal in the session
    // under the page's own key, as the login page does, then run the page classes: each request
    // is a fresh page object with its controls, the request (query, form, post back) and the shared
    // session, and the handlers the page's markup wires are called in the page's order.
    public static class MbiKit
    {
        public const string TechLogin = "mbitech";
        public const string TechPassword = "mbi-secret";
        static readonly Guid AdminGroup = new Guid("{FF0DE42A-0EA0-429B-9643-64355703E8D1}");
        static readonly object Gate = new object();
        static Guid techID;

        /// <summary>The schedulable technician of the tests (created once per run).</summary>
        public static Guid TechID
        {
            get
            {
                lock (Gate)
                {
                    // made anew where the database erase test removed it
                    if (techID == Guid.Empty || Sql("UPDATE AUSER SET AACTIVE=AACTIVE WHERE AID=@ID", techID) == 0)
                    {
                        User u = User.NewItem();
                        u.FirstName = "Mobile";
                        u.LastName = "Tech";
                        u.Initials = "MT";
                        u.Login = TechLogin;
                        u.Password = TechPassword;
                        u.UserType = UserTypes.NonSchedulable;
                        u.MemberOfGroup = AdminGroup;
                        u = (User)u.Save();
                        techID = u.ID;
                    }
                    return techID;
                }
            }
        }

        /// <summary>Makes the technician schedulable (type 2) or not (type 3) in the database, behind the licence.</summary>
        public static void SetTechSchedulable(bool on)
        {
            Sql("UPDATE AUSER SET AUSERTYPE=" + (on ? "2" : "3") + " WHERE AID=@ID", TechID);
        }

        /// <summary>Runs SQL with one id parameter against the tests' database.</summary>
        public static int Sql(string sql, Guid id)
        {
            XmlDocument d = new XmlDocument();
            d.Load(Path.Combine(Path.GetDirectoryName(typeof(GARRATO.Profile.GarroNexConnectionSettings).Assembly.Location), "config.txt"));
            using (FbConnection c = new FbConnection(d.SelectSingleNode("//DataBaseConnectionString").InnerText))
            {
                c.Open();
                FbCommand cm = new FbCommand(sql, c);
                cm.Parameters.AddWithValue("@ID", "{" + id.ToString().ToUpperInvariant() + "}");
                return cm.ExecuteNonQuery();
            }
        }

        /// <summary>A client and a service work order with one item on which the technician is scheduled at the given time.</summary>
        public static Workorder NewScheduledWorkorder(DateTime start, string clientName)
        {
            Guid tech = TechID;
            // only a schedulable user can be scheduled: the technician is one for this span only
            SetTechSchedulable(true);
            try { return SaveScheduledWorkorder(tech, start, clientName); }
            finally { SetTechSchedulable(false); }
        }

        static Workorder SaveScheduledWorkorder(Guid tech, DateTime start, string clientName)
        {
            Client c = Client.NewItem();
            c.Name = clientName;
            c = (Client)c.Save();
            Workorder wo = Workorder.NewItem(WorkorderTypes.Service);
            wo.ClientID = c.ID;
            wo.Summary = "Mobile test " + clientName;
            WorkorderItem wi = wo.WorkorderItems[0];
            wi.Summary = "Item of " + clientName;
            WorkorderItemScheduledUser su = wi.ScheduledUsers.Add(wi);
            su.UserID = tech;
            su.StartDate = start;
            su.StopDate = start.AddHours(1);
            return (Workorder)wo.Save();
        }

        /// <summary>A hidden string of the mobile app (Counting.StringTable), as its pages read it.</summary>
        public static string Hidden(int offset)
        {
            Type t = typeof(GarroNexMBI.util).Assembly.GetType("Counting.StringTable");
            return (string)t.GetMethod("GetString", BindingFlags.Static | BindingFlags.NonPublic).Invoke(null, new object[] { offset });
        }

        /// <summary>A new session, logged in as the login page does after AyaBizUtils.Login.</summary>
        public static IHttpSessionState LoginSession(string login, string password)
        {
            IHttpSessionState s = new HttpSessionStateContainer(Guid.NewGuid().ToString("N"), new SessionStateItemCollection(),
                new HttpStaticObjectsCollection(), 20, true, HttpCookieMode.UseCookies, SessionStateMode.InProc, false);
            AyaBizUtils.Login(login, password);
            if (!Thread.CurrentPrincipal.Identity.IsAuthenticated) throw new InvalidOperationException("login refused");
            s[Hidden(1346)] = Thread.CurrentPrincipal;
            return s;
        }

        static MbiKit()
        {
            // the hosting data ASP.NET reads its configuration by (the app's own web.config), as a host sets them
            AppDomain d = AppDomain.CurrentDomain;
            if (d.GetData(".appVPath") == null)
            {
                d.SetData(".appDomain", "*");
                d.SetData(".appId", "GarroNexMBI-tests");
                d.SetData(".appPath", Path.Combine(DatabaseFixture.RepoRoot, "GarroNexMBI", "src", "GarroNexMBI") + Path.DirectorySeparatorChar);
                d.SetData(".appVPath", "/");
                d.SetData(".hostingVirtualPath", "/");
                d.SetData(".hostingInstallDir", Path.GetDirectoryName(typeof(object).Assembly.Location));
            }
        }

        /// <summary>One request to a page class: returns the page after the wired handlers ran (the click, when given, after Page_Load).</summary>
        public static T Run<T>(IHttpSessionState session, string query, NameValueCollection form = null, string click = null, Action<T> before = null) where T : Page, new()
        {
            string name = typeof(T).Name.TrimStart('_') + ".aspx";
            HttpRequest req = new HttpRequest(name, "http://localhost/" + name, query ?? "");
            if (form != null)
            {
                NameValueCollection f = req.Form;
                MethodInfo unprotect = f.GetType().GetMethod("Unprotect", BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic);
                if (unprotect != null) unprotect.Invoke(f, null);
                typeof(NameObjectCollectionBase).GetProperty("IsReadOnly", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(f, false);
                f.Add(form);
            }
            StringWriter sw = new StringWriter();
            HttpContext ctx = new HttpContext(req, new HttpResponse(sw));
            SessionStateUtility.AddHttpSessionStateToContext(ctx, session);
            HttpContext.Current = ctx;
            IPrincipal p = session[Hidden(1346)] as IPrincipal;
            if (p != null) { Thread.CurrentPrincipal = p; ctx.User = p; }

            T page = new T();
            typeof(Page).GetMethod("SetContext", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(page, new object[] { ctx });
            typeof(Page).GetField("isPostBack", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(page, form != null);
            // the controls the page's markup declares
            for (Type t = typeof(T); t != typeof(Page); t = t.BaseType)
                foreach (FieldInfo fi in t.GetFields(BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.DeclaredOnly))
                    if (typeof(Control).IsAssignableFrom(fi.FieldType) && fi.GetValue(page) == null)
                    {
                        Control c = (Control)Activator.CreateInstance(fi.FieldType);
                        c.ID = fi.Name;
                        page.Controls.Add(c);
                        fi.SetValue(page, c);
                    }
            if (before != null) before(page);
            Call(page, "Page_Load");
            if (click != null) Call(page, click);
            Call(page, "Page_LoadComplete");
            LastRedirect = ctx.Response.RedirectLocation;
            return page;
        }

        /// <summary>Where the last request sent the browser (null when it did not redirect).</summary>
        public static string LastRedirect;

        static void Call(Page page, string method)
        {
            MethodInfo m = page.GetType().GetMethod(method, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public);
            if (m == null) return;
            try { m.Invoke(page, new object[] { page, EventArgs.Empty }); }
            catch (TargetInvocationException e) when (e.InnerException is ThreadAbortException) { Thread.ResetAbort(); }
        }

        /// <summary>A protected or public field (a control) of a page.</summary>
        public static F Get<F>(Page page, string field)
        {
            for (Type t = page.GetType(); t != null; t = t.BaseType)
            {
                FieldInfo fi = t.GetField(field, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.DeclaredOnly);
                if (fi != null) return (F)fi.GetValue(page);
            }
            throw new MissingFieldException(page.GetType().Name, field);
        }
    }
}
