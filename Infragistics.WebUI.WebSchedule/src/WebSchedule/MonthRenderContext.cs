/*
 * Sets up the whole month grid. It reads the first visible day, works out the month shown and
 * whether it uses the alternate style, and loads activities for the visible days. It also caches
 * the view's first-day number format for the day contexts. It then hands out an optional header
 * context and one week context per row, each built from the same first visible date and sharing
 * the same activities array.
 */
using System;
using System.CodeDom;
using System.Web.UI.WebControls;

using Infragistics.WebUI.Shared;
using Infragistics.WebUI.WebSchedule;

namespace Infragistics.WebUI.WebSchedule
{
	internal class MonthRenderContext : DayOrientedScheduleViewRenderContext 
	{
		private	const int	DAYS_PER_WEEK	= 7;	//days per week
		private const int	WKS_PER_MONTH	= 6;	//weeks to display

		private DateTime	firstVisibleDate;
		private int			monthNumber;
		private bool		isAlternateMonth;
		private bool		showDow;

		#region MonthRenderContext_ctor
		internal MonthRenderContext(WebMonthView view
			, WebScheduleInfo info
			, WebMonthViewRenderer renderer
			, StyleContext ctxt) : base(view, info, renderer, ctxt)
		{
			this.firstVisibleDate	= view.FirstVisibleDay.Date.Value;
			// Gives the month after the first visible day's month, wrapping 12 to 1: a first
			// visible day in month 3 gives 4.
			this.monthNumber		= this.firstVisibleDate.Month % 12 + 1;

			this.isAlternateMonth	= view.IsAlternateMonth( monthNumber );

			this.showDow			= view.DayOfWeekHeadersVisible;
			this.activities			= InitActivities(this.firstVisibleDate,info);
            
            // Cache the result of the view.FirstDayHeaderFormatString property because it
            // creates a new resource table every time it's called.
            // 
            view.cachedFirstDayNumberFmtStr = view.FirstDayHeaderFormatString;

            // An empty format falls back to a pattern that WebScheduleInfo builds from the view's
            // resolved culture.
            if ( view.cachedFirstDayNumberFmtStr.Length == 0 )
                view.cachedFirstDayNumberFmtStr = WebScheduleInfo.MiddleMonthDayNoComma( view.CultureInfoResolved );
		}
		#endregion //MonthRenderContext_ctor

		#region DaysInView
		/// <summary>
		/// Six rows of seven days, 42 in all.
		/// </summary>
		protected override int DaysInView
        {
            get { return DAYS_PER_WEEK * WKS_PER_MONTH; }
        }
		#endregion //DaysInView

		#region GetDayOfWeekRenderContext
		internal DowRenderContext GetDayOfWeekRenderContext()
        {
            // Returns null when day-of-week headers are hidden, so callers must check before
            // drawing the header row.
            if (this.showDow)
                return new DowRenderContext(View as WebMonthView, ScheduleInfo, this.Renderer as WebMonthViewRenderer,
                    this.StyleContext, this.firstVisibleDate.DayOfWeek, isAlternateMonth);
            return null;
        }
		#endregion //GetDayOfWeekRenderContext

		#region GetMonthWeekRenderContext
		internal MonthWeekRenderContext GetMonthWeekRenderContext( int weekNumber )
		{
			// Rows are numbered 1 to 6, and anything else yields null. Row 3 starts 14 days after
			// the first visible date, and only row 1 is flagged as the first row.
			if (weekNumber < 1 || weekNumber > 6)
				return null;

			DateTime firstDateOfWeek = firstVisibleDate.AddDays( (weekNumber - 1) * 7 );

			MonthWeekRenderContext result = new MonthWeekRenderContext( View as WebMonthView, ScheduleInfo, 
				this.Renderer as WebMonthViewRenderer, this.StyleContext, firstDateOfWeek, monthNumber,
				isAlternateMonth, activities, weekNumber == 1 );

			return result;
		}
		#endregion //GetMonthWeekRenderContext

		#region FirstVisibleDay
		internal DateTime FirstVisibleDay
        {
            get { return this.firstVisibleDate; }
        }
		#endregion //FirstVisibleDay

		#region IsAlternateMonth
		internal bool IsAlternate
        {
            get { return this.isAlternateMonth; }
        }
		#endregion //IsAlternateMonth

		#region Month
		internal int Month
        {
            get { return this.monthNumber; }
        }
		#endregion //Month
	}
}
