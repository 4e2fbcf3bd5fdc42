/*
 * Renders one day of the current user's schedule as HTML, with previous, next and today buttons
 * that move the viewed day, which is kept in session state. The button handlers only change that
 * session day. Page_LoadComplete builds the content after postback events have run, so the output
 * shows the new day. Appointments in the 24 hours from the viewed day's midnight are loaded, and
 * their workorders' service records are fetched in one list call. Each entry becomes an HTML
 * fragment in one of two tables, which are then sorted by start time and written between a
 * page-menu header and footer.
 */
using System;
using System.Data;
using System.Collections.Generic;
using GARRATO.GarroNex.BLL;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Text;
namespace GarroNexMBI
{
    public class schedule : System.Web.UI.Page
    {
        protected System.Web.UI.HtmlControls.HtmlForm form1;
        protected Literal lithead;
        protected Button btnPrev;
        protected Label lblActiveDay;
        protected Button btnNext;
        protected Button btnToday;
        protected Literal litsched;
        protected Literal litfoot;

        /// <summary>
        /// Backed by session so the viewed day survives postbacks and page visits. The first read
        /// seeds it with today's date at midnight, and the buttons only move it by whole days, so
        /// it stays at midnight.
        /// </summary>
        protected DateTime CurrentSchedDay
        {
            get
            {
                if (Session["SchedDate"] == null)
                    Session["SchedDate"] = DateTime.Today;
                return (DateTime)Session["SchedDate"];
            }
            set { Session["SchedDate"] = value; }
        }

        protected void Page_Load(object sender, EventArgs e)
        {
            // Besides the localized title, this records this page's URL as the last monitor page;
            // status.aspx redirects to that URL after saving a status change.
            Title = util.LocaleText("MySchedule");

            //SET RETURN
            Session[SessionKeys.LastMonitorPage] = util.BaseURL + "schedule.aspx";


        }
        /// <summary>
        /// Building here instead of in Page_Load matters: ASP.NET raises button click events after
        /// Load, so only at LoadComplete has btnNext, btnPrev or btnToday already changed
        /// CurrentSchedDay.
        /// </summary>
        protected void Page_LoadComplete(object sender, EventArgs e)
        {
            //fill in schedule content, header, and footer
            buildSchedule();
        }

        //Fill schedule, header and footer content
        private void buildSchedule()
        {
            // Upcoming or in-progress workorder appointments collect here. Both tables use fsort
            // as the start time for ordering and fcontent as the finished HTML fragment.
            DataTable dtfutureitems = new DataTable();
            DataColumn fsort = dtfutureitems.Columns.Add("fsort", typeof(DateTime));
            DataColumn fcontent = dtfutureitems.Columns.Add("fcontent", typeof(string));

            // Everything else shown for the day, including visible schedule markers, collects here
            // under the same column names.
            DataTable dtpastitems = new DataTable();
            DataColumn psort = dtpastitems.Columns.Add("fsort", typeof(DateTime));
            DataColumn pcontent = dtpastitems.Columns.Add("fcontent", typeof(string));

            DataRow dr = null;


            lblActiveDay.Text = CurrentSchedDay.ToShortDateString();
            // The return-to-today button appears only when a day other than today is being viewed.
            if (CurrentSchedDay == DateTime.Today)
            {
                btnToday.Visible = false;
            }
            else
            {
                btnToday.Visible = true;
                btnToday.Text = util.LocaleText("ReturnToToday");
            }

            //Get active day
            DateTime day, dayend;
            day = CurrentSchedDay;
            // The window spans the whole viewed day: for example, 00:00 on the viewed date up to
            // 00:00 the next day.
            dayend = day.AddHours(24);

            // Only the current user's appointments in that window are requested.
            AppointmentList alist = AppointmentList.GetList(CurrentSchedDay, dayend, util.CurrentUserID);

            User theuser = util.CurrentUser;

            StringBuilder sb = new StringBuilder();
            WorkorderServiceList wslist = null;
            List<Guid> woids = new List<Guid>();
            //Add WO id's to a list so can do a single list request to catch site and load client straight from service
            foreach (AppointmentList.AppointmentListInfo a in alist)
            {
                // Only scheduled-user workorder items carry a workorder ID that needs service
                // data; schedule markers are skipped in this pass.
                switch (a.SourceObjectType)
                {
                    case RootObjectTypes.WorkorderItemScheduledUser:
                        woids.Add(a.WorkorderID);
                        break;
                }
            }
            // One request covers every collected workorder, rather than one lookup per
            // appointment.
            wslist = WorkorderServiceList.GetListFromIDList(woids);


            WorkorderServiceList.WorkorderServiceListInfo ws;
            int fcount = 0;
            foreach (AppointmentList.AppointmentListInfo a in alist)
            {
                switch (a.SourceObjectType)
                {
                    case RootObjectTypes.WorkorderItemScheduledUser:
                        // The future bucket is measured from the clock, not from the viewed day.
                        // It takes appointments starting within the next hour or already running.
                        // At 10:00, 10:30-11:00 and 09:30-10:30 go to future, while 11:30-12:00
                        // and 08:00-09:00 fall to the schedule table.
                        ws = FindService(a.WorkorderID, wslist);

                        //Look for appointments in the future or wanting to
                        if ((a.StartDateTime >= System.DateTime.Now && a.StartDateTime < System.DateTime.Now.AddHours(1)) ||
                           (a.StartDateTime <= System.DateTime.Now && a.EndDateTime > System.DateTime.Now))
                        {
                            //APP IN FUTURE OR SOON
                            fcount++;

                            // Setting Length to zero reuses the one builder for each fragment.
                            sb.Length = 0;
                            sb.Append("<div style=\"white-space: normal;\">");
                            sb.Append(a.StartDateTime.ToShortTimeString());
                            sb.Append("&nbsp;to&nbsp;");
                            sb.Append(a.EndDateTime.ToShortTimeString());
                            sb.Append("</big></div>");
                            sb.Append("<br />");
                            // Future entries pass their running count as the first GetRoLink
                            // argument; the other branches pass an empty string.
                            sb.Append(util.GetRoLink(fcount.ToString(), a.SourceObjectID, RootObjectTypes.WorkorderItemScheduledUser, a.ServiceNumber.ToString()));
                            sb.Append("&nbsp;");
                            sb.Append(util.GetRoLink("", ws.LT_O_Client.Value, RootObjectTypes.Client, ws.LT_O_Client.Display));
                            sb.Append("<br />");
                            sb.Append(util.GetWOItemStatusLink(a.WorkorderItemID));
                            // The start time is stored beside the HTML so the table can be sorted
                            // before output.
                            dr = dtfutureitems.NewRow();
                            dr["fsort"] = a.StartDateTime;
                            dr["fcontent"] = sb.ToString();
                            dtfutureitems.Rows.Add(dr);

                        }
                        else
                        {
                            //APP IN PAST OR RECENTLY
                            sb.Length = 0;
                            sb.Append("<div style=\"white-space: normal;\">");
                            sb.Append(a.StartDateTime.ToShortTimeString());
                            sb.Append("&nbsp;to&nbsp;");
                            sb.Append(a.EndDateTime.ToShortTimeString());
                            sb.Append("</big></div>");
                            sb.Append("<br />");
                            sb.Append(util.GetRoLink("", a.SourceObjectID, RootObjectTypes.WorkorderItemScheduledUser, a.ServiceNumber.ToString()));
                            sb.Append("&nbsp;");
                            sb.Append(util.GetRoLink("", ws.LT_O_Client.Value, RootObjectTypes.Client, ws.LT_O_Client.Display));
                            sb.Append("<br />");
                            sb.Append(util.GetWOItemStatusLink(a.WorkorderItemID));
                            dr = dtpastitems.NewRow();
                            dr["fsort"] = a.StartDateTime;
                            dr["fcontent"] = sb.ToString();
                            dtpastitems.Rows.Add(dr);

                        }
                        break;
                    // Schedule markers are shown only when they apply to this user.
                    case RootObjectTypes.ScheduleMarker:
                        //Visibility decisions here

                        bool isvisible = false;
                        // A marker is visible if it targets the user's region, everyone, this
                        // user, the user's dispatch zone, or a group containing the user. Any
                        // other target type leaves it hidden.
                        switch (a.AppliesToObjectType)
                        {
                            case RootObjectTypes.Region:
                                if (theuser.RegionID == a.AppliesToObjectID)
                                    isvisible = true;
                                break;
                            case RootObjectTypes.Global:
                                isvisible = true;
                                break;
                            case RootObjectTypes.User:
                                if (theuser.ID == a.AppliesToObjectID)
                                    isvisible = true;
                                break;
                            case RootObjectTypes.DispatchZone:
                                if (theuser.DispatchZoneID == a.AppliesToObjectID)
                                    isvisible = true;
                                break;
                            case RootObjectTypes.ScheduleableUserGroup:
                                // The group's member list is loaded for each such marker, so every
                                // group marker costs a separate request.
                                ScheduleableUserGroupUsersList ulist = ScheduleableUserGroupUsersList.GetList(a.AppliesToObjectID);
                                if (ulist.Contains(theuser.ID))
                                    isvisible = true;
                                break;
                        }

                        if (isvisible)
                        {

                            sb.Length = 0;
                            sb.Append("<div style=\"white-space: normal;\">");
                            sb.Append(a.StartDateTime.ToShortTimeString());
                            sb.Append("&nbsp;to&nbsp;");
                            sb.Append(a.EndDateTime.ToShortTimeString());
                            sb.Append("</big></div>");
                            sb.Append("<br />");
                            sb.Append(util.GetRoLink("", a.SourceObjectID, RootObjectTypes.ScheduleMarker, a.Subject));
                            sb.Append("<br />");

                            // Visible markers always go to the schedule table, never the future
                            // one, whatever their times.
                            dr = dtpastitems.NewRow();
                            dr["fsort"] = a.StartDateTime;
                            dr["fcontent"] = sb.ToString();
                            dtpastitems.Rows.Add(dr);

                        }

                        break;
                }



            }


            //Compile future items and past items into one string
            sb.Length = 0;
            // A section with no rows is left out entirely, so an empty day renders nothing between
            // the menus.
            if (dtfutureitems.Rows.Count > 0)
            {
                sb.Append("<div style=\"white-space: normal;\"><big>");
                sb.Append(util.LocaleText("FUTURE_EVENTS"));
                sb.Append("</big></div>");
                sb.Append("<br />");
                DataView dvfutureitems = dtfutureitems.DefaultView;
                // Sorting the default view on fsort orders entries chronologically, regardless of
                // the order the appointment list returned them in.
                dvfutureitems.Sort = "fsort";
                foreach (DataRowView rv in dvfutureitems)
                {
                    sb.Append(rv["fcontent"].ToString());
                    sb.Append("<br />");
                }
                sb.Append("<hr />");
            }

            if (dtpastitems.Rows.Count > 0)
            {
                sb.Append("<div style=\"white-space: normal;\"><big>");
                sb.Append(util.LocaleText("SCHEDULE"));
                sb.Append("<br />");
                sb.Append("</big></div>");
                DataView dvpastitems = dtpastitems.DefaultView;
                dvpastitems.Sort = "fsort";
                foreach (DataRowView rv in dvpastitems)
                {
                    sb.Append(rv["fcontent"].ToString());
                    sb.Append("<br />");
                }

            }

            // The same page menu is placed above and below the schedule.
            string pagemenu = util.PageMenu("schedule");
            lithead.Text = pagemenu + "<hr />";
            litsched.Text = sb.ToString();
            litfoot.Text = "<hr />" + pagemenu;
        }


        /// <summary>
        /// Does a linear scan of the fetched service list for the workorder ID. When nothing
        /// matches, it returns a new, empty info object instead of null.
        /// </summary>
        private WorkorderServiceList.WorkorderServiceListInfo FindService(Guid woid, WorkorderServiceList wslist)
        {
            foreach (WorkorderServiceList.WorkorderServiceListInfo ws in wslist)
            {
                if (ws.LT_O_Workorder.Value == woid)
                    return ws;
            }
            return new WorkorderServiceList.WorkorderServiceListInfo();

        }






        #region events
        /// <summary>
        /// These handlers only change the session day. The rendering at LoadComplete picks up the
        /// change within the same request.
        /// </summary>
        protected void btnNext_Click(object sender, EventArgs e)
        {
            CurrentSchedDay = CurrentSchedDay.AddDays(1);
        }
        protected void btnPrev_Click(object sender, EventArgs e)
        {
            CurrentSchedDay = CurrentSchedDay.AddDays(-1);
        }
        protected void btnToday_Click(object sender, EventArgs e)
        {
            CurrentSchedDay = DateTime.Today;
        }
        #endregion events
    }
}
