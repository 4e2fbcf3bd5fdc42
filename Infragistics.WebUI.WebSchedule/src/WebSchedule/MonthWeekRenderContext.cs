/*
 * Holds what one week row of the month view needs to render: view settings copied at construction,
 * the week's first date and number, and the activity array. GetMonthDayRenderContext builds a
 * fresh day context for any date inside the week, passing on the same settings and the whole
 * activity array, and returns null for dates outside it.
 */
using System;
using Infragistics.WebUI.Shared;

namespace Infragistics.WebUI.WebSchedule
{
	internal class MonthWeekRenderContext : DayOrientedScheduleViewRenderContext 
	{
		private DateTime	firstDate;
		private DateTime	firstVisibleOfMonthView;
		private bool		isWeekendCompressed;
		private bool		isAlternate;
		private bool		showWeekNumbers;
		private int			monthNumber;
		private int			weekNumber;
		private bool		isFirstWeek;
		private bool		section508Compliant;

		#region MonthWeekRenderContext_ctor
		internal MonthWeekRenderContext(WebMonthView view
			, WebScheduleInfo info
			, WebMonthViewRenderer renderer
			, StyleContext ctxt
			, DateTime firstDateOfWeek
			, int monthNumber
			, bool isAlternate
			, ActivityProxy[] activities
			, bool isFirstWeek)
			: base(view, info, renderer, ctxt)
		{
			this.firstDate			= firstDateOfWeek;
			this.firstVisibleOfMonthView = view.FirstVisibleDay.Value.Date;
			this.isWeekendCompressed = view.WeekendDisplayFormat == WeekendDisplayFormat.Compressed;
			this.showWeekNumbers	= view.WeekNumbersVisible;
			this.isAlternate		= isAlternate;
			this.monthNumber        = monthNumber;
			// Computed once from the week's first date through the schedule info, so the whole row
			// shows one number.
			this.weekNumber			= info.GetWeekNumberForDate(new SmartDate(firstDate));
			// Kept in the base class's activities field unfiltered; each day context receives the
			// full array together with its own date in SetActivities.
			this.activities			= activities;

			this.isFirstWeek		= isFirstWeek;

			this.section508Compliant = view.Section508Compliant;
		}
		#endregion //MonthWeekRenderContext_ctor

		#region IsDateInRange
		private bool IsDateInRange(DateTime candidate)
		{
			// A half-open span of seven days: firstDate itself is in, firstDate plus seven days is
			// not, so a date exactly one week later belongs to the next row.
			return (candidate >= this.firstDate && candidate < this.firstDate.AddDays(7));
		}
		#endregion //IsDateInRange

		#region GetMonthDayRenderContext
		internal MonthDayRenderContext GetMonthDayRenderContext(DateTime date)
		{
			if (!IsDateInRange(date))
				return null;

			bool isFirstDayOfMonth		= (date.Day == 1);
			bool isFirstVisibleDayOfMonth = (date.Day == firstVisibleOfMonthView.Day) && (date.Month == firstVisibleOfMonthView.Month);
			MonthDayRenderContext dayCtxt = new MonthDayRenderContext(View as WebMonthView, ScheduleInfo, this.Renderer as WebMonthViewRenderer,      
				this.StyleContext, date, false, monthNumber, isFirstDayOfMonth, isFirstVisibleDayOfMonth, this.isWeekendCompressed);
			// Each call creates a new context; nothing is cached, so repeated calls for one date
			// rebuild it.
			dayCtxt.SetActivities(activities, date);

			return dayCtxt;
		}
		#endregion //GetMonthDayRenderContext

		#region DaysPerWeek

		internal int DaysPerWeek
		{
			// Six cells when the weekend is compressed, since Saturday and Sunday then share one.
			get { return (this.isWeekendCompressed ? 6 : 7); }
		}

		#endregion // DaysPerWeek

		#region FirstDayOfWeek
		internal DayOfWeek FirstDayOfWeek
        {
            // Taken from the week's first date rather than from a culture or control setting.
            get { return this.firstDate.DayOfWeek; }
        }
		#endregion //FirstDayOfWeek

		#region WeekNumber
		internal int WeekNumber
        {
            get { return this.weekNumber; }
        }
		#endregion //WeekNumber

		#region HasWeekNumbers
		internal bool HasWeekNumbers
        {
            get { return this.showWeekNumbers; }
        }
		#endregion //HasWeekNumbers

		#region IsWeekendCompressed
		internal bool IsWeekendCompressed
        {
            get { return this.isWeekendCompressed; }
        }
		#endregion //IsWeekendCompressed

		#region IsAlternateMonth
		internal bool IsAlternateMonth
        {
            get { return this.isAlternate; }
        }
		#endregion //IsAlternateMonth

		#region FirstDate
		internal DateTime FirstDate
        {
            get { return this.firstDate; }
        }
		#endregion //FirstDate

		#region IsFirstWeek
		internal bool IsFirstWeek
		{
			get { return this.isFirstWeek; }
		}
		#endregion //IsFirstWeek

		#region Section508Compliant

		internal bool Section508Compliant
		{
			get
			{
				return this.section508Compliant;
			}
		}

		#endregion // Section508Compliant
	}
}
