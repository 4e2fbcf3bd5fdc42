using System;
using System.Collections.Specialized;
using System.Threading;
using System.Web.SessionState;
using System.Web.UI.WebControls;
using GARRATO.GarroNex.BLL;
using GarroNexMBI;
using Xunit;

namespace GarroNex.Tests.MBI
{
    // What the HTTP tests (MbiHttpTests) cannot reach, through the page classes, logged in behind the
    // login page's licence check (see MbiKit): the login rule's schedulable part and the labor save.
    // Work orders are made as the administrator, the pages run as the technician.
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

        // Over HTTP labor.aspx stops before its form shows (MbiHttpTests.Labor_...): its save, as the form posts it.
        [Fact]
        public void Labor_Edit()
        {
            Workorder wo = Scheduled(DateTime.Today.AddHours(3), "Labor client");
            WorkorderItemLabor l = wo.WorkorderItems[0].Labors.Add(wo.WorkorderItems[0]);
            l.UserID = MbiKit.TechID;
            l = ((Workorder)wo.Save()).WorkorderItems[0].Labors[0];

            // labor.aspx saves what the form posts (its id parameter is a hidden string)
            IHttpSessionState s = Tech();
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
        }
    }
}
