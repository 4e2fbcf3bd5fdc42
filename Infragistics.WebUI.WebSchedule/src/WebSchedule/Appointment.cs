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
	/// Represents an appointment in a schedule.
	/// </summary>
	public class Appointment : Activity
	{
		#region ViewState related information

		protected const string SubjectId		= "Subject";
		protected const string LocationId		= "Location";
		protected const string DescriptionId	= "Description";

		protected const string defaultLocation		= "";
		protected const string defaultDescription	= "";

        private static string DefaultSubject
        {
            get { return SR.GetString( "DefaultAppointmentSubject" ); }
        }

		#endregion //ViewState related information

		#region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="T:Appointment"/> class.
        /// </summary>
		/// <param name="owningScheduleInfo"><see cref="WebScheduleInfo"/> with which the activity will be associated.</param>
		public Appointment(WebScheduleInfo owningScheduleInfo) : base(owningScheduleInfo)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="T:Appointment"/> class.
		/// </summary>
		/// <param name="scheduleInfo">The <see cref="WebScheduleInfo"/> with which this <see cref="Appointment"/>
		/// is to be associated</param>
		/// <param name="ownerKey">The <see cref="Resource"/> key to which this <see cref="Appointment"/> should be associated</param>
		/// <param name="startDateTimeUtc"></param>
		/// <param name="duration"></param>
		internal Appointment(WebScheduleInfo scheduleInfo, string ownerKey, SmartDate startDateTimeUtc, TimeSpan duration) : 
			base(scheduleInfo, ownerKey, startDateTimeUtc, duration)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="T:Appointment"/> class.
        /// </summary>
		/// <param name="scheduleInfo">The <see cref="WebScheduleInfo"/> with which this <see cref="Appointment"/>
		/// is to be associated</param>
		/// <param name="ownerKey">The <see cref="Resource"/> key to which this <see cref="Appointment"/> should be associated</param>
        /// <param name="startDateTimeUtc"></param>
        /// <param name="duration"></param>
        /// <param name="subject"></param>
        internal Appointment(WebScheduleInfo scheduleInfo, string ownerKey, SmartDate startDateTimeUtc, TimeSpan duration, string subject)
            : base(scheduleInfo, ownerKey, startDateTimeUtc, duration)
        {
            Subject = subject;
        }

        internal Appointment( Recurrence recurrence )
            : base( recurrence )
        {
        }

		#endregion Constructors

        public override Activity CreateOccurrence( SmartDate startDateTime )
        {
            return new AppointmentOccurrence( this.Recurrence, startDateTime );
        }

        /// <summary>
        /// Creates a variance of this <b>Appointment</b>, which must have a <see cref="Kind"/> of <see cref="ActivityKind.RecurrenceRoot"/>.
        /// </summary>
        /// <param name="originalStartDateTimeUtc">The starting recurrence's start time for the new occurrence.</param>
        /// <param name="newStartDateTimeUtc">The new start time for the variance. The end time must be set 
        /// separately as the duration will be the same amount as the recurrence's duration.</param>
        /// <returns>A browsable implementation of <see cref="IVariance"/>.</returns>
        /// <exception cref="InvalidOperationException">Thrown when the <see cref="Kind"/> for this activity is not <see cref="ActivityKind.RecurrenceRoot"/>.</exception>
        public override Activity CreateVariance( SmartDate originalStartDateTimeUtc, SmartDate newStartDateTimeUtc )
        {
            if (this.Kind != ActivityKind.RecurrenceRoot)
                throw new InvalidOperationException(SR.GetString("E_ActivityKind"));

            AppointmentVariance variance = new AppointmentVariance( this.ScheduleInfo, this.Recurrence );

            if (originalStartDateTimeUtc != null)
                ((IVariance)variance).OriginalStartDateTimeUtc = variance.OriginalStartDateTimeUtc = originalStartDateTimeUtc;
            if (newStartDateTimeUtc != null)
                variance.StartDateTimeUtc = newStartDateTimeUtc;

            if (this.Recurrence != null)
            {
                this.Recurrence.Variances.Add( variance );

                variance.RecurrenceKey = this.Recurrence.Key;
            }

            return variance;
        }

        #region Properties Section 

        [DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
        [LocalizedCategory("LC_Appearance")]
        [LocalizedDescription("LD_Appointment_P_Subject")]
        public virtual string Subject
        {
            get { return GetValue(SubjectId, DefaultSubject); }
            set { SetValue(SubjectId, value); }
        }
        
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
        [LocalizedCategory("LC_Appearance")]
        [LocalizedDescription("LD_Appointment_P_Location")]
        public virtual string Location
        {
            get { return GetValue(LocationId, Appointment.defaultLocation); }
            set { SetValue(LocationId, value); }
        }

        [LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
		[LocalizedDescription("LD_Appointment_P_Description")]
		public virtual string Description 
		{
			get { return GetValue(DescriptionId, Appointment.defaultDescription); }
			set { SetValue(DescriptionId, value); }
		}

		#endregion //Properties Section
	}

    internal class AppointmentOccurrence : Appointment
    {
        internal AppointmentOccurrence( Recurrence recurrence, SmartDate startDateTimeUtc )
            : base( recurrence )
        {
            this.StartDateTimeUtc = startDateTimeUtc;
            this.Kind = ActivityKind.Occurrence;
            this.DataKey = recurrence.RootActivity.DataKey;
        }

        [LocalizedDescription( "LD_Appointment_P_Subject" )]
        [LocalizedCategory( "LC_Appearance" )]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
        public override string Subject
        {
            get
            {
                Appointment a = this.Recurrence.RootActivity as Appointment;
                return a.Subject;
            }
        }
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
        [LocalizedDescription( "LD_Appointment_P_Location" )]
        [LocalizedCategory( "LC_Appearance" )]
        public override string Location
        {
            get
            {
                Appointment a = this.Recurrence.RootActivity as Appointment;
                return a.Location;
            }
        }
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
        [LocalizedDescription( "LD_Appointment_P_Description" )]
        [LocalizedCategory( "LC_Appearance" )]
        public override string Description
        {
            get
            {
                Appointment a = this.Recurrence.RootActivity as Appointment;
                return a.Description;
            }
        }

        [LocalizedCategory( "LC_Behavior" )]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
        [LocalizedDescription( "LD_Appointment_P_AllDayEvent" )]
        public override bool AllDayEvent
        {
            get { return this.Recurrence.RootActivity.AllDayEvent; }
        }

        [DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
        [LocalizedCategory( "LC_Appearance" )]
        [LocalizedDescription( "LD_Appointment_P_Duration" )]
        public override TimeSpan Duration
        {
            get { return this.Recurrence.RootActivity.Duration; }
        }

        [DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
        [LocalizedCategory( "LC_Behavior" )]
        [LocalizedDescription( "LD_Appointment_P_EnableReminder" )]
        public override bool EnableReminder
        {
            get { return this.Recurrence.RootActivity.EnableReminder; }
        }

        [DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
        public override string ResourceKey
        {
            get { return this.Recurrence.RootActivity.ResourceKey; }
        }
    }
}
