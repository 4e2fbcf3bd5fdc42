using System;
using System.Diagnostics;
using Infragistics.WebUI.Shared;

using System.Web.UI;

namespace Infragistics.WebUI.WebSchedule
{
	#region ActiveResourceChangedEventArgs
	
	/// <summary>
	/// Event parameters for the ActiveResourceChanged event
	/// </summary>
	public class ActiveResourceChangedEventArgs : EventArgs
	{
		private string _resKey;

		/// <summary>
		/// Creates a new instance of ActiveResourceChangedEventArgs
		/// </summary>
		/// <param name="ResKey">Resource datakey that became active</param>
		public ActiveResourceChangedEventArgs(string ResKey)
		{
			_resKey = ResKey;
		}

		/// <summary>
		/// Gets the Datakey of the Active Resource
		/// </summary>
		public string ResourceDataKey
		{
			get
			{
				return _resKey;
			}
		}
	}
	#endregion // ActiveResourceChangedEventArgs

	#region CancelableEventArgs

	/// <summary>
	/// Base class for Cancelable event parameters
	/// </summary>
	public class CancelableEventArgs : EventArgs
	{
		private bool cancel;

		/// <summary>
		/// Gets or sets a value that indicates what should happen with the relavant action when the event is triggered.
		/// True indicates that the action should be canceled. False indicates that the action should be taken.
		/// </summary>
		public bool Cancel
		{
			get
			{
				return cancel;
			}
			set
			{
				cancel = value;
			}
		} // Cancel

		/// <summary>
		/// Creates a new instance of CancelableEventArgs
		/// </summary>
		public CancelableEventArgs()
		{
		}
	} // CancelableEventArgs

	#endregion // CancelableEventArgs

	#region ActiveResourceChangingEventArgs
	
	/// <summary>
	/// Event parameters for the ActiveResourceChanging event
	/// </summary>
	public class ActiveResourceChangingEventArgs : CancelableEventArgs
	{
		private string _resKey;

		/// <summary>
		/// Creates a new instance of ActiveResourceChangingEventArgs
		/// </summary>
		/// <param name="ResKey">Resource datakey that became active</param>
		public ActiveResourceChangingEventArgs(string ResKey)
		{
			_resKey = ResKey;
		}

		/// <summary>
		/// Gets the Datakey of the Active Resource
		/// </summary>
		public string ResourceDataKey
		{
			get
			{
				return _resKey;
			}
		}
	}
	#endregion // ActiveResourceChangingEventArgs

	#region ActiveDayChangingEventArgs
	
	/// <summary>
	/// Event parameters for the ActiveDayChanging event
	/// </summary>
	public class ActiveDayChangingEventArgs : CancelableEventArgs
	{
		private SmartDate oldDate;
		private SmartDate newDate;

		// hold a reference to the scheduleinfo so that the utc values can be determined
		private WebScheduleInfo scheduleInfo;

		/// <summary>
		/// Creates a new instance of the ActiveDayChangingEventArgs
		/// </summary>
		/// <param name="scheduleInfo">Schedule info used to convert the dates to UTC</param>
		/// <param name="oldDate">Old date at time the event is fired</param>
		/// <param name="newDate">New date...</param>
		public ActiveDayChangingEventArgs(WebScheduleInfo scheduleInfo, SmartDate oldDate, SmartDate newDate)
		{
			this.scheduleInfo = scheduleInfo;
			this.oldDate = oldDate;
			this.newDate = newDate;
		}

		/// <summary>
		/// The old date of the control when the ActiveDayChanging event was fired.
		/// </summary>
		public SmartDate OldDate
		{
			get
			{
				return oldDate;
			}
		}

		/// <summary>
		/// The new date of the control that the ActiveDayChanging event was fired.
		/// </summary>
		public SmartDate NewDate
		{
			get
			{
				return newDate;
			}
		}

        /// <summary>
		/// Returns the OldDate in UTC
		/// </summary>
        public SmartDate OldDateUTC
		{
			get{
                if (this.scheduleInfo != null)
					return this.scheduleInfo.ConvertTimeZoneTimeToUtc(this.oldDate);

				return oldDate;
			}	
		}

		/// <summary>
		/// Returns the NewDate in UTC
		/// </summary>
        public SmartDate NewDateUTC
		{
			get{
                if (this.scheduleInfo != null)
					return this.scheduleInfo.ConvertTimeZoneTimeToUtc(this.newDate);

				return newDate;
			}
		}

	}

	#endregion // ActiveDayChangingEventArgs
	
	#region ActiveDayChangedEventArgs
	
	/// <summary>
	/// Event parameters for the ActiveDayChanged event
	/// </summary>
	public class ActiveDayChangedEventArgs : EventArgs
	{

		private SmartDate newDate;
		
		/// <summary>
		/// Creates a new instance of ActiveDayChanged
		/// </summary>
		/// <param name="newDate">The new date displayed in the control</param>
		public ActiveDayChangedEventArgs(SmartDate newDate)
		{
			this.newDate = newDate;
		}

		/// <summary>
		/// The new date of the control that the ActiveDayChanging event was fired.
		/// </summary>
		public SmartDate NewDate
		{
			get
			{
				return newDate;
			}
		}
	}
	#endregion // ActiveDayChangedEventArgs

	#region CancelableActivityEventArgs

	/// <summary>
	/// Event argument class for any Cancelable event that passes an activity.
	/// </summary>
	public class CancelableActivityEventArgs : CancelableEventArgs
	{
		private Activity activity;
		private string source;

		/// <summary>
		/// Creates a new instance of CancelableActivityEventArgs
		/// </summary>
		/// <param name="activity">Activity being affected</param>
		/// <param name="source">Source control that the appointment came from</param>
		public CancelableActivityEventArgs(Activity activity, string source)
		{
			this.activity = activity;
			this.source = source;
		}

		/// <summary>
		/// Gets the activity in context with the cancel action.
		/// </summary>
		public Activity Activity
		{
			get
			{
				return activity;
			}
		}

		/// <summary>
		/// Gets the contol that originated this event.
		/// </summary>
		public string Source
		{
			get
			{
				return source;
			}
		}
	}

	#endregion // CancelableActivityEventArgs

	#region CancelableReminderEventArgs

	/// <summary>
	/// Event argument class for cancelable events relating to Reminders.
	/// </summary>
	public class CancelableReminderEventArgs : CancelableEventArgs
	{
		private string dataKey;
		private ActivityStatus status;

		/// <summary>
		/// Creates a new instance of CancelableReminderEventArgs
		/// </summary>
		/// <param name="dataKey"></param>
		/// <param name="status"></param>
		public CancelableReminderEventArgs(string dataKey, ActivityStatus status)
		{
			this.dataKey = dataKey;
			this.status = status;
		}

		/// <summary>
		/// Indicates the dataKey of the activity that this event affects.
		/// </summary>
		public string DataKey
		{
			get
			{
				return dataKey;
			}
		}

		/// <summary>
		/// Indicates the activity's status that stems from the cancel action.
		/// </summary>
		public ActivityStatus ActivityStatus
		{
			get
			{
				return status;
			}
		}
	}

	#endregion // CancelableReminderEventArgs

	#region ActivityEventArgs

	/// <summary>
	/// Event argument class for any event that passes an activity.
	/// </summary>
	public class ActivityEventArgs : EventArgs
	{
		private Activity activity;
		private string source;

		/// <summary>
		/// Creates a new instance of ActivityEventArgs
		/// </summary>
		/// <param name="activity">Activity being affected</param>
		/// <param name="source">Source control that the appointment came from</param>
		public ActivityEventArgs(Activity activity, string source)
		{
			this.activity = activity;
			this.source = source;
		}

		/// <summary>
		/// Gets the activity in context with the event's general action.
		/// </summary>
		public Activity Activity
		{
			get
			{
				return activity;
			}
		}

		/// <summary>
		/// Gets the contol that originated this event.
		/// </summary>
		public string Source
		{
			get
			{
				return source;
			}
		}
	}

	#endregion // ActivityEventArgs

	#region ReminderEventArgs

	/// <summary>
	/// Event argument class for events relating to Reminders.
	/// </summary>
	public class ReminderEventArgs : EventArgs
	{
		private string dataKey;
		private ActivityStatus status;

		/// <summary>
		/// Creates a new instance of ReminderEventArgs
		/// </summary>
		/// <param name="dataKey"></param>
		/// <param name="status"></param>
		public ReminderEventArgs(string dataKey, ActivityStatus status)
		{
			this.dataKey = dataKey;
			this.status = status;
		}

		/// <summary>
		/// Indicates the dataKey of the activity that this event affects.
		/// </summary>
		public string DataKey
		{
			get
			{
				return dataKey;
			}
		}

		/// <summary>
		/// Indicates the activity's status that stems from the action.
		/// </summary>
		public ActivityStatus ActivityStatus
		{
			get
			{
				return status;
			}
		}
	}

	#endregion // ReminderEventArgs

	#region FrameIntervalChangingEventArgs

	/// <summary>
	/// Summary description for FrameIntervalChangingEventArgs.
	/// </summary>
	public class FrameIntervalChangingEventArgs : EventArgs
	{
		private FrameInterval frameInterval;
		private bool updated;

		/// <summary>
		/// Creates a new instance of FrameIntervalChangingEventArgs
		/// </summary>
		/// <param name="frameInterval"></param>
		public FrameIntervalChangingEventArgs(FrameInterval frameInterval)
		{
			this.frameInterval = frameInterval;
			this.updated = false;
		}

		/// <summary>
		/// Returns the FrameInterval instance associated with the change that is going to be made as a result of a call to GetActivities().
		/// This should not be modified inside the Changing event.
		/// </summary>
		public FrameInterval FrameInterval
		{
			get
			{
				return frameInterval;
			}
		}

		/// <summary>
		/// Property is set to true when the frame interval has been updated inside the Changing event.
		/// Once it has been set to true it cannot be reset to false.
		/// </summary>
		public bool Updated
		{
			get
			{
				return updated;
			}
			set
			{
				if(updated)
					return;
				updated = value;
			}
		}
	}

	#endregion // FrameIntervalChangingEventArgs
}
