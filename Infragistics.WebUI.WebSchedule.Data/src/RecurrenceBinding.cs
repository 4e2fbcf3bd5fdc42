using System;


using Infragistics.WebUI.WebSchedule;
using Infragistics.WebUI.Shared;
using System.ComponentModel;

namespace Infragistics.WebUI.Data
{
	
	public class RecurrenceBinding : ScheduleDataBinding
	{
		private const string DEFAULT_DATAKEY = "RecurrenceID";
		private const string DataKeyId = "DataKey";
		private const string DayOfMonthId = "DayOfMonth";
		private const string DayOfWeekMaskId = "DayOfWeekMaskUtc";
		private const string PeriodId = "Period";
		private const string PeriodMultipleId = "PeriodMultiple";

		private const string MonthOfYearId = "MonthOfYear";
		
		private const string RecurrenceDayOfMonthId = "DayOfMonth";
		private const string RecurrenceDayOfMonthKey = "RecurrenceDayOfMonth";
		private const string EndDateUtcId = "EndDateUtc";
		private const string EditTypeId = "EditType";
		private const string LastReminderDateTimeUtcId = "LastReminderDateTimeUtc";
		private const string UtcOffsetId = "UtcOffset";
	
		protected internal RecurrenceBinding() 
		{
		}

		protected internal override object CreateInstance()
		{
			return new Recurrence(null);
		}

		protected internal override void 
		SetDataKeyProperty(object instance, object [] keyValue)
		{

			Recurrence recur = instance as Recurrence;

			if (recur != null)
			{
				( (WebDataObject) recur ).DataKey = keyValue [ 0 ];
			}
		}

		/// <summary>
		/// Returns the underlying object type that this uses.
		/// </summary>
		protected internal override Type UnderlyingType
		{
			get
			{
				return typeof(Recurrence);
			}
		}

		
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected override bool ShouldSerialize() 
		{ 
			return (
					base.ShouldSerialize () || 
					ShouldSerializeEditTypeMember() ||
					ShouldSerializeDayOfMonthMember () ||
					ShouldSerializeDayOfWeekMaskUtcMember () ||
					ShouldSerializeUtcOffsetMember () ||
					ShouldSerializePeriodMember() ||
					ShouldSerializePeriodMultipleMember() ||
					ShouldSerializeMonthOfYearMember() ||
					ShouldSerializeRecurrenceDayOfMonthMember() || 
					ShouldSerializeLastReminderDateTimeUtcMember () ||
					ShouldSerializeEndDateUtcMember ( ) 
					);
		} 

		/// <summary>
		/// Gets or sets the column name in the underlying datasource that provides the value for the DataKey of the WebDataObject subclass. 
		/// This value is required and cannot be null or an empty string.
		/// </summary>
		[
		LocalizedDescription("LD_DataBinding_P_DataKeyMember"),
		LocalizedCategory("LC_Data"),
		NotifyParentProperty(true),
		DefaultValue(DEFAULT_DATAKEY),
		WebScheduleDataBinding(typeof(WebDataObject), "Key", typeof(int))
		]
		public override string DataKeyMember 
		{
			get
			{
				return GetValue (DataKeyId, DEFAULT_DATAKEY);
			} 

			set
			{
				SetValue (DataKeyId, value);
			} 
		} 

		/// <summary>
		/// Returns true if the <see cref="DataKeyMember"/> should be serialized false otherwise
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected override bool ShouldSerializeDataKeyMember()
		{
			return ! (String.Compare (DataKeyMember, DEFAULT_DATAKEY) == 0);
		} 

		/// <summary>
		/// Resets the the <see cref="DataKeyMember"/> to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public override void ResetDataKeyMember()
		{
			DataKeyMember = DEFAULT_DATAKEY;
		} 

		/// <summary>
		/// Gets or sets the Column Name in the underlying datasource that provides the value for the DayOfMonth. 
		///This value is required and cannot be null or an empty string.
		/// </summary>
		[
		LocalizedDescription("LD_RecurrenceDataBinding_P_DayOfMonthMember"),
		LocalizedCategory("LC_Data"),
		NotifyParentProperty(true),
		DefaultValue(DayOfMonthId),
		WebScheduleDataBinding(typeof(Recurrence), "DayOfMonth", typeof(int))
		]
		public string DayOfMonthMember 
		{
			get
			{
				return GetValue (DayOfMonthId, DayOfMonthId);
			} 

			set
			{
				SetValue (DayOfMonthId, value);
			} 
		} 

		/// <summary>
		/// Returns true if the <see cref="DayOfMonthMember"/> should be serialized false otherwise
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeDayOfMonthMember()
		{
			return ! DayOfMonthMember.Equals (DayOfMonthId);
		} 

		/// <summary>
		/// Gets or sets the Column Name in the underlying datasource that provides the value for the DayOfWeekMask. 
		/// This value is required and cannot be null or an empty string.
		/// </summary>
		[
		LocalizedDescription("LD_RecurrenceDataBinding_P_DayOfWeekMaskMember"),
		LocalizedCategory("LC_Data"),
		NotifyParentProperty(true),
		DefaultValue(DayOfWeekMaskId),
		WebScheduleDataBinding(typeof(Recurrence), "DayOfWeekMaskUtc", typeof(int))
		]
		public string DayOfWeekMaskUtcMember 
		{
			get
			{
				return GetValue (DayOfWeekMaskId, DayOfWeekMaskId);
			} 

			set
			{
				SetValue (DayOfWeekMaskId, value);
			} 
		} 

		/// <summary>
		/// Returns true if the <see cref="DayOfWeekMaskUtcMember"/> should be serialized false otherwise
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeDayOfWeekMaskUtcMember()
		{
			return ! DayOfWeekMaskUtcMember.Equals (DayOfWeekMaskId);
		} 

		/// <summary>
		/// Gets or sets the Column Name in the underlying datasource that provides the value for the UtcOffset. This value is required and cannot be null or an empty string.
		/// </summary>
		[
		LocalizedDescription("LD_RecurrenceDataBinding_P_UtcOffsetMember"),
		LocalizedCategory("LC_Data"),
		NotifyParentProperty(true),
		DefaultValue(UtcOffsetId),
		WebScheduleDataBinding(typeof(Recurrence), "UtcOffset", typeof(int))
		]
		public string UtcOffsetMember 
		{
			get
			{
				return GetValue (UtcOffsetId, UtcOffsetId);
			} 

			set
			{
				SetValue (UtcOffsetId, value);
			} 
		} 

		/// <summary>
		/// Returns true if the <see cref="UtcOffsetMember"/> should be serialized false otherwise
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeUtcOffsetMember()
		{
			return ! UtcOffsetMember.Equals (UtcOffsetId);
		} 

		// Period and PeriodMultiple in the model now exposed.
		/// <summary>
		/// Gets or sets the Column Name in the underlying datasource that provides the value for the Period. This value is required and cannot be null or an empty string.
		/// </summary>
		[
		LocalizedDescription("LD_RecurrenceDataBinding_P_PeriodMember"),
		LocalizedCategory("LC_Data"),
		NotifyParentProperty(true),
		DefaultValue(PeriodId),
		WebScheduleDataBinding(typeof(Recurrence), "Period", typeof(char))
		]
		public string PeriodMember 
		{
			get
			{
				return GetValue (PeriodId, PeriodId);
			} 

			set
			{
				SetValue (PeriodId, value);
			} 
		} 

		/// <summary>
		/// Returns true if the <see cref="PeriodMember"/> should be serialized false otherwise
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializePeriodMember()
		{
			return ! PeriodMember.Equals (PeriodId);
		} 

		/// <summary>
		/// Gets or sets the Column Name in the underlying datasource that provides the value for the PeriodMultiple. This value is required and cannot be null or an empty string.
		/// </summary>
		[
		LocalizedDescription("LD_RecurrenceDataBinding_P_PeriodMultipleMember"),
		LocalizedCategory("LC_Data"),
		NotifyParentProperty(true),
		DefaultValue(PeriodMultipleId),
		WebScheduleDataBinding(typeof(Recurrence), "PeriodMultiple", typeof(int))
		]
		public string PeriodMultipleMember 
		{
			get
			{
				return GetValue (PeriodMultipleId, PeriodMultipleId);
			} 

			set
			{
				SetValue (PeriodMultipleId, value);
			} 
		} 

		/// <summary>
		/// Returns true if the <see cref="PeriodMultipleMember"/> should be serialized false otherwise
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializePeriodMultipleMember()
		{
			return ! PeriodMultipleMember.Equals (PeriodMultipleId);
		} 

		/// <summary>
		/// Property that controls the data binding of the MonthOfYear property. Make sure to look at the 
		/// <see cref="RecurrenceDayOfMonthMember"/> and <see cref="PeriodMultipleMember"/> since they are related.
		/// </summary>
		[
		LocalizedDescription("LD_RecurrenceDataBinding_P_MonthOfYearMember"),
		LocalizedCategory("LC_Data"),
		NotifyParentProperty(true),
		DefaultValue(MonthOfYearId),
		WebScheduleDataBinding(typeof(Recurrence), "MonthOfYear", typeof(int))
		]
		public string MonthOfYearMember 
		{
			get
			{
				return GetValue (MonthOfYearId, MonthOfYearId);
			} 

			set
			{
				SetValue (MonthOfYearId, value);
			} 
		} 

		/// <summary>
		/// Returns true if the <see cref="MonthOfYearMember"/> should be serialized false otherwise
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeMonthOfYearMember()
		{
			return ! MonthOfYearMember.Equals (MonthOfYearId);
		} 

		/// <summary>
		/// Gets or sets the Column Name in the underlying datasource that provides the value for the DayOfMonth. 
		/// This value is required and cannot be null or an empty string.
		/// </summary>
		[
		LocalizedDescription("LD_RecurrenceDataBinding_P_RecurrenceDayOfMonthMember"),
		LocalizedCategory("LC_Data"),
		NotifyParentProperty(true),
		DefaultValue(RecurrenceDayOfMonthId),
		WebScheduleDataBinding(typeof(Recurrence), "RecurrenceDayOfMonth", typeof(int))
		]
		public string RecurrenceDayOfMonthMember 
		{
			get
			{
				return GetValue (RecurrenceDayOfMonthKey, RecurrenceDayOfMonthId);
			} 

			set
			{
				SetValue (RecurrenceDayOfMonthKey, value);
			} 
		} 

		/// <summary>
		/// Returns true if the <see cref="RecurrenceDayOfMonthMember"/> should be serialized false otherwise
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeRecurrenceDayOfMonthMember()
		{
			return ! RecurrenceDayOfMonthMember.Equals (RecurrenceDayOfMonthId);
		} 

		/// <summary>
		/// Gets or sets the Column Name in the underlying datasource that provides the value for the EndDateUtc. This value is required and cannot be null or an empty string.
		/// </summary>
		[
		LocalizedDescription("LD_RecurrenceDataBinding_P_EndDateUtcMember"),
		LocalizedCategory("LC_Data"),
		NotifyParentProperty(true),
		DefaultValue(EndDateUtcId),
		WebScheduleDataBinding(typeof(Recurrence), "EndDateUtc", typeof(DateTime))
		]
		public string EndDateUtcMember 
		{
			get
			{
				return GetValue (EndDateUtcId, EndDateUtcId);
			} 

			set
			{
				SetValue (EndDateUtcId, value);
			} 
		} 

		/// <summary>
		/// Returns true if the <see cref="EndDateUtcMember"/> should be serialized false otherwise
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeEndDateUtcMember()
		{
			return ! EndDateUtcMember.Equals (EndDateUtcId);
		} 

		/// <summary>
		/// Gets or sets the Column Name in the underlying datasource that provides the value for the LastReminderDateTimeUtc. This value is required and cannot be null or an empty string.
		/// </summary>
		[
		LocalizedDescription("LD_RecurrenceDataBinding_P_LastReminderDateTimeUtcMember"),
		LocalizedCategory("LC_Data"),
		NotifyParentProperty(true),
		DefaultValue(LastReminderDateTimeUtcId),
		WebScheduleDataBinding(typeof(Recurrence), "LastReminderDateTimeUtc", typeof(DateTime))
		]
		public string LastReminderDateTimeUtcMember 
		{
			get
			{
				return GetValue (LastReminderDateTimeUtcId, LastReminderDateTimeUtcId);
			} 

			set
			{
				SetValue (LastReminderDateTimeUtcId, value);
			} 
		} 

		/// <summary>
		/// Returns true if the <see cref="LastReminderDateTimeUtcMember"/> should be serialized false otherwise
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeLastReminderDateTimeUtcMember()
		{
			return ! LastReminderDateTimeUtcMember.Equals (LastReminderDateTimeUtcId);
		} 


		/// <summary>
		/// Gets or sets the Column Name in the underlying datasource that provides the value for the EditType. This value is required and cannot be null or an empty string.
		/// </summary>
		[
		LocalizedDescription("LD_RecurrenceDataBinding_P_EditTypeMember"),
		LocalizedCategory("LC_Data"),
		NotifyParentProperty(true),
		DefaultValue(EditTypeId),
		WebScheduleDataBinding(typeof(Recurrence), "EditType", typeof(int))
		]
		public string EditTypeMember 
		{
			get
			{
				return GetValue (EditTypeId, EditTypeId);
			} 

			set
			{
				SetValue (EditTypeId, value);
			} 
		} 

		/// <summary>
		/// Returns true if the <see cref="EditTypeMember"/> should be serialized false otherwise
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeEditTypeMember()
		{
			return ! EditTypeMember.Equals (EditTypeId);
		} 
	}

}
