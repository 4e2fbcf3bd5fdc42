using System;
using GARRATO.GarroNex.BLL;
using GarroNex;
using Xunit;
using static GarroNex.Tests.Desktop.JobsBKit;

namespace GarroNex.Tests.Desktop
{
    // Schedule markers, the schedule view and the dashboard, reached as the main window reaches them.
    [Collection("Desktop")]
    public class JobsAScheduleTests
    {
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
            m.ARGB = System.Drawing.Color.SteelBlue.ToArgb();
            m = (ScheduleMarker)m.Save();
            string changed = Name("marker");
            int errors = fx.UiErrors.Count;
            Edit<ScheduleMarkerForm>(fx, RootObjectTypes.ScheduleMarker, m.ID, f =>
            {
                Showing(m.Name, C(f, "nameTextBox"));
                Enter(C(f, "nameTextBox"), "Text", changed);
                Tool(f, "CTSaveExit");
            });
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
                DesktopFixture.Call(main, "SelectServiceNodeToLoad", "glCust", "", false);
                return main.frmMainSchedule;
            });
            Assert.NotNull(view);
            // Unlicensed: no user is scheduleable, so the view lists no one.
            Assert.Empty(fx.Ui(() => main.frmMainSchedule.VisibleUsers));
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
                DesktopFixture.Call(main, "SelectServiceNodeToLoad", "glCRM", "", false);
                return DesktopFixture.Field<DashboardForm>(main, "CurrentDashboardForm");
            });
            Assert.NotNull(dash);
            string[] rows = null;
            Exception more = null;
            fx.Ui(() =>
            {
                DashboardForm d = DesktopFixture.Field<DashboardForm>(main, "CurrentDashboardForm");
                DesktopFixture.Call(d, "btnRefreshDashboard_Click", d, EventArgs.Empty);
                System.Windows.Forms.DataGridView g = DesktopFixture.Field<System.Windows.Forms.DataGridView>(d, "compNewServiceRequestsDataGrid");
                rows = new string[g.Rows.Count];
                for (int i = 0; i < rows.Length; i++) rows[i] = (string)g.Rows[i].Cells[1].FormattedValue;
                // The "more" row finds the dashboard's criteria for the request list; setting them
                // on the administrator's unsaved view of that list stops (README).
                try { DesktopFixture.Call(d, "grid_CellClick", g, new System.Windows.Forms.DataGridViewCellEventArgs(1, rows.Length - 1)); }
                catch (System.Reflection.TargetInvocationException e) { more = e.InnerException; }
            });
            Assert.Equal(4, rows.Length);
            Assert.DoesNotContain("", rows);
            Assert.Equal(fx.Ui(() => DesktopFixture.Field<LocalizedTextTable>(null, "_ControlText", typeof(Util)).GetLocalizedText("LocationNone")), rows[3]);
            Assert.IsType<ApplicationException>(more);
            Assert.Contains("SubstituteCriteria", more.Message);
        }
    }
}
