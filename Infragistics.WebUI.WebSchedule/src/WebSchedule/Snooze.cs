using System;
using System.Web.UI;
using System.Drawing.Design;

using Infragistics.WebUI.Shared;

namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// Provides basic information about when the web schedule will display the next reminder.
	/// </summary>
	public sealed class Snooze : WebDataObject 
	{
		private const string LastSnoozeId = "LastSnooze";

		private const string IntervalId = "Interval";

		private const string ActivityKeyId = "ActivityKey";

		private static TimeSpan defaultLastSnooze = new TimeSpan( 0, 0, 0, 0, 0 );
		private static TimeSpan defaultInterval = new TimeSpan( 0, 0, 0, 0, 0 );

		/// <summary>
		/// For internal use.
		/// </summary>
		public Snooze()
		{
		}
	
		/// <summary>
		/// Gets or sets a DateTime representing the time the next reminder will appear.
		/// </summary>
		[LocalizedDescription("LD_Snooze_P_TimeStamp")]
		[LocalizedCategory("LC_Appearance")]
		public TimeSpan LastSnooze
		{
			get
			{
				return (TimeSpan)this.GetValue(LastSnoozeId, defaultLastSnooze);
			}
			
			set
			{
				this.SetValue(LastSnoozeId, value);
			}	
		}

		/// <summary>
		/// Gets or sets the time interval between reminders.
		/// </summary>
		[LocalizedDescription("LD_Snooze_P_Interval")]
		[LocalizedCategory("LC_Appearance")]
		public TimeSpan Interval
		{
			get
			{
				return (TimeSpan)this.GetValue(IntervalId, defaultInterval);
			}
			
			set
			{
				this.SetValue(IntervalId, value);
			}	
		}

		/// <summary>
		/// Gets or sets the unique ID of the activity that the associated reminder was displayed for.
		/// </summary>
		[LocalizedDescription("LD_Snooze_P_ActivityKey")]
		[LocalizedCategory("LC_Appearance")]
		public string ActivityKey
		{
			get
			{
				return (string)this.GetValue(ActivityKeyId, string.Empty);
			}
			
			set
			{
				this.SetValue(ActivityKeyId, value);
			}	
		}
	}
}
