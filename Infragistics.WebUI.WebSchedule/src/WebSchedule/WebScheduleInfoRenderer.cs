/*
 * Turns the schedule info control's state into lists of plain values for the base renderer, and
 * builds small script strings that push single values into the client object.
 * RenderControlProperties appends a fixed run of unlabelled scalar values, so each value is known
 * only by its position. RenderCollectionProperties gathers activities for every day of the frame
 * interval, adds recurrence roots, then checks each reminder against the snooze list and removes
 * snoozes that have come due. GetWebSchedulePropertiesAndAppointments runs both for a callback and
 * closes the array with a reminder-dialog flag. The remaining methods emit script calls on the
 * object named "o" plus ClientID.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Text;

using Infragistics.WebUI.Shared;
using Infragistics.WebUI.WebControls;
using System.Web.UI;

namespace Infragistics.WebUI.WebSchedule
{
	#region WebScheduleInfoRender

	/// <summary>
	/// Summary description for WebScheduleInfoRenderer.
	/// </summary>
	internal class WebScheduleInfoRenderer : WebScheduleRendererBase
	{
		public WebScheduleInfoRenderer(WebScheduleInfo scheduleControl, WebAgent webAgent) : base (scheduleControl, webAgent)
		{
		}

		/// <summary>
		/// Returns the base ScheduleControl, typed as WebScheduleInfo, for use throughout this
		/// renderer.
		/// </summary>
		public WebScheduleInfo ScheduleInfo
		{
			get
			{
				return ScheduleControl;
			}
		}

		/// <summary>
		/// Renders data island for control properties that are not needed at design time
		/// </summary>
		/// <param name="propertyList"></param>
		/// <param name="buffer"></param>
		protected override void RenderControlProperties(
			ArrayList propertyList,
			StringBuilder buffer)
		{
			// The progress indicator image resolved for the current Page is the first entry.
			propertyList.Add(ImageUrls.getProgressIndicatorImage(Page));

			propertyList.Add(((WebScheduleInfo)smartWebControl).AllowAllDayEvents);

			// Missing values are written as empty strings, not skipped, so every later entry keeps
			// its position.
			if (((WebScheduleInfo)smartWebControl).ActiveDayUtc != null)
			{
				// ActiveDayUtc is held in UTC and converted to the control's time zone before it
				// is added.
				propertyList.Add(
					((WebScheduleInfo)smartWebControl).ConvertUtcToTimeZoneTime(((WebScheduleInfo)smartWebControl).ActiveDayUtc).Value);
			}
			else
			{
				propertyList.Add(string.Empty);
			}

			propertyList.Add(((WebScheduleInfo)smartWebControl).FirstDayOfWeek);

			// Work-day start and end each fill one slot, holding the time's value or an empty
			// string when unset.
			if (((WebScheduleInfo)smartWebControl).WorkDayStartTime != null)
			{
				propertyList.Add(((WebScheduleInfo)smartWebControl).WorkDayStartTime.Value);
			}
			else
			{
				propertyList.Add(string.Empty);
			}

			if (((WebScheduleInfo)smartWebControl).WorkDayEndTime != null)
			{
				propertyList.Add(((WebScheduleInfo)smartWebControl).WorkDayEndTime.Value);
			}
			else
			{
				propertyList.Add(string.Empty);
			}

		
			propertyList.Add(((WebScheduleInfo)smartWebControl).WeekRule);

			propertyList.Add(((WebScheduleInfo)smartWebControl).ActiveResourceName);

			// Without an active resource, an empty string fills the key slot.
			if (((WebScheduleInfo)smartWebControl).ActiveResource != null)
			{
				propertyList.Add(((WebScheduleInfo)smartWebControl).ActiveResource.Key);
			}
			else
			{
				propertyList.Add("");
			}

			// The client IDs of the appointment and reminder activators let client script locate
			// those two controls.
			propertyList.Add(((WebScheduleInfo)smartWebControl).appointmentActivator.ClientID);
			propertyList.Add(((WebScheduleInfo)smartWebControl).reminderActivator.ClientID);
		
			// Intervals go out as TimeSpan ticks (100 ns units), so a 15-minute default reminder
			// is sent as 9000000000.
			propertyList.Add(((WebScheduleInfo)smartWebControl).DefaultReminderInterval.Ticks);
			propertyList.Add(((WebScheduleInfo)smartWebControl).DefaultSnoozeInterval.Ticks);

			// Enum values are cast to int so the client receives their numbers.
			propertyList.Add((int)((WebScheduleInfo)smartWebControl).TimeDisplayFormatResolved);
			
			propertyList.Add(((WebScheduleInfo)smartWebControl).AllowAllDayEvents);
			propertyList.Add((int)((WebScheduleInfo)smartWebControl).ActiveDayClientSynchronization).ToString();

			propertyList.Add(((WebScheduleInfo)smartWebControl).PreviousMonth.Value);

			((WebScheduleInfo)ScheduleInfo).LastActiveDate = ((WebScheduleInfo)ScheduleInfo).ActiveDayUtc;
			// LastActiveDate was set to ActiveDayUtc on the line above, so this entry is the UTC
			// active day, unlike the earlier active-day entry, which was converted to time-zone
			// time.
			propertyList.Add(((WebScheduleInfo)smartWebControl).LastActiveDate.Value);

			propertyList.Add(((WebScheduleInfo)smartWebControl).EnableSmartCallbacks);
			propertyList.Add(((WebScheduleInfo)smartWebControl).EnableRecurringActivities);
			
			propertyList.Add(20062); //Version
			
			propertyList.Add(((WebScheduleInfo)smartWebControl).EnableProgressIndicator);

			// Snooze Persistence type
			propertyList.Add((int)((WebScheduleInfo)smartWebControl).snoozePersistenceType);
			
			// Indicates if reminders should be executed on the client
			propertyList.Add(((WebScheduleInfo)smartWebControl).EnableReminders);

			propertyList.Add(((WebScheduleInfo)smartWebControl).EnableMultiResourceView);

			// The list is handed to the base implementation only after every entry has been
			// appended.
			base.RenderControlProperties(propertyList, buffer);
		}

		/// <summary>
		/// Render object properties for DesignTimeScheduleInfo from WebScheduleInfo.
		/// </summary>
		/// <param name="propertyObjectList"></param>
		/// <param name="buffer"></param>
		protected override void RenderObjectProperties(
			ArrayList propertyObjectList,
			StringBuilder buffer)
		{

			// An empty list (5 is only its starting capacity) is the single object entry handed on
			// to the base renderer.
			ArrayList propertyList = new ArrayList(5);

			propertyObjectList.Add(propertyList);

			base.RenderObjectProperties(propertyObjectList, buffer);
		}

		/// <summary>
		/// This render method returns a string which is a flat array of WebSchedule properties
		/// To be used in the Callback
		/// </summary>
		/// <returns></returns>
		internal string GetWebSchedulePropertiesAndAppointments()
		{
			StringBuilder buffer = new StringBuilder();

			ArrayList propertyList = new ArrayList();

            // The flag is read before rendering and, if false, read again afterwards, so a true
            // result at either point is kept; RenderCollectionProperties can change the reminder
            // and snooze lists in between.
            bool showReminderDialog = ScheduleInfo.DisplayReminderDialogResolved();

            // The outer "[" here is closed by the "]" appended after the reminder flag.
            buffer.Append("[");
            // UniqueID and ClientID lead the list, ahead of the control properties.
            propertyList.Add(this.UniqueID);
			propertyList.Add(this.ClientID);
			
			RenderControlProperties(propertyList, buffer);

			// A fresh list holds the collections, so they are not mixed with the scalar properties
			// passed above.
			propertyList = new ArrayList();
			RenderCollectionProperties(propertyList, buffer);

            if (!showReminderDialog)
                showReminderDialog = ScheduleInfo.DisplayReminderDialogResolved(); ;
            // Adds the flag as a one-element lowercase array, such as ",[true]", after whatever
            // the two render calls wrote.
            buffer.Append(",[" + showReminderDialog.ToString().ToLower() + "]");

            buffer.Append("]");

			return buffer.ToString();
		}

		/// <summary>
		/// Occurrences are left out of the per-day pass; recurring series still reach the client
		/// through the root activities added after that pass.
		/// </summary>
		private bool IsActivityPropFillingAllowed(Activity activity)
		{
			return (activity.Kind != ActivityKind.Occurrence);
		}
		

		/// <summary>
		/// Render CollectionProperties for DesignTimeAppointmentInfos from the visible appointments.
		/// </summary>
		/// <param name="collectionList"></param>
		/// <param name="buffer"></param>
		protected override void RenderCollectionProperties(
			ArrayList collectionList,
			StringBuilder buffer)
		{
			// The three lists go into collectionList in a fixed order (appointments, reminders,
			// snoozes); the capacities are only starting sizes.
			ArrayList appointmentList = new ArrayList(100);
			ArrayList reminderList = new ArrayList(10);
			ArrayList snoozeList = new ArrayList(10);

			collectionList.Add(appointmentList);
			collectionList.Add(reminderList);
			collectionList.Add(snoozeList);

			// Steps through the frame interval one day at a time, with both the start and the end
			// included.
			for (SmartDate date = ScheduleInfo.FrameInterval.StartDateUTC;
					date <= ScheduleInfo.FrameInterval.EndDateUTC;
					date = date.AddDays(1.0))
			{
				// Starts as an empty collection for the multi-resource branch to fill; the
				// single-resource branch replaces it with the lookup result, which may be null.
				ActivitiesSubsetCollection activityList = new AppointmentsSubsetCollection(ScheduleInfo);
				
				if (ScheduleInfo.EnableMultiResourceView)
				{
					// Merges the day's activities of every visible resource into one list,
					// skipping any resource whose lookup returns null.
					foreach(Resource currentRes in ScheduleInfo.VisibleResources)
					{
						ActivitiesSubsetCollection newActivityList = ScheduleInfo.GetActivitiesForDate(currentRes, date);
	
						if (newActivityList != null)
						{
							foreach (Activity newActivity in newActivityList)
							{
								activityList.Add(newActivity);
							}
						}
					}
				}
				else
				{
					activityList = ScheduleInfo.GetActivitiesForDate(ScheduleInfo.ActiveResource, date);
				}

				// A null or empty day adds nothing to appointmentList.
				if (activityList != null &&
					activityList.Count > 0)
				{
					foreach (Activity activity in activityList)
					{
						if (IsActivityPropFillingAllowed(activity))
						{
							appointmentList.Add(FillActivityProps(activity));
						}
					}
				}
			}

			// Add occurrences for all visible recurrences
			if (ScheduleInfo.Recurrences != null)
			{
				// Each non-null recurrence contributes its root activity, independent of which
				// days the loop above walked.
				foreach (Recurrence recurrence in ScheduleInfo.Recurrences)
				{
					if (recurrence != null &&
						recurrence.RootActivity != null)
					{
						appointmentList.Add(FillActivityProps(recurrence.RootActivity));
					}
				}

				// Check the reminder list if the recurrences were not included
				if (!ScheduleInfo.ReminderList.IsMarked)
				{
					// When the reminder list is not marked, the recurrences' reminders are
					// enlisted into it before the reminder pass below reads it.
					ScheduleInfo.EnlistRecurrenceReminders(ScheduleInfo.Recurrences, 
															ScheduleInfo.ReminderList);
				}
			}

			foreach (Activity reminder in ScheduleInfo.ReminderList)
			{
                // Only reminders whose EnableReminderResolved is true are considered; the rest are
                // neither sent nor have their snoozes removed.
                if (reminder.EnableReminderResolved)
                {

                    // The snooze is matched by the extended key, so an occurrence is found through
                    // its recurrence key plus its start stamp rather than through its own DataKey.
                    Snooze snooze = GetSnoozeFromKey(ScheduleInfo.SnoozeList, GetExtendedDataKey(reminder));
                    if (snooze == null)
                    {
                        // With no snooze, the reminder is sent with zero last-snooze and zero
                        // interval.
                        reminderList.Add(FillActivityProps(reminder, 0, 0));
                    }
                    else
                    {
                        TimeSpan lastSnooze = snooze.LastSnooze;
                        // A zero LastSnooze releases the reminder once its start is within
                        // Interval of now; a 10:00 UTC start with a 15-minute interval is sent
                        // from 09:45 UTC on.
                        if (lastSnooze.TotalSeconds == 0)
                        {
                            if (reminder.StartDateTimeUtc <= ScheduleInfo.UtcNow.AddTicks(snooze.Interval.Ticks))
                            {
                                reminderList.Add(FillActivityProps(reminder, 0, snooze.Interval.Ticks));
                                // Removing the released snooze keeps it out of the snooze entries
                                // rendered below; the removal runs while iterating ReminderList,
                                // not SnoozeList.
                                ScheduleInfo.SnoozeList.Remove(snooze);
                            }
                        }
                        else
                        {
                            // LastSnooze is counted as an offset from 1970-01-01, and the snooze
                            // ends at that instant plus Interval; a snooze placed at 12:00 with a
                            // 5-minute interval is released once UtcNow reaches 12:05. Until then
                            // the reminder is left out and its snooze stays listed.
                            SmartDate start = new SmartDate(1970, 1, 1, 0, 0, 0);
                            start = start.AddTicks(snooze.LastSnooze.Ticks);
                            if (start.AddTicks(snooze.Interval.Ticks) <= ScheduleInfo.UtcNow)
                            {
                                reminderList.Add(FillActivityProps(reminder, snooze.LastSnooze.Ticks, snooze.Interval.Ticks));
                                ScheduleInfo.SnoozeList.Remove(snooze);
                            }
                        }
                    }
                }
            }
			
			// Each snooze still pending after the pass above is sent as [activity key, interval
			// ticks, last-snooze ticks].
			foreach (Snooze snooze in ScheduleInfo.SnoozeList)
			{
				ArrayList snoozeInfo = new ArrayList();
				snoozeInfo.Add(snooze.ActivityKey);
				snoozeInfo.Add(snooze.Interval.Ticks);
				snoozeInfo.Add(snooze.LastSnooze.Ticks);
				snoozeList.Add(snoozeInfo);
			}

			base.RenderCollectionProperties(collectionList, buffer);
		}

		/// <summary>
		/// Fill an activityProp ArrayList for the activity.
		/// </summary>
		/// <param name="activity"></param>
		/// <returns></returns>
		private ArrayList FillActivityProps(Activity activity)
		{
			// Looks up the snooze by the plain DataKey cast to string, while the reminder pass
			// uses the extended key; with no match both snooze values are zero.
			Snooze snooze = GetSnoozeFromKey(ScheduleInfo.SnoozeList, (string)activity.DataKey);
			if (snooze == null)
			{
				return FillActivityProps(activity, 0, 0);
			}
			else
			{
				return FillActivityProps(activity, snooze.LastSnooze.Ticks, snooze.Interval.Ticks);
			}
		}

		/// <summary>
		/// Fill an activityProp ArrayList for the activity.
		/// </summary>
		/// <param name="activity"></param>
		/// <returns></returns>
		private ArrayList FillActivityProps(Activity activity, long lastSnooze, long snoozeInterval)
		{
			// Starts from the DataKey text, or an empty string when it is null; an occurrence
			// swaps in its extended key so each occurrence gets its own key.
			string dataKey = "";
			if (activity.DataKey != null)
			{
				dataKey = activity.DataKey.ToString();
			}
			if (activity.IsOccurrence)
			{
				dataKey = GetExtendedDataKey(activity);
			}
				
			// Entries are positional: each pair of branches below adds the same number of entries,
			// so the ones after them keep their indexes.
			ArrayList props = new ArrayList();
			props.Add(activity.StartDateTime.Value);
			// Duration is truncated to whole minutes, so 90.5 minutes is sent as 90.
			props.Add((int)activity.Duration.TotalMinutes);
			props.Add(dataKey);
			props.Add(activity.AllDayEvent);
			props.Add(activity.Status);
			props.Add(activity.EnableReminder);
			props.Add(activity.ReminderInterval.Ticks);
			// Importance and ShowTimeAs are sent as numeric strings.
			props.Add(((int)activity.Importance).ToString());
			props.Add(((int)activity.ShowTimeAs).ToString());
			props.Add(lastSnooze);
			props.Add(snoozeInterval);

			Appointment appointment = activity as Appointment;
			if (appointment != null)
			{
				props.Add(appointment.Subject);
				props.Add(appointment.Location);
				props.Add(appointment.Description);
				// Timestamp is written as 16 uppercase hex digits with zero padding, so 255
				// becomes 00000000000000FF.
				props.Add(appointment.Timestamp.ToString("X16"));
			}
			else
			{
				// Activities that are not appointments get four empty strings to fill the same
				// four slots.
				props.Add("");
				props.Add("");
				props.Add("");
				props.Add("");
			}
		
			// Only a recurrence root carries the nested recurrence list and the recurrence key;
			// every other activity gets two nulls in those slots.
			bool isRootActivity = (activity.Kind == ActivityKind.RecurrenceRoot);
			props.Add(isRootActivity);
			
			// Recurrence properties
			ArrayList recProps = new ArrayList();
			if (isRootActivity)
			{
				recProps.Add((int)activity.Recurrence.EditType);
				recProps.Add(activity.Recurrence.DayOfMonth);
				recProps.Add((int)activity.Recurrence.DayOfWeekMask);
				
				// An end date that falls on SmartDate.MaxValue's date is sent as an empty string;
				// any other end date is converted to time-zone time.
				if (activity.Recurrence.EndDateUtc.Date != SmartDate.MaxValue.Date)
				{
					recProps.Add(ScheduleInfo.ConvertUtcToTimeZoneTime(activity.Recurrence.EndDateUtc).Value);
				}
				else
				{
					recProps.Add("");
				}
				recProps.Add(activity.Recurrence.MaxOccurrences);
				recProps.Add(activity.Recurrence.MonthOfYear);
				recProps.Add((int)activity.Recurrence.Period);
				recProps.Add(activity.Recurrence.PeriodMultiple);
				recProps.Add(activity.Recurrence.Description);
				recProps.Add(activity.Recurrence.Key);
				recProps.Add(activity.Recurrence.LastReminderDateTimeUtc.Value);
				props.Add(recProps);
				props.Add(activity.Recurrence.Key);
			}
			else
			{
				props.Add(null);
				props.Add(null);
			}

			// Rec Id Ext
			// Variances
			props.Add(activity.IsVariance);
			// A Guid.Empty variance key is sent as an empty string.
			if (activity.VarianceKey == Guid.Empty)
			{
				props.Add("");
			}
			else
			{
				props.Add(activity.VarianceKey.ToString());
			}
			if (activity.Recurrence != null)
			{
				// Any activity with a recurrence, root or not, reports the root activity's
				// DataKey.
				props.Add(activity.Recurrence.RootActivity.DataKey);
			}
			else
			{
				props.Add("");
			}

			// A variance reports its original start, other recurring activities report the root's
			// start, and non-recurring ones report an empty string.
			if (activity.IsVariance)
			{
				props.Add(((AppointmentVariance)activity).OriginalStartDateTime.Value);
			}
			else if (activity.Recurrence != null)
			{
				props.Add(activity.Recurrence.RootActivity.StartDateTime.Value);
			}
			else
			{
				props.Add("");
			}

			// Add extended key for variances and Occurrences
			props.Add(GetExtendedDataKey(activity));
			
			// Resource Key
			props.Add(activity.ResourceKey);
			
			return props;
		}

		/// <summary>
		/// Find the snooze with the given data key
		/// </summary>
		/// <param name="snoozeList"></param>
		/// <param name="dataKey"></param>
		/// <returns></returns>
		private Snooze GetSnoozeFromKey(ArrayList snoozeList, object dataKey)
		{
			// Scans from the end, so among duplicate keys the most recently added snooze wins;
			// returns null when nothing matches.
			for (int i=snoozeList.Count - 1; i >= 0; i--)
			{
				Snooze item = (Snooze)snoozeList[i];
				if (item.ActivityKey == (string)dataKey)
				{
					return item;
				}
			}

			return null;
		}

		/// <summary>
		/// For occurrences and variances the key is the recurrence key, "_" and the UTC start as
		/// year, month, day, hour and minute, so two starts that differ only in seconds give the
		/// same key; other kinds keep their DataKey text.
		/// </summary>
		private string GetExtendedDataKey(Activity activity)
		{
			string dataKey = "";
			if (activity.DataKey != null)
			{
				dataKey = activity.DataKey.ToString();
			}

			// Add extended key for variances and Occurrences
			if (activity.Kind == ActivityKind.Occurrence ||
				activity.Kind == ActivityKind.Variance)
			{
				DateTime ci = activity.StartDateTimeUtc.Value;
				
				// Pad a little so we are not sure somebody has the same key
				dataKey = activity.Recurrence.Key + 
					String.Format("_{0:yyyyMMddHHmm}", ci);
			}
			return dataKey;
		}

		/// <summary>
		/// Writes a placeholder table with the image directory and site name only when the control
		/// is sited in design mode; otherwise it writes nothing.
		/// </summary>
		public override void RenderContents(HtmlTextWriter output)
		{
			if (ScheduleInfo.Site != null && 
				ScheduleInfo.Site.DesignMode)
			{
				string designImage = "<table cellpadding='0' cellspacing='0' style='margin: 10px;'><tr><td width='46'><img src='{0}design/wsInfo.png' width='46' height='44'></td><td background='{0}design/formElementBG.png'><div style='margin-left: 5px; margin-right: 5px; vertical-align: middle; line-height: 39px; font-family: Verdana, Arial, Helvetica, sans-serif; font-size: 10px; color: #000000;'>{1}</div></td><td><img src='{0}design/formElementBGRight.png' width='3' ></td></tr></table>";
				output.Write(string.Format(designImage, 
											((IProvideImageDirectoryResolution)this).ImageDirectoryResolved,
											ScheduleInfo.Site.Name));
			}
		}

		/// <summary>
		/// Returns a script line that calls showReminders on the client object.
		/// </summary>
		internal string RenderReminderActivation(HtmlTextWriter writer, AppointmentsSubsetCollection pendingActivityList)
		{
			StringBuilder buffer = new StringBuilder();
			
			buffer.Append("\t\to").Append(
				this.ClientID).Append(
				".showReminders();");

			return buffer.ToString();
		}

		/// <summary>
		/// A key other than "-1" or "-999" opens the update dialog, or the occurrence dialog when
		/// AppointmentDialogIsOccurrence is set; otherwise a new appointment is created at
		/// AppointmentDialogStartTime.
		/// </summary>
		internal string RenderAppointmentActivation(HtmlTextWriter writer)
		{
			StringBuilder buffer = new StringBuilder();

			if (ScheduleControl.AppointmentDialogDataKey != "-1"
				&& ScheduleControl.AppointmentDialogDataKey != "-999"
				&& !ScheduleInfo.AppointmentDialogIsOccurrence)
			{
				buffer.Append(
					"\t\to" + this.ClientID + 
					"._internalShowUpdateAppointmentDialog('" +
					 ScheduleControl.AppointmentDialogDataKey +
					"', '" +
					ScheduleControl.AppointmentDialogID +
					"'");
				if (ScheduleControl.AppointmentDialogPrevOccur != SmartDate.MinValue)
				{
					DateTime cd = ScheduleControl.AppointmentDialogPrevOccur.Value;
					// Months are zero-based in a script Date, hence Month - 1: a March time at
					// 14:05:00 is emitted with month 2, hour 14, minute 5 and second 0.
					buffer.Append(", new Date(").Append(cd.Year).Append(",").Append(cd.Month - 1).Append(",").Append(cd.Day).Append(",").Append(cd.Hour).Append(",").Append(cd.Minute).Append(",").Append(cd.Second).Append(")");
				}
				else
				{
					buffer.Append(", null");
				}
                // A missing next occurrence adds no argument, whereas a missing previous one is
                // passed as null.
                if (ScheduleControl.AppointmentDialogNextOccur != SmartDate.MinValue)
                {
                    DateTime cd = ScheduleControl.AppointmentDialogNextOccur.Value;
                    buffer.Append(", new Date(").Append(cd.Year).Append(",").Append(cd.Month - 1).Append(",").Append(cd.Day).Append(",").Append(cd.Hour).Append(",").Append(cd.Minute).Append(",").Append(cd.Second).Append(")");
                }
				buffer.Append(");");
			}
			else if (ScheduleControl.AppointmentDialogDataKey != "-1"
						&& ScheduleControl.AppointmentDialogDataKey != "-999"
						&& ScheduleInfo.AppointmentDialogIsOccurrence)
			{
					DateTime st = ScheduleControl.AppointmentDialogStartTime.Value;

					buffer.Append(
						"\t\to" + this.ClientID + 
						".showAddAppointmentDialogForOccurrence('" +
						 ScheduleControl.AppointmentDialogDataKey +
						"', ");

					buffer.Append("new Date(").Append(st.Year).Append(",").Append(st.Month - 1).Append(",").Append(st.Day).Append(",").Append(st.Hour).Append(",").Append(st.Minute).Append(",").Append(st.Second).Append(")");

					buffer.Append(", '" + ScheduleInfo.AppointmentDialogID + "'");

					if (ScheduleControl.AppointmentDialogPrevOccur != SmartDate.MinValue)
					{
						st = ScheduleControl.AppointmentDialogPrevOccur.Value;
						buffer.Append(", new Date(").Append(st.Year).Append(",").Append(st.Month - 1).Append(",").Append(st.Day).Append(",").Append(st.Hour).Append(",").Append(st.Minute).Append(",").Append(st.Second).Append(")");
					}
					else
					{
						buffer.Append(", null");
					}
					if (ScheduleControl.AppointmentDialogNextOccur != SmartDate.MinValue)
					{
						st = ScheduleControl.AppointmentDialogNextOccur.Value;
						buffer.Append(", new Date(").Append(st.Year).Append(",").Append(st.Month - 1).Append(",").Append(st.Day).Append(",").Append(st.Hour).Append(",").Append(st.Minute).Append(",").Append(st.Second).Append(")");
					}
					buffer.Append(");");
				}
			else
			{
					DateTime st = ScheduleControl.AppointmentDialogStartTime.Value;

					buffer.Append(
						"\t\to" + this.ClientID + 
						".showAddAppointmentDialog(o" +
						this.ClientID + ".createNewAppointment(");

					buffer.Append("new Date(").Append(st.Year).Append(",").Append(st.Month - 1).Append(",").Append(st.Day).Append(",").Append(st.Hour).Append(",").Append(st.Minute).Append(",").Append(st.Second).Append(")");
					buffer.Append(") , '" + ScheduleInfo.AppointmentDialogID + "');");
				}

			return buffer.ToString();
		}

		internal string RenderReminderDisplayTimeStampControlState(HtmlTextWriter writer)
		{
			StringBuilder buffer = new StringBuilder();

			// Parts are joined with colons and not zero-padded, so 09:05:00 is written as 9:5:0.
			DateTime dt = ScheduleInfo.TimeZoneNow.Value;

			buffer.Append("\t\to" + this.ClientID + ".updateControlState('ReminderDisplayTimeStamp','");
			buffer.Append(dt.Year).Append(":").Append(dt.Month).Append(":").Append(dt.Day).Append(":").Append(dt.Hour).Append(":").Append(dt.Minute).Append(":").Append(dt.Second).Append("');");

			buffer.Append(writer.NewLine);

			return buffer.ToString();
		}

		internal string RenderActiveDayControlState(HtmlTextWriter writer)
		{
			StringBuilder buffer = new StringBuilder();

			// The active day is converted from UTC to time-zone time before it is sent.
			DateTime dt = 
				ScheduleInfo.ConvertUtcToTimeZoneTime(ScheduleInfo.ActiveDayUtc).Value;

			buffer.Append("\t\to" + this.ClientID + ".updateControlState('ActiveDay','");
			buffer.Append(dt.Year).Append(":").Append(dt.Month).Append(":").Append(dt.Day).Append(":").Append(dt.Hour).Append(":").Append(dt.Minute).Append(":").Append(dt.Second).Append("');");

			return buffer.ToString();
		}

		internal string RenderLastActiveDateControlState(HtmlTextWriter writer)
		{
			StringBuilder buffer = new StringBuilder();

			// LastActiveDate is reset to ActiveDayUtc and sent without conversion, so it stays in
			// UTC.
			ScheduleInfo.LastActiveDate = ScheduleInfo.ActiveDayUtc;
			DateTime dt = 
				ScheduleInfo.LastActiveDate.Value;

			buffer.Append("\t\to" + this.ClientID + ".updateControlState('LastActiveDate','");
			buffer.Append(dt.Year).Append(":").Append(dt.Month).Append(":").Append(dt.Day).Append(":").Append(dt.Hour).Append(":").Append(dt.Minute).Append(":").Append(dt.Second).Append("');");
			
			return buffer.ToString();
		}

		internal string RenderActiveResourceControlState(HtmlTextWriter writer)
		{
			StringBuilder buffer = new StringBuilder();

			// When there is no active resource, "-999" is sent as the resource key.
			buffer.AppendFormat("   o{0}.updateControlState('ResKey','{1}');",
				this.ClientID,
				ScheduleInfo.ActiveResource == null ? 
					(object)"-999" :
					ScheduleInfo.ActiveResource.DataKey);

			return buffer.ToString();
		}

		#region RSPA: Style

		private const int ResourceAppointmentStyleRole = 125;

		/// <summary>
		/// Initializes the rendering aspects of Schedule.
		/// </summary>
		/// <param name="webAgent"></param>
		protected override void InitializeStyles(WebAgent webAgent)
		{
			// With app styling enabled, each of the ten resource styles gets its own calendar
			// role; otherwise all ten share ResourceAppointmentStyleRole. Both branches index 0 to
			// 9, so ResourceStyles must hold at least ten entries.
			if (webAgent.EnableAppStylingResolved)
			{
				webAgent.InitializeStyleRole(ScheduleInfo.ResourceStyles[0].Value, (int)StyleUtils.CalendarRole.Resource0);
				webAgent.InitializeStyleRole(ScheduleInfo.ResourceStyles[1].Value, (int)StyleUtils.CalendarRole.Resource1);
				webAgent.InitializeStyleRole(ScheduleInfo.ResourceStyles[2].Value, (int)StyleUtils.CalendarRole.Resource2);
				webAgent.InitializeStyleRole(ScheduleInfo.ResourceStyles[3].Value, (int)StyleUtils.CalendarRole.Resource3);
				webAgent.InitializeStyleRole(ScheduleInfo.ResourceStyles[4].Value, (int)StyleUtils.CalendarRole.Resource4);
				webAgent.InitializeStyleRole(ScheduleInfo.ResourceStyles[5].Value, (int)StyleUtils.CalendarRole.Resource5);
				webAgent.InitializeStyleRole(ScheduleInfo.ResourceStyles[6].Value, (int)StyleUtils.CalendarRole.Resource6);
				webAgent.InitializeStyleRole(ScheduleInfo.ResourceStyles[7].Value, (int)StyleUtils.CalendarRole.Resource7);
				webAgent.InitializeStyleRole(ScheduleInfo.ResourceStyles[8].Value, (int)StyleUtils.CalendarRole.Resource8);
				webAgent.InitializeStyleRole(ScheduleInfo.ResourceStyles[9].Value, (int)StyleUtils.CalendarRole.Resource9);
			}
			else
			{
				// resource appointment styles 
				webAgent.InitializeStyle(ScheduleInfo.ResourceStyles[0].Value, ResourceAppointmentStyleRole);
				webAgent.InitializeStyle(ScheduleInfo.ResourceStyles[1].Value, ResourceAppointmentStyleRole);
				webAgent.InitializeStyle(ScheduleInfo.ResourceStyles[2].Value, ResourceAppointmentStyleRole);
				webAgent.InitializeStyle(ScheduleInfo.ResourceStyles[3].Value, ResourceAppointmentStyleRole);
				webAgent.InitializeStyle(ScheduleInfo.ResourceStyles[4].Value, ResourceAppointmentStyleRole);
				webAgent.InitializeStyle(ScheduleInfo.ResourceStyles[5].Value, ResourceAppointmentStyleRole);
				webAgent.InitializeStyle(ScheduleInfo.ResourceStyles[6].Value, ResourceAppointmentStyleRole);
				webAgent.InitializeStyle(ScheduleInfo.ResourceStyles[7].Value, ResourceAppointmentStyleRole);
				webAgent.InitializeStyle(ScheduleInfo.ResourceStyles[8].Value, ResourceAppointmentStyleRole);
				webAgent.InitializeStyle(ScheduleInfo.ResourceStyles[9].Value, ResourceAppointmentStyleRole);
			}

			base.InitializeStyles(webAgent);
		}
		#endregion //RSPA: Style

	}
	#endregion //WebScheduleInfoRenderer
}
