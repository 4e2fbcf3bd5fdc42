using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraScheduler;
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
    /// <summary>
    /// The main window's schedule view: the scheduled work and schedule markers of the chosen
    /// scheduleable users over the days picked in the main window's date navigator. Written from
    /// its callers (Form1, Util, the work order forms): Form1 binds its date navigator to
    /// ScheduleControl and hands it over in DateNav; plug-ins get VisibleUsers and
    /// SelectedAppointments. The appointments come from the business layer's AppointmentList.
    /// </summary>
    public class ScheduleFormEx : System.Windows.Forms.Form
    {
        private SchedulerControl scheduleControl;
        private SplitContainer split;
        private CheckedListBox lbUsers;
        private ListView lvAppointments;
        private DateNavigator dateNav;
        private bool loadingUsers;

        public ScheduleFormEx()
        {
            InitializeComponent();
        }

        private void InitializeComponent()
        {
            scheduleControl = new SchedulerControl();
            split = new SplitContainer();
            lbUsers = new CheckedListBox();
            lvAppointments = new ListView();
            split.SuspendLayout();
            SuspendLayout();
            lbUsers.Dock = DockStyle.Fill;
            lbUsers.CheckOnClick = true;
            lbUsers.IntegralHeight = false;
            lbUsers.ItemCheck += new ItemCheckEventHandler(lbUsers_ItemCheck);
            lvAppointments.Dock = DockStyle.Fill;
            lvAppointments.View = View.Details;
            lvAppointments.FullRowSelect = true;
            lvAppointments.HideSelection = false;
            lvAppointments.Columns.Add("", 110);
            lvAppointments.Columns.Add("", 110);
            lvAppointments.Columns.Add("", 130);
            lvAppointments.Columns.Add("", 300);
            lvAppointments.DoubleClick += new EventHandler(lvAppointments_DoubleClick);
            scheduleControl.Dock = DockStyle.Fill;
            scheduleControl.Name = "ScheduleControl";
            scheduleControl.Controls.Add(lvAppointments);
            scheduleControl.VisibleIntervalChanged += new EventHandler(scheduleControl_VisibleIntervalChanged);
            split.Dock = DockStyle.Fill;
            split.FixedPanel = FixedPanel.Panel1;
            split.Panel1.Controls.Add(lbUsers);
            split.Panel2.Controls.Add(scheduleControl);
            ClientSize = new Size(800, 500);
            Controls.Add(split);
            // Once the split has the form's size: set on the split's default size it did not hold.
            split.SplitterDistance = 180;
            FormBorderStyle = FormBorderStyle.None;
            Name = "ScheduleFormEx";
            Text = "ScheduleFormEx";
            Load += new EventHandler(ScheduleFormEx_Load);
            split.ResumeLayout(false);
            ResumeLayout(false);
        }

        #region Public members
        /// <summary>The scheduler the main window's date navigator drives.</summary>
        public SchedulerControl ScheduleControl
        {
            get { return scheduleControl; }
        }

        /// <summary>The main window's date navigator; its selected days are the days shown.</summary>
        public DateNavigator DateNav
        {
            get { return dateNav; }
            set
            {
                if (dateNav == value)
                    return;
                if (dateNav != null)
                    dateNav.DateChanged -= new DateRangeEventHandler(dateNav_DateChanged);
                dateNav = value;
                if (dateNav != null)
                    dateNav.DateChanged += new DateRangeEventHandler(dateNav_DateChanged);
                RefreshAppointments();
            }
        }

        /// <summary>IDs of the users whose schedules are shown.</summary>
        public List<Guid> VisibleUsers
        {
            get
            {
                List<Guid> ids = new List<Guid>();
                foreach (UserItem u in lbUsers.CheckedItems)
                    ids.Add(u.ID);
                return ids;
            }
        }

        /// <summary>The appointments selected in the view (AppointmentList.AppointmentListInfo items).</summary>
        public object SelectedAppointments
        {
            get
            {
                List<AppointmentList.AppointmentListInfo> list = new List<AppointmentList.AppointmentListInfo>();
                foreach (ListViewItem li in lvAppointments.SelectedItems)
                    list.Add((AppointmentList.AppointmentListInfo)li.Tag);
                return list;
            }
        }

        /// <summary>A work order editor closed: its scheduled work may have moved.</summary>
        public void w_WorkorderUpdated(object sender, EventArgs e)
        {
            if (!IsDisposed)
                RefreshAppointments();
        }
        #endregion

        private void ScheduleFormEx_Load(object sender, EventArgs e)
        {
            lvAppointments.Columns[0].Text = Util._ControlText.GetLocalizedText("StartDate");
            lvAppointments.Columns[1].Text = Util._ControlText.GetLocalizedText("StopDate");
            lvAppointments.Columns[2].Text = Util._ControlText.GetLocalizedText("User");
            lvAppointments.Columns[3].Text = Util._ControlText.GetLocalizedText("Subject");
            loadingUsers = true;
            // Every active scheduleable user starts shown.
            foreach (UserListScheduleable.UserListScheduleableInfo u in UserListScheduleable.GetList())
            {
                if (u.Active)
                    lbUsers.Items.Add(new UserItem(u.ID, u.FullName, u.RegionID), true);
            }
            loadingUsers = false;
            RefreshAppointments();
        }

        /// <summary>First and last moment shown: the navigator's selection, else the week from the scheduler's start.</summary>
        private void VisibleRange(out DateTime start, out DateTime end)
        {
            if (dateNav != null)
            {
                start = dateNav.SelectionStart.Date;
                end = dateNav.SelectionEnd.Date.AddDays(1);
            }
            else
            {
                start = scheduleControl.Start.Date;
                end = start.AddDays(7);
            }
        }

        private void RefreshAppointments()
        {
            if (lbUsers.Items.Count == 0 && !IsHandleCreated)
                return;
            DateTime start, end;
            VisibleRange(out start, out end);
            Cursor.Current = Cursors.WaitCursor;
            lvAppointments.BeginUpdate();
            lvAppointments.Items.Clear();
            foreach (UserItem u in lbUsers.CheckedItems)
            {
                foreach (AppointmentList.AppointmentListInfo a in AppointmentList.GetList(start, end, u.ID))
                {
                    // The list holds every marker of the days: one for a user or a region shows only in its users' schedules.
                    if ((a.AppliesToObjectType == RootObjectTypes.User && a.AppliesToObjectID != u.ID && a.AppliesToObjectID != Guid.Empty && a.AppliesToObjectID != ScheduleMarker.ScheduleMarkerGlobalSourceID)
                        || (a.AppliesToObjectType == RootObjectTypes.Region && a.AppliesToObjectID != u.RegionID))
                        continue;
                    ListViewItem li = new ListViewItem(a.StartDateTime.ToString());
                    li.SubItems.Add(a.EndDateTime.ToString());
                    li.SubItems.Add(u.Name);
                    li.SubItems.Add(a.Subject);
                    li.BackColor = a.BackColorARGB == 0 ? lvAppointments.BackColor : Color.FromArgb(a.BackColorARGB);
                    li.Tag = a;
                    lvAppointments.Items.Add(li);
                }
            }
            lvAppointments.EndUpdate();
            Text = Util._ControlText.GetLocalizedText("Schedule") + " " + start.ToShortDateString() + " - " + end.AddDays(-1).ToShortDateString();
            Cursor.Current = Cursors.Default;
        }

        private void dateNav_DateChanged(object sender, DateRangeEventArgs e)
        {
            RefreshAppointments();
        }

        private void scheduleControl_VisibleIntervalChanged(object sender, EventArgs e)
        {
            if (dateNav == null)
                RefreshAppointments();
        }

        private void lbUsers_ItemCheck(object sender, ItemCheckEventArgs e)
        {
            if (loadingUsers)
                return;
            // The check state changes after this event, so the refresh waits until it has.
            BeginInvoke(new MethodInvoker(RefreshAppointments));
        }

        /// <summary>Opens the work order of a scheduled item, or the schedule marker itself.</summary>
        private void lvAppointments_DoubleClick(object sender, EventArgs e)
        {
            if (lvAppointments.SelectedItems.Count == 0)
                return;
            AppointmentList.AppointmentListInfo a = (AppointmentList.AppointmentListInfo)lvAppointments.SelectedItems[0].Tag;
            bool changed = a.WorkorderID != Guid.Empty
                ? Util.EditRecord(RootObjectTypes.Workorder, a.WorkorderID)
                : Util.EditRecord(a.SourceObjectType, a.SourceObjectID);
            if (changed)
                RefreshAppointments();
        }

        private class UserItem
        {
            public readonly Guid ID;
            public readonly string Name;
            public readonly Guid RegionID;
            public UserItem(Guid id, string name, Guid regionID)
            {
                ID = id;
                Name = name;
                RegionID = regionID;
            }
            public override string ToString()
            {
                return Name;
            }
        }
    }
}
