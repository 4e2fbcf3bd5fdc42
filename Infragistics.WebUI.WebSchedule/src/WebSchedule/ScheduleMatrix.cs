using System;
using System.Collections;

using Infragistics.WebUI.Shared;

namespace Infragistics.WebUI.WebSchedule
{
	internal sealed class ScheduleMatrix
	{
		private ArrayList resourceMatrices;
		private WebScheduleInfo scheduleInfo;
		private int version;

		// Added recurrences such that we bypass verification of the version. LoadActivity
		// gets called from within VerifyIsUpToDate in which we are ending up calling
		// RedoRecurrenceReminders which can call into DoesActivityHaveReminders which
		// calls into GetActivityByResourceAndDate which calls into VerifyIsUpToDate
		// and we end up not calling ScheduleMatrix.Reset at the end of the LoadActivity
		// call.
		//
		private bool bypassVersionVerification = false;

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="scheduleInfo"></param>
		public ScheduleMatrix(WebScheduleInfo scheduleInfo) 
		{
			this.scheduleInfo = scheduleInfo;
		}

		internal void LoadActivity (ActivitiesCollection activities)
		{
			ActivityEnumerator enumerator = activities.GetEnumerator();

			while (enumerator.MoveNext()) 
			{
				Activity activity = enumerator.Current;

				string resourceKey = activity.ResourceKey;

				if (resourceKey == null || resourceKey.Length == 0)
					resourceKey = Resource.UnassignedResourceKey;

				if ( !this.ScheduleInfo.AllowAllDayEvents
					&& activity.AllDayEvent
					)
					continue;

				ResourceMatrix resourceMatrix = this.GetMatrixByResource( resourceKey );

				if (resourceMatrix == null) 
					continue;

				if (activity.IsRecurring) 
				{
					RecurrenceEngine eng = RecurrenceEngine.RecurrenceEngineFactory(activity.Recurrence, this.ScheduleInfo.FrameInterval);
					
					Activity previousActivity = null;
					while (eng.MoveNext())
					{
						Activity currentActivity = eng.CurrentActivity;

						// Link 'em up.
	
						// Linking the current next occurance to the next item to enumerate.
						if (previousActivity != null) 
						{
							previousActivity.NextOccurrence = currentActivity;
						}

						currentActivity.PreviousOccurrence = previousActivity;
						previousActivity = currentActivity;

						if (currentActivity.Status != ActivityStatus.Deleted) 
						{
							this.AddActivityForDate(resourceMatrix, currentActivity.StartDateTime.Date, currentActivity);
						}
					}
				}
				else 
				{
					this.AddActivityForDate(resourceMatrix, activity.StartDateTime.Date, activity);
				}
			}
		}

		private ResourceMatrix GetMatrixByResource (string resourceKey) 
		{
			if (resourceMatrices != null) 
			{
				foreach (ResourceMatrix resourceMatrix in resourceMatrices) 
				{
					if (resourceMatrix.ResourceKey == resourceKey) 
						return resourceMatrix;
				}
			}

			return null;
		}

		/// <summary>
		/// Gets the schedule info the matrix is built for.
		/// </summary>		
		public WebScheduleInfo ScheduleInfo
		{
			get 
			{ 
				return this.scheduleInfo; 
			}
		}
		public void VerifyIsUpToDate() 
		{
			// Added the ability to bypass verification of the version.
			// LoadActivity gets called from within VerifyIsUpToDate in which we are ending up calling
			// RedoRecurrenceReminders which can call into DoesActivityHaveReminders which
			// calls into GetActivityByResourceAndDate which calls into VerifyIsUpToDate
			// and we end up not calling ScheduleMatrix.Reset at the end of the LoadActivity
			// call.
			//
			if ( ! this.bypassVersionVerification )
			{
				if (this.Version != this.ScheduleInfo.Version) 
				{
					this.Reset();
					this.LoadActivity( ScheduleInfo.Activities );


					// Set the bypass version to true before we call RedoRecurrenceReminders. Later
					// on set it to false outside the if() block.
					//
					this.bypassVersionVerification = true;

					// Redo recurrence reminders - when user specifies DefaultEarliestStartTime
					// and DefaultLatestEndTime properties to the client the recurring activities
					// are not shown.
					//
					this.ScheduleInfo.RedoRecurrenceReminders( );

					// And restore it back.
					//
					this.bypassVersionVerification = false;

					this.version = this.ScheduleInfo.Version;
				}
			}
		}
 	
		public void Reset() 
		{
			if (resourceMatrices != null) 
			{
				foreach (ResourceMatrix r in resourceMatrices) 
					r.Clear();
						
				resourceMatrices.Clear();
			}

			int totalDays = (this.MaxDate - this.MinDate).Days;	
				
			int collectionCount = scheduleInfo.VisibleResources.Count;

			// There's always plenty of initial capacity for all of the Visible resources.
			resourceMatrices = new ArrayList(collectionCount);

			foreach (Resource resource in scheduleInfo.VisibleResources) 
			{
				ResourceMatrix resourceMatrix = new ResourceMatrix (this, resource.Key, totalDays + 1);
				resourceMatrices.Add(resourceMatrix);
			}
		}

		/// <summary>
		/// Returns the minimum date from which the matrix maintains data.
		/// </summary>
		public SmartDate MinDate
		{
			get 
			{ 
				return this.ScheduleInfo.FrameInterval.StartDate;
			}
		}

		/// <summary>
		/// Gets the maximum date from which the matrix maintains data.
		/// </summary>
		public SmartDate MaxDate
		{
			get 
			{ 
				return this.ScheduleInfo.FrameInterval.EndDate; 
			}
		}

		internal int Version 
		{
			get 
			{
				return this.version;
			}
		}

		private void AddActivityForDate (ResourceMatrix resourceMatrix, SmartDate date, Activity activity) 
		{
			if (activity.IsMultiDay) 
			{
				DateTime startDate = activity.StartDateTime.Value;
				DateTime endDate = activity.EndDateTime.Value;

				// If the EndDate stubbornly includes millis, then round up to next date!
				if (endDate.TimeOfDay.Ticks != 0) 
					endDate = endDate.AddDays(1).Date;

				// We don't want to fall off the face off the earth here...
				endDate = new DateTime(Math.Min(endDate.Ticks, this.MaxDate.Ticks ));

				while (startDate < endDate) 
				{
					AddActivityForDateHelper(resourceMatrix, new SmartDate(startDate), activity);
					startDate = startDate.AddDays(1.0);
				}
			}
			else 
			{
				AddActivityForDateHelper(resourceMatrix, date, activity);
			}
		}

		private void AddActivityForDateHelper (ResourceMatrix resourceMatrix, SmartDate date, Activity activity) 
		{
			int index = this.DateToIndex(date);
			AppointmentsSubsetCollection activities;

			if (resourceMatrix[index] != null)
				activities = resourceMatrix[index];
			else 
			{
				activities = new AppointmentsSubsetCollection(ScheduleInfo);
				resourceMatrix[index] = activities;
			}

			activities.Add(activity);
			activities.Sort(true);
		}

		private int DateToIndex (SmartDate date) 
		{
			TimeSpan binPlace = date - MinDate;

			if (binPlace.Days == 0 && date.Date != MinDate.Date)
				return -1;
			return binPlace.Days ;
		}

		public AppointmentsSubsetCollection GetActivityByResourceAndDate(string resourceKey, SmartDate date ) 
		{
			this.VerifyIsUpToDate();

			ResourceMatrix resourceMatrix = this.GetMatrixByResource (resourceKey);
	
			if (resourceMatrix == null)
				return null;
			
			return resourceMatrix[date];
		}

		public ArrayList GetActivityByDateAndResource(SmartDate date, string resourceName) 
		{
			this.VerifyIsUpToDate();

			return null;
		}

		public object GetAllActivityByDate(SmartDate date) 
		{
			this.VerifyIsUpToDate();

			return null;
		}

		public object GetAllActivitysByResource(string resourceName) 
		{
			this.VerifyIsUpToDate();

			return null;
		}
	}
}
