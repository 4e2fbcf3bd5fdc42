using System;
using System.Web.UI;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using Infragistics.WebUI;
using Infragistics.WebUI.Shared;

namespace Infragistics.WebUI.WebSchedule
{	
	/// <summary>
	/// A base class representing an event in a schedule.
	/// </summary>
    public class Activity : WebDataObject
	{
		#region ViewState related information
        
		internal const string RecurrenceObjectId      = "Recurrence";
        
		protected const string ResourceKeyId			= "OrganizerKey";
		protected const string StartDateTimeId			= "StartDateTime";
		protected const string DurationId				= "Duration";
		protected const string AllDayEventId			= "AllDayEvent";
		protected const string StatusId					= "Status";
		protected const string EnableReminderId			= "EnableReminder";
		protected const string ReminderIntervalId		= "ReminderInterval";
		protected const string ImportanceId				= "Importance";
		protected const string ShowTimeAsId				= "ShowTimeAs";
		protected const string IsRecurringId			= "IsRecurring";
        protected const string KindId                  = "Kind";
        protected const string OriginalStartDateTimeUtcId = "OriginalStartDateTimeUtcId";        
		protected const string RecurrenceKeyId			= "RecurrenceKey";
        protected const string VarianceKeyId            = "VarianceKey";
		private  const string OldRecurrenceKeyId		= "OldRecurrenceKey";
		protected const string LockedId					= "Locked";
		protected const string VisibleId				= "Visible";
		protected const string RecurrencePatternId		= "RecurrencePattern";
		protected const string ActivityDataRowId		= "ActivityDataRowId";
        protected const string StyleId                  = "Style";

		private const bool allDayEventDefault			= false;
		private const bool enableReminderDefault		= true;
		private const bool lockedDefault				= false;

		private const ActivityStatus defaultStatus			= ActivityStatus.Normal;
		private const bool visibleDefault					= true;

		private static TimeSpan defaultDuration =  new TimeSpan(0, 30, 0);
		private const Importance defaultImportance			= (Importance)Infragistics.WebUI.WebSchedule.Importance.Normal;
		private const ShowTimeAs defaultShowTimeAs			= (ShowTimeAs)Infragistics.WebUI.WebSchedule.ShowTimeAs.Busy;

		private WebScheduleInfo		scheduleInfo		= null;

		#endregion //ViewState related information

		internal SmartDate	internalEndDateUtc = null;

		internal Activity	prevOccur = null;
		internal Activity	nextOccur = null;

        protected override System.Web.UI.IStateManager CreateSubObject( string Id )
        {
            switch ( Id )
            {
                case StyleId:
                    return this.Style;
            }

            return base.CreateSubObject(Id);
        }

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="T:Activity"/> class.
		/// </summary>
		/// <param name="scheduleInfo"><see cref="WebScheduleInfo"/> with which the activity will be associated.</param>
		public Activity(WebScheduleInfo scheduleInfo)
		{
			this.scheduleInfo = scheduleInfo;
			this.EnableViewState = false;
		}

        /// <summary>
        /// Initializes a new instance of the <see cref="T:Activity"/> class.
        /// </summary>
        /// <param name="recurrence"><see cref="Infragistics.WebUI.WebSchedule.Recurrence"/> of the activity's recurring masterItem.</param>
        public Activity(Recurrence recurrence)
        {
            this.scheduleInfo = recurrence.ScheduleInfo;
            this.SetRecurrence(recurrence);
            this.EnableViewState = false;
        }

		/// <summary>
		/// Initializes a new instance of the <see cref="T:Activity"/> class.
		/// </summary>
		/// <param name="scheduleInfo">The info from which the activity will get its owning control and culture information</param>
		/// <param name="resourceKey">Resource key</param>
		/// <param name="startDateTimeUtc">Start Date Time</param>
		/// <param name="duration">Duration of activity</param>
		internal Activity(WebScheduleInfo scheduleInfo, string resourceKey, SmartDate startDateTimeUtc, TimeSpan duration)				
		{
			this.scheduleInfo = scheduleInfo;

			if (resourceKey == null)
				this.ResourceKey = "-999";
			else
                this.ResourceKey = resourceKey;

			this.StartDateTimeUtc = startDateTimeUtc;
			this.Duration = duration;
			this.EnableViewState = false;
		}

		#endregion Constructors

		/// <summary>
		/// Used to set the <see cref="ScheduleInfo"/> with which the Activity is associated.
		/// </summary>
		/// <param name="scheduleInfo">Info object to associate Activity with.</param>
		internal void InitScheduleInfo( WebScheduleInfo scheduleInfo )
		{
			this.scheduleInfo = scheduleInfo;
		}

        public virtual Activity CreateOccurrence( SmartDate startDateTime )
        {
            return null;
        }

		#region Event Section

        [LocalizedCategory("LC_Behavior")]
        [LocalizedDescription("LD_Appointment_P_AllDayEvent")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public virtual bool AllDayEvent
        {
            get { return GetValue(AllDayEventId, allDayEventDefault); }
            set { SetValue(AllDayEventId, value); }
        }

		[LocalizedDescription("LD_Appointment_P_Status")]
        [LocalizedCategory("LC_Behavior")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
		public virtual ActivityStatus Status
		{
			get { return (ActivityStatus)GetValue(StatusId, defaultStatus); }
			set { SetValue(StatusId, value); }
		}

        [LocalizedCategory("LC_Appearance")]
        [LocalizedDescription("LD_Appointment_P_Duration")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual TimeSpan Duration
		{ 
			get	
			  {
				return GetValue(DurationId, defaultDuration); 
			  }
			set
			{
				SetValue(DurationId, value);
				if (ScheduleInfo != null)
					ScheduleInfo.Version++;
			}
			
		}

		/// <summary>
		/// Gets or sets the end date and time as a universal time (UTC/GMT).
		/// Seconds are always set to 0.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_Appointment_P_EndDateTimeUtc")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public virtual SmartDate EndDateTimeUtc
		{
			get { return StartDateTimeUtc + Duration; }
			set
			{
			    SmartDate end = WebScheduleInfo.RemoveSeconds(value);
				this.internalEndDateUtc = end;
				if (end != this.EndDateTimeUtc) {
					if (end < StartDateTimeUtc)
						StartDateTimeUtc = end;
					SetValue(DurationId, end - StartDateTimeUtc);
				}
			}
		}

		/// <summary>
		/// Gets or sets the end date and time using the user's local time.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_Appointment_P_EndDateTime")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public virtual SmartDate EndDateTime
		{
			get 
			{ 
				return StartDateTime + Duration;
            }
			set 
			{
                SmartDate end = value;

                if (this.ScheduleInfo != null)
                {
                    end = this.scheduleInfo.ConvertTimeZoneTimeToUtc(end);
                }

				this.internalEndDateUtc = end;
				if (end < StartDateTimeUtc)				
					StartDateTimeUtc = end;				
				else
					SetValue(DurationId, end - StartDateTimeUtc);
			}
		}

		/// <summary>
		/// Resets the end date and time to 30 minutes after the start date and time.
		/// </summary>
		// Marked this as non-browsable because it sets the endDateTime and hence the duration can change so
		// cannot be serialized into the mark up.
		[EditorBrowsable( EditorBrowsableState.Never )]
        public void ResetEndDateTime()
		{
			EndDateTime = WebScheduleInfo.RemoveSeconds(StartDateTime.AddMinutes(30));
		}

		protected SmartDate EndDateTimeResolved
		{
			get
			{
				SmartDate start = StartDateTime;
				SmartDate end = EndDateTime;
				SmartDate resolvedEndDateTime = (start > end) ? start : end;

				if (this.AllDayEvent)
					return end.Date.AddDays(1);
				else
					return resolvedEndDateTime;
			}
		}

		/// <summary>
		/// Gets or sets the start date and time as a universal time (UTC/GMT).
		/// Seconds are always set to 0.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[LocalizedDescription("LD_Appointment_P_StartDateTimeUtc")]
		public virtual SmartDate StartDateTimeUtc
		{
			get
			{
				if (this.scheduleInfo != null)
					return GetValue(StartDateTimeId, this.scheduleInfo.UtcToday);

				return GetValue(StartDateTimeId, SmartDate.Today.ToUniversalTime().Date);
			}
			set
			{
				SmartDate start = WebScheduleInfo.RemoveSeconds(value);
				SetValue(StartDateTimeId, start);

				// apply an end date that was set before the start date
				if (this.internalEndDateUtc != null)
				{
					this.EndDateTimeUtc = this.internalEndDateUtc;
					this.internalEndDateUtc = null;
				}

				if (ScheduleInfo != null)
					ScheduleInfo.Version++;
			}
		}

		/// <summary>
		/// Gets or sets the start date and time using the user's local time.
		/// </summary>
		[LocalizedDescription("LD_Appointment_P_StartDateTime")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[LocalizedCategory("LC_Appearance")]
		public virtual SmartDate StartDateTime
		{
			get
			{
				if (this.ScheduleInfo != null)
					return this.scheduleInfo.ConvertUtcToTimeZoneTime(StartDateTimeUtc);

				return StartDateTimeUtc;
			}
			set
			{
				if (this.ScheduleInfo != null)
					StartDateTimeUtc = this.scheduleInfo.ConvertTimeZoneTimeToUtc(value);
				else
					StartDateTimeUtc = value;
			}
		}

		/// <summary>
		/// Resets the start date and time to 9:00 of the current day.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetStartDateTime()
		{
			if (StartDateTime != SetDefaultAppointmentTime(this.scheduleInfo.UtcToday))
			{
				StartDateTime = SetDefaultAppointmentTime(this.scheduleInfo.UtcToday);

				if (StartDateTime > EndDateTime)
					ResetEndDateTime();
			}
		}

		protected SmartDate StartDateTimeResolved
		{
			get
			{
                SmartDate start = StartDateTime;
                SmartDate end = EndDateTime;
                SmartDate resolvedStartDateTime = (start < end)? start : end;
				
                if (this.AllDayEvent)
                    return resolvedStartDateTime.Date;
                else 		
                    return resolvedStartDateTime;
			}
		}

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public SmartDate OriginalStartDateTimeUtc
        {
            get { return GetValue(OriginalStartDateTimeUtcId, (SmartDate)null); }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [EditorBrowsable( EditorBrowsableState.Never )]
        [Browsable( false )]
        public Guid VarianceKey
        {
            get
            {
                object k = GetValue( VarianceKeyId, (object)null );
                return k != null ? ( Guid ) k : Guid.Empty;
            }
            set
            {
                if ( value == Guid.Empty )
                    SetValue( VarianceKeyId, null );
                else
                    SetValue( VarianceKeyId, value );
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public virtual Infragistics.WebUI.Shared.Style Style
		{
			get
			{
				Style style = this.GetSubObject( StyleId ) as Style;
                
				if ( null == style )
				{
					style = new Style();
					this.SetSubObject( StyleId, style );
				}

				return style;
			}
		}

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual bool HasStyle
		{
			get
			{
				Style style = this.GetSubObject( StyleId ) as Style;

				return null != style;
			}
		}

		#endregion

		#region Properties Section

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [EditorBrowsable(EditorBrowsableState.Always)]
        public WebScheduleInfo ScheduleInfo
        {
            get { return this.scheduleInfo; }
        }

        [EditorBrowsable( EditorBrowsableState.Always )]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
        [Browsable( false )]
        public bool HasScheduleInfo
        {
            get { return this.scheduleInfo != null; }
        }

        private SmartDate SetDefaultAppointmentTime(SmartDate dateTime)
		{
			SmartDate defaultDateTime = new SmartDate(dateTime.Year, dateTime.Month, dateTime.Day, 9, 0, 0);
			return defaultDateTime;
		}

		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		internal bool IsSelected
		{
			get { return false; }
		}

		[LocalizedCategory("LC_Behavior")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
		[LocalizedDescription("LD_Appointment_P_Visible")]
        public virtual bool Visible
		{
			get	{ return GetValue(VisibleId, visibleDefault); }
			set { SetValue(VisibleId, value); }
		}

		private SmartDate Min(SmartDate d1, SmartDate d2)
		{
			return (d1 < d2 ? d1 : d2);
		}

		/// <summary>
		/// Gets the 
		/// <see cref="Infragistics.WebUI.WebSchedule.Recurrence"/> that should
		/// be applied to this <see cref="Infragistics.WebUI.WebSchedule.Activity"/>.
		/// For additional information
		/// see <see cref="Infragistics.WebUI.WebSchedule.Recurrence"/>.
		/// </summary>
        [LocalizedCategory( "LC_Behavior" )]
        [LocalizedDescription( "LD_P_Appointment_Recurrence" )]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
        public Recurrence Recurrence
        {
            get
            {
                Recurrence recurrence = GetSubObject( RecurrenceObjectId ) as Recurrence;
                
                return recurrence;
            }
        }

        public void SetRecurrence( Recurrence recurrence )
        {
            this.SetSubObject( RecurrenceObjectId, recurrence );

            this.SetValue( RecurrenceKeyId, recurrence != null ? recurrence.Key : null );
        }

        [DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
        public string RecurrenceKey
        {
            get { return GetValue( RecurrenceKeyId, (string)null ); }
            set 
            {
                if (value == null || value.Length == 0)
                    this.SaveOriginalRecurrenceKey();
                
                SetValue( RecurrenceKeyId, value ); 
            }
        }

		private void SaveOriginalRecurrenceKey()
		{
			string recurrenceKey = this.RecurrenceKey;

			if (recurrenceKey == null || recurrenceKey.Length == 0)
				return;

			int id = -999; // Start with an illegal value
			try 
			{
				if (recurrenceKey != null) 
					id = Int32.Parse(recurrenceKey); 
			} catch (FormatException ) 
			{
			}

			SetValue(OldRecurrenceKeyId, id);
		}

		/// <summary>
		/// Attempts to create a <see cref="Recurrence"/> for this <see cref="Activity"/>.
		/// </summary>
		/// <returns><b>true</b> if a <see cref="Recurrence"/> was created; otherwise, <b>false</b>.</returns>
		/// <exception cref="InvalidOperationException">Thrown when the attempt is made to create a recurrence
		/// for a <see cref="Kind"/> of <see cref="ActivityKind.Occurrence"/> or <see cref="ActivityKind.Variance"/>.
		/// Only <see cref="ActivityKind.StandAlone"/> and <see cref="ActivityKind.RecurrenceRoot"/> support recurrences.</exception>
		public bool CreateRecurrence()
		{
			if ( this.Kind == ActivityKind.Occurrence || this.Kind == ActivityKind.Variance )
				throw new InvalidOperationException( SR.GetString( "E_ActivityKind" ) );

            if ( this.Recurrence != null )
                return false;

            Recurrence recurrence = new Recurrence( this );
            SetRecurrence( recurrence );
            this.Kind = ActivityKind.RecurrenceRoot;

            if ( null != this.Owner && this.scheduleInfo != null )
                this.scheduleInfo.AddRecurrence( recurrence );

            return true;
		}

        /// <summary>
        /// Creates a variance of this recurring activity. The base implementation returns <b>null</b>.
        /// </summary>
        /// <param name="OriginalStartDateTimeUtc">The starting recurrence's start time for the new occurrence.</param>
        /// <param name="NewStartDateTimeUtc">The new start time for the variance.</param>
        /// <returns>The variance, or <b>null</b> when none is created.</returns>
        /// <exception cref="InvalidOperationException">Thrown when the <see cref="Kind"/> for this activity is not <see cref="ActivityKind.RecurrenceRoot"/>.</exception>
        public virtual Activity CreateVariance( SmartDate OriginalStartDateTimeUtc, SmartDate NewStartDateTimeUtc )
        {
            if ( this.Kind != ActivityKind.RecurrenceRoot )
                throw new InvalidOperationException( SR.GetString( "E_ActivityKind" ) );

            return null;
        }		

		#endregion//Properties Section

		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool IsStandAlone
		{
			get { return (ActivityKind) GetValue( KindId, ActivityKind.StandAlone ) == ActivityKind.StandAlone; }
		}

		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool IsRecurring
		{
			get { return (ActivityKind) GetValue( KindId, ActivityKind.StandAlone ) == ActivityKind.RecurrenceRoot; }
		}

		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool IsVariance
		{
			get { return (ActivityKind) GetValue( KindId, ActivityKind.StandAlone ) == ActivityKind.Variance; }
		}

		/// <summary>Row version of the activity in its data source (set by the data providers for concurrency checks).</summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public long Timestamp
		{
			get { return GetValue( "Timestamp", 0L ); }
			set { SetValue( "Timestamp", value ); }
		}

		/// <summary>Called by a data provider once the activity is filled from its row: its values are those of the data source, none is changed.</summary>
		public void OnItemBound()
		{
			this.ClearViewStateDirty();
		}

		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool IsOccurrence
		{
			get { return (ActivityKind) GetValue( KindId, ActivityKind.StandAlone ) == ActivityKind.Occurrence; }
		}

        [DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
        [Browsable( false )]
        protected internal ActivityKind Kind
        {
            get { return (ActivityKind) GetValue( KindId, ActivityKind.StandAlone ); }
            set { SetValue( KindId, value ); }
        }

		internal void SetRecurring(bool bRecurring)
		{
			this.SetValue(IsRecurringId, bRecurring);
		}

		internal Activity PreviousOccurrence
		{
            get { return this.prevOccur; }
			set { this.prevOccur = value; }
		}

		internal Activity NextOccurrence
		{
            get { return this.nextOccur; }
			set { this.nextOccur = value; }
		}

		internal void OffsetStartTime(TimeSpan timeChange)
		{
			SmartDate src = StartDateTime;
			SmartDate dst = EndDateTime;

			try
			{
				src = StartDateTime.Add(timeChange);
				dst = EndDateTime.Add(timeChange);
			}
			catch (System.ArgumentException exc)
			{
                throw new Exception(SR.GetString("LE_Exception_3"), exc );
			}
			
			StartDateTime = src;
			EndDateTime   = dst;
		}

		private void DetachTimer()
		{
		}

		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool IsMultiDay
		{
			get
			{
                SmartDate start = this.StartDateTime;
                SmartDate end = this.EndDateTime;

                // only the date part is considered
                if (end == end.Date && end.AddDays(-1).Date == start.Date)
                    return AllDayEvent;

                return start.Date != end.Date;
			}
		}

        public virtual string ResourceKey
        {
            get
            {
                return this.GetValue(ResourceKeyId, (string)null);
            }
            set 
            { 
                this.SetValue(ResourceKeyId, value); 
            }
        }
		
		public Resource Resource
		{
			get { return this.scheduleInfo != null ? this.scheduleInfo.VisibleResources[this.ResourceKey] : null; }
		}

		// Used during validation to insure that the activity has a valid resource
		// and that the Activity is shared (non-personal)
		public bool HasResource
		{
			get
			{
				// return false if we don't have a schedule info
				if (this.scheduleInfo == null)
					return false;

				ResourcesCollection resources = this.scheduleInfo.VisibleResources;
				int count = resources.Count;
				bool hasResources = count > 0;
				bool isUnassigned  = false;
				string key	  = this.ResourceKey;
				
				// if the key is unassigned, we need to bail right away because this is valid if the
				// resources collection is empty
				//
				if ( key != null )
				{
					if (key.CompareTo(Resource.UnassignedResourceKey) == 0)
						isUnassigned = true;
					else
					if (key.Length == 0)
					{
						// if the key is empty, also treat it as the Unassigned Resource
						this.ResourceKey = Resource.UnassignedResourceKey;
						isUnassigned	 = true;
					}
				}

				// if we have any resources, check to make sure
				// there is at least one shared resource (non-personal)
				bool hasSharedResources = false;
				if (hasResources)
				{
					// if unassigned just bail since this is valid for personal
					// schedules
					if (isUnassigned)
						return true;

					// loop thru the resources until we find a non-personal one
					for ( int i = 0; i < count; i++ ) 
					{
						if (resources[i].IsUnassigned == false)
						{
							hasSharedResources = true;
							break;
						}
					}

				}

				// if we didn't have any non-personal resources our assume
				// that we don't have resources at all, bail right awau
				if (hasSharedResources == false)
				{
					return false;
				}

				// at this point we may have a valid key. Since the visible
				// resources can change between postbacks we need to check
				// specifically for the key at this point
				return resources.ContainsKey(key);
			}
		}


        [Browsable(false)]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
        internal bool VisibleResolved
        {
            get 
            {
                bool visible = this.Visible;

                if ( !visible )
                    return visible;

                Resource r = this.Resource;

                bool resourceVisible = r != null ? r.Visible : this.scheduleInfo != null ? this.scheduleInfo.VisibleResources.UnassignedResource.Visible : true;

                return resourceVisible;
            }
        }

		[LocalizedCategory("LC_Behavior")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
		[LocalizedDescription("LD_Appointment_P_EnableReminder")]
		public virtual bool EnableReminder
		{
			get	{ return GetValue(EnableReminderId, Activity.enableReminderDefault); }
			set { SetValue(EnableReminderId, value); }
		}

		/// <summary>
		/// Gets or sets the interval between the occurance of a reminder event and the start of the activity.
		/// </summary>
		[LocalizedCategory("LC_Behavior")]
        [LocalizedDescription("LD_Appointment_P_ReminderInterval")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
		public TimeSpan ReminderInterval
		{
			get { return GetValue(ReminderIntervalId, ScheduleInfo.DefaultReminderInterval); }
			set { SetValue(ReminderIntervalId, value); }
		}

		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_Appointment_P_Importance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
		public virtual Infragistics.WebUI.WebSchedule.Importance Importance
		{
			get { return (Importance) GetValue(ImportanceId, defaultImportance); }
			set { SetValue(ImportanceId, value); }
		}

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[LocalizedCategory("LC_Behavior")]
		[DefaultValue(ShowTimeAs.Busy)]
		[LocalizedDescription("LD_Appointment_P_ShowTimeAs")]
		public virtual ShowTimeAs ShowTimeAs
		{
			get { return (ShowTimeAs) GetValue(ShowTimeAsId, defaultShowTimeAs); }
			set { SetValue(ShowTimeAsId, value); }
		}

        public bool EnableReminderResolved
		{
			get
			{
				if (this.scheduleInfo.EnableReminders == false ||
					(this.HasResource && this.Resource.EnableReminders == DefaultableBoolean.False) ||
					this.EnableReminder == false)
					return false;
				if (this.scheduleInfo.LoggedOnUserName != null && this.scheduleInfo.LoggedOnUserName.Length > 0 &&
					this.scheduleInfo.LoggedOnUserName != this.scheduleInfo.ActiveResourceName)
					return false;
				if (this.Status == ActivityStatus.Expired)
					return false;
				return true;
			}
		}

		[DefaultValue("")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable(false)]
		[LocalizedDescription("LD_Appointment_P_RecurrencePattern")]
        [LocalizedCategory("LC_Behavior")]
		public virtual string RecurrencePattern
		{
			get
			{
				return this.GetValue(RecurrencePatternId, string.Empty);
			}
			set
			{				
				this.SetValue( RecurrencePatternId, value );
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [LocalizedDescription("LD_Appointment_P_ActivityDataRowId")]
        [LocalizedCategory("LC_Behavior")]
		public virtual object DataRow
		{
			get { return GetValue(ActivityDataRowId, (object)null); }
			set { SetValue(ActivityDataRowId, value); }
		}
	}
}
