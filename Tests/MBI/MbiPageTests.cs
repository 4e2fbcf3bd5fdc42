using System;
using System.Collections.Specialized;
using System.Linq;
using System.Threading;
using System.Web.SessionState;
using System.Web.UI.WebControls;
using GARRATO.GarroNex.BLL;
using GarroNexMBI;
using Xunit;

namespace GarroNex.Tests.MBI
{
    // The mobile app's jobs through its page classes, logged in behind the login page's licence check
    // (see MbiKit). Work orders are made as the administrator, the pages run as the technician.
    [Collection("Database")]
    public class MbiPageTests
    {
        readonly DatabaseFixture db;
        public MbiPageTests(DatabaseFixture db) { this.db = db; }

        Workorder Scheduled(DateTime start, string client)
        {
            db.Use();
            return MbiKit.NewScheduledWorkorder(start, client);
        }

        static IHttpSessionState Tech()
        {
            return MbiKit.LoginSession(MbiKit.TechLogin, MbiKit.TechPassword);
        }

        [Fact]
        public void LoginRuleAcceptsTheSchedulableUserAndRefusesAWrongPassword()
        {
            db.Use();
            Guid tech = MbiKit.TechID;
            MbiKit.SetTechSchedulable(true);
            try
            {
                AyaBizUtils.Login(MbiKit.TechLogin, "wrong");
                Assert.False(Thread.CurrentPrincipal.Identity.IsAuthenticated);
                AyaBizUtils.Login(MbiKit.TechLogin, MbiKit.TechPassword);
                Assert.True(Thread.CurrentPrincipal.Identity.IsAuthenticated);
                Assert.Equal(tech, util.CurrentUserID);
                // the login page's rule: authenticated, no client or head office account, schedulable
                Assert.True(User.GetItem(tech).IsScheduleable);
                Assert.False(User.GetItem(tech).IsClientOrHeadOfficeAccount);
            }
            finally
            {
                MbiKit.SetTechSchedulable(false);
                db.Use();
            }
        }

        [Fact]
        public void DaySchedule_TodayPreviousNext()
        {
            Workorder wo = Scheduled(DateTime.Today.AddHours(1), "Schedule client");
            string number = wo.WorkorderService.ServiceNumber.ToString();
            // the appointments shown are those of active schedulable users: schedulable for this span only
            MbiKit.SetTechSchedulable(true);
            try
            {
                IHttpSessionState s = Tech();

                schedule p = MbiKit.Run<schedule>(s, "");
                Assert.Equal(DateTime.Today.ToShortDateString(), MbiKit.Get<Label>(p, "lblActiveDay").Text);
                Assert.Contains(">" + number + "<", MbiKit.Get<Literal>(p, "litsched").Text);
                Assert.Contains("Schedule client", MbiKit.Get<Literal>(p, "litsched").Text);

                p = MbiKit.Run<schedule>(s, "", new NameValueCollection(), "btnPrev_Click");
                Assert.Equal(DateTime.Today.AddDays(-1).ToShortDateString(), MbiKit.Get<Label>(p, "lblActiveDay").Text);
                Assert.DoesNotContain("Schedule client", MbiKit.Get<Literal>(p, "litsched").Text);
                Assert.True(MbiKit.Get<Button>(p, "btnToday").Visible);

                p = MbiKit.Run<schedule>(s, "", new NameValueCollection(), "btnNext_Click");
                p = MbiKit.Run<schedule>(s, "", new NameValueCollection(), "btnNext_Click");
                Assert.Equal(DateTime.Today.AddDays(1).ToShortDateString(), MbiKit.Get<Label>(p, "lblActiveDay").Text);

                p = MbiKit.Run<schedule>(s, "", new NameValueCollection(), "btnToday_Click");
                Assert.Equal(DateTime.Today.ToShortDateString(), MbiKit.Get<Label>(p, "lblActiveDay").Text);
                Assert.Contains("Schedule client", MbiKit.Get<Literal>(p, "litsched").Text);
            }
            finally
            {
                MbiKit.SetTechSchedulable(false);
            }
        }

        [Fact]
        public void ViewRecord_ScheduledWorkorderAndClient()
        {
            Workorder wo = Scheduled(DateTime.Today.AddHours(2), "View client");
            Guid su = wo.WorkorderItems[0].ScheduledUsers[0].ID;
            IHttpSessionState s = Tech();

            RoPage p = MbiKit.Run<RoPage>(s, "t=WorkorderItemScheduledUser&id=" + su);
            string html = MbiKit.Get<Literal>(p, "lit").Text;
            Assert.Contains("Item of View client", html);
            Assert.Contains("status.aspx?id=" + wo.WorkorderItems[0].ID, html);
            Assert.Contains("sign.aspx?id=" + wo.ID, html);

            p = MbiKit.Run<RoPage>(s, "t=Client&id=" + wo.ClientID);
            Assert.Contains("View client", MbiKit.Get<Literal>(p, "lit").Text);
            Assert.Equal("View client", p.Title);
        }

        [Fact]
        public void Labor_AddToItemThenEdit()
        {
            Workorder wo = Scheduled(DateTime.Today.AddHours(3), "Labor client");
            Guid item = wo.WorkorderItems[0].ID;
            IHttpSessionState s = Tech();

            // cmd.aspx adds a labor entry for the current user (its command is a hidden string)
            MbiKit.Run<cmd>(s, "cmd=" + Uri.EscapeDataString(MbiKit.Hidden(1)) + "&id=" + item);
            db.Use();
            Workorder saved = Workorder.GetItem(wo.ID);
            Assert.Single(saved.WorkorderItems[0].Labors);
            WorkorderItemLabor l = saved.WorkorderItems[0].Labors[0];
            Assert.Equal(MbiKit.TechID, l.UserID);
            Assert.EndsWith(l.ID.ToString(), MbiKit.LastRedirect);

            // labor.aspx saves what the form posts (its id parameter is a hidden string)
            s = Tech();
            DateTime start = DateTime.Today.AddHours(3);
            NameValueCollection form = new NameValueCollection();
            MbiKit.Run<labor>(s, MbiKit.Hidden(2032) + "=" + l.ID, form, "bok_Click", page =>
            {
                MbiKit.Get<TextBox>(page, "edstart").Text = start.ToString();
                MbiKit.Get<TextBox>(page, "edstop").Text = start.AddMinutes(90).ToString();
                MbiKit.Get<TextBox>(page, "edquant").Text = 1.5m.ToString();
                MbiKit.Get<TextBox>(page, "ednc").Text = "0";
                MbiKit.Get<TextBox>(page, "eddetails").Text = "Replaced the fan";
            });
            db.Use();
            l = Workorder.GetItem(wo.ID).WorkorderItems[0].Labors[0];
            Assert.Equal(1.5m, l.ServiceRateQuantity);
            Assert.Equal("Replaced the fan", l.ServiceDetails);
            Assert.Equal(start, Convert.ToDateTime(l.ServiceStartDate));

            // sched2labor.aspx (Default.2.aspx.cs) turns the scheduled appointment into labor
            Guid su = wo.WorkorderItems[0].ScheduledUsers[0].ID;
            MbiKit.Run<sched2labor>(Tech(), "id=" + su);
            db.Use();
            Assert.Equal(2, Workorder.GetItem(wo.ID).WorkorderItems[0].Labors.Count);
            Assert.StartsWith("labor.aspx?id=", MbiKit.LastRedirect.TrimStart('/'));
        }

        [Fact]
        public void Status_SetOnItem()
        {
            db.Use();
            WorkorderStatuses all = WorkorderStatuses.GetItems();
            WorkorderStatus st = all.Add();
            st.Active = true;
            st.Name = "Mobile done " + Guid.NewGuid().ToString("N").Substring(0, 6);
            all.Save();
            Guid statusID = Guid.Empty;
            foreach (WorkorderStatusPickList.WorkorderStatusPickListInfo i in WorkorderStatusPickList.GetList())
                if (i.Name == st.Name) statusID = i.ID;
            Workorder wo = Scheduled(DateTime.Today.AddHours(4), "Status client");
            Guid item = wo.WorkorderItems[0].ID;
            IHttpSessionState s = Tech();

            status p = MbiKit.Run<status>(s, "id=" + item);
            Assert.Contains(MbiKit.Get<DropDownList>(p, "stat").Items.FindByValue(statusID.ToString()), MbiKit.Get<DropDownList>(p, "stat").Items.Cast<ListItem>());

            s[SessionKeys.LastMonitorPage] = "/schedule.aspx";
            MbiKit.Run<status>(s, "id=" + item, new NameValueCollection { { "stat", statusID.ToString() } });
            Assert.Equal("/schedule.aspx", MbiKit.LastRedirect);
            db.Use();
            Assert.Equal(statusID, Workorder.GetItem(wo.ID).WorkorderItems[0].WorkorderStatusID);
        }

        [Fact]
        public void Signature_CaptureAndSave()
        {
            Workorder wo = Scheduled(DateTime.Today.AddHours(5), "Sign client");
            IHttpSessionState s = Tech();
            string code = "{width=300height=100captured=2026:12:14:10:30:0}X10,10 20,15 30,30 40,35X50,50 60,60";

            MbiKit.Run<sign>(s, "id=" + wo.ID, new NameValueCollection { { SignatureCapture.SigWebSignature, code } }, "btnOK_Click");
            db.Use();
            AySignature sig = Workorder.GetItem(wo.ID).WorkorderService.Signature;
            Assert.True(sig.HasSignature);
            Assert.Equal(300, sig.Width);
            Assert.Equal("10,10 20,15 30,30 40,35X50,50 60,60", sig.StrokePath);
        }

        [Fact]
        public void Memo_ViewListAndReplyLink()
        {
            db.Use();
            Memo m = Memo.NewItem();
            m.ToID = MbiKit.TechID;
            m.Subject = "Parts arrived";
            m.Message = "The fan is in.";
            m = (Memo)m.Save();
            IHttpSessionState s = Tech();

            RoPage p = MbiKit.Run<RoPage>(s, "t=Memo");
            Assert.Contains("Parts arrived", MbiKit.Get<Literal>(p, "lit").Text);
            p = MbiKit.Run<RoPage>(s, "t=Memo&id=" + m.ID);
            Assert.Contains("The fan is in.", MbiKit.Get<Literal>(p, "lit").Text);
            Assert.Contains("memoedit.aspx?id=" + m.ID, MbiKit.Get<Literal>(p, "lit").Text);
        }
    }
}
