/*
 * Describes one day cell of the month view: its date, the format for its day number, whether it
 * lies in the displayed month, whether it is today in the schedule's time zone, and the activities
 * to draw in it. The first-day format is read from a value that MonthRenderContext's constructor
 * caches on the view, so that context must exist before any day context. SetActivities replaces
 * the inherited activities array with the subset for one date.
 */
using System;

namespace Infragistics.WebUI.WebSchedule
{
	internal class MonthDayRenderContext : DayOrientedScheduleViewRenderContext 
	{
		private DateTime	date;
		private string		dayNumberFormat;
		private bool		isFirstVisibleDayOfMonth;
		private bool		isDayMajor;
		private bool		isActiveMonth;
		private bool		isWeekendCompressed;
		private DateTime	adjustedToday;
		private bool		isToday;

		#region MonthDayRenderContext_ctor
		internal MonthDayRenderContext(WebMonthView view
			, WebScheduleInfo info
			, WebMonthViewRenderer renderer
			, StyleContext ctxt
			, DateTime date
			, bool isDayMajor
			, int monthNumber
			, bool isFirstDay
			, bool isFirstVisibleDay
			, bool isWeekendCompressed) : base(view, info, renderer, ctxt)
		{
			this.isFirstVisibleDayOfMonth = isFirstVisibleDay;
			// The first visible cell and the 1st of a month use the first-day format, and other
			// days use the plain day header format. The date parameter is tested here because
			// this.date is assigned only afterwards.
			if((isFirstVisibleDay)||(date.Date.Day == 1))
				this.dayNumberFormat = this.FirstDayHeaderFormatStringResolved;
			else
				this.dayNumberFormat = this.DayHeaderFormatStringResolved;
			this.date				= date.Date;
			this.isDayMajor			= isDayMajor;
			// Cells whose month differs from the caller's monthNumber, such as trailing days of
			// the previous month, are not active.
			this.isActiveMonth		= (this.date.Month == monthNumber);
			this.isWeekendCompressed = isWeekendCompressed;

			// The time zone's today is taken into account when determining which date is today.
			this.adjustedToday		= info.TimeZoneToday.Value;

			this.isToday			= (this.adjustedToday == this.date);
		}
		#endregion //MonthDayRenderContext_ctor

		#region IsToday
		internal bool IsToday
		{
			get { return this.isToday; }
		}
		#endregion //IsToday

		#region Date
		internal DateTime Date
        {
            get { return this.date; }
        }
		#endregion //Date

		#region DayNumber
		internal string DayNumber
        {
            get
            {
                string n = this.date.ToString(
                    this.dayNumberFormat, 
                    View.CultureInfoResolved
                    );
                return WebScheduleInfo.ToInnerText(n, false);
            }
        }
		#endregion //DayNumber

		#region IsActiveMonth
		internal bool IsActiveMonth 
        {
            get { return this.isActiveMonth; }
        }
		#endregion //IsActiveMonth
        
		#region IsFirstVisibleDayOfMonth
		internal bool IsFirstVisibleDayOfMonth
        {
            get { return this.isFirstVisibleDayOfMonth; }
        }
		#endregion //IsFirstVisibleDayOfMonth

		#region InitDateFormatString
		/// <summary>
		/// Follows the constructor's rule: the first-day format applies when either flag is set,
		/// and the view and year flag do not change the result.
		/// </summary>
		protected virtual string InitDateFormatString(DayOrientedScheduleView view, bool firstVisible, bool firstDay, bool firstOfYear)
        {
            if (!firstDay && !firstVisible)
                return this.DayHeaderFormatStringResolved;

            return this.FirstDayHeaderFormatStringResolved;
        }
		#endregion //InitDateFormatString

        /// <summary>
        /// date is compared with Start.Date directly, so it must be a midnight value. Timed
        /// activities show only on their start date, while all-day ones are tested against this
        /// day's bounds.
        /// </summary>
        internal void SetActivities(ActivityProxy[] activities, DateTime date)
		{
            DateTime end = date.AddDays(1);
            DateTime plus1S = end.AddSeconds(-1);
            // Because Start.Date is a midnight value, Start.Date < minus1S holds for any start on
            // or before this day.
            DateTime minus1S = date.AddSeconds(1);

			System.Collections.ArrayList activeActivities = new System.Collections.ArrayList();

			for (int i = 0; i < activities.Length; i++)
			{
                ActivityProxy act = activities[i];

				// Example: an all-day event from midnight of day D to midnight of D+2. On D+1 it
				// started earlier and its End.Date is not before plus1S, so it is added. On D+2
				// its end is zero minutes past midnight and End.Date is earlier than plus1S, so it
				// is left out.
				if (act.AllDayEvent)
				{
                    if (act.Start.Date == date && act.End.Date > plus1S)
                    {
                        activeActivities.Add(act);
                    }
                    else if (act.Start.Date < minus1S)
                    {
                        // Only if the appointment ends at midnight plus some minutes then add it.
						if (act.End.Date == plus1S.Date && act.End.TimeOfDay.TotalMinutes >= 1)
						{
							activeActivities.Add(act);
						}
                        else if (act.End.Date >= plus1S)
                        {
                            activeActivities.Add(act);
                        }
                        else if (act.Start.Date == date && act.End.Date < plus1S)
                        {
                            activeActivities.Add(act);
                        }
                    }
				}
				else if(act.Start.Date == date) 
				{
					activeActivities.Add(act);
				}
			}

            this.activities = activeActivities.ToArray(typeof(ActivityProxy)) as ActivityProxy[];
		}

		#region IsWeekendCompressed
		internal bool IsWeekendCompressed
        {
            get { return this.isWeekendCompressed; }
        }
		#endregion //IsWeekendCompressed

		internal string FirstDayHeaderFormatStringResolved
        {
            get { return ((WebMonthView)this.View).cachedFirstDayNumberFmtStr; }
        }
	}
}
