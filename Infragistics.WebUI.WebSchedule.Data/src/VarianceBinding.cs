using System;

using Infragistics.WebUI.WebSchedule;
using Infragistics.WebUI.Shared;
using System.ComponentModel;

namespace Infragistics.WebUI.Data
{



	/// <summary>
	/// This specialized data binding class specialized for variances of appointments.also note 
	/// that variance binding is inherinting from <see cref="AppointmentBinding"/>. So all members of 
	/// appointment binding are inherited and the clients of this class need to set the values for
	/// members inherited from <see cref="AppointmentBinding"/> class.
	/// </summary>
	public class VarianceBinding : AppointmentBinding	{

		private const string DEFAULT_DATAKEY = "ActivityID";
		private const string DataKeyId = "DataKey";

		// This class, CreationContext, and CreateInstance() are the only
		// overrides needed to support multiple underlying WebDataObject subclasses with one data binding
		// class
		private object _creationContext;

		/// <summary>
		/// Initializes a new <f>VarianceBinding</f> instance.
		/// </summary>
		protected internal VarianceBinding() 
		{
			_creationContext = null;
		} 
	
		/// <summary>
		/// This property gets or sets the creation context which is used to create new variances. The passed in context
		/// might not be a variance object. So this serves as the parent object that is used to create new variance
		/// objects.
		/// </summary>
		[
		Browsable(false),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public object CreationContext 
		{
			get
			{
				return _creationContext;
			}

			set
			{
				_creationContext = value;
			}
		}
	
		protected internal override object CreateInstance()
		{
			if (null == _creationContext)
				throw new ArgumentNullException("CreationContext");

			return ((Activity)(Appointment)_creationContext).CreateVariance(null, null) as Infragistics.WebUI.WebSchedule.AppointmentVariance;
		}

		protected internal override void 
			SetDataKeyProperty(object instance, object [] keyValue)
		{

			Activity act = instance as Activity;

			if (act != null)
			{
				( (WebDataObject) act ).DataKey = keyValue [ 0 ];
			}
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

		[EditorBrowsable(EditorBrowsableState.Never)]
		protected override bool ShouldSerialize() 
		{ 
			return (
					base.ShouldSerialize() 
					);
		} 

		/// <summary>
		/// Returns the underlying object type that this uses.
		/// </summary>
		protected internal override Type UnderlyingType
		{
			get
			{
				return typeof(AppointmentVariance);
			}
		}
	}
}
