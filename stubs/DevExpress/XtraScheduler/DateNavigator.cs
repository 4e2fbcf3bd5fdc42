// A stand-in for DevExpress XtraScheduler's date navigator and scheduler control, written from the
// project's callers: the navigator is a month calendar whose selection moves the bound scheduler.
using System;
using System.ComponentModel;
using System.Windows.Forms;
using DevExpress.LookAndFeel;

namespace DevExpress.XtraScheduler
{
    public class SchedulerControl : Control
    {
        private DateTime start = DateTime.Today;

        public DateTime Start
        {
            get { return start; }
            set
            {
                if (start == value) return;
                start = value;
                if (VisibleIntervalChanged != null) VisibleIntervalChanged(this, EventArgs.Empty);
            }
        }

        public event EventHandler VisibleIntervalChanged;
    }

    public class DateNavigator : MonthCalendar, ISupportInitialize
    {
        private readonly UserLookAndFeel lookAndFeel = new UserLookAndFeel();

        public DateNavigator()
        {
            MaxSelectionCount = 42;
        }

        /// <summary>
        /// LookAndFeel and the three settings below are only stored in this stub, whereas the
        /// library's navigator uses them when drawing, for example bolding dates that have
        /// appointments.
        /// </summary>
        public UserLookAndFeel LookAndFeel { get { return lookAndFeel; } }
        public bool BoldAppointmentDates { get; set; }
        public bool HighlightHolidays { get; set; }
        public DateTime? HotDate { get; set; }
        public SchedulerControl SchedulerControl { get; set; }

        public DateTime DateTime
        {
            get { return SelectionStart; }
            set { SetDate(value); }
        }

        /// <summary>First and last day shown.</summary>
        public DateTime StartDate { get { return GetDisplayRange(false).Start; } }
        public DateTime EndDate { get { return GetDisplayRange(false).End; } }

        protected override void OnDateChanged(DateRangeEventArgs drevent)
        {
            base.OnDateChanged(drevent);
            if (SchedulerControl != null) SchedulerControl.Start = drevent.Start;
        }

        public void BeginInit() { }
        public void EndInit() { }
    }
}
