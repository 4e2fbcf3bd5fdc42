using System;
using System.Security.Permissions;
using Infragistics.WebUI;
using System.Web.UI;
using System.ComponentModel;
using Infragistics.WebUI.WebSchedule;
using Infragistics.WebUI.Shared;

namespace Infragistics.WebUI.Data
{
	/// <summary>
	/// This class exposes all of the binding options for a Activity. The Activity
	/// class represents the fields that are common to both appointments and recurrence pattern. 
	/// </summary>
	public class ActivityBinding : ScheduleDataBinding
	{
		/// <summary>
		/// Initializes a new instance of the class.
		/// </summary>
		protected ActivityBinding()
		{
		}

		#region Base Class Overrides

		/// <summary>
		/// Creates an instance of the object that would be filled with data.
		/// </summary>
		/// <returns>An object.</returns>
		protected internal override object CreateInstance()
		{
			Activity result = new Activity( this.WebScheduleInfo );
			return result;
		}

		/// <summary>
		/// Sets the value of the data key member.
		/// </summary>
		/// <param name="instance">An object instance that was returned from previous call to <b>CreateInstance()</b> method.</param>
		/// <param name="keyValue">A value of the data key column</param>
		protected internal override void SetDataKeyProperty( object instance, object[] keyValue )
		{
			Activity result = instance as Activity;
			if ( result != null )
			{
				result.DataKey = keyValue[0];
			}
		}

		private const string DEFAULT_DATAKEY = "ActivityID";
		#region DataKeyMember
		private const string DataKeyId = "DataKey";

		/// <summary>
		/// Gets/sets the name of the column containing the unique identifier for each resource. The default is ActivityID.
		/// </summary>
		[LocalizedCategory( "LC_Data" )]
		[LocalizedDescription( "LD_DataBinding_P_DataKeyMember" )]
		[DefaultValue( DEFAULT_DATAKEY )]
		[NotifyParentProperty( true )]
		[WebScheduleDataBinding( typeof( Shared.WebDataObject ), "Key", typeof( int ) )]
		public override string DataKeyMember
		{
			get
			{
				return this.GetValue( DataKeyId, DEFAULT_DATAKEY );
			}
			set
			{
				this.SetValue( DataKeyId, value );
			}
		}

		/// <summary>
		/// Returns true if the value should be serialized. Used internally by WebDataInput.
		/// </summary>
		/// <returns>True if the value should be serialized. False otherwise.</returns>
		[EditorBrowsable( EditorBrowsableState.Never )]
		protected override bool ShouldSerializeDataKeyMember()
		{
			return string.Compare( this.DataKeyMember, DEFAULT_DATAKEY ) != 0;
		}

		/// <summary>
		/// Resets the value to the default.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public override void ResetDataKeyMember()
		{
			this.DataKeyMember = DEFAULT_DATAKEY;
		}
		#endregion DataKeyMember
		#region ResourceKeyId
		private const string ResourceKeyId = "ResourceID";

		/// <summary>
		/// Gets/sets the name of the column that contains the unique identifier for the resource. The default is ResourceID.
		/// </summary>
		[LocalizedCategory( "LC_Data" )]
		[LocalizedDescription( "LD_DataBinding_P_ResourceKeyMember" )]
		[DefaultValue( ResourceKeyId )]
		[NotifyParentProperty( true )]
		[WebScheduleDataBinding( typeof( Infragistics.WebUI.WebSchedule.Appointment ), "ResourceKey", typeof( int ) )]
		public string ResourceKeyMember
		{
			get
			{
				return this.GetValue( ResourceKeyId, ResourceKeyId );
			}
			set
			{
				this.SetValue( ResourceKeyId, value );
			}
		}

		#endregion ResourceKeyId
		#region RecurrencePatternId
		private const string RecurrencePatternId = "RecurrencePattern";

		/// <summary>
		/// Gets/sets the name of the column that contains recurrence pattern. The default is RecurrencePattern.
		/// </summary>
		[LocalizedCategory( "LC_Data" )]
		[LocalizedDescription( "LD_DataBinding_P_RecurrencePatternMember" )]
		[DefaultValue( RecurrencePatternId )]
		[NotifyParentProperty( true )]
		[WebScheduleDataBinding( typeof( Infragistics.WebUI.WebSchedule.Appointment ), "RecurrencePattern", typeof( string ) )]
		public string RecurrencePatternMember
		{
			get
			{
				return this.GetValue( RecurrencePatternId, RecurrencePatternId );
			}
			set
			{
				this.SetValue( RecurrencePatternId, value );
			}
		}

		#endregion RecurrencePatternId
		#region ShouldSerialize methods

		/// <summary>
		/// Returns true if the value should be serialized. Used internally by WebDataInput.
		/// </summary>
		/// <returns>True if the value should be serialized. False otherwise.</returns>
		[EditorBrowsable( EditorBrowsableState.Never )]
		protected bool ShouldSerializeResourceKeyMember()
		{
			return string.Compare( this.ResourceKeyMember, ResourceKeyId ) != 0;
		}

		/// <summary>
		/// Returns true if the recurrence pattern property should be serialized
		/// </summary>
		/// <returns></returns>
		[EditorBrowsable( EditorBrowsableState.Never )]
		protected bool ShouldSerializeRecurrencePatternMember()
		{
			return string.Compare( this.RecurrencePatternMember, RecurrencePatternId ) != 0;
		}
		#endregion ShouldSerialize methods

		#region StartDateTimeMember

		/// <summary>
		/// Gets/sets the name of the column containing the start date/time for the appointment/activity. The default is StartDateTimeUtc.
		/// </summary>
		[LocalizedCategory("LC_Data")]
		[LocalizedDescription("LD_AppointmentsDataBinding_P_StartDateTimeMember")]
		[DefaultValue(StartDateTimeUtcId)]
		[NotifyParentProperty(true)]
		[WebScheduleDataBinding(typeof(Infragistics.WebUI.WebSchedule.Appointment), "StartDateTimeUtc", typeof(DateTime))]
		public virtual string StartDateTimeUtcMember
		{
			get
			{
				return this.GetValue(StartDateTimeUtcId, StartDateTimeUtcId);
			}
			set
			{
				this.SetValue(StartDateTimeUtcId, value);
			}
		}
		#endregion //StartDateTimeMember

		#region StartDateTimeUtcId
		private const string StartDateTimeUtcId = "StartDateTimeUtc";
		#endregion //StartDateTimeUtcId

		#region ShouldSerializeStartDateTimeMember

		/// <summary>
		/// Returns true if the StartDateTimeMember should be serialized. Used internally by WebDataInput.
		/// </summary>
		/// <returns>True if the StartDateTimeMember should be serialized. False otherwise.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeStartDateTimeUtcMember()
		{
			return !this.StartDateTimeUtcMember.Equals(StartDateTimeUtcId);
		}
		#endregion //ShouldSerializeStartDateTimeMember

		#region DurationMember

		/// <summary>
		/// Gets/sets the name of the column containing the length of the appointment or the time between the end date/time and the start date/time. The default is Duration.
		/// </summary>
		[LocalizedCategory("LC_Data")]
		[LocalizedDescription("LD_AppointmentsDataBinding_P_DurationMember")]
		[DefaultValue(DurationId)]
		[NotifyParentProperty(true)]
		[WebScheduleDataBinding(typeof(Infragistics.WebUI.WebSchedule.Appointment), "Duration", typeof(int))]
		public virtual string DurationMember
		{
			get
			{
				return this.GetValue(DurationId, DurationId);
			}
			set
			{
				this.SetValue(DurationId, value);
			}
		}
		#endregion //DurationMember

		#region DurationId
		private const string DurationId = "Duration";
		#endregion //DurationId

		#region ShouldSerializeDurationMember

		/// <summary>
		/// Returns true if the DurationMember should be serialized. Used internally by WebDataInput.
		/// </summary>
		/// <returns>True if the DurationMember should be serialized. False otherwise.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeDurationMember()
		{
			return !this.DurationMember.Equals(DurationId);
		}
		#endregion //ShouldSerializeDurationMember

		#region AllDayEventMember

		/// <summary>
		/// Gets/sets the name of the column which determines whether the appointment will be considered an all day event. The default is AllDayEvent.
		/// </summary>
		[LocalizedCategory("LC_Data")]
		[LocalizedDescription("LD_AppointmentsDataBinding_P_AllDayEventMember")]
		[DefaultValue(AllDayEventId)]
		[NotifyParentProperty(true)]
		[WebScheduleDataBinding(typeof(Infragistics.WebUI.WebSchedule.Appointment), "AllDayEvent", typeof(bool))]
		public virtual string AllDayEventMember
		{
			get
			{
				return this.GetValue(AllDayEventId, AllDayEventId);
			}
			set
			{
				this.SetValue(AllDayEventId, value);
			}
		}
		#endregion //AllDayEventMember

		#region AllDayEventId
		private const string AllDayEventId = "AllDayEvent";
		#endregion //AllDayEventId

		#region ShouldSerializeAllDayEventMember

		/// <summary>
		/// Returns true if the AllDayEventMember should be serialized. Used internally by WebDataInput.
		/// </summary>
		/// <returns>True if the AllDayEventMember should be serialized. False otherwise.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeAllDayEventMember()
		{
			return !this.AllDayEventMember.Equals(AllDayEventId);
		}
		#endregion //ShouldSerializeAllDayEventMember

		#region EnableReminderMember

		/// <summary>
		/// Gets/sets the name of the column which determines whether a reminder will be used for this appointment. The default is EnableReminder.
		/// </summary>
		[LocalizedCategory("LC_Data")]
		[LocalizedDescription("LD_AppointmentsDataBinding_P_EnableReminder")]
		[DefaultValue(EnableReminderId)]
		[NotifyParentProperty(true)]
		[WebScheduleDataBinding(typeof(Infragistics.WebUI.WebSchedule.Appointment), "EnableReminder", typeof(bool))]
		public virtual string EnableReminderMember
		{
			get
			{
				return this.GetValue(EnableReminderId, EnableReminderId);
			}
			set
			{
				this.SetValue(EnableReminderId, value);
			}
		}
		#endregion //EnableReminderMember

		#region EnableReminderId
		private const string EnableReminderId = "EnableReminder";
		#endregion //EnableReminderId

		#region ShouldSerializeEnableReminderMember

		/// <summary>
		/// Returns true if the EnableReminderMember should be serialized. Used internally by WebDataInput.
		/// </summary>
		/// <returns>True if the EnableReminderMember should be serialized. False otherwise.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeEnableReminderMember()
		{
			return !this.EnableReminderMember.Equals(EnableReminderId);
		}
		#endregion //ShouldSerializeEnableReminderMember

		#region ReminderMember

		/// <summary>
		/// Gets/sets the name of the column which determines the number of seconds before the appointment in which the reminder should be shown. The default is ReminderInterval.
		/// </summary>
		[LocalizedCategory("LC_Data")]
		[LocalizedDescription("LD_AppointmentsDataBinding_P_ReminderInterval")]
		[DefaultValue(ReminderIntervalId)]
		[NotifyParentProperty(true)]
		[WebScheduleDataBinding(typeof(Infragistics.WebUI.WebSchedule.Appointment), "ReminderInterval", typeof(int))]
		public virtual string ReminderIntervalMember
		{
			get
			{
				return this.GetValue(ReminderIntervalId, ReminderIntervalId);
			}
			set
			{
				this.SetValue(ReminderIntervalId, value);
			}
		}
		#endregion //ReminderMember

		#region ReminderIntervalId
		private const string ReminderIntervalId = "ReminderInterval";
		#endregion //ReminderIntervalId

		#region ShouldSerializeReminderMember

		/// <summary>
		/// Returns true if the ReminderIntervalMember should be serialized. Used internally by WebDataInput.
		/// </summary>
		/// <returns>True if the ReminderIntervalMember should be serialized. False otherwise.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeReminderIntervalMember()
		{
			return !this.ReminderIntervalMember.Equals(ReminderIntervalId);
		}
		#endregion //ShouldSerializeReminderMember

		#region ShowTimeAsMember

		/// <summary>
		/// Gets/sets the name of the column determining whether the appointment shows the user as being Free, Busy, or Out of Office. The default is ShowTimeAs.
		/// </summary>
		[LocalizedCategory("LC_Data")]
		[LocalizedDescription("LD_AppointmentsDataBinding_P_ShowTimeAs")]
		[DefaultValue(ShowTimeAsId)]
		[NotifyParentProperty(true)]
		[WebScheduleDataBinding(typeof(Infragistics.WebUI.WebSchedule.Appointment), "ShowTimeAs", typeof(int))]
		public virtual string ShowTimeAsMember
		{
			get
			{
				return this.GetValue(ShowTimeAsId, ShowTimeAsId);
			}
			set
			{
				this.SetValue(ShowTimeAsId, value);
			}
		}
		#endregion //ShowTimeAsMember

		#region ShowTimeAsId
		private const string ShowTimeAsId = "ShowTimeAs";
		#endregion //ShowTimeAsId

		#region ShouldSerializeShowTimeAsMember

		/// <summary>
		/// Returns true if the ShowTimeAsMember should be serialized. Used internally by WebDataInput.
		/// </summary>
		/// <returns>True if the ShowTimeAsMember should be serialized. False otherwise.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeShowTimeAsMember()
		{
			return !this.ShowTimeAsMember.Equals(ShowTimeAsId);
		}
		#endregion //ShouldSerializeShowTimeAsMember

		#region ImportanceMember

		/// <summary>
		/// Gets/sets the name of the column containing a number indicating the priority or importance of the appointment.
		/// </summary>
		[LocalizedCategory("LC_Data")]
		[LocalizedDescription("LD_AppointmentsDataBinding_P_Importance")]
		[DefaultValue(ImportanceId)]
		[NotifyParentProperty(true)]
		[WebScheduleDataBinding(typeof(Infragistics.WebUI.WebSchedule.Appointment), "Importance", typeof(int))]
		public virtual string ImportanceMember
		{
			get
			{
				return this.GetValue(ImportanceId, ImportanceId);
			}
			set
			{
				this.SetValue(ImportanceId, value);
			}
		}
		#endregion //ImportanceMember

		#region ImportanceId
		private const string ImportanceId = "Importance";
		#endregion //ImportanceId

		#region ShouldSerializeImportanceMember

		/// <summary>
		/// Returns true if the ImportanceMember should be serialized. Used internally by WebDataInput.
		/// </summary>
		/// <returns>True if the ImportanceMember should be serialized. False otherwise.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeImportanceMember()
		{
			return !this.ImportanceMember.Equals(ImportanceId);
		}
		#endregion //ShouldSerializeImportanceMember

		#region ReminderEnabledMember

		private const string ReminderEnabledId = "ReminderEnabled";
		#endregion //ReminderEnabledMember

		#region StatusMember

		private const string StatusId = "Status";

		/// <summary>
		/// Gets/sets the name of the column which determines the status of an appointment. The default is Status.
		/// </summary>
		[LocalizedCategory("LC_Data")]
		[LocalizedDescription("LD_AppointmentsDataBinding_P_StatusMember")]
		[DefaultValue(StatusId)]
		[NotifyParentProperty(true)]
		[WebScheduleDataBinding(typeof(Infragistics.WebUI.WebSchedule.Appointment), "Status", typeof(int))]
		public virtual string StatusMember
		{
			get
			{
				return this.GetValue(StatusId, StatusId);
			}
			set
			{
				this.SetValue(StatusId, value);
			}
		}
		#endregion //StatusMember

		#region ShouldSerializeStatusMember

		/// <summary>
		/// Returns true if the StatusMember should be serialized. Used internally by WebDataInput.
		/// </summary>
		/// <returns>True if the StatusMember should be serialized. False otherwise.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeStatusMember()
		{
			return !this.StatusMember.Equals(StatusId);
		}
		#endregion //ShouldSerializeStatusMember

		#region RecurrenceKeyMember

		private const string RecurrenceKeyId = "RecurrenceID";

		/// <summary>
		/// Gets/sets the name of the column containing the id of the recurrence pattern. The default is RecurrenceID.
		/// </summary>
		[LocalizedCategory("LC_Data")]
		[LocalizedDescription("LD_AppointmentsDataBinding_P_RecurrenceKeyMember")]
		[DefaultValue(RecurrenceKeyId)]
		[NotifyParentProperty(true)]
		[WebScheduleDataBinding(typeof(Infragistics.WebUI.WebSchedule.Activity), "RecurrenceKey", typeof(int))]
		public virtual string RecurrenceKeyMember
		{
			get
			{
				return this.GetValue(RecurrenceKeyId, RecurrenceKeyId);
			}
			set
			{
				this.SetValue(RecurrenceKeyId, value);
			}
		}
		#endregion //RecurrenceKeyMember

		#region ShouldSerializeRecurrenceKeyMember

		/// <summary>
		/// Returns true if the RecurrenceKeyMember should be serialized. Used internally by WebDataInput.
		/// </summary>
		/// <returns>True if the RecurrenceKeyMember should be serialized. False otherwise.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeRecurrenceKeyMember()
		{
			return this.RecurrenceKeyMember.Equals(RecurrenceKeyId) == false;
		}
		#endregion //ShouldSerializeRecurrenceKeyMember

		#region VarianceKeyMember

		private const string VarianceKeyId = "VarianceID";

		/// <summary>
		/// Gets/sets the name of the column containing the id of the variance. The default is VarianceID.
		/// </summary>
		[LocalizedCategory("LC_Data")]
		[LocalizedDescription("LD_AppointmentsDataBinding_P_VarianceKeyMember")]
		[DefaultValue(VarianceKeyId)]
		[NotifyParentProperty(true)]
		[WebScheduleDataBinding(typeof(Infragistics.WebUI.WebSchedule.Activity), "VarianceKey", typeof(Guid))]
		public virtual string VarianceKeyMember
		{
			get
			{
				return this.GetValue(VarianceKeyId, VarianceKeyId);
			}
			set
			{
				this.SetValue(VarianceKeyId, value);
			}
		}
		#endregion //VarianceKeyMember

		#region ShouldSerializeVarianceKeyMember

		/// <summary>
		/// Returns true if the VarianceKeyMember should be serialized. Used internally by WebDataInput.
		/// </summary>
		/// <returns>True if the VarianceKeyMember should be serialized. False otherwise.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeVarianceKeyMember()
		{
			return this.VarianceKeyMember.Equals(VarianceKeyId) == false;
		}
		#endregion //ShouldSerializeVarianceKeyMember

		#region OriginalStartDateTimeUtcMember

		/// <summary>
		/// Gets/sets the name of the column containing the original start value of the variance. The default is OriginalStartDateTimeUtc.
		/// </summary>
		[LocalizedCategory("LC_Data")]
		[LocalizedDescription("LD_AppointmentsDataBinding_P_OriginalStartDateTimeUtcMember")]
		[DefaultValue(OriginalStartDateTimeUtcId)]
		[NotifyParentProperty(true)]
		[WebScheduleDataBinding(typeof(Infragistics.WebUI.WebSchedule.AppointmentVariance), "OriginalStartDateTimeUtc", typeof(DateTime))]
		public virtual string OriginalStartDateTimeUtcMember
		{
			get
			{
				return this.GetValue(OriginalStartDateTimeUtcId, OriginalStartDateTimeUtcId);
			}
			set
			{
				this.SetValue(OriginalStartDateTimeUtcId, value);
			}
		}
		#endregion //OriginalStartDateTimeUtcMember

		#region OriginalStartDateTimeUtcId
		internal const string OriginalStartDateTimeUtcId = "OriginalStartDateTimeUtc";
		#endregion //OriginalStartDateTimeUtcId

		#region ShouldSerializeOriginalStartDateTimeUtcMember

		/// <summary>
		/// Returns true if the OriginalStartDateTimeMember should be serialized. Used internally by WebDataInput.
		/// </summary>
		/// <returns>True if the OriginalStartDateTimeMember should be serialized. False otherwise.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeOriginalStartDateTimeUtcMember()
		{
			return !this.OriginalStartDateTimeUtcMember.Equals(OriginalStartDateTimeUtcId);
		}
		#endregion //ShouldSerializeOriginalStartDateTimeMember

		#region ShouldSerialize

		/// <summary>
		/// Determines if the values of this object should be serialized.
		/// </summary>
		/// <returns>True if the values of this object should be serialized, false otherwise.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected override bool ShouldSerialize()
		{
			return base.ShouldSerialize() ||
				this.ShouldSerializeAllDayEventMember() ||
				this.ShouldSerializeDurationMember() ||
				this.ShouldSerializeEnableReminderMember() ||
				this.ShouldSerializeImportanceMember() ||
				this.ShouldSerializeReminderIntervalMember() ||
				this.ShouldSerializeShowTimeAsMember() ||
				this.ShouldSerializeRecurrenceKeyMember() ||
				this.ShouldSerializeStatusMember() ||
				this.ShouldSerializeVarianceKeyMember() ||
				this.ShouldSerializeResourceKeyMember() ||
				this.ShouldSerializeRecurrencePatternMember() ||
				this.ShouldSerializeOriginalStartDateTimeUtcMember() ||
				this.ShouldSerializeStartDateTimeUtcMember();
		}
		#endregion //ShouldSerialize


		#region UnderlyingType

		/// <summary>
		/// Returns the type of the underlying object.
		/// </summary>
		protected internal override Type UnderlyingType
		{
			get
			{
				return typeof( Activity );
			}
		}
		#endregion //UnderlyingType

		#endregion Base Class Overrides
  
	}
}
