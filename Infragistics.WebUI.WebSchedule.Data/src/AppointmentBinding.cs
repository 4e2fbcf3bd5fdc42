using System;
using Infragistics.WebUI.WebSchedule;
using System.ComponentModel;

namespace Infragistics.WebUI.Data
{
	/// <summary>
	/// This class exposes all of the binding options for an Appointment.
	/// </summary>
	public class AppointmentBinding : ActivityBinding
	{
		/// <summary>
		/// Initializes a new instance of the class.
		/// </summary>
		protected internal AppointmentBinding()
		{
		}

		#region Base Class Overrides

		/// <summary>
		/// Creates an instance of the object that would be filled with data.
		/// </summary>
		/// <returns>An object.</returns>
		protected internal override object CreateInstance()
		{
			Appointment result = new Appointment( this.WebScheduleInfo );
			return result;
		}

		/// <summary>
		/// Sets the value of the data key member.
		/// </summary>
		/// <param name="instance">An object instance that was returned from previous call to <b>CreateInstance()</b> method.</param>
		/// <param name="keyValue">A value of the data key column</param>
		protected internal override void SetDataKeyProperty( object instance, object[] keyValue )
		{
			Appointment result = instance as Appointment;
			if ( result != null )
			{
				result.DataKey = keyValue[0];
			}
		}
		#region Subject

		/// <summary>
		/// Gets/sets the name of the column containing the description or subject of the appointment. The default is Subject.
		/// </summary>
		[LocalizedCategory("LC_Data")]
		[LocalizedDescription("LD_AppointmentsDataBinding_P_SubjectMember")]
		[DefaultValue(SubjectId)]
		[NotifyParentProperty(true)]
		[WebScheduleDataBinding(typeof(Infragistics.WebUI.WebSchedule.Appointment), "Subject", typeof(string))]
		public virtual string SubjectMember
		{
			get
			{
				return this.GetValue(SubjectId, SubjectId);
			}
			set
			{
				this.SetValue(SubjectId, value);
			}
		}
		#endregion //SubjectMember

		#region SubjectId
		/// <summary>
		/// The default value (Subject) of the subject member.
		/// </summary>
		public const string SubjectId = "Subject";
		#endregion //SubjectId

		#region ShouldSerializeSubjectMember

		/// <summary>
		/// Returns true if the SubjectMember should be serialized. Used internally by WebDataInput.
		/// </summary>
		/// <returns>True if the SubjectMember should be serialized. False otherwise.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeSubjectMember()
		{
			return !this.SubjectMember.Equals(SubjectId);
		}
		#endregion //ShouldSerializeSubjectMember

		#region DescriptionMember

		/// <summary>
		/// Gets/sets the name of the column containing the description of the appointment. The default is ActivityDescription.
		/// </summary>
		[LocalizedCategory("LC_Data")]
		[LocalizedDescription("LD_AppointmentsDataBinding_P_DescriptionMember")]
		[DefaultValue(DescriptionId)]
		[NotifyParentProperty(true)]
		[WebScheduleDataBinding(typeof(Infragistics.WebUI.WebSchedule.Appointment), "Description", typeof(string))]
		public virtual string DescriptionMember
		{
			get
			{
				return this.GetValue(DescriptionId, DescriptionId);
			}
			set
			{
				this.SetValue(DescriptionId, value);
			}
		}
		#endregion //DescriptionMember

		#region DescriptionId
		/// <summary>
		/// The default value (ActivityDescription) of the description member.
		/// </summary>
		public const string DescriptionId = "ActivityDescription";
		#endregion //DescriptionId

		#region ShouldSerializeDescriptionMember

		/// <summary>
		/// Returns true if the DescriptionMember should be serialized. Used internally by WebDataInput.
		/// </summary>
		/// <returns>True if the DescriptionMember should be serialized. False otherwise.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeDescriptionMember()
		{
			return !this.DescriptionMember.Equals(DescriptionId);
		}
		#endregion // ShouldSerializeDescriptionMember

		#region LocationMember

		/// <summary>
		/// Gets/sets the name of the column containing the location at which the appointment will occur. The default is Location.
		/// </summary>
		[LocalizedCategory("LC_Data")]
		[LocalizedDescription("LD_AppointmentsDataBinding_P_LocationMember")]
		[DefaultValue(LocationId)]
		[NotifyParentProperty(true)]
		[WebScheduleDataBinding(typeof(Infragistics.WebUI.WebSchedule.Appointment), "Location", typeof(string))]
		public virtual string LocationMember
		{
			get
			{
				return this.GetValue(LocationId, LocationId);
			}
			set
			{
				this.SetValue(LocationId, value);
			}
		}
		#endregion //LocationMember

		#region LocationID
		/// <summary>
		/// The default value (Location) of the location member.
		/// </summary>
		public const string LocationId = "Location";
		#endregion //LocationID

		#region ShouldSerializeLocationMember

		/// <summary>
		/// Returns true if the LocationMember should be serialized. Used internally by WebDataInput.
		/// </summary>
		/// <returns>True if the LocationMember should be serialized. False otherwise.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeLocationMember()
		{
			return !this.LocationMember.Equals(LocationId);
		}
		#endregion //ShouldSerializeLocationMember

		#region ShouldSerialize

		/// <summary>
		/// Determines if the values of this object should be serialized.
		/// </summary>
		/// <returns>True if the values of this object should be serialized, false otherwise.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected override bool ShouldSerialize()
		{
			return base.ShouldSerialize() ||
				this.ShouldSerializeDescriptionMember() ||
				this.ShouldSerializeLocationMember() ||
				this.ShouldSerializeSubjectMember();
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
				return typeof( Appointment );
			}
		}
		#endregion //UnderlyingType

		#endregion Base Class Overrides
	}
}
