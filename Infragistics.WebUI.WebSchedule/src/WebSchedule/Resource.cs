using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Collections;
using System.Web.UI;

using Infragistics.WebUI.Shared;

namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// A resource that an activity may be assigned to in the calendar.
	/// </summary>
	public sealed class Resource : WebDataObject
	{
		private const string EnableRemindersId = "EnableReminders";
		private const string LockedId = "Locked";
		private const string NameId = "Name";
		private const string EmailAddressId = "EmailAddress";
		private const string DescriptionId = "Description";
		private const string VisibleId = "Visible";
		
		private const string StyleId = "ResourceStyle";
		private const string ResourceDataRowId = "ResourceDataRow";
		private const DefaultableBoolean defaultEnableReminders = DefaultableBoolean.Default;
		private const string ResourcePreferencesId = "ResourcePreferences";

		internal static string UnassignedResourceKey = "-999";
		private WebScheduleInfo scheduleInfo;


		/// <summary>
		/// Used to indicate if any key is allowed for this resource.
		/// </summary>
		bool allowAnyKey;

		/// <summary>
		/// Creates the sub-object that is stored under the given id.
		/// </summary>
		/// <param name="Id"></param>
		/// <returns></returns>
		protected override IStateManager CreateSubObject(string Id) {
			if (Id == ResourcePreferencesId)
				return ResourcePreferences;
			else if(Id == StyleId)
				return Style;
			
			return base.CreateSubObject (Id);
		}
		/// <summary>
		/// Default constructor.
		/// </summary>
		public Resource() : base(false)
		{
			Key = string.Empty;
			Name = string.Empty;

			allowAnyKey = true;
			this.EnableViewState = false;
		}

		internal Resource( WebScheduleInfo owningScheduleInfo )
		{
			this.scheduleInfo = owningScheduleInfo;
			this.EnableViewState = false;
		}

		internal Resource(string key) 
		{
			if ( string.Compare( UnassignedResourceKey  , key ) == 0 )
			{
				Name = SR.GetString( "UnassignedResource_DefaultName" );
				allowAnyKey = true;
			}

			((IStateManager)this).TrackViewState( );

			this.Key = key;

			this.EnableViewState = false;
		}

		/// <summary>
		/// Key of the resource. If not set properly, activites assigned might not show properly.
		/// </summary>
		public override string Key
		{
			get
			{
				return base.Key;
			}
			set
			{
				if (base.Key != value) 
				{
					if (!allowAnyKey) 
					{
						if (IsUnassigned && value != UnassignedResourceKey && value != SR.GetString("UnassignedResource_DefaultName")) 
						{
							throw new NotSupportedException(SR.GetString("LE_WebScheduleInfo_CannotChangeUnassignedKey"));
						}

						if (value == UnassignedResourceKey || value == SR.GetString("UnassignedResource_DefaultName")) 
						{
							if (!IsUnassigned) 
							{
								throw new NotSupportedException(SR.GetString("LE_WebScheduleInfo_UnassignedKeyReserved"));
							}

						}
					}
				 
					base.Key=value;

					allowAnyKey = false;
				}
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether activity-specific actions such as reminders are enabled.
		/// </summary>
		[LocalizedDescription("LD_Resource_P_ActivityActionsEnabled")]
		[LocalizedCategory("LC_Behavior")]
		[DefaultValue(DefaultableBoolean.Default)]
		public DefaultableBoolean EnableReminders
		{
			get
			{
				return (DefaultableBoolean)this.GetValue(EnableRemindersId,defaultEnableReminders);
			}
			set
			{
				if (!Enum.IsDefined(typeof(DefaultableBoolean), value))
					throw new System.ArgumentException();

				this.SetValue(EnableRemindersId, value);
			}
		}

		/// <summary>
		/// Gets whether reminders are in effect for this resource, taking the schedule info's setting into account.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool EnableRemindersResolved{
			get{
				if(this.EnableReminders==DefaultableBoolean.True)
					return true;
				else if(this.EnableReminders==DefaultableBoolean.False)
					return false;
				else
					if(this.scheduleInfo==null)
						return true;
					else
						return this.scheduleInfo.EnableReminders;
			}
		}


		/// <summary>
		/// Gets the WebScheduleInfo that this Resource instance is used with.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public WebScheduleInfo ScheduleInfo
		{
			get
			{
				return scheduleInfo;
			}
		}

		internal void InitScheduleInfo( WebScheduleInfo scheduleInfo )
		{
			this.scheduleInfo = scheduleInfo;
			this.ResourcePreferences[0]._scheduleInfo = scheduleInfo;
		}

		/// <summary>
		/// Email address of the resource.
		/// </summary>
		[LocalizedDescription("LD_Resource_P_EmailAddress")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue("")]
		public string EmailAddress
		{
			get
			{
				return this.GetValue(EmailAddressId, string.Empty);
			}
			set
			{
				this.SetValue(EmailAddressId, value);
			}
		}

		/// <summary>
		/// Description of the resource.
		/// </summary>
		[LocalizedDescription("LD_Resource_P_Description")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue("")]
		public string Description
		{
			get
			{
				return this.GetValue(DescriptionId, string.Empty);
			}
			set
			{
				this.SetValue(DescriptionId, value);
			}
		}

		/// <summary>
		/// Returns the 0-based index of the resource in the schedules visible-resource collection.
		/// </summary>
		/// <remarks>
		/// <para class="note"><b>Note:</b> If not bound to a schedule, -1 is returned.</para>
		/// </remarks>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public int Index
		{
			get 
			{
				if (scheduleInfo != null)
					return scheduleInfo.VisibleResources.IndexOf(this);
				else
					return -1;
			}
		}

		/// <summary>
		/// Indicates if this resource is the special "Unassigned Resource"
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool IsUnassigned
		{
			get
			{
				return null != Key && 0 == String.Compare( UnassignedResourceKey, Key );
			}
		}

		/// <summary>
		/// The name of the resource.
		/// </summary>
		[LocalizedDescription("LD_Resource_P_Name")]
		[LocalizedCategory("LC_Appearance")]
		public string Name
		{
			get
			{
				return this.GetValue(NameId, (string)null);
			}
			set
			{
				this.SetValue(NameId, value);
			}
		}

		internal string NameResolved
		{
			get
			{
				return (string)Name != null && Name.Length > 0 ? Name : Key;
			}
		}

		/// <summary>
		/// Indicates if the resource is available for selection via the resource combo.
		/// </summary>
		[LocalizedDescription("LD_Resource_P_Visible")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue(true)]
		internal bool Visible
		{
			get 
			{
				return this.GetValue(VisibleId, false);
			}
			set 
			{
				this.SetValue(VisibleId, value);
			}
		}

		/// <summary>
		/// Gets the preferences of the resource.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public ResourcePreferencesCollection ResourcePreferences
		{
			get
			{
				ResourcePreferencesCollection resourcePreferencesCollection = base.GetSubObject(ResourcePreferencesId) as ResourcePreferencesCollection;
				if (resourcePreferencesCollection == null) 
				{
					resourcePreferencesCollection = new ResourcePreferencesCollection( scheduleInfo );

					((IList)resourcePreferencesCollection).Add( new ResourcePreference( scheduleInfo ) );
					base.SetSubObject(ResourcePreferencesId, resourcePreferencesCollection);
				}
				return resourcePreferencesCollection;
			}

		}

		/// <summary>
		/// Gets or sets a value indicating whether resource is a part of automatic email reminder and action.
		/// </summary>
		[Browsable(false),EditorBrowsable(EditorBrowsableState.Never)]
		public DefaultableBoolean EnableEmailReminders
		{
			get
			{
				return this.ResourcePreferences[ 0 ].EnableEmailRemindersResolved;
			}
			set
			{
				this.ResourcePreferences[0].EnableEmailReminders = value;
			}
		}

		/// <summary>
		/// Associated resource style
		/// </summary>
		internal Style LoopedStyle
		{
			get { return _loopedStyle; }
			set { _loopedStyle = value; }
		}
		private Style _loopedStyle;

		/// <summary>
		/// Associated resource style
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public Style Style
		{
			get
			{
				Style style = base.GetSubObject(StyleId) as Style;
				if (style == null) 
				{
					style = new Style();
					base.SetSubObject(StyleId, style);
				}
				return style;
			}
			internal set
			{
				base.SetSubObject(StyleId, value);
			}
		}

		/// <summary>
		/// Indicates if the style is present (allocated) for this resourse.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool HasStyle
		{
			get
			{
				Style style = base.GetSubObject(StyleId) as Style;
				return (null != style);
			}
		}	// HasStyle

		/// <summary>
		/// This is the id passed to the Activity Data Provider from database server.
		/// You can set the ResourceDataRowID property of resource to value of a
		/// key column from your database in ConfigureResource event. ActivityCursor
		/// can then use this column to load activites from a database server (via ActivityDataProvider).
		/// ResourceDataRowID is also set when ResourceDataProvider provides resources from the
		/// data-source and set's resource's DataRow property (if one exists).
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_Resource_P_ResourceDataRowId")]
		public object DataRow
		{
			get
			{
				return this.GetValue(ResourceDataRowId, null);
			}
			set
			{
				// Set the value.
				this.SetValue(ResourceDataRowId, value);
			}
		} // DataRow
	}
}
