using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using GARRATO.GarroNex.BLL;
using Xunit;

namespace GarroNex.Tests.MBI
{
    // The mobile app hosted as the README starts it (scripts/web-start.sh: nginx in front of
    // fastcgi-mono-server4), from a copy of its app root whose config.txt points at the tests'
    // database, on loopback port 8097. The login page's licence check (no subscription) refuses
    // every login, so the copy holds behind/behindlogin.aspx, which signs in as the login handler
    // does once the check passes (its rule, the principal in the session, the forms ticket).
    public class MbiHostedApp : IDisposable
    {
        public const int Port = 8097;
        public readonly string Root = Path.Combine(Path.GetTempPath(), "garronex-mbi-tests-app");

        public MbiHostedApp()
        {
            new DatabaseFixture();
            string src = Path.Combine(DatabaseFixture.RepoRoot, "GarroNexMBI", "src", "GarroNexMBI");
            if (!File.Exists(Path.Combine(src, "bin", "GarroNexMBI.dll"))) throw new InvalidOperationException("GarroNexMBI is not built: " + src);
            if (Directory.Exists(Root)) Directory.Delete(Root, true);
            Copy(src, Root);
            Copy(Path.Combine(DatabaseFixture.RepoRoot, "Tests", "MBI", "behind"), Path.Combine(Root, "behind"));
            File.Copy(Path.Combine(Path.GetDirectoryName(typeof(GARRATO.Profile.GarroNexConnectionSettings).Assembly.Location), "config.txt"),
                Path.Combine(Root, "bin", "config.txt"), true);
            ProcessStartInfo si = new ProcessStartInfo("bash", "\"" + Path.Combine(DatabaseFixture.RepoRoot, "scripts", "web-start.sh") + "\" \"" + Root + "\" " + Port);
            si.UseShellExecute = false;
            si.RedirectStandardOutput = true;
            using (Process p = Process.Start(si))
            {
                p.StandardOutput.ReadToEnd();
                p.WaitForExit();
            }
            // ready when the login page answers (the first request builds the app)
            for (int i = 0; i < 60; i++)
            {
                try
                {
                    HttpWebRequest r = (HttpWebRequest)WebRequest.Create("http://127.0.0.1:" + Port + "/default.aspx");
                    using (HttpWebResponse w = (HttpWebResponse)r.GetResponse())
                        if (w.StatusCode == HttpStatusCode.OK) break;
                }
                catch (WebException) { }
                System.Threading.Thread.Sleep(1000);
            }
        }

        static void Copy(string from, string to)
        {
            Directory.CreateDirectory(to);
            foreach (string f in Directory.GetFiles(from)) File.Copy(f, Path.Combine(to, Path.GetFileName(f)), true);
            foreach (string d in Directory.GetDirectories(from))
                if (Path.GetFileName(d) != "obj") Copy(d, Path.Combine(to, Path.GetFileName(d)));
        }

        public void Dispose()
        {
            foreach (string pidFile in new[] { "fastcgi.pid", "nginx.pid" })
            {
                string f = Path.Combine("/tmp/garronex-web-" + Port, pidFile);
                // TERM (not KILL): nginx's master then stops its workers too
                try { Process.Start("kill", File.ReadAllText(f).Trim()).WaitForExit(); } catch (Exception) { }
            }
        }
    }

    // Each job from the pages a user goes through, signed in behind the login page's licence check.
    // The technician is schedulable only on the schedule page (it shows active schedulable users):
    // the licence allows no active schedulable user where users, settings and work orders are
    // fetched (see MbiKit; the login rule's schedulable part is tested in MbiPageTests).
    [Collection("Database")]
    public class MbiHttpTests : IClassFixture<MbiHostedApp>
    {
        readonly CookieContainer cookies = new CookieContainer();
        readonly DatabaseFixture db;
        static string Url(string page) { return "http://127.0.0.1:" + MbiHostedApp.Port + "/" + page; }

        public MbiHttpTests(MbiHostedApp app, DatabaseFixture db) { this.db = db; db.Use(); }

        // one request: status, redirect target and body (the response is closed)
        class Reply { public HttpStatusCode Status; public string Location; public string Body; }

        Reply Send(string page, string post = null)
        {
            HttpWebRequest r = (HttpWebRequest)WebRequest.Create(Url(page));
            r.AllowAutoRedirect = false;
            r.CookieContainer = cookies;
            if (post != null)
            {
                r.Method = "POST";
                r.ContentType = "application/x-www-form-urlencoded";
                byte[] b = Encoding.UTF8.GetBytes(post);
                using (Stream s = r.GetRequestStream()) s.Write(b, 0, b.Length);
            }
            HttpWebResponse w;
            try { w = (HttpWebResponse)r.GetResponse(); }
            catch (WebException e) when (e.Response != null) { w = (HttpWebResponse)e.Response; }
            using (w)
            using (StreamReader sr = new StreamReader(w.GetResponseStream()))
                return new Reply { Status = w.StatusCode, Location = w.Headers["Location"], Body = sr.ReadToEnd() };
        }

        // a postback of the page's form: its hidden state fields, then the given fields (name, value, ...)
        static string Postback(string html, params string[] fields)
        {
            StringBuilder sb = new StringBuilder();
            foreach (Match m in Regex.Matches(html, "name=\"(__[A-Z]+)\" id=\"[^\"]*\" value=\"([^\"]*)\""))
                sb.Append(m.Groups[1].Value).Append('=').Append(Uri.EscapeDataString(WebUtility.HtmlDecode(m.Groups[2].Value))).Append('&');
            for (int i = 0; i < fields.Length; i += 2)
                sb.Append(Uri.EscapeDataString(fields[i])).Append('=').Append(Uri.EscapeDataString(fields[i + 1])).Append('&');
            return sb.ToString().TrimEnd('&');
        }

        // the first link of the page to the given page
        static string Link(string html, string page)
        {
            Match m = Regex.Match(html, "href=\"/?(" + Regex.Escape(page.Replace("&", "&amp;")) + "[^\"]*)\"");
            Assert.True(m.Success, "no link to " + page);
            return WebUtility.HtmlDecode(m.Groups[1].Value);
        }

        string SignIn(string login, string password)
        {
            return Send("behind/behindlogin.aspx?u=" + Uri.EscapeDataString(login) + "&p=" + Uri.EscapeDataString(password)).Body.Trim();
        }

        void SignInTech()
        {
            string b = SignIn(MbiKit.TechLogin, MbiKit.TechPassword);
            Assert.True(b == "signed in", b.Length < 20 ? b : Regex.Match(b, "exceptionMessage\">([^<]*)").Groups[1].Value);
        }

        // a record view drops the session's login (see ViewRecord_...): the next request signs the
        // ticket out and stops, then the technician signs in again
        void SignInAfterView()
        {
            Assert.Contains("Transfer is only allowed", Stop(Send("schedule.aspx")));
            SignInTech();
        }

        // the exception a page stopped on (the error page's heading and message)
        static string Stop(Reply r)
        {
            Assert.Equal(HttpStatusCode.InternalServerError, r.Status);
            return Regex.Match(r.Body, "<h1>([^<]*)</h1>").Groups[1].Value + ": " + WebUtility.HtmlDecode(Regex.Match(r.Body, "exceptionMessage\">([^<]*)").Groups[1].Value);
        }

        [Fact]
        public void Login_LicenceCheckRefuses_BehindItAWrongPasswordIsRefused()
        {
            Guid tech = MbiKit.TechID;
            Reply r = Send("default.aspx");
            Assert.Equal(HttpStatusCode.OK, r.Status);
            Assert.Contains("name=\"edUserName\"", r.Body);
            Assert.Contains("type=\"password\"", r.Body);
            // a wrong password, then the right one: the licence check (no subscription) refuses both
            foreach (string pw in new[] { "wrong", MbiKit.TechPassword })
            {
                r = Send("default.aspx", Postback(Send("default.aspx").Body, "edUserName", MbiKit.TechLogin, "edPassword", pw, "btnlogin", "OK"));
                Assert.Equal(HttpStatusCode.OK, r.Status);
                Assert.Null(cookies.GetCookies(new Uri(Url("")))[".GARRONEXMBI"]);
            }
            // every job's page sends an anonymous user to the login page
            foreach (string page in new[] { "schedule.aspx", "ro.aspx?t=Memo", "labor.aspx", "status.aspx", "sign.aspx", "memoedit.aspx", "memoto.aspx", "cmd.aspx", "sched2labor.aspx" })
                Assert.Contains("default.aspx?ReturnUrl=", Send(page).Location);
            // behind the check: a wrong password is refused, the right one signs in
            Assert.Equal("refused", SignIn(MbiKit.TechLogin, "wrong"));
            SignInTech();
            Assert.Contains("id=\"lblActiveDay\"", Send("schedule.aspx").Body);
        }

        [Fact]
        public void DaySchedule_TodayPreviousNext()
        {
            Workorder wo = MbiKit.NewScheduledWorkorder(DateTime.Today.AddHours(1), "Http schedule client");
            // the link's text: the number, after the access key "[n]&nbsp;" when the item starts within the hour
            Regex number = new Regex("(>|&nbsp;)" + wo.WorkorderService.ServiceNumber + "</a>");
            SignInTech();
            MbiKit.SetTechSchedulable(true);
            try
            {
                string html = Send("schedule.aspx").Body;
                Assert.Contains(">" + DateTime.Today.ToShortDateString() + "<", html);
                Assert.Matches(number, html);
                Assert.Contains("Http schedule client", html);
                html = Send("schedule.aspx", Postback(html, "btnPrev", "<")).Body;
                Assert.Contains(">" + DateTime.Today.AddDays(-1).ToShortDateString() + "<", html);
                Assert.DoesNotMatch(number, html);
                html = Send("schedule.aspx", Postback(html, "btnNext", ">")).Body;
                html = Send("schedule.aspx", Postback(html, "btnNext", ">")).Body;
                Assert.Contains(">" + DateTime.Today.AddDays(1).ToShortDateString() + "<", html);
                html = Send("schedule.aspx", Postback(html, "btnToday", Regex.Match(html, "name=\"btnToday\" value=\"([^\"]*)\"").Groups[1].Value)).Body;
                Assert.Contains(">" + DateTime.Today.ToShortDateString() + "<", html);
                Assert.Matches(number, html);
            }
            finally { MbiKit.SetTechSchedulable(false); }
        }

        [Fact]
        public void ViewRecord_FromTheSchedule_ThenTheSessionLosesItsLogin()
        {
            Workorder wo = MbiKit.NewScheduledWorkorder(DateTime.Today.AddHours(2), "Http view client");
            SignInTech();
            string html;
            MbiKit.SetTechSchedulable(true);
            try { html = Send("schedule.aspx").Body; }
            finally { MbiKit.SetTechSchedulable(false); }
            string link = Link(html, "ro.aspx?t=WorkorderItemScheduledUser&id=" + wo.WorkorderItems[0].ScheduledUsers[0].ID);
            Reply r = Send(link);
            Assert.Contains("Item of Http view client", r.Body);
            Assert.Contains("status.aspx?id=" + wo.WorkorderItems[0].ID, r.Body);
            Assert.Contains("sign.aspx?id=" + wo.ID, r.Body);
            string client = Link(r.Body, "ro.aspx?t=Client");
            // the view clears the memo pages' session keys, which (blank hidden strings) are the login's
            // key too: the next page finds a ticket without a session login and transfers to a blank page
            Assert.Contains("Transfer is only allowed", Stop(Send(client)));
            SignInTech();
            r = Send(client);
            Assert.Contains("<big>Http view client</big>", r.Body);
        }

        [Fact]
        public void Labor_AddToItem_EditStopsAtTheRateList()
        {
            Workorder wo = MbiKit.NewScheduledWorkorder(DateTime.Today.AddHours(3), "Http labor client");
            SignInTech();
            string add = Link(Send("ro.aspx?t=Workorder&id=" + wo.ID).Body, "cmd.aspx");
            SignInAfterView();
            // the command adds a labor entry for the technician, then redirects to the (blank) hidden page name
            Reply r = Send(add);
            db.Use();
            WorkorderItemLabor l = Workorder.GetItem(wo.ID).WorkorderItems[0].Labors[0];
            Assert.Equal(MbiKit.TechID, l.UserID);
            Assert.Equal("/" + l.ID, new Uri(r.Location).AbsolutePath);
            // the record view links the entry to labor.aspx, which stops at its rate list (its list key is a blank hidden string)
            SignInTech();
            string edit = Link(Send("ro.aspx?t=Workorder&id=" + wo.ID).Body, "labor.aspx");
            SignInAfterView();
            Assert.Contains("invalid list key", Stop(Send(edit)));
            // the appointment's view turns it into labor (sched2labor.aspx), then on to the same labor page
            SignInTech();
            string toLabor = Link(Send("ro.aspx?t=WorkorderItemScheduledUser&id=" + wo.WorkorderItems[0].ScheduledUsers[0].ID).Body, "sched2labor.aspx");
            SignInAfterView();
            r = Send(toLabor);
            db.Use();
            Assert.Equal(2, Workorder.GetItem(wo.ID).WorkorderItems[0].Labors.Count);
            Assert.Contains("invalid list key", Stop(Send(new Uri(new Uri(Url("")), r.Location).PathAndQuery.TrimStart('/'))));
        }

        [Fact]
        public void Status_SetOnItemFromTheSchedule()
        {
            db.Use();
            WorkorderStatuses all = WorkorderStatuses.GetItems();
            WorkorderStatus st = all.Add();
            st.Active = true;
            st.Name = "Http done " + Guid.NewGuid().ToString("N").Substring(0, 6);
            all.Save();
            Guid statusID = WorkorderStatusPickList.GetList().Cast<WorkorderStatusPickList.WorkorderStatusPickListInfo>().First(i => i.Name == st.Name).ID;
            Workorder wo = MbiKit.NewScheduledWorkorder(DateTime.Today.AddHours(4), "Http status client");
            SignInTech();
            string html;
            MbiKit.SetTechSchedulable(true);
            try { html = Send("schedule.aspx").Body; }
            finally { MbiKit.SetTechSchedulable(false); }
            string link = Link(html, "status.aspx?id=" + wo.WorkorderItems[0].ID);
            html = Send(link).Body;
            Assert.Contains("value=\"" + statusID + "\"", html);
            Reply r = Send(link, Postback(html, "stat", statusID.ToString()));
            Assert.Equal("/schedule.aspx", r.Location);
            db.Use();
            Assert.Equal(statusID, Workorder.GetItem(wo.ID).WorkorderItems[0].WorkorderStatusID);
        }

        // Opened straight (no schedule page to return to), the save shows the page again: each
        // status listed once, the saved one selected.
        [Fact]
        public void Status_SavedWithNoPageToReturnTo()
        {
            db.Use();
            WorkorderStatuses all = WorkorderStatuses.GetItems();
            WorkorderStatus st = all.Add();
            st.Active = true;
            st.Name = "Http again " + Guid.NewGuid().ToString("N").Substring(0, 6);
            all.Save();
            Guid statusID = WorkorderStatusPickList.GetList().Cast<WorkorderStatusPickList.WorkorderStatusPickListInfo>().First(i => i.Name == st.Name).ID;
            Workorder wo = MbiKit.NewScheduledWorkorder(DateTime.Today.AddHours(4), "Http status again client");
            SignInTech();
            string link = "status.aspx?id=" + wo.WorkorderItems[0].ID;
            Reply r = Send(link, Postback(Send(link).Body, "stat", statusID.ToString()));
            Assert.Equal(HttpStatusCode.OK, r.Status);
            Assert.Single(Regex.Matches(r.Body, "value=\"" + statusID + "\"").Cast<Match>());
            Assert.Contains("selected=\"selected\" value=\"" + statusID + "\"", r.Body);
            db.Use();
            Assert.Equal(statusID, Workorder.GetItem(wo.ID).WorkorderItems[0].WorkorderStatusID);
        }

        [Fact]
        public void Signature_CaptureAndSave()
        {
            Workorder wo = MbiKit.NewScheduledWorkorder(DateTime.Today.AddHours(5), "Http sign client");
            SignInTech();
            string html = Send("sign.aspx?id=" + wo.ID).Body;
            Assert.Contains("name=\"" + GarroNexMBI.SignatureCapture.SigWebSignature + "\"", html);
            string code = "{width=300height=100captured=2026:12:14:10:30:0}X10,10 20,15 30,30X50,50 60,60";
            Reply r = Send("sign.aspx?id=" + wo.ID, Postback(html, GarroNexMBI.SignatureCapture.SigWebSignature, code, "btnOK", "OK"));
            // back to the list page (the schedule), not the login page
            Assert.Equal(HttpStatusCode.Found, r.Status);
            Assert.Equal("/schedule.aspx", r.Location);
            db.Use();
            AySignature sig = Workorder.GetItem(wo.ID).WorkorderService.Signature;
            Assert.True(sig.HasSignature);
            Assert.Equal("10,10 20,15 30,30X50,50 60,60", sig.StrokePath);
        }

        [Fact]
        public void Memo_ViewAndReplyLink_ComposeReplyAndAddressStopOnTheSharedSessionKey()
        {
            db.Use();
            Memo m = Memo.NewItem();
            m.ToID = MbiKit.TechID;
            m.Subject = "Http parts arrived";
            m.Message = "The fan is in.";
            m = (Memo)m.Save();
            SignInTech();
            string view = Link(Send("ro.aspx?t=Memo").Body, "ro.aspx?t=Memo&id=" + m.ID);
            SignInAfterView();
            string html = Send(view).Body;
            Assert.Contains("The fan is in.", html);
            string reply = Link(html, "memoedit.aspx"), compose = Link(html, "memoedit.aspx?=");
            // the memo, its recipients table and the login are kept under one session key (their hidden
            // strings are all blank): replying and composing read the login as the memo
            SignInAfterView();
            Assert.Contains("InvalidCast", Stop(Send(reply)));
            SignInTech();
            Assert.Contains("InvalidCast", Stop(Send(compose)));
            // addressing reads the login as the recipients table
            SignInTech();
            Assert.Contains("InvalidCast", Stop(Send("memoto.aspx")));
        }
    }
}
