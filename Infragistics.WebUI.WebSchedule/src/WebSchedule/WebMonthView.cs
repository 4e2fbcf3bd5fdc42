using System; 
using System.Collections;
using System.ComponentModel; 
using System.ComponentModel.Design; 
using System.Drawing; 
using System.IO;
using System.Text;
using System.Web; 
using System.Web.UI; 
using System.Web.UI.WebControls; 
using System.Xml; 

using Infragistics.WebUI.Shared;
using Infragistics.WebUI.Shared.Render;
using Style = Infragistics.WebUI.Shared.Style;


namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	///		Represents a month view of a <see cref="WebSchedule"/>.
	/// </summary>
	[ParseChildren(true)]
	[DefaultProperty("WebScheduleInfoID")]
	[DefaultEvent("")]
	[LicenseProvider(typeof(UltraLicenseProvider)), UltraLicense( "WebMonthView" )] 
    [ToolboxData("<{0}:WebMonthView runat='server'></{0}:WebMonthView>")]
	[Designer("Infragistics.WebUI.WebSchedule.Design.WebMonthViewDesigner,Infragistics.WebUI.WebSchedule.v10.3.Design, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb")]
	public class WebMonthView : DayOrientedScheduleView, ISmartCallbackRender
	{
		private bool preRenderCalled = false;
		private const string DefaultJavaScriptFileName = @""; 
		private const string DefaultStyleSheetFileName = @"";
		private const string DayOfWeekHeaderFormatId = @"DayOfWeekHeaderFormat";
		private const string DayOfWeekHeadersVisibleId = @"DayOfWeekHeadersVisible";
		private const string WeekNumbersVisibleId = @"WeekNumbersVisible";
		private const string FirstVisibleDayId = @"FirstVisibleDay";
		private const string WeekendDisplayFormatId = @"WeekendDisplayFormat";
		private const string CurrentMonthId = @"CurrentMonthId";
		private const string FirstDayHeaderFormatStringId = @"FirstDayHeaderFormatString";
		internal string cachedFirstDayNumberFmtStr = null;

		private const string DocTypeId = @"DocType";
		private const string MultiDayEventFromArrowCaptionId = @"MDEFACDV9.2"; 
		private const string MultiDayEventToArrowCaptionId = @"MDETACDV9.2";
		internal const string			ClientAttrID					= "uie";									// Attribute identifier for client side.
		internal const string			ClientDateID					= "date";									// Attribute identifier for client side.

		internal const string			ClientButtonNext				= "NEXT";									// Attribute value for client side.
		internal const string			ClientButtonPrev				= "PREV";									// Attribute value for client side.
		internal const string			ClientDay						= "DAY";									// Attribute value for client side.
		internal const string			ClientCompressedDay				= "COMPDAY";								// Attribute value for client side.
		internal const string			ClientDayHeader					= "DAYHEADER";								// Attribute value for client side.
		internal const string			ClientComprressedDayHeader		= "COMPDAYHEADER";							// Attribute value for client side.
		internal const string			ClientDayHeaders				= "DAYHEADERS";								// Attribute value for client side.
		internal const string			ApptArea				= "APPTAREA";								// Attribute value for client side.

		const string DefaultAppointmentFormatString											= @"<START_DATE_TIME>&nbsp;<REMINDER_IMAGE>&nbsp;<RECURRENCE_IMAGE>&nbsp;<VARIANCE_IMAGE>&nbsp;<SUBJECT> (<LOCATION>)";  

		private const string MonthStyleId				        = @"MonthStyle";
		private const string MonthDayOfWeekHeaderStyleId		= @"MonthDayOfWeekHeaderStyle";
		private const string CompressedDayStyleId				= @"CompressedDayStyle";
		private const string OtherCompressedDayStyleId				= @"OtherCompressedDayStyle";
		private const string OtherMonthDayStyleId				= @"OtherMonthDayStyle";
		private const string OtherMonthDayHeaderStyleId			= @"OtherMonthDayHeaderStyle";
		private const string WeekNumberStyleId					= @"WeekNumberStyle";
		private const string NavigationButtonNextStyleId		= @"NavigationButtonNextStyle";
		private const string NavigationButtonPrevStyleId		= @"NavigationButtonPrevStyle";
		
		internal SmartDate _currentMonth = null;
		internal bool _currentMonthInitialized = false;

		internal bool _scheduleInfoInitialized = false;

		private DayNameFormat defaultDayOfWeekHeaderFormat				=	DayNameFormat.Short;
		private bool		  defaultDayOfWeekHeadersVisible			=	true;
		private bool		  defaultWeekNumbersVisible					=	true;

		private DocType		  defaultDocType							=    DocType.NotSet;
		private WeekendDisplayFormat defaultWeekendDisplayFormat		=    WeekendDisplayFormat.Compressed;

		/// <summary>
		/// Construct WebMonthView.
		/// </summary>
		public WebMonthView()
		{   
			this.clientScriptRegisterKey		= "ig_webmonthview";
			this.defaultJavaScriptFileName		= WebMonthView.DefaultJavaScriptFileName;
			this.defaultStyleSheetFileName		= WebMonthView.DefaultStyleSheetFileName;
			this.styleInfoName					= AppStyling.StyleInfoNames.WebMonthView;
            this.javaScriptFile					= "ig_webmonthview.js";
            this.resourceJavaScript				= "Infragistics.WebUI.WebSchedule.js.ig_webmonthview.js";            
		}


		/// <summary>
		/// Initializes the styles for this view.
		/// </summary>
		protected override void InitializeStyles()
		{
			if ( !this.WebAgent.EnableAppStylingResolved && this.WebAgent.IsDesignMode )
			{
				this.InitializeStyle( MonthStyleId, this.MonthStyle );
				this.InitializeStyle( MonthDayOfWeekHeaderStyleId, this.MonthDayOfWeekHeaderStyle );
				this.InitializeStyle( WeekNumberStyleId, this.WeekNumberStyle );
				this.InitializeStyle( OtherMonthDayHeaderStyleId, this.OtherMonthDayHeaderStyle );
				this.InitializeStyle( OtherMonthDayStyleId, this.OtherMonthDayStyle );
				this.InitializeStyle( MonthDayOfWeekHeaderStyleId, this.MonthDayOfWeekHeaderStyle );
			}

			base.InitializeStyles();
		}


		protected override void OnInit(EventArgs e)
		{
			if (this.GetType().IsAssignableFrom(typeof(WebMonthView)))
				this.WebScheduleInfoConnected += new WebScheduleInfoConnectedEventHandler(WebMonthView_OnWebScheduleInfoConnected);
			
			base.OnInit (e);
		}


		/// <summary>
		/// Returns a newly constructed StateManager object with the specified identifier.
		/// </summary>
		/// <param name="id">The identifier to use for this</param>
		/// <returns>Returns a StateManager object corresponding to the specified ID</returns>
		protected override IStateManager CreateSubObject(string id)
		{
			if (id == WebMonthView.MonthStyleId)
				return this.MonthStyle;
			else if (id == WebMonthView.MonthDayOfWeekHeaderStyleId)
				return this.MonthDayOfWeekHeaderStyle;
			else if (id == WebMonthView.OtherMonthDayStyleId)
				return this.OtherMonthDayStyle;
			else if (id == WebMonthView.OtherCompressedDayStyleId)
				return this.OtherCompressedDayStyle;
			else if (id == WebMonthView.NavigationButtonNextStyleId)
				return this.NavigationButtonNextStyle;
			else if (id == WebMonthView.NavigationButtonPrevStyleId)
				return this.NavigationButtonPrevStyle;
			else if (id == WebMonthView.CompressedDayStyleId)
				return this.CompressedDayStyle;
			else if (id == WebMonthView.OtherMonthDayHeaderStyleId)
				return this.OtherMonthDayHeaderStyle;
			else if (id == WebMonthView.WeekNumberStyleId)
				return this.WeekNumberStyle;
			else
				return base.CreateSubObject(id);
		}
		
		/// <summary>
		/// Gets the prefix for child controls keys.
		/// </summary>
		protected override string ControlPrefix
		{
			get
			{
				return "igmv_";
			}
		}


		/// <summary>
		/// Gets the default size of the ScheduleView traits.
		/// </summary>
		protected override Size PreferredSize
		{
			get
			{
				return new Size(500, 500);
			}
		}


		/// <summary>
		/// Gets or sets custom format string for the first day of month label in the calendar day cells.
		/// </summary>
		[ PersistenceMode( PersistenceMode.Attribute ) ]		
		[ DefaultValue( "" ) ] 
		[ LocalizedCategory( "LC_Appearance" ) ]
		[ LocalizedDescription("LD_WebMonthView_P_FirstDayHeaderFormatString") ]
		public string FirstDayHeaderFormatString
		{
			get
			{
				return base.GetValue(FirstDayHeaderFormatStringId, "");
			}
			set
			{
				base.SetValue(FirstDayHeaderFormatStringId, value);
			}
		}

		
		/// <summary>
		/// Gets/sets the WebScheduleInfo control ID that this view is connected to.
		/// </summary>
		public override WebScheduleInfo WebScheduleInfo
		{
			set
			{
				if( this._scheduleInfoInitialized && webScheduleInfo != null && value != null )
				{
					this.WebScheduleInfo.InternalActiveDayChanged -= new ActiveDayChangedEventHandler(this.WebMonthView_OnActiveDayChanged);
					value.InternalActiveDayChanged += new ActiveDayChangedEventHandler(this.WebMonthView_OnActiveDayChanged);
					base.WebScheduleInfo = value;
					this.CalculateCurrentMonth();
				}
				else
					base.WebScheduleInfo = value;
			}
		}


		/// <summary>
		/// Gets/sets the name of the stylesheet to use.  If no stylesheet is set the control will 
		/// use the stylesheet defined by the WebSchedule control.
		/// </summary>
		[ DefaultValue( "" ) ]
		public override string StyleSheetFileName
		{
			get
			{
				string s = base.StyleSheetFileName;
				return s == null ? "" : s;
			}
			set
			{
				base.StyleSheetFileName = value;
			}
		}


		/// <summary>
		/// Gets/sets the filename of the client script file to use.
		/// By default this is an empty string.
		/// </summary>
		[ DefaultValue( WebMonthView.DefaultJavaScriptFileName ) ]
		public override string JavaScriptFileName
		{
			get
			{
				return base.JavaScriptFileName;
			}
			set
			{
				base.JavaScriptFileName = value;
			}
		}


		/// <summary>
		/// Raises when the Schedule View post back the event.
		/// </summary>
		/// <param name="eventArgument">The post back event argument.</param>
		protected override void OnRaisePostBackEvent(string eventArgument)
		{			
			base.OnRaisePostBackEvent(eventArgument);
		}

		/// <summary>
		/// Initializes the WebSchedule properties.
		/// </summary>
		/// <param name="xmlNode">The state serialized in an xml node.</param>
		/// <param name="targetObject">The web schedule info.</param>
		/// <param name="eventList">List of events.</param>
		protected override void OnLoadPostControlState(System.Xml.XmlNode xmlNode, object targetObject, ArrayList eventList)
		{
			if ("ControlState".Equals(xmlNode.Name))
			{
				if (xmlNode.Attributes["CurrentMonth"] != null)		
				{	
					XmlAttribute attribute	= xmlNode.Attributes["CurrentMonth"];			
					string		 attrValue	= HttpUtility.UrlDecode(attribute.Value, Encoding.UTF7);

					string		 date_str	= attrValue;				
					string[]	 d;
					
					d = date_str.Split(':');

					this._currentMonth = new SmartDate(int.Parse(d[0]), int.Parse(d[1]), int.Parse(d[2]));					
					this._currentMonthInitialized = true;					
				}				
			}
		}

		/// <summary>
		/// Creates the render object which is responsible for rendering the within the WebMonthView.
		/// </summary>
		protected override Infragistics.WebUI.WebControls.SmartRenderer CreateRenderer()
		{			
			return new WebMonthViewRenderer( this, this.WebAgent );
		}

		/// <summary>
		/// Raises the PreRender event.
		/// </summary>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected override void OnPreRender(EventArgs e)
		{				
			if( !this.IsDesignMode )
			{
				// move the initialization logic from the OnInit to here.
				this.WebScheduleInfo = this.WebScheduleInfo;
			}	
		
			this.WebScheduleInfo._scriptManagerCountrolCount++;
			this.preRenderCalled = true;

			if( this.WebScheduleInfo.IsCallBack )
			{
				return;
			}
			
			base.OnPreRender(e);
		}

        /// <summary>
        /// Create HTML code inside the WebMonthView.
        /// </summary>
        protected override void RenderContents(HtmlTextWriter writer)
		{			
			this.EnsureRenderer();
			if( this.renderer != null )
			{				
				if( this.IsDesignMode )
				{
					if ( !this.preRenderCalled )
						base.OnPreRender(new EventArgs());

					this.renderer.RenderContents( writer );
					return;
				}

				this.renderer.RenderContents( writer );
				this.WebScheduleInfo.RegisterScriptBlock(this.renderer.RenderControlScript("WebMonthView").ToString(), false, writer);

				this.renderer.RenderPostDataField( writer );
			}
		}


		/// <summary>
		/// Gets/sets the format of the day of week header items.
		/// </summary>
		[ PersistenceMode( PersistenceMode.Attribute ) ]		
		[ DefaultValue( DayNameFormat.Short ) ]
		[ LocalizedCategory( "LC_Appearance" ) ]
		[ LocalizedDescription("LD_WebMonthView_P_DayOfWeekHeaderFormat") ]
		public DayNameFormat DayOfWeekHeaderFormat
		{
			get
			{
				return (DayNameFormat)base.GetValue(
					WebMonthView.DayOfWeekHeaderFormatId, 
					this.defaultDayOfWeekHeaderFormat);
			}
			set
			{
				base.SetValue(WebMonthView.DayOfWeekHeaderFormatId, value);
			}
		}

		/// <summary>
		/// Gets/sets a boolean value specifying whether or not the day of week headers are shown.
		/// </summary>
		[ PersistenceMode( PersistenceMode.Attribute ) ]		
		[ DefaultValue( true ) ]
		[ LocalizedCategory( "LC_Appearance" ) ]
		[ LocalizedDescription("LD_WebMonthView_P_DayOfWeekHeadersVisible") ]
		public bool DayOfWeekHeadersVisible
		{
			get
			{
				return (bool)base.GetValue(
					WebMonthView.DayOfWeekHeadersVisibleId, 
					this.defaultDayOfWeekHeadersVisible);
			}
			set
			{
				base.SetValue(WebMonthView.DayOfWeekHeadersVisibleId, value);
			}
		}

		/// <summary>
		/// Gets/sets a boolean value specifying whether or not the week numbers are visible.
		/// </summary>
		[ PersistenceMode( PersistenceMode.Attribute ) ]		
		[ DefaultValue( true ) ]
		[ LocalizedCategory( "LC_Appearance" ) ]
		[ LocalizedDescription("LD_WebMonthView_P_WeekNumbersVisible") ]
		public bool WeekNumbersVisible
		{
			get
			{
				return (bool)base.GetValue(
					WebMonthView.WeekNumbersVisibleId, 
					this.defaultWeekNumbersVisible);
			}
			set
			{
				base.SetValue(WebMonthView.WeekNumbersVisibleId, value);
			}
		}


		/// <summary>
		/// Gets/sets the first day that is shown in the ScheduleView.
		/// </summary>
		internal SmartDate FirstVisibleDay
		{
			get
			{
				SmartDate value = base.GetValue(FirstVisibleDayId, SmartDate.Empty);
				if (value == SmartDate.Empty)
				{
					value = this.CalculateFirstVisibleDay(this.CurrentMonth);
				}
				return value;
			}
			set
			{
				base.SetValue(WebMonthView.FirstVisibleDayId, value);
			}
		}
		internal SmartDate CalculateFirstVisibleDay(SmartDate date)
		{
			SmartDate value = new SmartDate();
			value.Value = date.Value.Date;
			value.Day = 1;
			value = value.AddDays(-10);

			DayOfWeek firstDayOfWeek = this.WebScheduleInfo.FirstDayOfWeekResolved;

			if (firstDayOfWeek == DayOfWeek.Sunday && 
				this.WeekendDisplayFormat == WeekendDisplayFormat.Compressed)
			{
				firstDayOfWeek = DayOfWeek.Monday;
			}

			while (value.DayOfWeek != firstDayOfWeek)
			{
				value = value.AddDays(1);
			}

			return value;
		}

		internal SmartDate CurrentMonth
		{
			get
			{
				if( this._currentMonth == null )
					this._currentMonth = this.WebScheduleInfo.ConvertUtcToTimeZoneTime( this.WebScheduleInfo.ActiveDayUtc );

				return this._currentMonth; 
			}
			set { this._currentMonth = value; }
		}
		
		/// <summary>
		/// Gets/sets the way that the weekend days are shown.
		/// </summary>
		[ PersistenceMode( PersistenceMode.Attribute ) ]		
		[ DefaultValue( WeekendDisplayFormat.Compressed ) ]
		[ LocalizedCategory( "LC_Appearance" ) ]
		[ LocalizedDescription("LD_WebMonthView_P_WeekendDisplayFormat") ]
		public WeekendDisplayFormat WeekendDisplayFormat
		{
			get
			{
				return (WeekendDisplayFormat)base.GetValue(
					WebMonthView.WeekendDisplayFormatId, 
					this.defaultWeekendDisplayFormat);
			}
			set
			{
				base.SetValue(WebMonthView.WeekendDisplayFormatId, value);
			}
		}

		/// <summary>
		/// Gets/sets the custom format for the way the appointment text is displayed.
		/// </summary>
		[ LocalizedCategory( "LC_Behavior" ) ]		
		[ DefaultValue( DefaultAppointmentFormatString ) ]
		[ LocalizedDescription("LC_WebScheduleView_P_AppointmentFormatString") ]
		public string AppointmentFormatString
		{
			get { return base.GetValue( WebMonthView.AppointmentFormatStringId, WebMonthView.DefaultAppointmentFormatString ); }
			set { base.SetValue( WebMonthView.AppointmentFormatStringId, value  ); }
		}

		/// <summary>
		/// Gets/sets the custom tool tip format for the way the appointment tool tip text is displayed.
		/// </summary>
		[LocalizedDescription("LC_WebScheduleView_P_AppointmentTooltipFormatString")]
		[LocalizedCategory( "LC_Behavior" ) ]		
		[DefaultValue(DefaultAppointmentTooltipFormatString)] 
		public string AppointmentTooltipFormatString
		{
			get { return (string)base.GetValue(WebMonthView.AppointmentTooltipFormatStringId, WebMonthView.DefaultAppointmentTooltipFormatString); }
			set { base.SetValue(WebMonthView.AppointmentTooltipFormatStringId, value); }
		}

		/// <summary>
		/// Gets/sets the document type of the monthview control.
		/// </summary>
		[LocalizedCategory( "LC_Behavior" ) ]
		[DefaultValue( DocType.NotSet )]
		[ LocalizedDescription("LC_WebScheduleView_P_DocType") ]
		[Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
		public DocType DocType
		{
			get { return (DocType)base.GetValue(WebMonthView.DocTypeId, this.defaultDocType); }
			set 
			{ 
				base.SetValue(WebMonthView.DocTypeId, value);
			}		
		}

		/// <summary>
		/// Gets/sets text used as arrow caption when appointment is multiday and starts before 
		/// the first visible day of ScheduleView.
		/// </summary>
		[LocalizedDescription("LD_WebMonthView_P_MultiDayEventFromArrowCaption") ]
		[LocalizedCategory( "LC_Behavior" ) ]
		[EditorBrowsable(EditorBrowsableState.Always)] 
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Visible) ]
		public string MultiDayEventFromArrowCaption
		{
			get { return (string)base.GetValue(WebMonthView.MultiDayEventFromArrowCaptionId,""); }
			set { base.SetValue(WebMonthView.MultiDayEventFromArrowCaptionId, value); }
		}

		/// <summary>
		/// Gets/sets text used as arrow caption when multiday appointment ends after 
		/// the last visible day of scheduleview.
		/// </summary>
		[LocalizedDescription("LD_WebMonthView_P_MultiDayEventToArrowCaption") ]
		[LocalizedCategory( "LC_Behavior" ) ]
		[EditorBrowsable(EditorBrowsableState.Always)] 
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Visible) ]
		public string MultiDayEventToArrowCaption
		{
			get { return (string)base.GetValue(WebMonthView.MultiDayEventToArrowCaptionId,""); }
			set { base.SetValue(WebMonthView.MultiDayEventToArrowCaptionId, value); }
		}

		/// <summary>
		/// Calculates and returns the document type of the monthview
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public DocType ResolveDocType()
		{
			DocType docType = DocType;

			if (DocType.NotSet == docType)
			{
				docType = DocType.XHTML;
			}
			return docType;
		}

		
		/// <summary>
		/// Gets or sets a <see cref="Style"/> object associated with the element.
		/// </summary>
		[LocalizedDescription("LD_WebMonthView_P_MonthStyle") ]
		[LocalizedCategory( "LC_Appearance" ) ]
		[ PersistenceMode(PersistenceMode.InnerProperty) ]
		public Style MonthStyle
		{
			get
			{				
				Style style = this.GetSubObject(WebMonthView.MonthStyleId) as Style;
				if (style == null)
				{
					style = new Style();
					this.InitializeStyle(WebMonthView.MonthStyleId, style);
					this.SetSubObject(WebMonthView.MonthStyleId, style);
				}				
				return style;
			}
		}
		/// <summary>
		/// Tells whether the style should be serialized (used internally).
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		protected bool ShouldSerializeMonthStyle()
		{
			return Style.HasData(this.GetSubObject(WebMonthView.MonthStyleId) as Style);
		}
		
		/// <summary>
		/// Resets the style (used internally).
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public void ResetMonthStyle()
		{
			Style style = this.GetSubObject(WebMonthView.MonthStyleId) as Style;
			if (style != null)
			{
				style.Reset();				
				this.UpdateDesigner( WebMonthView.MonthStyleId );
			}
		}


		/// <summary>
		/// Gets or sets a <see cref="Style"/> object associated with the element.
		/// </summary>
		[LocalizedDescription("LD_WebMonthView_P_MonthDayOfWeekHeaderStyle") ]
		[LocalizedCategory( "LC_Appearance" ) ]
		[ PersistenceMode(PersistenceMode.InnerProperty) ]
		public Style MonthDayOfWeekHeaderStyle
		{
			get
			{				
				Style style = this.GetSubObject(WebMonthView.MonthDayOfWeekHeaderStyleId) as Style;
				if (style == null)
				{
					style = new Style();
					this.InitializeStyle(WebMonthView.MonthDayOfWeekHeaderStyleId, style);
					this.SetSubObject(WebMonthView.MonthDayOfWeekHeaderStyleId, style);
				}				
				return style;
			}
		}
		/// <summary>
		/// Tells whether the style should be serialized (used internally).
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		protected bool ShouldSerializeMonthDayOfWeekHeaderStyle()
		{
			return Style.HasData(this.GetSubObject(WebMonthView.MonthDayOfWeekHeaderStyleId) as Style);
		}

		
		/// <summary>
		/// Resets the style (used internally).
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public void ResetMonthDayOfWeekHeaderStyle()
		{
			Style style = this.GetSubObject(WebMonthView.MonthDayOfWeekHeaderStyleId) as Style;
			if (style != null)
			{
				style.Reset();				
				this.UpdateDesigner( WebMonthView.MonthDayOfWeekHeaderStyleId );
			}
		}


		/// <summary>
		/// Gets or sets a <see cref="Style"/> object associated with the element.
		/// </summary>
		[LocalizedDescription("LD_WebMonthView_P_OtherMonthDayStyle") ]
		[LocalizedCategory( "LC_Appearance" ) ]
		[ PersistenceMode(PersistenceMode.InnerProperty) ]
		public Style OtherMonthDayStyle
		{
			get
			{				
				Style style = this.GetSubObject(WebMonthView.OtherMonthDayStyleId) as Style;
				if (style == null)
				{
					style = new Style();
					this.InitializeStyle(WebMonthView.OtherMonthDayStyleId, style);
					this.SetSubObject(WebMonthView.OtherMonthDayStyleId, style);
				}				
				return style;
			}
		}

		/// <summary>
		/// Gets or sets a <see cref="Style"/> object associated with special compressed days on the weekend.
		/// </summary>
		[LocalizedDescription("LD_WebMonthView_P_CompressedDayStyle") ]
		[LocalizedCategory( "LC_Appearance" ) ]
		[ PersistenceMode(PersistenceMode.InnerProperty) ]
		public Style CompressedDayStyle
		{
			get
			{				
				Style style = this.GetSubObject(WebMonthView.CompressedDayStyleId) as Style;
				if (style == null)
				{
					style = new Style();
					this.InitializeStyle(WebMonthView.CompressedDayStyleId, style);
					this.SetSubObject(WebMonthView.CompressedDayStyleId, style);
				}				
				return style;
			}
		}

		/// <summary>
		/// Gets or sets a <see cref="Style"/> object associated with the element.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Never ), Browsable(false) ]
		public Style NavigationButtonNextStyle
		{
			get
			{				
				Style style = this.GetSubObject(WebMonthView.NavigationButtonNextStyleId) as Style;
				if (style == null)
				{
					style = new Style();
					this.InitializeStyle(WebMonthView.NavigationButtonNextStyleId, style);
					this.SetSubObject(WebMonthView.NavigationButtonNextStyleId, style);
				}				
				return style;
			}
		}

		/// <summary>
		/// Gets or sets a <see cref="Style"/> object associated with the element.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Never ), Browsable(false) ]
		public Style NavigationButtonPrevStyle
		{
			get
			{				
				Style style = this.GetSubObject(WebMonthView.NavigationButtonPrevStyleId) as Style;
				if (style == null)
				{
					style = new Style();
					this.InitializeStyle(WebMonthView.NavigationButtonPrevStyleId, style);
					this.SetSubObject(WebMonthView.NavigationButtonPrevStyleId, style);
				}				
				return style;
			}
		}


		/// <summary>
		/// Tells whether the style should be serialized (used internally).
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		protected bool ShouldSerializeNavigationButtonNextStyle()
		{
			return Style.HasData(this.GetSubObject(WebMonthView.NavigationButtonNextStyleId) as Style);
		}
		/// <summary>
		/// Tells whether the style should be serialized (used internally).
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		protected bool ShouldSerializeNavigationButtonPrevStyle()
		{
			return Style.HasData(this.GetSubObject(WebMonthView.NavigationButtonPrevStyleId) as Style);
		}
		
		/// <summary>
		/// Resets the style (used internally).
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public void ResetNavigationButtonNextStyle()
		{
			Style style = this.GetSubObject(WebMonthView.NavigationButtonNextStyleId) as Style;
			if (style != null)
			{
				style.Reset();				
				this.UpdateDesigner( WebMonthView.NavigationButtonNextStyleId );
			}
		}
		/// <summary>
		/// Resets the style (used internally).
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public void ResetNavigationButtonPrevStyle()
		{
			Style style = this.GetSubObject(WebMonthView.NavigationButtonPrevStyleId) as Style;
			if (style != null)
			{
				style.Reset();				
				this.UpdateDesigner( WebMonthView.NavigationButtonPrevStyleId );
			}
		}


		/// <summary>
		/// Gets or sets a <see cref="Style"/> object associated with the element.
		/// </summary>
		[LocalizedDescription("LD_WebMonthView_P_OtherCompressedDayStyle") ]
		[LocalizedCategory( "LC_Appearance" ) ]
		[ PersistenceMode(PersistenceMode.InnerProperty) ]
		public Style OtherCompressedDayStyle
		{
			get
			{				
				Style style = this.GetSubObject(WebMonthView.OtherCompressedDayStyleId) as Style;
				if (style == null)
				{
					style = new Style();
					this.InitializeStyle(WebMonthView.OtherCompressedDayStyleId, style);
					this.SetSubObject(WebMonthView.OtherCompressedDayStyleId, style);
				}				
				return style;
			}
		}
		/// <summary>
		/// Tells whether the style should be serialized (used internally).
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		protected bool ShouldSerializeOtherMonthDayStyle()
		{
			return Style.HasData(this.GetSubObject(WebMonthView.OtherMonthDayStyleId) as Style);
		}
		/// <summary>
		/// Tells whether the style should be serialized (used internally).
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		protected bool ShouldSerializeOtherCompressedDayStyle()
		{
			return Style.HasData(this.GetSubObject(WebMonthView.OtherCompressedDayStyleId) as Style);
		}

		/// <summary>
		/// Tells whether the style should be serialized (used internally).
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		protected bool ShouldSerializeCompressedDayStyle()
		{
			return Style.HasData(this.GetSubObject(WebMonthView.CompressedDayStyleId) as Style);
		}

		
		/// <summary>
		/// Resets the style (used internally).
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public void ResetOtherCompressedDayStyle()
		{
			Style style = this.GetSubObject(WebMonthView.OtherCompressedDayStyleId) as Style;
			if (style != null)
			{
				style.Reset();				
				this.UpdateDesigner( WebMonthView.OtherCompressedDayStyleId );
			}
		}

		/// <summary>
		/// Resets the style (used internally).
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public void ResetCompressedDayStyle()
		{
			Style style = this.GetSubObject(WebMonthView.CompressedDayStyleId) as Style;
			if (style != null)
			{
				style.Reset();				
				this.UpdateDesigner( WebMonthView.CompressedDayStyleId );
			}
		}

		
		/// <summary>
		/// Resets the style (used internally).
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public void ResetOtherMonthDayStyle()
		{
			Style style = this.GetSubObject(WebMonthView.OtherMonthDayStyleId) as Style;
			if (style != null)
			{
				style.Reset();				
				this.UpdateDesigner( WebMonthView.OtherMonthDayStyleId );
			}
		}


		/// <summary>
		/// Gets or sets a <see cref="Style"/> object associated with the element.
		/// </summary>
		[LocalizedDescription("LD_WebMonthView_P_OtherMonthDayHeaderStyle") ]
		[LocalizedCategory( "LC_Appearance" ) ]
		[ PersistenceMode(PersistenceMode.InnerProperty) ]
		public Style OtherMonthDayHeaderStyle
		{
			get
			{				
				Style style = this.GetSubObject(WebMonthView.OtherMonthDayHeaderStyleId) as Style;
				if (style == null)
				{
					style = new Style();
					this.InitializeStyle(WebMonthView.OtherMonthDayHeaderStyleId, style);
					this.SetSubObject(WebMonthView.OtherMonthDayHeaderStyleId, style);
				}				
				return style;
			}
		}
		/// <summary>
		/// Tells whether the style should be serialized (used internally).
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		protected bool ShouldSerializeOtherMonthDayHeaderStyle()
		{
			return Style.HasData(this.GetSubObject(WebMonthView.OtherMonthDayHeaderStyleId) as Style);
		}
		
		/// <summary>
		/// Resets the style (used internally).
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public void ResetOtherMonthDayHeaderStyle()
		{
			Style style = this.GetSubObject(WebMonthView.OtherMonthDayHeaderStyleId) as Style;
			if (style != null)
			{
				style.Reset();				
				this.UpdateDesigner( WebMonthView.OtherMonthDayHeaderStyleId );
			}
		}

		/// <summary>
		/// Gets or sets a <see cref="Style"/> object associated with the element.
		/// </summary>
		[LocalizedDescription("LD_WebMonthView_P_WeekNumberStyle") ]
		[LocalizedCategory( "LC_Appearance" ) ]
		[ PersistenceMode(PersistenceMode.InnerProperty) ]
		public Style WeekNumberStyle
		{
			get
			{				
				Style style = this.GetSubObject(WebMonthView.WeekNumberStyleId) as Style;
				if (style == null)
				{
					style = new Style();
					this.InitializeStyle(WebMonthView.WeekNumberStyleId, style);
					this.SetSubObject(WebMonthView.WeekNumberStyleId, style);
				}				
				return style;
			}
		}
		/// <summary>
		/// Tells whether the style should be serialized (used internally).
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		protected bool ShouldSerializeWeekNumberStyle()
		{
			return Style.HasData(this.GetSubObject(WebMonthView.WeekNumberStyleId) as Style);
		}
		
		/// <summary>
		/// Resets the style (used internally).
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public void ResetWeekNumberStyle()
		{
			Style style = this.GetSubObject(WebMonthView.WeekNumberStyleId) as Style;
			if (style != null)
			{
				style.Reset();				
				this.UpdateDesigner( WebMonthView.WeekNumberStyleId );
			}
		}


		/// <summary>
		/// Gets or sets client-side events of this element.
		/// </summary>
		[ PersistenceMode(PersistenceMode.InnerProperty) ]
		[ TypeConverter(typeof(ExpandableObjectConverter)) ]
		[ LocalizedDescription("LD_WebMonthView_P_ClientEvents"), LocalizedCategory( "LC_Behavior" )  ]
		public WebMonthViewClientEvents ClientEvents
		{
			get 
			{
				WebMonthViewClientEvents ce = this.GetSubObject("ClientEvents") as WebMonthViewClientEvents;
				if (ce == null)
				{
					ce = new WebMonthViewClientEvents(this, this.IsTrackingViewState );
					this.SetSubObject("ClientEvents", ce);
				}
				return ce;
			}
		}

		
		/// <summary>
		/// Returns true if specified month should be denoted as alternate. 
		/// Altrnate months are the ones in the first and last week of frame, but 
		/// do not belongs to previous or next months.
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		internal bool IsAlternateMonth(int month)
		{
			return false;
		}		
		
		
		private int GetVisibleMonth()
		{			
			SmartDate d = this.FirstVisibleDay; 

			return (d.Month + 1) % 12 + 1;
		}


		/// <summary>
		/// Sets the ScheduleView to show a certain interval of time.
		/// </summary>
		/// <param name="frameInterval">The time and date parameters of the view.</param>
		/// <returns>True if all the current month grid cells are filled.</returns>
		protected override bool SetFrameInterval(FrameInterval frameInterval)
		{
			frameInterval.StartDate	=	this.FirstVisibleDay.AddDays(-14);
			frameInterval.EndDate	=	this.FirstVisibleDay.AddDays(42);
			return true;
		}

		private void CalculateCurrentMonth()
		{
			if( this.WebScheduleInfo == null )
			{
				this._currentMonth.Value	=	this.WebScheduleInfo.ActiveDayUtc.Value;
				this._currentMonth.Day		=	1;
			}
			if( !WebScheduleInfo._webScheduleInitialized && Page.IsPostBack 
				&& Page.IsPostBack && !_currentMonthInitialized )
			{
				return;
			}

			if( this._currentMonth == null )
				this._currentMonth = WebScheduleInfo.ConvertUtcToTimeZoneTime( this.WebScheduleInfo.UtcToday ); 
				
			DateTime ActiveDay =  this.WebScheduleInfo.ConvertUtcToTimeZoneTime(this.WebScheduleInfo.ActiveDayUtc).Value;
			DateTime csdd = this.CalculateFirstVisibleDay(this._currentMonth).Value;
			DateTime ned =csdd.AddDays(41);

			if ( ActiveDay.Date < csdd.Date || ActiveDay.Date > ned.Date )
			{
				this._currentMonth.Value = ActiveDay;
				this._currentMonth.Day = 1;
			}
		}


		// So we can disable a few things if the webaschedule control is not bound to a WebScheduleInfo control
		private void WebMonthView_OnWebScheduleInfoConnected(object sender, WebScheduleInfoConnectedEventArgs e) 
		{
			this._scheduleInfoInitialized = true;

			this.WebScheduleInfo.InternalActiveDayChanged += new ActiveDayChangedEventHandler(this.WebMonthView_OnActiveDayChanged);
			
		}

		// Added this method to subscribe to an internal version of this event that does not get fired if the 
		// day part is switching because of a callback from the client. Rather than not handling the situation 
		// (where the user scrolls and the months are incorrect leaving empty spaces) we will handle the calculation 
		// of the CurrentMonth when the ActiveDay has changed, internally.
		private void WebMonthView_OnActiveDayChanged(object sender, ActiveDayChangedEventArgs e)
		{
			this.CalculateCurrentMonth();
		}

		
		/// <summary>
		/// Gets the name of the embedded style sheet resource.
		/// </summary>
		protected override string GetResourceCss(string cssStyleSheetName)
		{
			if ( ( cssStyleSheetName.Length > 0 ) && ( ! "Infragistics.WebUI.WebSchedule.ResCss.Default.ig_webmonthview.css".Equals( cssStyleSheetName ) ) )
				return null;

			return "Infragistics.WebUI.WebSchedule.ResCss.Default.ig_webmonthview.css";
		}
		
		/// <summary>
		/// Returns the specified type of the object.
		/// </summary>
		public override System.Type GetControlType()
		{
			return typeof(WebMonthView);
		}
		
		/// <summary>
		/// Renders a web monthview control on the client 
		/// </summary>
		public StringWriter Render(Hashtable context)
		{
			string operation				= (string)context[ "operation" ];
			StringWriter result				= new StringWriter();
			
			string request_type				= (string)context[ "requestType" ];

			if ( request_type == "styles" )
				return SmartCallback.GetStylesArray( this, this.WebAgent );

			switch ( operation )
			{				
				case "Navigate":
				case "ActiveDaySync":
				case "ActivityUpdate":
				case "SetActiveResource":
					if ( request_type == "html" )
					{
						if(context["CurrentMonth"] != null)
						{
							string date_str	= (string)context["CurrentMonth"];				
							string[]	 d;
							
							d = date_str.Split(':');
			
							this.CurrentMonth = new SmartDate(int.Parse(d[0]), int.Parse(d[1]), int.Parse(d[2]));					
						}

						HtmlTextWriter writer			= new HtmlTextWriter( result );
		
						this.EnsureRenderer();
						this.SetupFixedImageNames();

						WebMonthViewRenderer monthRenderer = (WebMonthViewRenderer)this.renderer;
						monthRenderer.initStyles(this.WebAgent);

						if ( this.ResolveDocType() == DocType.HTML )
						{
							IUIHierarchyNode parentNode = null;
							MonthRenderContext mrc = new MonthRenderContext( this, this.WebScheduleInfo, monthRenderer, monthRenderer.styleContext );
							new MonthFrameUIElement( mrc, this.FirstVisibleDay, out parentNode ).Render( writer );
						}
						else if ( this.ResolveDocType() == DocType.XHTML )
						{
							MonthRenderContext mrc = new MonthRenderContext( this, this.WebScheduleInfo, monthRenderer, monthRenderer.styleContext );
							WebMonthViewFrame MonthViewFrame = new WebMonthViewFrame(mrc, null);
							MonthViewFrame.Render( writer ); 
						}
						
					}
					else if ( request_type == "json" )
						result.Write(((WebMonthViewRenderer)this.renderer).GetControlProps());
					break;
			}

			return result;          
		}
	}
}
