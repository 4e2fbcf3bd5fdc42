using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using Xunit;

namespace GarroNex.Tests.MBI
{
    // The mobile app hosted as the README starts it (scripts/web-start.sh: nginx in front of
    // fastcgi-mono-server4), from a copy of its app root whose config.txt points at the tests'
    // database, on loopback port 8097.
    public class MbiHostedApp : IDisposable
    {
        public const int Port = 8097;
        public readonly string Root = Path.Combine(Path.GetTempPath(), "garronex-mbi-tests-app");

        public MbiHostedApp()
        {
            new DatabaseFixture();
            string src = Path.Combine(DatabaseFixture.RepoRoot, "010_GarroNexMBI", "src", "GarroNexMBI");
            if (!File.Exists(Path.Combine(src, "bin", "GarroNexMBI.dll"))) throw new InvalidOperationException("010 is not built: " + src);
            if (Directory.Exists(Root)) Directory.Delete(Root, true);
            Copy(src, Root);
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

    [Collection("Database")]
    public class MbiHttpTests : IClassFixture<MbiHostedApp>
    {
        readonly CookieContainer cookies = new CookieContainer();
        static string Url(string page) { return "http://127.0.0.1:" + MbiHostedApp.Port + "/" + page; }

        public MbiHttpTests(MbiHostedApp app) { }

        // one request: status, redirect target and body (the response is closed)
        class Reply { public HttpStatusCode Status; public string Location; public string Body; }

        Reply Send(string page, string post)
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

        string LoginPost(string html, string user, string password)
        {
            string vs = Regex.Match(html, "id=\"__VIEWSTATE\" value=\"([^\"]*)\"").Groups[1].Value;
            string ev = Regex.Match(html, "id=\"__EVENTVALIDATION\" value=\"([^\"]*)\"").Groups[1].Value;
            return "__VIEWSTATE=" + Uri.EscapeDataString(vs) + "&__EVENTVALIDATION=" + Uri.EscapeDataString(ev) +
                   "&edUserName=" + Uri.EscapeDataString(user) + "&edPassword=" + Uri.EscapeDataString(password) + "&btnlogin=OK";
        }

        [Fact]
        public void Login_FormServed_WrongPasswordRefused_PagesNeedLogin()
        {
            Guid tech = MbiKit.TechID;
            Reply r = Send("default.aspx", null);
            Assert.Equal(HttpStatusCode.OK, r.Status);
            string html = r.Body;
            Assert.Contains("name=\"edUserName\"", html);
            Assert.Contains("type=\"password\"", html);

            // a wrong password: no authentication cookie, the login page stays
            r = Send("default.aspx", LoginPost(html, MbiKit.TechLogin, "wrong"));
            Assert.Equal(HttpStatusCode.OK, r.Status);
            Assert.Null(cookies.GetCookies(new Uri(Url("")))[".GARRONEXMBI"]);

            // the right password: the login page's licence check (no subscription) refuses it too
            r = Send("default.aspx", LoginPost(Send("default.aspx", null).Body, MbiKit.TechLogin, MbiKit.TechPassword));
            Assert.Equal(HttpStatusCode.OK, r.Status);
            Assert.Null(cookies.GetCookies(new Uri(Url("")))[".GARRONEXMBI"]);

            // every job's page sends an anonymous user to the login page
            foreach (string page in new[] { "schedule.aspx", "ro.aspx?t=Memo", "labor.aspx", "status.aspx", "sign.aspx", "memoedit.aspx", "memoto.aspx", "cmd.aspx", "sched2labor.aspx" })
            {
                r = Send(page, null);
                Assert.Equal(HttpStatusCode.Found, r.Status);
                Assert.Contains("default.aspx?ReturnUrl=", r.Location);
            }
        }
    }
}
