using System;
using Infragistics.WebUI.WebSchedule;
using System.ComponentModel;

namespace Infragistics.WebUI.Data
{
	/// <summary>
	/// This class exposes all of the binding options for an instance of the <see cref="Resource"/> class.
	/// </summary>
	public class ResourceBinding : ScheduleDataBinding
	{
		/// <summary>
		/// Initializes a new instance of the class.
		/// </summary>
		protected internal ResourceBinding()
		{
		}

		#region Base Class Overrides

		/// <summary>
		/// Creates an instance of the object that would be filled with data.
		/// </summary>
		/// <returns>An object.</returns>
		protected internal override object CreateInstance()
		{
			return new Resource();
		}

		/// <summary>
		/// Sets the value of the data key member.
		/// </summary>
		/// <param name="instance">An object instance that was returned from previous call to <b>CreateInstance()</b> method.</param>
		/// <param name="keyValue">A value of the data key column</param>
		protected internal override void SetDataKeyProperty( object instance, object[] keyValue )
		{
			Resource resource = instance as Resource;
			if ( resource != null )
			{
				resource.DataKey = keyValue[0];
			}
		}

		private const string DEFAULT_DATAKEY = "ResourceID";
		#region DataKeyId
		private const string DataKeyId = "DataKey";

		/// <summary>
		/// Gets/sets the name of the column containing the unique identifier for each resource. The default is ResourceID.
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
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected override bool ShouldSerializeDataKeyMember()
		{
			return string.Compare( this.DataKeyMember, DEFAULT_DATAKEY ) != 0;
		}

		/// <summary>
		/// Resets the value to the default.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public override void ResetDataKeyMember()
		{
			this.DataKeyMember = DEFAULT_DATAKEY;
		}
		#endregion DataKeyId

		#region NameId
		private const string NameId = "ResourceName";

		/// <summary>
		/// Gets/sets the name of the column containing the name for the resource. The default is ResourceName.
		/// </summary>
		[LocalizedCategory("LC_Data")]
		[LocalizedDescription("LD_ResourcesDataBinding_P_NameMember")]
		[DefaultValue(NameId)]
		[NotifyParentProperty(true)]
		[WebScheduleDataBinding(typeof(Infragistics.WebUI.WebSchedule.Resource), "Name", typeof(string))]
		public virtual string NameMember
		{
			get
			{
				return this.GetValue(NameId, NameId);
			}
			set
			{
				this.SetValue(NameId, value);
			}
		}
		#endregion

		#region ShouldSerializeNameMember
		/// <summary>
		/// Returns true if the value should be serialized.
		/// </summary>
		/// <returns>True if the value should be serialized. False otherwise.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeNameMember()
		{
			return !this.NameMember.Equals(NameId);
		}
		#endregion //ShouldSerializeNameMember

		#region EmailAddressId
		private const string EmailAddressId = "EmailAddress";

		/// <summary>
		/// Gets/sets the name of the column containing the email address for the resource. The default is EmailAddress.
		/// </summary>
		[LocalizedCategory("LC_Data")]
		[LocalizedDescription("LD_ResourcesDataBinding_P_EmailAddressMember")]
		[DefaultValue(EmailAddressId)]
		[NotifyParentProperty(true)]
		[WebScheduleDataBinding(typeof(Infragistics.WebUI.WebSchedule.Resource), "EmailAddress", typeof(string))]
		public virtual string EmailAddressMember
		{
			get
			{
				return this.GetValue(EmailAddressId, EmailAddressId);
			}
			set
			{
				this.SetValue(EmailAddressId, value);
			}
		}
		#endregion

		#region ShouldSerializeEmailAddressMember
		/// <summary>
		/// Returns true if the value should be serialized.
		/// </summary>
		/// <returns>True if the value should be serialized. False otherwise.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeEmailAddressMember()
		{
			return !this.EmailAddressMember.Equals(EmailAddressId);
		}
		#endregion //ShouldSerializeEmailAddressMember

		#region DescriptionId

		private const string DescriptionId = "ResourceDescription";

		/// <summary>
		/// Gets/sets the name of the column containing the description of the resource. The default is ResourceDescription.
		/// </summary>
		[LocalizedCategory("LC_Data")]
		[LocalizedDescription("LD_ResourcesDataBinding_P_DescriptionMember")]
		[DefaultValue(DescriptionId)]
		[NotifyParentProperty(true)]
		[WebScheduleDataBinding(typeof(Infragistics.WebUI.WebSchedule.Resource), "Description", typeof(string))]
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
		#endregion

		#region ShouldSerializeDescriptionMember
		/// <summary>
		/// Returns true if the value should be serialized.
		/// </summary>
		/// <returns>True if the value should be serialized. False otherwise.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeDescriptionMember()
		{
			return !this.DescriptionMember.Equals(DescriptionId);
		}
		#endregion //ShouldSerializeDescriptionMember

		#region Enable Email Reminders Id

		private const string EnableEmailRemindersId = "EnableEmailReminders";

		/// <summary>
		/// Gets/sets the name of the column containing the flag indicating whether reminders should be emailed to the resource. The default is EnableEmailReminders.
		/// </summary>
		[LocalizedCategory("LC_Data")]
		[LocalizedDescription("LD_ResourcesDataBinding_P_EnableEmailRemindersMember")]
		[DefaultValue(EnableEmailRemindersId)]
		[NotifyParentProperty(true)]
		[WebScheduleDataBinding(typeof(Infragistics.WebUI.WebSchedule.Resource), "EnableEmailReminders", typeof(int))]
		public virtual string EnableEmailRemindersMember
		{
			get
			{
				return this.GetValue(EnableEmailRemindersId, EnableEmailRemindersId);
			}
			set
			{
				this.SetValue(EnableEmailRemindersId, value);
			}
		}
		#endregion 

		#region Should serialize Enable Email Reminders Member

		/// <summary>
		/// Returns whether we should serialize the EnableEmailRemindersMember property or not
		/// </summary>
		/// <returns></returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeEnableEmailRemindersMember()
		{
			return !this.EnableEmailRemindersMember.Equals(EnableEmailRemindersId);
		}
		#endregion //ShouldSerializeEnableEmailRemindersMember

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
				this.ShouldSerializeEmailAddressMember() ||
				this.ShouldSerializeEnableEmailRemindersMember() ||
				this.ShouldSerializeNameMember();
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
				return typeof( Resource );
			}
		}
		#endregion //UnderlyingType

		#endregion Base Class Overrides
	}
}
