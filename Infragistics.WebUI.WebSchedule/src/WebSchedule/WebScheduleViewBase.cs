using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using Infragistics.WebUI.Shared;
using Infragistics.WebUI.WebSchedule;
using Infragistics.WebUI.WebControls;
using CT = System.ComponentModel.TypeConverter;
using EO = System.ComponentModel.ExpandableObjectConverter;
using Style = Infragistics.WebUI.Shared.Style;
using Image = Infragistics.WebUI.WebControls.Image;

namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// WebScheduleViewBase - a base class for event targeting in the WebScheduleInfo control.
	/// </summary>
	[LicenseProvider(typeof(UltraLicenseProvider))]
	
	[Infragistics.WebUI.Design.IntellisenseTargetNamespaceAttribute("http://schemas.infragistics.com/ASPNET/WebControls/WebScheduleInfo")]
	public abstract class WebScheduleViewBase : Infragistics.WebUI.WebControls.SmartWebControl, IUltraLicensedComponent
	{
#region Construction and Destruction
		/// <summary>
		/// Class constructor, Handles UltraLicence validation.
		/// </summary>
		public WebScheduleViewBase() 
		{
			this.license = LicenseManager.Validate(this.GetType(), this) as UltraLicense;
		}
#endregion //Construction and Destruction

#region License
		UltraLicense IUltraLicensedComponent.License { get { return this.license; } }
		/// <summary>
		/// intializes page PreLoad event.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnInit( System.EventArgs e )
		{   
			this.Page.PreLoad += new EventHandler(Page_PreLoad);
			base.OnInit( e );
			this.WebAgent.CompatibilityMode = true;
		}

		/// <summary>
		/// Connect referenced controls.
		/// </summary>
		/// <param name="sender">an Object which is event sender</param>
		/// <param name="e">event arguments applied to the event</param>
		private void Page_PreLoad(object sender, EventArgs e)
		{
			this.EnsureWebScheduleInfo();
			this.preLoadHit = true;
		}

		/// <summary>
		/// overrides OnLoad method. If the PageLoad has not been hit connect controls
		/// </summary>
		/// <param name="e">a System.EventsArgs object which passed to the event</param>
		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad(e);

			if (!this.preLoadHit)
			{
				this.EnsureWebScheduleInfo();
			}
		}

		/// <summary>
		/// overrides OnPreRender method. Assumes all controls are setted up correctly (at least Id). 
		/// Sets up fixed image names, assures the WebScheduleInfo is valid or creates one.
		/// If the WebScheduleInfo is not exists during design time creates a new one which will be serialized.
		/// </summary>
		/// <param name="e">a System.EventsArgs object which passed to the event</param>
		protected override void OnPreRender( EventArgs e )
		{
			if ( !this.IsDesignMode && this.webScheduleInfo != null )
				this.webScheduleInfo.OnPreRenderDependantControl();

			// For *CSS2 embed css files into the page
			//
			AddStyleLinkTag();
			
			base.OnPreRender( e );

			if ( this.IsDesignMode )
				return;

			SetupFixedImageNames();
		
			if ( !this.webScheduleInfoWasSet )
			{
				this.webScheduleInfo = null; // clear, i.e. reset to null.
				this.EnsureWebScheduleInfo( );
			}
		
			if ( this.webScheduleInfo == null )
				throw new NullReferenceException( "The property WebScheduleInfoID or WebScheduleInfo should be set" );
		}
		
		internal void SetupFixedImageNames()
		{
			this.fixedImageNames = new string[5];

		}
#endregion License
		
#region Presets
		/// <summary>
		/// Protected property which determines the url of the mask resources i.e. xml files.
		/// </summary>
		protected override string PresetMaskResourcePath
		{
			get
			{
				return this.GetType().Namespace+"."+this.GetType().Name+"."+this.GetType().Name+"PresetMask.xml";
			}
		}
#endregion //Presets
		
#region WebScheduleInfo
		/// <summary>
		/// WebScheduleInfo - points to WebScheduleInfo object. 
		/// If this object is not set, the value is determined via WebScheduleInfoID.
		/// </summary>
		[Browsable(false),DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden)]
		public virtual WebScheduleInfo WebScheduleInfo
		{
			get
			{
				if ( this.webScheduleInfo == null )
				{
					this.webScheduleInfoWasSet = false;
					if ( this.IsDesignMode )
					{
						this.webScheduleInfo = new WebScheduleInfo( );
						this.webScheduleInfo.ID = string.Format( "{0}X{1}", this.ID, "WebScheduleInfo" );
						this.webScheduleInfo.ActiveDayUtc = this.webScheduleInfo.UtcNow;
					}
					else
						throw new ArgumentException( string.Format( SR.GetString( "LE_WebScheduleViewBase_NoScheduleInfoAssigned" ), GetType().Name ) );
				}
				return this.webScheduleInfo;
			}
			set 
			{
				this.webScheduleInfo = value;
				if ( value != null )
				{
					this.webScheduleInfo.FrameIntervalChanging -= new FrameIntervalChangingEventHandler( this.SetFrameIntervalInternal );
					this.webScheduleInfo.FrameIntervalChanging += new FrameIntervalChangingEventHandler( this.SetFrameIntervalInternal );
					this.SetValue( WebScheduleInfoIDId, this.webScheduleInfo.UniqueID );
				}
				this.webScheduleInfoWasSet = value != null;
			}
		}

		/// <summary>
		/// calls the SetFrameInterval method. Intended for derived classes.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		internal void SetFrameIntervalInternal(object sender, FrameIntervalChangingEventArgs e)
		{
			e.Updated = this.SetFrameInterval(e.FrameInterval);
		}

		/// <summary>
		/// Abstract method to be overridden and let the derived classes decide if the frame interval is supported or not.
		/// </summary>
		/// <param name="frameInterval"></param>
		/// <returns></returns>
		protected virtual bool SetFrameInterval(Infragistics.WebUI.WebSchedule.FrameInterval frameInterval)
		{
			return false;
		}

		/// <summary>
		/// ID of the WebScheduleInfo control.
		/// </summary>
		[LocalizedDescription("LD_WebScheduleViewBase_P_WebScheduleInfoId")]
		[DefaultValue("")]
		[LocalizedCategory("LC_Behavior")]
		[Editor( "Infragistics.WebUI.WebSchedule.Design.WebScheduleInfoIDEditor, Infragistics.WebUI.WebSchedule.v10.3.Design, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof( System.Drawing.Design.UITypeEditor ) )]
		[EditorBrowsable( EditorBrowsableState.Never )]
		public string WebScheduleInfoID
		{
			get
			{
				return GetValue( WebScheduleInfoIDId, string.Empty );
			}
			set
			{
				this.WebScheduleInfo = null; // I need to reset the web info to null, otherwise this WebScheduleCalendar will keep old connected version of webscheduleinfo
				SetValue( WebScheduleInfoIDId, value );
				this.EnsureWebScheduleInfo( );
			}
		}

		/// <summary>
		/// Assures the WebScheduleInfo is valid in design time and not null during the run time.
		/// </summary>
		internal void EnsureWebScheduleInfo()
		{
			if ( WebScheduleInfoID == null || WebScheduleInfoID.Length == 0 )
				return;
			if ( this.webScheduleInfo != null )
				return;
			Control control = this.FindControlInPage( WebScheduleInfoID );
			if ( control != null && control is WebScheduleInfo )
			{
				WebScheduleInfo oldWebScheduleInfo = this.webScheduleInfo;
				this.WebScheduleInfo = control as WebScheduleInfo;
				if (WebScheduleInfoConnected != null)
				{
					WebScheduleInfoConnected( this, new WebScheduleInfoConnectedEventArgs(oldWebScheduleInfo, control as WebScheduleInfo));
				}
			}
		}

		internal event WebScheduleInfoConnectedEventHandler WebScheduleInfoConnected;


#endregion WebScheduleInfo
		

#region ModelProperties

		/// <summary>
		/// Determines if the caption header is visible.
		/// </summary>
		[PersistenceMode( PersistenceMode.Attribute )]
		[DefaultValue( true )]
		[LocalizedDescription("LD_WebScheduleViewBase_P_CaptionHeaderVisible")]
		[LocalizedCategory("LC_Appearance")]
		public bool CaptionHeaderVisible
		{
			get {   return GetValue( WebScheduleViewBase.CaptionHeaderVisibleId, DefaultCaptionHeaderVisible );}
			set {   SetValue( WebScheduleViewBase.CaptionHeaderVisibleId, value );}
		}


		/// <summary>
		/// Date time format of the caption. If empty the default is applicable.
		/// </summary>
		[PersistenceMode( PersistenceMode.Attribute )]
		[DefaultValue( "" )]
		[LocalizedDescription("LD_WebScheduleViewBase_P_CaptionFormatString")]
		[LocalizedCategory("LC_Appearance")]
		public virtual string CaptionFormatString
		{
			get {   return GetValue( WebScheduleViewBase.CaptionFormatStringId, string.Empty );	}
			set {   SetValue( WebScheduleViewBase.CaptionFormatStringId, value );	}
		}
		
		/// <summary>
		/// If true, and the current logged user is different from the currently displayed activity/resource name
		/// the double click, hover, etc. performs in an automatic redirection to another page showing logged 
		/// user activity.
		/// </summary>
		[PersistenceMode( PersistenceMode.Attribute )]
		[DefaultValue( DefaultEnableAutoActivityDialog )]
		[LocalizedDescription("LD_WebScheduleViewBase_P_EnableAutoActivityDialog")]
		[LocalizedCategory("LC_Behavior")]
		public virtual bool EnableAutoActivityDialog
		{
			get {   return GetValue(WebScheduleViewBase.EnableAutoActivityDialogId, DefaultEnableAutoActivityDialog); }
			set {   SetValue(WebScheduleViewBase.EnableAutoActivityDialogId, value);  }
		}

		/// <summary>
		/// Determines if the navigation buttons (to go one day before or after) are visible.
		/// </summary>
		[PersistenceMode( PersistenceMode.Attribute )]
		[DefaultValue( true )]
		[LocalizedDescription("LD_WebScheduleViewBase_P_NavigationButtonsVisible")]
		[LocalizedCategory("LC_Appearance")]
		public bool NavigationButtonsVisible
		{
			get{	return GetValue( WebScheduleViewBase.NavigationButtonsVisibleId, DefaultNavigationButtonsVisible );	}
			set{	SetValue( WebScheduleViewBase.NavigationButtonsVisibleId, value );	}
		}

		/// <summary>
		/// Navigation button style. The image style will be taken from WebScheduleView.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[PersistenceMode( PersistenceMode.InnerProperty )]
		[LocalizedDescription("LD_WebScheduleViewBase_P_NavigationButtonStyle")]
		public Style NavigationButtonStyle
		{
			get
			{
				Style s = GetSubObject(WebScheduleViewBase.NavigationButtonStyleId) as Style; 
				if (s == null)
				{
					s = new Style();
					this.InitializeStyle(WebScheduleViewBase.NavigationButtonStyleId, s);
					this.SetSubObject(WebScheduleViewBase.NavigationButtonStyleId, s);
				}
				return s; 
			}
		}

		/// <summary>
		/// Determines whether the NavigationButtonStyle property should be serialized.
		/// </summary>
		/// <returns></returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected bool ShouldSerializeNavigationButtonStyle( )
		{
			return Style.HasData(this.GetSubObject(WebScheduleViewBase.NavigationButtonStyleId) as Style);
		}

		/// <summary>
		/// Resets the NavigationButtonStyle Property.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetNavigationButtonStyle( )
		{
			Style style = this.GetSubObject(WebScheduleViewBase.NavigationButtonStyleId) as Style;

			if (style == null)
				return;

			((System.Web.UI.WebControls.Style)style).Reset( );

			this.UpdateDesigner(WebScheduleViewBase.NavigationButtonStyleId);
		}

		/// <summary>
		/// Style of the Appointment. Appointment is a visual representation of the activity.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[PersistenceMode( PersistenceMode.InnerProperty )]
		[TypeConverter(typeof(ExpandableObjectConverter))]
		[LocalizedDescription("LD_DayOrientedScheduleView_P_AppointmentStyle")]
		public virtual Style AppointmentStyle
		{
			get
			{
				Style s = GetSubObject(WebScheduleViewBase.AppointmentStyleId) as Style; 
				if (s == null)
				{
					s = new Style(  );
					this.InitializeStyle(WebScheduleViewBase.AppointmentStyleId, s);
					this.SetSubObject(WebScheduleViewBase.AppointmentStyleId, s);
				}
				return s; 
			}
		}
		/// <summary>
		/// Resets to default.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetAppointmentStyle( )
		{
			Style style = this.GetSubObject(WebScheduleViewBase.AppointmentStyleId) as Style;

			if (style == null)
				return;

			((System.Web.UI.WebControls.Style)style).Reset( );

			this.UpdateDesigner(WebScheduleViewBase.AppointmentStyleId);
		}

		/// <summary>
		/// Indicates if the AppointmentStyle should be serialized.
		/// </summary>
		/// <returns></returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected bool ShouldSerializeAppointmentStyle( )
		{
			return Style.HasData(this.GetSubObject(WebScheduleViewBase.AppointmentStyleId) as Style);
		}

		/// <summary>
		/// Appointment style reflecting the faded activity. The faded activity may be when the start or/and end date of the activity
		/// is out of the current display range.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[PersistenceMode( PersistenceMode.InnerProperty )]
		[TypeConverter(typeof(ExpandableObjectConverter))]
		[LocalizedDescription("LD_WebScheduleViewBase_P_FadedAppointmentStyle")]
		public virtual Style FadedAppointmentStyle
		{
			get
			{
				Style s = GetSubObject(WebScheduleViewBase.FadedAppointmentStyleId) as Style; 
				if (s == null)
				{
					s = new Style(  );
					this.InitializeStyle(WebScheduleViewBase.FadedAppointmentStyleId, s);
					this.SetSubObject(WebScheduleViewBase.FadedAppointmentStyleId, s);
				}
				return s; 
			}
		}
		/// <summary>
		/// Resets to default.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetFadedAppointmentStyle( )
		{
			Style style = this.GetSubObject(WebScheduleViewBase.FadedAppointmentStyleId) as Style;

			if (style == null)
				return;

			((System.Web.UI.WebControls.Style)style).Reset( );

			this.UpdateDesigner(WebScheduleViewBase.FadedAppointmentStyleId);
		}

		/// <summary>
		/// Indicates if the FadedApointmentStyle should be serialized.
		/// </summary>
		/// <returns></returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected bool ShouldSerializeFadedAppointmentStyle( )
		{
			return Style.HasData(this.GetSubObject(WebScheduleViewBase.FadedAppointmentStyleId) as Style);
		}

		/// <summary>
		/// Style of the selected appointment.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[PersistenceMode( PersistenceMode.InnerProperty )]
		[TypeConverter(typeof(ExpandableObjectConverter))]
		[LocalizedDescription("LD_WebScheduleViewBase_P_SelectedAppointmentStyle")]
		public virtual Style SelectedAppointmentStyle
		{
			get
			{
				Style s = GetSubObject(WebScheduleViewBase.SelectedAppointmentStyleId) as Style; 
				if (s == null)
				{
					s = new Style(  );
					this.InitializeStyle(WebScheduleViewBase.SelectedAppointmentStyleId, s);
					this.SetSubObject(WebScheduleViewBase.SelectedAppointmentStyleId, s);
				}
				return s; 
			}
		}
		/// <summary>
		/// Resets to default.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetSelectedAppointmentStyle( )
		{
			Style style = this.GetSubObject(WebScheduleViewBase.SelectedAppointmentStyleId) as Style;

			if (style == null)
				return;

			((System.Web.UI.WebControls.Style)style).Reset( );

			this.UpdateDesigner(WebScheduleViewBase.SelectedAppointmentStyleId);
		}

		/// <summary>
		/// Indicates if the SelectedAppointmentStyle should be serialized.
		/// </summary>
		/// <returns></returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected bool ShouldSerializeSelectedAppointmentStyle( )
		{
			return Style.HasData(this.GetSubObject(WebScheduleViewBase.SelectedAppointmentStyleId) as Style);
		}

		/// <summary>
		/// Button which selects/fades the corresponding resource
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[PersistenceMode( PersistenceMode.InnerProperty )]
		[TypeConverter(typeof(ExpandableObjectConverter))]
		[LocalizedDescription("LD_WebScheduleViewBase_P_ResourceButtonStyle")]
		public virtual Style ResourceButtonStyle
		{
			get
			{
				Style s = GetSubObject(WebScheduleViewBase.ResourceButtonStyleId) as Style; 
				if (s == null)
				{
					s = new Style(  );
					this.InitializeStyle(WebScheduleViewBase.ResourceButtonStyleId, s);
					this.SetSubObject(WebScheduleViewBase.ResourceButtonStyleId, s);
				}
				return s; 
			}
		}
		/// <summary>
		/// Resets to default
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetResourceButtonStyle( )
		{
			Style style = this.GetSubObject(WebScheduleViewBase.ResourceButtonStyleId) as Style;

			if (style == null)
				return;

			((System.Web.UI.WebControls.Style)style).Reset( );

			this.UpdateDesigner(WebScheduleViewBase.ResourceButtonStyleId);
		}

		/// <summary>
		/// Indicates if the ResourceButtonStyle should be serialized.
		/// </summary>
		/// <returns></returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected bool ShouldSerializeResourceButtonStyle( )
		{
			return Style.HasData(this.GetSubObject(WebScheduleViewBase.ResourceButtonStyleId) as Style);
		}

		/// <summary>
		/// Style for the resource button if the resource is active (not faded) 
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[PersistenceMode( PersistenceMode.InnerProperty )]
		[TypeConverter(typeof(ExpandableObjectConverter))]
		[LocalizedDescription("LD_WebScheduleViewBase_P_ResourceButtonActiveStyle")]
		public virtual Style ResourceButtonActiveStyle
		{
			get
			{
				Style s = GetSubObject(WebScheduleViewBase.ResourceButtonActiveStyleId) as Style; 
				if (s == null)
				{
					s = new Style(  );
					this.InitializeStyle(WebScheduleViewBase.ResourceButtonActiveStyleId, s);
					this.SetSubObject(WebScheduleViewBase.ResourceButtonActiveStyleId, s);
				}
				return s; 
			}
		}
		/// <summary>
		/// Resets to default
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetResourceButtonActiveStyle( )
		{
			Style style = this.GetSubObject(WebScheduleViewBase.ResourceButtonActiveStyleId) as Style;

			if (style == null)
				return;

			((System.Web.UI.WebControls.Style)style).Reset( );

			this.UpdateDesigner(WebScheduleViewBase.ResourceButtonActiveStyleId);
		}

		/// <summary>
		/// Indicates if the ResourceButtonActiveStyle should be serialized.
		/// </summary>
		/// <returns></returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected bool ShouldSerializeResourceButtonActiveStyle( )
		{
			return Style.HasData(this.GetSubObject(WebScheduleViewBase.ResourceButtonActiveStyleId) as Style);
		}

		/// <summary>
		/// Image for the next button which goes to the next day.
		/// </summary>
		[PersistenceMode( PersistenceMode.InnerProperty )]
		[LocalizedDescription("LD_WebScheduleViewBase_P_NextButtonImage")]
		[LocalizedCategory("LC_Appearance")]
		[TypeConverter(typeof(ExpandableObjectConverter))]
		public Image NextButtonImage
		{
			get 
			{
				Image i = GetSubObject(WebScheduleViewBase.NextButtonImageId) as Image;
				if ( i == null )
				{
					i = new Image( null, this.IsTrackingViewState );

					if (this.Section508Compliant)
					{
						string altNext = SR.GetString("LD_NextButtonImage_P_AlternateTextDefault");
						if (altNext != null)
							i.DefaultAlternateText = altNext.Replace("{0}", "");
					}

					this.SetSubObject( WebScheduleViewBase.NextButtonImageId, i );
				}
				return i;
			}
		}

		/// <summary>
		/// Returns true if the image should be serialized.
		/// </summary>
		/// <returns></returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected bool ShouldSerializeNextButtonImage( )
		{
			Image i = GetSubObject(WebScheduleViewBase.NextButtonImageId) as Image;
			return i != null && i.ShouldSerialize();
		}

		/// <summary>
		/// Resets the image to default.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetNextButtonImage()
		{
			Image i = GetSubObject(WebScheduleViewBase.NextButtonImageId) as Image;
			if ( i == null )
				return;
			i.Reset();
			this.UpdateDesigner( NextButtonImageId );
		}
		
		/// <summary>
		/// Image for the prev button which goes to the previous day.
		/// </summary>
		[PersistenceMode( PersistenceMode.InnerProperty )]
		[LocalizedDescription("LD_WebScheduleViewBase_P_PrevButtonImage")]
		[LocalizedCategory("LC_Appearance")]
		[TypeConverter(typeof(ExpandableObjectConverter))]
		public Image PrevButtonImage
		{
			get 
			{
				Image i = GetSubObject(WebScheduleViewBase.PrevButtonImageId) as Image;
				if ( i == null )
				{
					i = new Image( null, this.IsTrackingViewState );

					if (this.Section508Compliant)
					{
						string altPrev = SR.GetString("LD_PrevButtonImage_P_AlternateTextDefault");
						if (altPrev != null)
							i.DefaultAlternateText = altPrev.Replace("{0}", "");
					}

					this.SetSubObject( WebScheduleViewBase.PrevButtonImageId, i );
				}
				return i;
			}
		}

		/// <summary>
		/// Returns true if the image should be serialized.
		/// </summary>
		/// <returns></returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected bool ShouldSerializePrevButtonImage()
		{
			Image i = GetSubObject(WebScheduleViewBase.PrevButtonImageId) as Image;
			return i != null && i.ShouldSerialize();
		}

		/// <summary>
		/// Resets the image to default.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetPrevButtonImage()
		{
			Image i = GetSubObject(WebScheduleViewBase.PrevButtonImageId) as Image;
			if ( i == null )
				return;
			i.Reset();
			this.UpdateDesigner( PrevButtonImageId );
		}

		/// <summary>
		/// Image which is shown in the corner of the activity. The image default is a small envelope. 
		/// </summary>
		[LocalizedDescription("LD_WebScheduleViewBase_P_ReminderImage")]
		[LocalizedCategory("LC_Appearance")]
		[PersistenceMode( PersistenceMode.InnerProperty )]
		[TypeConverter(typeof(ExpandableObjectConverter))]
		public virtual Image ReminderImage
		{
			get 
			{
				Image i = GetSubObject(WebScheduleViewBase.ReminderImageId) as Image;
				if ( i == null )
				{
					i = new Image( null, this.IsTrackingViewState );
					i.DefaultAlternateText = SR.GetString("LD_ReminderImage_P_AlternateTextDefault");
					this.SetSubObject( WebScheduleViewBase.ReminderImageId, i );
				}
				return i;
			}
		}

		/// <summary>
		/// Returns true if the image should be serialized.
		/// </summary>
		/// <returns></returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected bool ShouldSerializeReminderImage()
		{
			Image i = GetSubObject(WebScheduleViewBase.ReminderImageId) as Image;
			return i != null  && i.ShouldSerialize();
		}

		/// <summary>
		/// Resets the image to default.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetReminderImage()
		{
			Image i = GetSubObject(WebScheduleViewBase.ReminderImageId) as Image;
			if ( i == null )
				return;
			i.Reset();
			this.UpdateDesigner( ReminderImageId );
		}

		/// <summary>
		/// Image for the recurring activity. Shown in the corner of the activity. 
		/// </summary>
		[LocalizedDescription("LD_WebScheduleViewBase_P_RecurrenceImage")]
		[LocalizedCategory("LC_Appearance")]
		[PersistenceMode( PersistenceMode.InnerProperty )]
		[TypeConverter(typeof(ExpandableObjectConverter))]
		public virtual Image RecurrenceImage
		{
			get 
			{
				Image i = GetSubObject(WebScheduleViewBase.RecurrenceImageId) as Image;
				if ( i == null )
				{
					i = new Image( null, this.IsTrackingViewState );
					i.DefaultAlternateText = SR.GetString("LD_RecurrenceImage_P_AlternateTextDefault");
					this.SetSubObject( WebScheduleViewBase.RecurrenceImageId, i );
				}
				return i;
			}
		}

		/// <summary>
		/// Returns true if the RecurrenceImage should be serialized.
		/// </summary>
		/// <returns></returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected bool ShouldSerializeRecurrenceImage()
		{
			Image i = GetSubObject(WebScheduleViewBase.RecurrenceImageId) as Image;
			return i != null  && i.ShouldSerialize();
		}

		/// <summary>
		/// Resets to default.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetRecurrenceImage()
		{
			Image i = GetSubObject(WebScheduleViewBase.RecurrenceImageId) as Image;
			if ( i == null )
				return;
			i.Reset();
			this.UpdateDesigner( RecurrenceImageId );
		}

		/// <summary>
		/// Image for the activity variance. Shown in the corner of the activity.
		/// </summary>
		[LocalizedDescription("LD_WebScheduleViewBase_P_VarianceImage")]
		[LocalizedCategory("LC_Appearance")]
		[TypeConverter(typeof(ExpandableObjectConverter))]
		[PersistenceMode( PersistenceMode.InnerProperty )]
		public virtual Image VarianceImage
		{
			get 
			{
				Image i = GetSubObject(WebScheduleViewBase.VarianceImageId) as Image;
				if ( i == null )
				{
					i = new Image( null, this.IsTrackingViewState );
					i.DefaultAlternateText = SR.GetString("LD_VarianceImage_P_AlternateTextDefault");
					this.SetSubObject( WebScheduleViewBase.VarianceImageId, i );
				}
				return i;
			}
		}

		/// <summary>
		/// Returns true if the image should be serialized.
		/// </summary>
		/// <returns></returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected bool ShouldSerializeVarianceImage()
		{
			Image i = GetSubObject(WebScheduleViewBase.VarianceImageId) as Image;
			return i != null  && i.ShouldSerialize();
		}

		/// <summary>
		/// Resets to default.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetVarianceImage()
		{
			Image i = GetSubObject(WebScheduleViewBase.VarianceImageId) as Image;
			if ( i == null )
				return;
			i.Reset();
			this.UpdateDesigner( VarianceImageId );
		}

		/// <summary>
		/// Client side rate of animation between the prev and the new display range.
		/// The rate is vary from None to 5 (very fast). 
		/// </summary>
		[PersistenceMode( PersistenceMode.Attribute )]
		[DefaultValue( AnimationRate.None )]
		[LocalizedDescription("LD_WebScheduleViewBase_P_NavigationAnimation")]
		[LocalizedCategory("LC_Behavior")]
		public AnimationRate NavigationAnimation
		{
			get
			{
				AnimationRate r = (AnimationRate)GetValue(NavigationAnimationId, AnimationRate.None);
				if ( Client.IsFirefox || Client.IsSafari )
					r = AnimationRate.None;
				return r;
			}
			set { SetValue(NavigationAnimationId, value); }
		}

		/// <summary>
		/// Indicates whether the control generates 508 client script.  Default is false.  <a href="UG_Extensions.html#SEC508">508 Guidelines</a>
		/// </summary>
		[PersistenceMode(PersistenceMode.Attribute), DefaultValue(DefaultSection508)]
		[LocalizedDescription("LD_WebScheduleViewBase_P_Section508")]
		[LocalizedCategory("LC_Behavior")]
		public virtual bool Section508Compliant
		{
			get { return GetValue(Section508Id, DefaultSection508); }
			set { SetValue(Section508Id, value); }
		}

		/// <summary>
		/// Indicates whether keyboard events should be trapped and processed to perform 
		/// some default actions associated with these keyboard events. This property 
		/// should not be used when running the grid in 508 mode because of possible 
		/// conflicts between 508 layout chages and 'implicit' and custom navigation behaviors.
		/// </summary>
		[PersistenceMode(PersistenceMode.Attribute), DefaultValue(DefaultEnableKeyboardNavigation)]
		[LocalizedDescription("LD_WebScheduleViewBase_P_EnableKeyboardNavigation")]
		[LocalizedCategory("LC_Behavior")]
		public virtual bool EnableKeyboardNavigation
		{
			get { return GetValue(EnableKeyboardNavigationId, DefaultEnableKeyboardNavigation); }
			set { SetValue(EnableKeyboardNavigationId, value); }
		}

		/// <summary>
		/// Culture info, which defines date formatting in the control and client script.
		/// If not set, the culture info of the info object is applicable.
		/// </summary>
		[LocalizedDescription("LD_WebScheduleViewBase_P_CultureInfo")]
		[LocalizedCategory("LC_Appearance")]
		[Editor( typeof( System.Drawing.Design.UITypeEditor ), typeof(CultureInfoConverter) )]
		public CultureInfo CultureInfo
		{
			get
			{
				if ( this.cultureInfo == null && this.cultureInfoChanged )
				{
					this.cultureInfoChanged = false;
					string str = GetValue( WebScheduleViewBase.CultureInfoId, DefaultCultureInfoName );
					cultureInfo = null;
					if ( str.Length  > 0 )
						try
						{
							cultureInfo = new CultureInfo( str );
						}
						catch(ArgumentException)
						{
						}
				}
				return cultureInfo;
			}
			set
			{
				if ( value != null )
				{
					if ( value.IsNeutralCulture )
						throw new ArgumentException(SR.GetString("LE_WebScheduleViewBase_NoNeutralCultureInfo"));
					if ( IsDesignMode && value.EnglishName.StartsWith( "Invariant" ) )
						value = null;
				}
				this.cultureInfoChanged = true;
				this.cultureInfo = value;
				string str = null;
				if ( value != null )
					str = value.Name;
				SetValue( WebScheduleViewBase.CultureInfoId, str );
			}
		}
		/// <summary>
		/// Determines if the CultureInfo property should be serialized.
		/// </summary>
		/// <returns></returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected bool ShouldSerializeCultureInfo( )
		{
			return GetValue( WebScheduleViewBase.CultureInfoId, DefaultCultureInfoName ).Length  > 0;
		}
		/// <summary>
		/// Resets the Culture to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetCultureInfo( )
		{
			CultureInfo = null;
		}

#endregion //ModelProperty

#region Methods
		/// <summary>
		/// Hides the browser target. If running under client appearance mode it uses the BrowserTarget
		/// property from StyleLibrary.ini file.
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable( EditorBrowsableState.Never )]
		public override Infragistics.WebUI.WebControls.BrowserTarget BrowserTarget
		{
			get { return base.BrowserTarget; }
			set { base.BrowserTarget = value; }
		}
		/// <summary>
		/// Hides the StyleSheetDirectory property. The StyleSheetDirectory is obsolete in this version
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable( EditorBrowsableState.Never )]
		public string StyleSheetDirectory
		{
			get { return base.StyleSheetDirectory; }
			set { base.StyleSheetDirectory = value; }
		}
		/// <summary>
		/// Gets the resolved CultureInfo instance.
		/// </summary>
		/// <returns></returns>
		[Browsable(false), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public CultureInfo CultureInfoResolved
		{
			get
			{
				CultureInfo res = CultureInfo;
				if ( res != null )
					return res;
				if ( this.webScheduleInfo != null )
					return this.webScheduleInfo.CultureInfoResolved;
				return System.Threading.Thread.CurrentThread.CurrentCulture;
			}
		}

		/// <summary>
		/// EnableAutoActivityDialogResolved
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool EnableAutoActivityDialogResolved
		{
			get
			{
				if ( !this.EnableAutoActivityDialog )
					return false;
				if ( this.webScheduleInfo.LoggedOnUserName != null && this.webScheduleInfo.LoggedOnUserName .Length  > 0 && this.webScheduleInfo.LoggedOnUserName != this.webScheduleInfo.ActiveResourceName )
					return false;
				return true;
			}
		}

		/// <summary>
		/// Creates the control sub objects like NextButtonImage, NavigationButtonStyle, ResourceButton style etc.
		/// </summary>
		/// <param name="id">The member id </param>
		/// <returns></returns>
		protected override IStateManager CreateSubObject( string id )
		{
			if ( id == WebScheduleViewBase.NavigationButtonStyleId )
			{
				return this.NavigationButtonStyle;
			}
			if ( id == WebScheduleViewBase.AppointmentStyleId )
			{
				return this.AppointmentStyle;
			}
			if ( id == WebScheduleViewBase.SelectedAppointmentStyleId )
			{
				return this.SelectedAppointmentStyle;
			}
			if ( id == WebScheduleViewBase.PrevButtonImageId )
			{
				return this.PrevButtonImage;
			}
			if ( id == WebScheduleViewBase.NextButtonImageId )
			{
				return this.NextButtonImage;
			}
			if ( id == WebScheduleViewBase.ReminderImageId )
			{
				return this.ReminderImage;
			}
			if ( id == WebScheduleViewBase.FadedAppointmentStyleId )
			{
				return this.FadedAppointmentStyle;
			}
			if ( id == WebScheduleViewBase.ResourceButtonActiveStyleId )
			{
				return this.ResourceButtonActiveStyle;
			}
			if ( id == WebScheduleViewBase.ResourceButtonStyleId )
			{
				return this.ResourceButtonStyle;
			}
			if ( id == WebScheduleViewBase.RecurrenceImageId )
			{
				return this.RecurrenceImage;
			}
			if ( id == WebScheduleViewBase.VarianceImageId )
			{
				return this.VarianceImage;
			}
			return base.CreateSubObject( id );
		}

		/// <summary>
		/// Initializes the pattern for the time display based on the incoming format from the enumerator
		/// </summary>
		/// <param name="format"></param>
		internal void InitTimePattern(TimeDisplayFormat format)
		{
			if ( format == TimeDisplayFormat.Default && this.WebScheduleInfo != null)
				format = this.WebScheduleInfo.TimeDisplayFormat;

			CultureInfo ci = this.CultureInfoResolved;
			timePattern = ci.DateTimeFormat.ShortTimePattern;
			if ( timePattern == null || timePattern.Length < 1 )
			{
				timePattern = "h:mmtt";
			}
			else
			{
				timePattern = timePattern.Replace(" ","");
			}
			if ( format != TimeDisplayFormat.Default && timePattern.IndexOf( "H" ) < 0 == ( format == TimeDisplayFormat.Time24Hour ) )
			{
				if ( format == TimeDisplayFormat.Time24Hour )
				{
					timePattern = timePattern.Replace( "t", "" ).Replace( "h", "H" ).Trim();
				}
				else
				{
					timePattern = timePattern.Replace( "H", "h" );
					if ( timePattern.IndexOf( "t" ) < 0 )
						timePattern += "tt";
				}
			}
			timePatternToLower = timePattern.IndexOf( "H" ) < 0;
		}

		/// <summary>
		/// Writes image to the html stream
		/// </summary>
		/// <param name="html"></param>
		/// <param name="type"></param>
		/// <returns></returns>
		internal bool WriteImage( HtmlTextWriter html, ImageTypes type )
		{
			Image cell = null;
			switch ( type )
			{
				case ImageTypes.Reminder:
					cell = this.ReminderImage;
					break;
				case ImageTypes.PrevButton:
					cell = this.PrevButtonImage;
					break;
				case ImageTypes.NextButton:
					cell = this.NextButtonImage;
					break;
				case ImageTypes.Recurrence:
					cell = this.RecurrenceImage;
					break;
				case ImageTypes.Variance:
					cell = this.VarianceImage;
					break;
			}
			string path = this.fixedImageNames == null ? null : this.fixedImageNames[(int)type];
			bool copyPath = path != null;
			if ( !copyPath )
			{
				path = ImagePath( cell, type );
				if ( this.fixedImageNames != null )
					this.fixedImageNames [(int)type] = path;
			}
			if ( path == null )
				return false;
			if ( this.IsDesignMode )
			{
				Image altered = new Image();
				altered.Height = cell.Height;
				altered.Width = cell.Width;
				altered.AlternateText = cell.AlternateText;
				cell = altered;
			}
			if ( !copyPath )
				cell.Url = path;
			cell.Render( html );
			return true;
		}

		/// <summary>
		/// Gets a client side image path
		/// </summary>
		/// <param name="img"></param>
		/// <param name="type"></param>
		/// <returns></returns>
		private string ImagePath(Image img, ImageTypes type)
		{
			if (img == null)
				return null;
			string dpath = img.Url;

			if (dpath == null || dpath.Length == 0)
			{
				switch ( type )
				{
					case ImageTypes.Reminder:
						dpath = DefaultReminderImageUrl;
						if ( this.WebAgent.EnableAppStylingResolved )
							dpath = DefaultReminderImageActualUrl;
						break;
					case ImageTypes.PrevButton:
						dpath = DefaultPrevButtonImageUrl;
						if ( this.WebAgent.EnableAppStylingResolved )
							dpath = DefaultPrevButtonImageActualUrl;
						break;
					case ImageTypes.NextButton:
						dpath = DefaultNextButtonImageUrl;
						if ( this.WebAgent.EnableAppStylingResolved )
							dpath = DefaultNextButtonImageActualUrl;
						break;
					case ImageTypes.Recurrence:
						dpath = DefaultRecurrenceImageUrl;
						if ( this.WebAgent.EnableAppStylingResolved )
							dpath = DefaultRecurrenceImageActualUrl;
						break;
					case ImageTypes.Variance:
						dpath = DefaultVarianceImageUrl;
						if ( this.WebAgent.EnableAppStylingResolved )
							dpath = DefaultVarianceImageActualUrl;
						break;
				}
			}
			int len = dpath == null ? 0 : dpath.Length;
			if ( len < 3 )
				return null;

			if ( dpath[0] == '[' && dpath[len - 1] == ']' )
				dpath = string.Format( "{0}{1}", "Infragistics.WebUI.WebSchedule.Images.", dpath.Substring( 1, len - 2 ) );

			if ( dpath.StartsWith( "Infragistics.WebUI.WebSchedule.Images." ) )
			{
				if ( Page != null )
					return Infragistics.WebUI.Shared.Util.ClientScript.GetWebResourceUrl( Page, GetType(), dpath );
				else
					return string.Empty;
			}

			return WebAgent.ResolveImageUrl( dpath );
		}

		/// <summary>
		/// Sets a less than 508 compliant browser, the background image style property
		/// </summary>
		/// <param name="html"></param>
		/// <param name="style"></param>
		/// <param name="type"></param>
		internal void WriteEmbeddedBackImage(HtmlTextWriter html, Style style, ImageCssTypes type)
		{
			// don't override a user-defined background image
			//
			if (style.BackgroundImage.Length > 0 ||
				style.CssClass.Length > 0 ||
				style.CustomRules.ToLower().IndexOf("background") >= 0 ||
				this.Page == null ||
				this.StyleSheetFileName.Length > 0 )
				return;

			string dpath = null;
			switch (type)
			{
				case ImageCssTypes.MonthHeader:
					dpath = "Infragistics.WebUI.WebSchedule.Images.MonthHeaderCaption_bg.png";
					break;
				case ImageCssTypes.TodayHeader:
					dpath = "Infragistics.WebUI.WebSchedule.Images.TodayHeader_bg.png";
					break;
			}
			if (dpath == null)
				return;

			dpath = Infragistics.WebUI.Shared.Util.ClientScript.GetWebResourceUrl( Page, GetType(), dpath );
			html.AddStyleAttribute( "background-image", string.Format( "url({0})", dpath ) );
		}
#endregion //Methods

		/// <summary>
		/// Releases the resources, including the license.
		/// </summary>
		public override void Dispose()
		{
			if ( this.license != null )
				this.license.Dispose();
			this.license = null;
			base.Dispose();
		}

		/// <summary>
		/// Adds the style link tag linking client style sheet to the page.
		/// </summary>
		private void AddStyleLinkTag()
		{
			if (this.Page == null)
				return;

			// 4.3 Legacy Support
			if (!this.WebAgent.EnableAppStylingResolved)
			{
				string path = this.StyleSheetFileName;
				string res = null;
				if ( !this.IsDesignMode )
				{
					res = GetResourceCss( path );
					if (res != null)
						path = Infragistics.WebUI.Shared.Util.ClientScript.GetWebResourceUrl(Page, GetControlType(), res );
				}
				bool fnull = path == null || path.Length == 0;
				if ( res == null && !fnull && path[0] != '.' )
				{
					if ( path.IndexOf( '\\' ) >= 0 ) path = path.Replace( '\\', '/' );
					string[] split = path.Split( '/' );
					string css = split[split.Length - 1];
					string dir = path.Replace( css, "" );


					if ( css.Length > 1 )
					{
						path = Infragistics.WebUI.Shared.Util.ClientScript.ResolveCSSDirectory( dir, this ) + css;
					}
				}

				if ( !fnull )
					this.WebAgent.AddCssLink(path, true);
			}
		}

		/// <summary>
		/// Initializes the styles.
		/// </summary>
		protected override void InitializeStyles()
		{
			if ( !this.WebAgent.EnableAppStylingResolved && this.WebAgent.IsDesignMode )
			{
				this.InitializeStyle( WebScheduleViewBase.AppointmentStyleId, this.AppointmentStyle );
				this.InitializeStyle( WebScheduleViewBase.SelectedAppointmentStyleId, this.SelectedAppointmentStyle );
				this.InitializeStyle( WebScheduleViewBase.FadedAppointmentStyleId, this.FadedAppointmentStyle );
				this.InitializeStyle( WebScheduleViewBase.NavigationButtonStyleId, this.NavigationButtonStyle );
				this.InitializeStyle( WebScheduleViewBase.ResourceButtonActiveStyleId, this.ResourceButtonActiveStyle );
				this.InitializeStyle( WebScheduleViewBase.ResourceButtonStyleId, this.ResourceButtonStyle );
			}

			base.InitializeStyles();
			this.WebScheduleInfo.PrioritizeCss();
		}

		#region StyleSetPath
		[LocalizedDescription("LD_StyleSetPath")]
		[LocalizedCategory("LC_AppStyling")]
		public override string StyleSetPath
		{
			get
			{
				if (this.WebAgent.EnableAppStylingResolved)
					return base.StyleSetPath;
				return this.GetValue("StyleSetPath", defaultStyleSheetFileName);
			}
			set { base.StyleSetPath = value; }
		}
		#endregion //StyleSetPath

		protected override void LoadViewState(object savedState)
		{
			string webScheduleInfoId = this.WebScheduleInfoID;
			base.LoadViewState(savedState);
			if (webScheduleInfoId != this.WebScheduleInfoID) // if different force assignment
				this.WebScheduleInfoID = this.WebScheduleInfoID;
		}
		
		#region Consts and Variables
		//Fixed Images
		private string[]		fixedImageNames;
		private	bool			preLoadHit = false;

		
		//Time pattern
		internal string	timePattern;
		internal bool	timePatternToLower			= true;
		
		private UltraLicense license;

		internal WebScheduleInfo	webScheduleInfo;
		private CultureInfo  cultureInfo;
		private bool webScheduleInfoWasSet;

		private bool cultureInfoChanged = true;

		private const string WebScheduleInfoIDId				= "WebScheduleInfoID";
		private const string CaptionHeaderVisibleId				= "CaptionHeaderVisible";
		private const string EnableAutoActivityDialogId				= "EnableAutoActivityDialog";
		private const string NavigationButtonsVisibleId			= "NavigationButtonsVisible";
		private const string CultureInfoId						= "CultureInfo";
		private const string NextButtonImageId					= "NextButtonImage";
		private const string PrevButtonImageId					= "PrevButtonImage";
		private const string ReminderImageId					= "ReminderImage";
		internal  const string CaptionFormatStringId			= "CaptionFormatString";
		internal  const string AppointmentFormatStringId		= "AppointmentFormatString";
		internal  const string AppointmentTooltipFormatStringId = "AppointmentTooltipFormatString";
		private const string RecurrenceImageId					= "RecurrenceImage";

		internal  const string NavigationAnimationId			= "NavigationAnimation";
		private const string VarianceImageId					= "VarianceImage";

		private const string Section508Id						= "Section508";

		private const string EnableKeyboardNavigationId			= "EnableKeyboardNavigation";

		private const bool DefaultEnableAutoActivityDialog		= true;
		private const bool DefaultCaptionHeaderVisible			= true;
		private const bool DefaultNavigationButtonsVisible		= true;
		private const string DefaultCultureInfoName				= "";

		private const bool DefaultSection508 = false;
		private const bool DefaultEnableKeyboardNavigation = false;

		private const string DefaultNextButtonImageUrl			= "Infragistics.WebUI.WebSchedule.Images.ig_sched_next.gif";
		private const string DefaultPrevButtonImageUrl			= "Infragistics.WebUI.WebSchedule.Images.ig_sched_prev.gif";
		private const string DefaultReminderImageUrl			= "Infragistics.WebUI.WebSchedule.Images.ig_sched_reminder.gif";

		private const string DefaultNextButtonImageActualUrl		= "ig_sched_next.gif";
		private const string DefaultPrevButtonImageActualUrl		= "ig_sched_prev.gif";
		private const string DefaultReminderImageActualUrl			= "ig_sched_reminder.gif";

		private const string DefaultRecurrenceImageUrl			= "Infragistics.WebUI.WebSchedule.Images.ig_sched_recurrence.gif";
		private const string DefaultVarianceImageUrl			= "Infragistics.WebUI.WebSchedule.Images.ig_sched_variance.gif";

		private const string DefaultRecurrenceImageActualUrl		= "ig_sched_recurrence.gif";
		private const string DefaultVarianceImageActualUrl		= "ig_sched_variance.gif";

		internal const string DefaultAppointmentTooltipFormatString  = "<START_DATE_TIME> - <END_DATE_TIME><NEW_LINE><SUBJECT><NEW_LINE>(<LOCATION>)";

		private const string NavigationButtonStyleId			= "NavigationButtonStyle";
		private const string AppointmentStyleId					= "AppointmentStyle";
		private const string SelectedAppointmentStyleId			= "SelectedAppointmentStyle";

		private const string FadedAppointmentStyleId			= "FadedAppointmentStyle";
		private const string ResourceButtonStyleId				= "ResourceButtonStyle";
		private const string ResourceButtonActiveStyleId		= "ResourceButtonActiveStyle";
		#endregion Consts and Variables
	}
}
