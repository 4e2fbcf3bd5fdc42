using System;
using System.ComponentModel;
using Infragistics.WebUI;
using Infragistics.WebUI.Shared;
namespace Infragistics.WebUI.WebSchedule {
	/// <summary>
	/// This is the object that encapsulates the information about a scheduled activity. An Appointment object refers to a recurring activity if its Recurrence property isn't null.
	/// </summary>
	public class AppointmentVariance
		: Appointment, IVariance
	{
		private const string RecurrenceIdId		= "RecurrenceId";

		private static SmartDate defaultOriginalStartDateTimeUtc = SmartDate.MinValue;

		#region Instance fields

		// cache for quick access to the recurrence activity
		private Appointment recurringAppointmentRoot;

		#endregion // Instance fields

		/// <summary>
		/// Initializes a new instance of the <see cref="AppointmentVariance"/> class.
		/// </summary>
		/// <param name="owningScheduleInfo"><see cref="WebScheduleInfo"/>object who owns this appointment variance</param>
		/// <param name="recurrence">Recurrence object that this variance is part of</param>
		internal AppointmentVariance( WebScheduleInfo owningScheduleInfo, Recurrence recurrence ): base(owningScheduleInfo)
		{
			SetRecurrence(recurrence);

			this.Kind = ActivityKind.Variance;

		}

		#region Properties

		/// <summary>
		/// Flags if this variance has been removed or not.
		/// Note: The variance won't actually be removed from the database until you call
		/// Schedule.Save()
		/// </summary>
		public bool IsRemoved
		{
			get { return base.Status == ActivityStatus.Deleted; }
			set { base.Status = value ? ActivityStatus.Deleted : ActivityStatus.Normal; }
		}

		/// <summary>
		/// Gets or sets a <see cref="SmartDate"/> object that provides the start date and time, in
		/// Coordinated Universal Time (UTC), of the appointment being modified by the current variance. 
		/// The value of this property corresponds to the value of the 
		/// StartDateTime property of the associated modified appointment.
		/// </summary>
		[
		LocalizedCategory("LC_Behavior"),
		LocalizedDescription("LD_P_Appointment_OriginalStartDateTime"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public SmartDate OriginalStartDateTimeUtc
		{
			get { return base.GetValue(OriginalStartDateTimeUtcId, defaultOriginalStartDateTimeUtc); }
			set { base.SetValue(OriginalStartDateTimeUtcId, value); }
		}

		/// <summary>
		/// Gets or sets a <see cref="SmartDate"/> object that provides the start date and time of the appointment being modified by the current variance.
		/// The value of this property corresponds to the value of the StartDateTime property of the associated modified appointment. 
		/// This date and time is local to the associated schedule's <see cref="WebScheduleInfo.TimeZone"/>.
		/// </summary>
		[
		LocalizedCategory("LC_Behavior"),
		LocalizedDescription("LD_P_Appointment_OriginalStartDateTime"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public SmartDate OriginalStartDateTime
		{
			get
			{
				SmartDate dateTime = this.OriginalStartDateTimeUtc;
				if (this.ScheduleInfo != null && dateTime.IsEmpty == false)
				{
					return this.ScheduleInfo.ConvertUtcToTimeZoneTime(dateTime);
				}
				else
				{
					return this.OriginalStartDateTimeUtc;
				}
			}
			set
			{
				if (this.ScheduleInfo != null && value != null && value.IsEmpty == false)
				{
					this.OriginalStartDateTimeUtc = this.ScheduleInfo.ConvertTimeZoneTimeToUtc(value);
				}
				else
				{
					this.OriginalStartDateTimeUtc = value;
				}
			}
		}

		/// <summary>
		/// Returns a <see cref="Appointment"/> object that is the rundown or master appointment of the
		/// recurring series that includes the current variance or occurrence. 
		/// Returns a NULL (Nothing in Visual Basic) if the appointment isn't part of a recurring series.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// The recurring series master appointment contains information that defines the following attributes of the series:
		/// </p>
		/// <ul>
		/// <li>The recurrence pattern.</li>
		/// <li>The date and time range that specifies which occurrences of the series appear on a Web UI WebSchedule control. 
		/// For example, the start and stop dates.</li>
		/// </ul>
		/// <seealso cref="UpdateRecurrenceContext.Activity"/>
		/// </remarks>
		[
		LocalizedCategory("LC_Behavior"),
		LocalizedDescription("LD_P_Appointment_RecurringAppointmentRoot"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public Appointment RecurringAppointmentRoot
		{
			get { return recurringAppointmentRoot; }
		}

		/// <summary>
		/// Gets or sets the id of the recurrence that this variance belongs to.
		/// </summary>
		internal Guid RecurrenceId
		{
			get { return base.GetValue(RecurrenceIdId, Guid.Empty); }
			set { base.SetValue(RecurrenceIdId, value); }		
		}

		/// <summary>
		/// Returns the style of the root appointment since variances cannot have their own style.
		/// </summary>
		[
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
		]
		public override Infragistics.WebUI.Shared.Style Style
		{
			get
			{
				Infragistics.WebUI.Shared.Style style = base.GetSubObject( StyleId ) as Infragistics.WebUI.Shared.Style;
							
				if ( style == null )
					return ( Recurrence.RootActivity as Appointment ).Style;
				else
					return style;
			}
		}

		/// <summary>
		/// Returns true if this variance has a local style; otherwise returns whether the root
		/// appointment has schedule info.
		/// </summary>
		[
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
		Browsable(false)
		]
		public override bool HasStyle
		{
			get
			{
				Infragistics.WebUI.Shared.Style style = base.GetSubObject( StyleId ) as Infragistics.WebUI.Shared.Style;

				if ( style != null )
					return true;
				
				Appointment root = Recurrence.RootActivity as Appointment;

				return root.HasScheduleInfo;
			}
		}

		/// <summary>
		/// Returns a value from the master appointment since each occurrence in the recurrence
		/// should match. This is in lieu of having a backreference in all variances that holds
		/// a reference to the master.
		/// A variance can have its own Subject value if it gets dirty.
		/// </summary>
		[
		LocalizedCategory("LC_Appearance"),
		LocalizedDescription("LD_Appointment_P_Subject"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
		]
		public override string Subject
		{
			get 
			{
                if (this.IsDirty(SubjectId))
                    return base.Subject;

				Appointment a =  Recurrence.RootActivity as Appointment;
				return a.Subject;
			}
			set
			{
				base.Subject = value;
			}
		}

		/// <summary>
		/// Returns a value from the master appointment since each occurrence in the recurrence
		/// should match. This is in lieu of having a backreference in all variances that holds
		/// a reference to the master.
		/// A variance can have its own Location value if it gets dirty.
		/// </summary>
		[
		LocalizedCategory("LC_Appearance"),
		LocalizedDescription("LD_Appointment_P_Location"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
		]
		public override string Location
		{
			get 
			{
                if (this.IsDirty(LocationId))
                    return base.Location;

				Appointment a =  Recurrence.RootActivity as Appointment;
				return a.Location;
			}
			set
			{
				base.Location = value;
			}
		}

		/// <summary>
		/// Returns a value from the master appointment since each occurrence in the recurrence
		/// should match. This is in lieu of having a backreference in all variances that holds
		/// a reference to the master.
		/// A variance can have its own Description value if it gets dirty.
		/// </summary>
		[
		LocalizedCategory("LC_Appearance"),
		LocalizedDescription("LD_Appointment_P_Description"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
		]
		public override String Description
		{
			get 
			{
                if (this.IsDirty(DescriptionId))
                    return base.Description;

				Appointment a =  Recurrence.RootActivity as Appointment;
				return a.Description;
			}
			set
			{
				base.Description = value;
			}
		}

		/// <summary>
		/// Returns a value from the master appointment since each occurrence in the recurrence
		/// should match. This is in lieu of having a backreference in all variances that holds
		/// a reference to the master.
		/// A variance can have its own AllDayEvent value if it gets dirty.
		/// </summary>
		[
		LocalizedCategory("LC_Behavior"),
		LocalizedDescription("LD_Appointment_P_AllDayEvent"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
		]
		public override bool AllDayEvent
		{
			get 
			{
                if (this.IsDirty(AllDayEventId))
                    return base.AllDayEvent;

				Appointment a =  Recurrence.RootActivity as Appointment;
				return a.AllDayEvent;
			}
			set
			{
				base.AllDayEvent = value;
			}
		}

		/// <summary>
		/// Returns a value from the master appointment since each occurrence in the recurrence
		/// should match. This is in lieu of having a backreference in all variances that holds
		/// a reference to the master.
		/// A variance can have its own Duration value if it gets dirty.
		/// </summary>
		[
		LocalizedCategory("LC_Appearance"),
		LocalizedDescription("LD_Appointment_P_Duration"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public override TimeSpan Duration
		{
			get
			{
                if (this.IsDirty(DurationId))
                    return base.Duration;

				Appointment a =  Recurrence.RootActivity as Appointment;
				return a.Duration;                
			}
			set 
			{
				this.SetValue(DurationId, value);
			}
		}

		/// <summary>
		/// Returns a value from the master appointment since each occurrence in the recurrence
		/// should match. This is in lieu of having a backreference in all variances that holds
		/// a reference to the master.
		/// A variance can have its own EndDateTime value if it gets dirty.
		/// </summary>
		[
		LocalizedCategory("LC_Appearance"),
		LocalizedDescription("LD_Appointment_P_EndDateTime"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public override SmartDate EndDateTime
		{
			get 
			{
                if (this.IsDirty(DurationId))
                    return this.StartDateTime + this.Duration;

				Appointment a =  Recurrence.RootActivity as Appointment;
				return a.EndDateTime;
			}
			set
			{
				base.EndDateTime = value;
			}
		}

		/// <summary>
		/// Returns a value from the master appointment since each occurrence in the recurrence
		/// should match. This is in lieu of having a backreference in all variances that holds
		/// a reference to the master.
		/// A variance can have its own StartDateTime value if it gets dirty.
		/// </summary>
		[
		LocalizedCategory("LC_Appearance"),
		LocalizedDescription("LD_Appointment_P_StartDateTime"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public override SmartDate StartDateTime
		{
			get
			{
				if (this.IsDirty(StartDateTimeId))
                    return base.StartDateTime;

				Appointment a = Recurrence.RootActivity as Appointment;
				return a.StartDateTime;
			}
			set 
			{
				base.StartDateTime = value;
			}
		}

		/// <summary>
		/// Returns the value from the master appointment since each occurrence in the recurrence
		/// must match. A variance cannot have its own EnableReminder value.
		/// </summary>
		[
		LocalizedCategory("LC_Behavior"),
		LocalizedDescription("LD_Appointment_P_EnableReminder"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
		]
		public override bool EnableReminder
		{
			get
			{
                return Recurrence.RootActivity.EnableReminder;
            }
		}

		#endregion  // Properties
	}
}
