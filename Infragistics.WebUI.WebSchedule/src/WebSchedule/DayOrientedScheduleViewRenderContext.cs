using System;
using System.ComponentModel.Design;
using System.ComponentModel;
using System.Collections;
using System.Drawing.Design;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web;

using Infragistics.WebUI.Shared;


namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// Helper class to encapsulate context-sensitive rendering state required for the rendering of an WebScheduleView.
	/// </summary>
	internal class DayOrientedScheduleViewRenderContext : WebScheduleViewRenderContext
	{
		private DateTime activeDate; // the date to render
		protected ActivityProxy[] activities = null; // references to the activity objects to render
		private bool showAllDayDifferently = false; // flag to cache call to WebScheduleInfo.AllowAllDayEvents

		// Cache string formats to avoid repeated calculations
		private string cachedDayNumberFmtStr;

		public DayOrientedScheduleViewRenderContext( DayOrientedScheduleView view, WebScheduleInfo info, 
			DayOrientedScheduleViewRenderer renderer, StyleContext ctxt )
			: base( view, info, renderer, ctxt )
		{
			if( !view.IsDesignMode )
				this.activeDate = ( null == view.WebScheduleInfo.ActiveDayUtc ) ? 
					DateTime.MinValue : view.WebScheduleInfo.ConvertUtcToTimeZoneTime( view.WebScheduleInfo.ActiveDayUtc ).Date.Value;
			else
			{
				DateTime now = DateTime.Today; // take today's date
				activeDate = new DateTime( now.Year, now.Month, now.Day == 15 ? 8 : 15 ); // and swap it -- just for demo purposes
			}

			view.timePatternToLower = false;
			view.timePattern  = view.TimeLabelFormatString;
			if( view.timePattern.Length == 0 )
				view.InitTimePattern( TimeDisplayFormat.Default );

			this.showAllDayDifferently = info.AllowAllDayEvents;

			this.cachedDayNumberFmtStr = view.DayHeaderFormatString;
			if( cachedDayNumberFmtStr.Length == 0 )
				cachedDayNumberFmtStr = " d";
		}

		/// <summary>
		/// Default date for rendering day-types of <see cref="ScheduleViewType"/> (day and workweek).
		/// </summary>
		internal DateTime ActiveDate
		{
			get { return activeDate; }
		}

		protected virtual int DaysInView
		{
			get { return 0; }
		}

		/// <summary>
		/// Allow All Day Activity Special Styling.
		/// </summary>
		internal bool ShowAllDayEventStyle
		{
			get { return this.showAllDayDifferently; }
		}

		/// <summary>
		/// Initializes the sorted list of visible <see cref="Activity"/> or <see cref="ActivityProxy"/> objects to be rendered.
		/// </summary>
		/// <param name="firstDate">the date on which the earliest short-timespan Activity should appear</param>
		/// <param name="info">Info object describing changes to the underlying scheduling data source</param>
		/// <returns>a strongly-typed array of <see cref="ActivityProxy"/> objects sorted in their order of initial rendering in the control.</returns>
		protected virtual ActivityProxy[] InitActivities( DateTime firstDate, WebScheduleInfo info )
		{
			int counter = DaysInView;
			DateTime currDate = firstDate;

			ArrayList activityList = new ArrayList();
			ArrayList alreadyRendered = new ArrayList(); // really checking for Recurrence pattern objects masters here...
			while( (counter -= 1) >= 0 )
			{
				AppointmentsSubsetCollection daysResults = 
					info.GetAppointmentsForDate( info.ActiveResource, new SmartDate(currDate) );

				if( daysResults != null )
				{
					for( int i = 0, count = daysResults.Count; i < count; i++ )
					{
						Activity curr = daysResults[i];
						if( curr.Visible ) // if it's not visible bye bye
						{
							ActivityProxy newProxy = new ActivityProxy( curr.StartDateTime.Value, curr.EndDateTime.Value, 
								curr is Appointment ? ((Appointment)curr).Subject : string.Empty,
								curr is Appointment ? ((Appointment)curr).EnableReminderResolved && 
								!(((Appointment)curr).Status == ActivityStatus.Expired) : false,
								false, false, curr.IsSelected, curr.IsMultiDay || curr.AllDayEvent, (string)curr.DataKey, curr.HasStyle ? curr.Style : null,
								curr is Appointment ? ((Appointment)curr).Location : string.Empty, 
								curr is Appointment ? ((Appointment)curr).Description : string.Empty,
								curr.ShowTimeAs, curr.Kind, curr.Recurrence, curr.PreviousOccurrence, curr.NextOccurrence );
							newProxy.ResourceKey = curr is Appointment ? ((Appointment)curr).ResourceKey : string.Empty;
							if( !alreadyRendered.Contains( curr ) )
							{
								// mark this puppy -- recurrence patterns may appear in spans of on more than one day
								alreadyRendered.Add( curr );
								activityList.Add( newProxy );
							}
						}
					}
				}
				currDate = currDate.AddDays( 1 );
			}

			if( base.View.IsDesignMode )
			{
				// insert "sample data" into these orientations when we're in DesignMode
				Appointment stubBoy = new Appointment( info );

				SmartDate now = new SmartDate( DateTime.Today );
				string allEventText = SR.GetString("LD_DayOrientedScheduleView_DesignTimeDemo_AllDayEventLabel");
				string appointmentText = SR.GetString("LD_DayOrientedScheduleView_DesignTimeDemo_AppointmentLabel");
				string lText = SR.GetString("LD_DayOrientedScheduleView_DesignTimeDemo_LocationLabel");
				string sText = SR.GetString("LD_DayOrientedScheduleView_DesignTimeDemo_SubjectLabel");

				// shuffle the current week around
				if( now.Day < 15 ) now = now.AddDays( 7 ); else now = now.AddDays( -7 );

				// create one AllDayActivity instance
				stubBoy.StartDateTimeUtc = now; // today, no time...
				stubBoy.EndDateTimeUtc = now.AddDays(1) ; // tomorrow, no time

				ActivityProxy newOne = new ActivityProxy( stubBoy.StartDateTimeUtc.Value, stubBoy.EndDateTimeUtc.Value, 
					allEventText, true, false, false, false, 
					true, (string)stubBoy.DataKey, null, lText, sText, stubBoy.ShowTimeAs, stubBoy.Kind, stubBoy.Recurrence, stubBoy.PreviousOccurrence, stubBoy.NextOccurrence );
				newOne.ResourceKey = stubBoy.ResourceKey;
				activityList.Add( newOne );

				stubBoy.StartDateTimeUtc = new SmartDate( DateTime.Today ).AddHours( 12 );
				stubBoy.EndDateTimeUtc = new SmartDate( DateTime.Today).AddHours( 13 );
				newOne = new ActivityProxy( stubBoy.StartDateTimeUtc.Value, stubBoy.EndDateTimeUtc.Value, 
					appointmentText, true, false, false, false, 
					false, (string)stubBoy.DataKey, null, lText, sText, stubBoy.ShowTimeAs, stubBoy.Kind, stubBoy.Recurrence, stubBoy.PreviousOccurrence, stubBoy.NextOccurrence );
				newOne.ResourceKey = stubBoy.ResourceKey;
				activityList.Add( newOne );
			}

			return (ActivityProxy[])activityList.ToArray( typeof(ActivityProxy) );
		}

		/// <summary>
		/// ActivityProxy Indexer - default index operator
		/// </summary>
		public ActivityProxy this[int index]
		{
			get 
			{
				if( index >= 0 && index < Count )
					return activities[index];
				return null; 
			}
		}

		/// <summary>
		/// Returns the number of <see cref="ActivityProxy"/> elements in the array.
		/// </summary>
		public int Count
		{
			get 
			{
				if( activities != null )
					return activities.Length;
				else
					return 0; 
			}
		}

		internal string DayHeaderFormatStringResolved
		{
			get { return cachedDayNumberFmtStr; }
		}
	}
}
