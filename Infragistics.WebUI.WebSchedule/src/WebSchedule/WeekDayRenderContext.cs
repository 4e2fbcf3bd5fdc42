/*
 * Describes one day column of the week view: its date truncated to midnight, the caller's format
 * for its day number, whether it is the active day, and the activities that fall on it.
 * SetActivities replaces the inherited activities array with the subset for a given date.
 */
using System;

namespace Infragistics.WebUI.WebSchedule
{
    internal class WeekDayRenderContext : DayOrientedScheduleViewRenderContext 
    {
        private DateTime	date;
        private string		dayNumberFormat;
        private bool		isActiveDay;
        
		#region WeekDayRenderContext_ctor
		internal WeekDayRenderContext(WebWeekView view
            , WebScheduleInfo info
			, WebWeekViewRenderer renderer
            , StyleContext ctxt
			, DateTime date
			, string dateFormat
			, bool isActiveDay) 
			: base(view, info, renderer, ctxt)
        {
            this.dayNumberFormat = dateFormat;
            this.date = date.Date;
            this.isActiveDay = isActiveDay;
        }
		#endregion //WeekDayRenderContext_ctor

		#region Date

        internal DateTime Date
        {
            get { return this.date; }
        }

		#endregion //Date

		#region DayNumber
		/// <summary>
		/// Formats with the caller's format string under the view's resolved culture.
		/// </summary>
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

		#region IsActiveDay
		internal bool IsActiveDay
        {
            get { return this.isActiveDay; }
        }
		#endregion //IsActiveDay

		#region SetActivities

		/// <summary>
		/// Timed activities show only on their start date, which needs date at midnight to match.
		/// An all-day activity from midnight of day D to midnight of D+2 is kept on D and D+1,
		/// because its End.Date lies after each of those days' last second. It is dropped on D+2.
		/// </summary>
		internal void SetActivities( ActivityProxy[] activities, DateTime date )
		{
			DateTime endDate = date.AddDays( 1 );
			// Last second of the day. Since End.Date is a midnight value, End.Date > plus1s means
			// the activity ends on a later date.
			DateTime plus1s  = endDate.AddSeconds( -1 );

			System.Collections.ArrayList activeActivities = new System.Collections.ArrayList( );

			for ( int i = 0; i < activities.Length; i++ )
			{
				ActivityProxy act = activities[i];

				if ( act.AllDayEvent )
				{
					if ( act.Start.Date == date && act.End.Date > plus1s )
						activeActivities.Add( act );
					else if ( act.Start.Date < date && act.End.Date == plus1s ) 
						activeActivities.Add( act );
					else if ( act.Start.Date < date && act.End.Date > plus1s ) 
						activeActivities.Add( act );
				}
				else if( act.Start.Date == date ) 
					activeActivities.Add( act );
			}

			this.activities = activeActivities.ToArray( typeof( ActivityProxy ) ) as ActivityProxy[];
		}

		#endregion //SetActivities
	}
}
