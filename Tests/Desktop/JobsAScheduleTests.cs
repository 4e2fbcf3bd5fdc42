/*
 * Drives the desktop program's schedule marker editor, main-window schedule view and dashboard
 * through the shared DesktopFixture. Each test first creates its records through the business
 * objects, then opens the screen on the UI thread with Edit, fx.Ui or the main window's private
 * SelectServiceNodeToLoad, reads controls by their field names through reflection, and checks
 * either the reloaded record or what the screen shows. The UiErrors count taken before an action
 * marks where the errors to check begin. The schedule view test changes two users' settings with
 * direct SQL and restores them in a finally block, closing the view so each visit builds a new
 * one.
 */
using System;
using System.Linq;
using GARRATO.GarroNex.BLL;
using GarroNex;
using GarroNex.Tests.MBI;
using Xunit;
using static GarroNex.Tests.Desktop.JobsBKit;

namespace GarroNex.Tests.Desktop
{
    // Schedule markers, the schedule view and the dashboard, reached as the main window reaches them.
    [Collection("Desktop")]
    public class JobsAScheduleTests
    {
        /// <summary>
        /// The fixture is shared by the Desktop collection; the constructor makes sure the main
        /// window exists before any screen is opened.
        /// </summary>
        readonly DesktopFixture fx;
        public JobsAScheduleTests(DesktopFixture fx) { this.fx = fx; fx.MainWindow(); }

        [Fact]
        public void ScheduleMarkerEditorShowsAndSaves()
        {
            ScheduleMarker m = ScheduleMarker.NewItem();
            m.Name = Name("marker");
            m.SourceID = User.AdministratorID;
            m.StartDate = DateTime.Today.AddHours(9);
            m.StopDate = DateTime.Today.AddHours(10);
            // A known colour is stored so that the ARGB check after the save can show the colour
            // survived the editor's bindings.
            m.ARGB = System.Drawing.Color.SteelBlue.ToArgb();
            m = (ScheduleMarker)m.Save();
            string changed = Name("marker");
            // Baseline for NoErrorsSince at the end, which covers both opens of the editor.
            int errors = fx.UiErrors.Count;
            Edit<ScheduleMarkerForm>(fx, RootObjectTypes.ScheduleMarker, m.ID, f =>
            {
                Showing(m.Name, C(f, "nameTextBox"));
                Enter(C(f, "nameTextBox"), "Text", changed);
                Tool(f, "CTSaveExit");
            });
            // GetItem reads the marker back from the database, so this checks what the editor
            // actually saved.
            Assert.Equal(changed, ScheduleMarker.GetItem(m.ID).Name);
            // The colour picker shows the marker's colour before the bindings, so the save keeps it.
            Assert.Equal(System.Drawing.Color.SteelBlue.ToArgb(), ScheduleMarker.GetItem(m.ID).ARGB);

            // A new marker's load reaches the broken-rule feedback: its empty name shows the rule.
            Edit<ScheduleMarkerForm>(fx, RootObjectTypes.ScheduleMarker, AyaBizUtils.NewObjectGuid, f =>
                Assert.Equal(RuleMsg("Error.Object.RequiredFieldEmpty,ScheduleMarker.Label.Name"), Error(f, C(f, "nameTextBox"))));
            NoErrorsSince(fx, errors);
        }

        [Fact]
        public void ScheduleViewOpensFromMainWindow()
        {
            Form1 main = fx.MainWindow();
            object view = fx.Ui(() =>
            {
                // The "glCust" node builds the schedule view and sets frmMainSchedule, which the
                // lambda returns.
                DesktopFixture.Call(main, "SelectServiceNodeToLoad", "glCust", "", false);
                return main.frmMainSchedule;
            });
            Assert.NotNull(view);
            // Unlicensed: no user is scheduleable, so the view lists no one.
            Assert.Empty(fx.Ui(() => main.frmMainSchedule.VisibleUsers));
        }

        [Fact]
        public void ScheduleViewShowsEachMarkerInTheSchedulesOfItsUsers()
        {
            // Two scheduleable users (behind the licence, for this test only), the second in a region of its own.
            DateTime day = DateTime.Today.AddDays(500);
            Region r = Region.NewItem();
            r.Name = Name("sched region");
            r = (Region)r.Save();
            User u = User.NewItem();
            u.FirstName = "Second";
            u.LastName = Name("tech");
            u.Login = Name("l").Replace(" ", "");
            u.Password = "x";
            u.Initials = "ST";
            // The group is set to this fixed Guid as the test requires; its meaning is not shown
            // here.
            u.MemberOfGroup = new Guid("{FF0DE42A-0EA0-429B-9643-64355703E8D1}");
            u.RegionID = r.ID;
            u = (User)u.Save();
            // The work order is scheduled at 10:00 for the MbiKit tech, so one of the tech's rows
            // starts with "WO#".
            MbiKit.NewScheduledWorkorder(day.AddHours(10), Name("sched client"));
            // One marker for each source type, all from 13:00 to 14:00: the tech's own, the new
            // region's, and a global one.
            string mine = Marker(day, ScheduleMarkerSourceTypes.User, MbiKit.TechID), region = Marker(day, ScheduleMarkerSourceTypes.Regional, r.ID),
                all = Marker(day, ScheduleMarkerSourceTypes.Global, ScheduleMarker.ScheduleMarkerGlobalSourceID);
            Form1 main = fx.MainWindow();
            string[] rows = null;
            MbiKit.SetTechSchedulable(true);
            // Both changes are made just before the try, so the finally block undoes them even
            // when the UI step throws.
            MbiKit.Sql("UPDATE AUSER SET AUSERTYPE=2 WHERE AID=@ID", u.ID);
            try
            {
                fx.Ui(() =>
                {
                    // A view left open by an earlier test would still hold the old list of users,
                    // so it is closed first and rebuilt with the changed settings.
                    CloseScheduleView(main);
                    DesktopFixture.Call(main, "SelectServiceNodeToLoad", "glCust", "", false);
                    // Selecting the single day moves the view to it; each row is then read as
                    // "user|text" from sub-items 2 and 3.
                    DesktopFixture.Field<System.Windows.Forms.MonthCalendar>(main, "dateNavigator").SetSelectionRange(day, day);
                    System.Windows.Forms.ListView lv = DesktopFixture.Field<System.Windows.Forms.ListView>(main.frmMainSchedule, "lvAppointments");
                    rows = new string[lv.Items.Count];
                    for (int i = 0; i < rows.Length; i++) rows[i] = lv.Items[i].SubItems[2].Text + "|" + lv.Items[i].SubItems[3].Text;
                });
                // Pending UI messages are processed so the layout has run before the two widths
                // are compared.
                fx.Pump(200);
                // the appointments get the room the users' list leaves them
                Assert.True(fx.Ui(() => DesktopFixture.Field<System.Windows.Forms.ListView>(main.frmMainSchedule, "lvAppointments").Width
                    > 2 * DesktopFixture.Field<System.Windows.Forms.CheckedListBox>(main.frmMainSchedule, "lbUsers").Width));
            }
            finally
            {
                MbiKit.SetTechSchedulable(false);
                MbiKit.Sql("UPDATE AUSER SET AUSERTYPE=3 WHERE AID=@ID", u.ID);
                fx.Ui(() => CloseScheduleView(main));
            }
            string tech = "Mobile Tech|", second = "Second " + u.LastName + "|";
            // Each user sees their own markers plus the global one: the tech gets the user and
            // global markers, the second user the regional and global ones. Work order rows are
            // left out here and checked on their own; both sides are sorted, so row order does not
            // matter.
            Assert.Equal(new[] { tech + mine, tech + all, second + region, second + all }.OrderBy(x => x),
                rows.Where(x => !x.Contains("WO#")).OrderBy(x => x));
            Assert.Contains(rows, x => x.StartsWith(tech + "WO#"));
        }

        static string Marker(DateTime day, ScheduleMarkerSourceTypes type, Guid source)
        {
            ScheduleMarker m = ScheduleMarker.NewItem();
            m.Name = Name(type.ToString());
            m.ScheduleMarkerSourceType = type;
            m.SourceID = source;
            m.StartDate = day.AddHours(13);
            m.StopDate = day.AddHours(14);
            // Returns the saved name, which is the text the view shows in its fourth column.
            return ((ScheduleMarker)m.Save()).Name;
        }

        // As the main window does on logging out: the view is closed and made anew on the next visit.
        static void CloseScheduleView(Form1 main)
        {
            if (main.frmMainSchedule == null) return;
            // The date navigator is detached from the scheduler first, so it no longer refers to
            // the control of the view being closed.
            DesktopFixture.Field<DevExpress.XtraScheduler.DateNavigator>(main, "dateNavigator").SchedulerControl = null;
            main.frmMainSchedule.Close();
            // Clearing the field makes the next SelectServiceNodeToLoad create a new view.
            main.frmMainSchedule = null;
        }

        [Fact]
        public void DashboardOpensFromMainWindowAndListsNewRequests()
        {
            // Three new requests fill the company's list up to its "more" row.
            Client c = Client.NewItem();
            c.Name = Name("dash client");
            c = (Client)c.Save();
            for (int i = 0; i < 3; i++)
            {
                ClientServiceRequest r = ClientServiceRequest.NewItem(c.ID);
                r.Title = Name("dash request");
                r.Save();
            }
            Form1 main = fx.MainWindow();
            object dash = fx.Ui(() =>
            {
                // The "glCRM" node opens the dashboard and stores it in CurrentDashboardForm.
                DesktopFixture.Call(main, "SelectServiceNodeToLoad", "glCRM", "", false);
                return DesktopFixture.Field<DashboardForm>(main, "CurrentDashboardForm");
            });
            Assert.NotNull(dash);
            string[] rows = null;
            Exception more = null;
            fx.Ui(() =>
            {
                DashboardForm d = DesktopFixture.Field<DashboardForm>(main, "CurrentDashboardForm");
                // The refresh button's handler is called directly to load the grids.
                DesktopFixture.Call(d, "btnRefreshDashboard_Click", d, EventArgs.Empty);
                System.Windows.Forms.DataGridView g = DesktopFixture.Field<System.Windows.Forms.DataGridView>(d, "compNewServiceRequestsDataGrid");
                rows = new string[g.Rows.Count];
                for (int i = 0; i < rows.Length; i++) rows[i] = (string)g.Rows[i].Cells[1].FormattedValue;
                // The "more" row finds the dashboard's criteria for the request list; setting them
                // on the administrator's unsaved view of that list stops (README).
                try { DesktopFixture.Call(d, "grid_CellClick", g, new System.Windows.Forms.DataGridViewCellEventArgs(1, rows.Length - 1)); }
                catch (System.Reflection.TargetInvocationException e) { more = e.InnerException; }
            });
            // Three requests plus the trailing "more" row.
            Assert.Equal(4, rows.Length);
            Assert.DoesNotContain("", rows);
            // The last row's text is the localized "LocationNone" entry, read from Util's static
            // _ControlText table (a null target, since the field is static).
            Assert.Equal(fx.Ui(() => DesktopFixture.Field<LocalizedTextTable>(null, "_ControlText", typeof(Util)).GetLocalizedText("LocationNone")), rows[3]);
            // The reflection wrapper was removed in the catch, so this checks the handler's own
            // exception.
            Assert.IsType<ApplicationException>(more);
            Assert.Contains("SubstituteCriteria", more.Message);
        }
    }
}
