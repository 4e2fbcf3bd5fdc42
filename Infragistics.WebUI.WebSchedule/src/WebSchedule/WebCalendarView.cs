#region Using directives
#pragma warning disable 1591


using System;
using System.ComponentModel;
using System.Drawing;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Collections;
using Infragistics.WebUI.Shared;
using Infragistics.WebUI.WebSchedule;
using System.Resources;
using System.IO;
using System.Text;
using System.Globalization;
using Style = Infragistics.WebUI.Shared.Style;

#endregion //Using directives

namespace Infragistics.WebUI.WebSchedule
{
	#region WebCalendarView class

	/// <summary>
	/// WebCalendarView control shows the days of a month in a calendar grid
	/// and highlights the days that have activities.
	/// </summary>
	[LicenseProvider(typeof(Infragistics.WebUI.Shared.UltraLicenseProvider))]
	[Infragistics.WebUI.Shared.UltraLicense( "WebCalendarView" )]
	[DefaultProperty("WebScheduleInfoID")]
	[ToolboxData("<{0}:WebCalendarView runat=server></{0}:WebCalendarView>")]
#if !SANDCASTLE
	[Designer("Infragistics.WebUI.WebSchedule.Design.WebCalendarViewDesigner,Infragistics.WebUI.WebSchedule.v10.3.Design, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb")]
#endif
	public class WebCalendarView : WebScheduleViewBase, INamingContainer, Infragistics.WebUI.Shared.ISmartCallbackRender
	{
		#region Constants

		// Default Definitions
		private const string DefaultJavaScriptFileName = "";
		private const string DefaultStyleSheetFileName = "";
		private const string ResourceStyleSheetName = "Infragistics.WebUI.WebSchedule.ResCss.Default.ig_webcalendarview.css";

        // Style Prefix
        private const string StylePrefix = "igcv_";

		// Keys
		private const string CellPaddingID = "A";
		private const string CellSpacingID = "B";
	    private const string DayNameFormatID = "C";
		private const string MonthDropDownVisibleID = "G";
		private const string YearDropDownVisibleID = "H";
		private const string FooterVisibleID = "K";
		private const string FooterFormatID = "S";
		private const string DayNamesVisibilityID = "V";
		private const string MaxDateID = "W";
		private const string MinDateID = "X";
		private const string DropDownYearsNumberID = "B1";
		private const string ChangeMonthToDateClickedID = "C1";
        private const string MonthSelectorWidthID = "D1";
        private const string YearSelectorWidthID = "E1";
        private const string BorderCollapseID = "F1";

		// Default constants
		private const string DefaultFooterFormat = "Today: {0:d}";
		private const int DefaultDropDownYearsNumber = 20;
		private const int DefaultCellSpacing = 0;
		private const int DefaultCellPadding = 2;
		private const bool DefaultFooterVisible = true;
		private const bool DefaultYearDropDownVisible = true;
		private const bool DefaultMonthDropDownVisible = true;
		private const bool DefaultChangeMonthToDateClicked = false;
        private const bool DefaultBorderCollapse = true;
	    private const DayNameFormat DefaultDayNameFormat = DayNameFormat.Short;
        private const DayNamesVisibility DefaultDayNamesVisibility = DayNamesVisibility.AllDays;

        // Styles
		private const string DayHeaderStyleId = "DayHeaderStyle";
		private const string DayStyleId = "DayStyle";
		private const string OtherMonthDayStyleId = "OtherMonthDayStyle";
        private const string ActiveDayStyleId = "ActiveDayStyle";
		private const string CaptionHeaderStyleId = "CaptionHeaderStyle";
		private const string TodayDayStyleId = "TodayDayStyle";
		private const string WeekendDayStyleId = "WeekendDayStyle";
		private const string FooterStyleId = "FooterStyle";
		private const string DropDownStyleId = "DropDownStyle";
		private const string ActivityDayStyleId = "ActivityDayStyle";

		#endregion //Constants

        #region Private Members

		// Template
		private ITemplate footerTemplate;
		internal DateTime visibleMonth = DateTime.Today.ToUniversalTime().Date;
		internal DateTime activeDay = DateTime.MinValue;
		internal IList activityDays;
		internal System.DayOfWeek firstDayOfWeek;

		#endregion //Private Members

        #region Constructor

		// Initialize default properties
		public WebCalendarView()
		{

            this.clientScriptRegisterKey = "ig_webcalendarview";
            this.defaultJavaScriptFileName = DefaultJavaScriptFileName;
            this.defaultStyleSheetFileName = DefaultStyleSheetFileName;

            this.styleInfoName = Infragistics.WebUI.Shared.AppStyling.StyleInfoNames.WebCalendarView;

            this.javaScriptFile = "ig_webcalendarview.js";
			this.resourceJavaScript = "Infragistics.WebUI.WebSchedule.js.ig_webcalendarview.js";
		}

		#endregion //Constructor

        #region Base Class Overrides

		protected override System.Web.UI.WebControls.Style CreateControlStyle()
		{
			Style style = new Style( this.IsTrackingViewState );
			this.InitializeStyle( "CalendarViewFrame", style );
			return style;
		}

		// Counts the control for the script manager and skips
		// the base PreRender processing during callbacks.
		protected override void OnPreRender(EventArgs e)
		{
			this.WebScheduleInfo._scriptManagerCountrolCount++;

			if ( this.WebScheduleInfo.IsCallBack )
				return;

			base.OnPreRender(e);
		}

		protected override Infragistics.WebUI.WebControls.SmartRenderer CreateRenderer()
		{
			return new WebCalendarViewRenderer(this, this.WebAgent);
		}

		// Writes content for output according to the specified HtmlTextWriter object.
		protected override void RenderContents(HtmlTextWriter writer)
		{
			// Ensuring the renderer exists
			this.EnsureRenderer();

			if (this.IsDesignMode == false)
			{
				// Rendering main javascript code for the control
				this.WebScheduleInfo.RegisterScriptBlock(renderer.RenderControlScript("Calendar").ToString(), false, writer);

				// Render javascript declaration for post back field
				this.renderer.RenderPostDataField(writer);
			}
			else
			{
				// the design mode html code should match the live render
				((WebCalendarViewRenderer)this.renderer).InitMembers();
			}

			// Rendering html part of the control
			this.renderer.RenderContents(writer);
		}

		// Sets a frame interval if it has not been set.
		protected override bool SetFrameInterval(FrameInterval frameInterval)
		{
			DateTime dt = this.GetValidatedDay();

			DateTime firstDayOfMonth = new DateTime(dt.Year, dt.Month, 1);

            // Although usually there are 42 days in the layout, need 49 in some cases like Feb, 2008.
            frameInterval.StartDate = new SmartDate(firstDayOfMonth.AddDays(-7d));
			frameInterval.EndDate = new SmartDate(firstDayOfMonth.AddDays(42));

			return true;
		}

		internal DateTime GetValidatedDay()
		{
			DateTime dt = this.activeDay = this.WebScheduleInfo.ConvertUtcToTimeZoneTime(this.WebScheduleInfo.ActiveDayUtc).Value;

			DateTime minDate = this.MinDate;
			if (!minDate.Equals(DateTime.MinValue))
			{
				if (dt.CompareTo(minDate) < 0)
				{
					dt = minDate;
					this.activeDay = DateTime.MinValue;
				}
			}

			minDate = this.MaxDate;
			if (!minDate.Equals(DateTime.MinValue) && !minDate.Equals(DateTime.MaxValue))
			{
				if (dt.CompareTo(minDate) > 0)
				{
					dt = minDate;
					this.activeDay = DateTime.MinValue;
				}
			}

			return dt;
		}

		// Returns HTML ID for current control
		internal string htmlID
		{
			get { return this.ClientID; }
		}	

		#region Child Controls
		
		public override System.Web.UI.ControlCollection Controls
		{
			get {							
				this.EnsureChildControls();
				return base.Controls;
			}
		}

		protected override void CreateChildControls() 
		{
			ITemplate template;
			template = this.FooterTemplate;
			if (template != null)
			{
				Controls.Clear();
				try {
					template.InstantiateIn(this);
				}
				catch (NullReferenceException)
				{
				}
			}
		}
		public override void DataBind()
		{
			this.CreateChildControls(); 
			this.ChildControlsCreated = true;
			base.DataBind();
		}
		
		protected override void OnDataBinding(EventArgs e)
		{
			this.EnsureChildControls();									
			base.OnDataBinding(e);
		}
		
		public override Control FindControl(string id)
		{
			if (id == null || id.Length == 0)
				return null;
			
			this.EnsureChildControls();
			return WebCalendarView.FindControl(this, id.ToLower(), false);		
		}
		
		private static Control FindControl(Control cc, string id, bool doTest)
		{
			if (doTest)
			{
				string cid = cc.ID;
				if( cid == null) return null;
				cid = cid.ToLower();
				if (id.Equals(cid))
					return cc;
				else	if (id.EndsWith(":" + cid))
					return cc;
			}		
			
			if (cc.HasControls())
			{
				foreach (Control c in cc.Controls)
				{
					Control cc2 = WebCalendarView.FindControl(c, id, true);
					if (cc2 != null)
						return cc2;
				}
			}		
			
			return null;
		}		
		
		#endregion //Child Controls

        #endregion //Base Class Overrides

        #region Base Class Overloads

		protected override void InitializeStyles()
		{
			if ( false == this.WebAgent.EnableAppStylingResolved && this.WebAgent.IsDesignMode )
			{
				this.InitializeStyle("CalendarViewFrame", this.ControlStyle as Style);

				this.InitializeStyle(CaptionHeaderStyleId, this.CaptionHeaderStyle);
				this.InitializeStyle(DayHeaderStyleId, this.DayHeaderStyle);
				this.InitializeStyle(DayStyleId, this.DayStyle);
				this.InitializeStyle(OtherMonthDayStyleId, this.OtherMonthDayStyle);
				this.InitializeStyle(ActiveDayStyleId, this.ActiveDayStyle);
				this.InitializeStyle(TodayDayStyleId, this.TodayDayStyle);
				this.InitializeStyle(WeekendDayStyleId, this.WeekendDayStyle);
				this.InitializeStyle(FooterStyleId, this.FooterStyle);
				this.InitializeStyle(DropDownStyleId, this.DropDownStyle);
				this.InitializeStyle(ActivityDayStyleId, this.ActivityDayStyle);
			}

			base.InitializeStyles();
		}

		/// <summary>
		/// The CSS stylesheet file that contains CSS class definitions for custom styles. File name is relative to HtmlPageUrl.
		/// </summary>
		[DefaultValue("")]
		public override string StyleSheetFileName
		{
			get{ return base.StyleSheetFileName != null ? base.StyleSheetFileName : "";  }
			set{ base.StyleSheetFileName = value; }
		}

		/// <summary>
		/// Name of the javascript file with javascript code to use on client side. Available in Browser up level.
		/// </summary>
		[DefaultValue("")]
		public override string JavaScriptFileName  
		{
			get{ return base.JavaScriptFileName; } 
			set{ base.JavaScriptFileName = value; }
		}

		#endregion //Base Class Overloads

		#region FooterTemplate

		[
		TemplateContainer(typeof(WebCalendarView)),
		PersistenceMode(PersistenceMode.InnerProperty),
		DefaultValue(null),
		Browsable(false)]
		public ITemplate FooterTemplate
		{
			get{ return footerTemplate; }
			set{ footerTemplate = value; }
		}
		#endregion //FooterTemplate

		#region Properties

        #region DateRange

		// Defines last active month.
		[
        LocalizedCategory( "LC_Behavior"),
        LocalizedDescription( "LD_WebCalendarView_MaxDate"),
        DefaultValue (typeof(DateTime), "")]
		public DateTime MaxDate
		{
			get
			{
				object savedValue = this.ViewState[MaxDateID];
				if (savedValue is DateTime)
					return (DateTime) savedValue;
				return DateTime.MinValue;
			}

			set 
			{ 
				this.ViewState[MaxDateID] = (object) value;
			}
		}

		// Defines first active (visible but disabled) month.
		[
        LocalizedCategory( "LC_Behavior"),
        LocalizedDescription( "LD_WebCalendarView_MinDate"),
        DefaultValue (typeof(DateTime), "")]
		public DateTime MinDate
		{
			get
			{
				object savedValue = this.ViewState[MinDateID];
				if (savedValue is DateTime)
					return (DateTime) savedValue;
				return DateTime.MinValue;
			}

			set 
			{ 
				this.ViewState[MinDateID] = (object) value;
			}
		}

        #endregion //DateRange

        #region Appearance

		// Defines space between cells.
		[
        LocalizedCategory( "LC_Appearance"),
        LocalizedDescription( "LD_WebCalendarView_CellSpacing"),
		DefaultValue (DefaultCellSpacing)]
		public int CellSpacing
		{
			get { return this.GetValue(CellSpacingID, DefaultCellSpacing); }
			set { this.SetValue(CellSpacingID, value); }
		}

		// Defines space between cell bounds and its content.
		[
        LocalizedCategory( "LC_Appearance"),
        LocalizedDescription( "LD_WebCalendarView_CellPadding"),
		DefaultValue (DefaultCellPadding)]
		public int CellPadding
		{
			get { return this.GetValue(CellPaddingID, DefaultCellPadding); }
			set { this.SetValue(CellPaddingID, value); }
		}

		// Number of years offered by the year selector
		[
        LocalizedCategory( "LC_Behavior"),
        LocalizedDescription( "LD_WebCalendarView_DropDownYearsNumber"),
		DefaultValue (DefaultDropDownYearsNumber)]
		public int DropDownYearsNumber
		{
			get { return this.GetValue(DropDownYearsNumberID, DefaultDropDownYearsNumber); }
			set { this.SetValue(DropDownYearsNumberID, value); }
		}

		// Visibility of footer. If true, today button is visible.
		[LocalizedCategory( "LC_Appearance"),
        LocalizedDescription( "LD_WebCalendarView_FooterVisible"),
		DefaultValue (DefaultFooterVisible)]
		public bool FooterVisible
		{
			get { return this.GetValue(FooterVisibleID, DefaultFooterVisible); }
			set { this.SetValue(FooterVisibleID, value); }
		}

		// Visibility of month selector
		[LocalizedCategory( "LC_Appearance"),
        LocalizedDescription( "LD_WebCalendarView_MonthDropDownVisible"),
		DefaultValue (DefaultMonthDropDownVisible)]
		public bool MonthDropDownVisible
		{
			get { return this.GetValue(MonthDropDownVisibleID, DefaultMonthDropDownVisible); }
			set { this.SetValue(MonthDropDownVisibleID, value); }
		}

		// Visibility of year selector
		[LocalizedCategory( "LC_Appearance"),
        LocalizedDescription( "LD_WebCalendarView_YearDropDownVisible"),
		DefaultValue (DefaultYearDropDownVisible)]
		public bool YearDropDownVisible
		{
			get { return this.GetValue(YearDropDownVisibleID, DefaultYearDropDownVisible); }
			set { this.SetValue(YearDropDownVisibleID, value); }
		}

		[LocalizedCategory( "LC_Behavior"),
        LocalizedDescription( "LD_WebCalendarView_ChangeMonthToDateClicked"),
		DefaultValue (DefaultChangeMonthToDateClicked)]
		public bool ChangeMonthToDateClicked
		{
			get { return this.GetValue(ChangeMonthToDateClickedID, DefaultChangeMonthToDateClicked); }
			set { this.SetValue(ChangeMonthToDateClickedID, value); }
		}

		[LocalizedCategory( "LC_Appearance"),
        LocalizedDescription( "LD_WebCalendarView_BorderCollapse"),
        DefaultValue(DefaultBorderCollapse)]
        public bool BorderCollapse
        {
            get { return GetValue(BorderCollapseID, DefaultBorderCollapse); }
            set { SetValue(BorderCollapseID, value); }
        }

        [
        LocalizedCategory( "LC_Appearance"),
        LocalizedDescription( "LD_WebCalendarView_DayNameFormat"),
		DefaultValue( DayNameFormat.Short )]
		public DayNameFormat DayNameFormat
		{
			get	
			{
                object savedValue = this.ViewState[DayNameFormatID];
				if (savedValue is DayNameFormat )
					return (DayNameFormat)savedValue;
				return DayNameFormat.Short;
			}

			set { this.SetValue(DayNameFormatID, value); }
		}

        [
        LocalizedCategory( "LC_Appearance"),
        LocalizedDescription( "LD_WebCalendarView_DayNamesVisibility"),
		DefaultValue( DayNamesVisibility.AllDays )]
		public DayNamesVisibility DayNamesVisibility
		{
			get	
			{
                object savedValue = this.ViewState[DayNamesVisibilityID];
				if (savedValue is DayNamesVisibility )
					return (DayNamesVisibility)savedValue;
				return DefaultDayNamesVisibility;
			}

			set { this.SetValue(DayNamesVisibilityID, value); }
		}

		// Text format of footer
		[
        LocalizedCategory( "LC_Appearance"),
        LocalizedDescription( "LD_WebCalendarView_FooterFormat")]
		public string FooterFormat
		{			
			get { return this.GetValue(FooterFormatID, FooterFormatDefault); }
			set { this.SetValue(FooterFormatID, value); }			
		}


		/// <summary>
		/// Returns true if <see cref="FooterFormat"/> property is not currently set to its default value. 
		/// </summary>
		/// <returns>true if FooterFormat does not contain default value, false if it does.</returns>
		[EditorBrowsable( EditorBrowsableState.Never )]
		protected bool ShouldSerializeFooterFormat() 
		{
			return !( this.FooterFormat.Equals( this.FooterFormatDefault ) );
		}

		/// <summary>
		/// Resets <see cref="FooterFormat"/> to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetFooterFormat() 
		{
			this.FooterFormat = this.FooterFormatDefault;
		}


		private string FooterFormatDefault
		{
			get
			{
				string footerFormat = string.Empty;

				try
				{ 
					footerFormat = SR.GetString("LD_WebCalendarView_FooterFormat_Default");
				}
				catch(MissingManifestResourceException)
				{
				}

				if( null != footerFormat && footerFormat.Length > 0 )
					return footerFormat;

				return WebCalendarView.DefaultFooterFormat;
			}
		}

		/// <summary>
		/// Width of month selector dropdown box. It is applied to specified child of MonthSelectorPanel object.
		/// </summary>
		[
		LocalizedCategory( "LC_Appearance"),
		LocalizedDescription( "LD_WebCalendarView_MonthSelectorWidth"),
		DefaultValue (typeof(Unit), "")
		]
		public Unit MonthSelectorWidth
		{
			get
			{
				// Returning default value if value is empty.
				object savedValue = this.ViewState[MonthSelectorWidthID];
				if (savedValue is Unit)
					return (Unit) savedValue;
				return Unit.Empty;
			}

			set 
			{ 
				this.SetValue(MonthSelectorWidthID, value);
			}
		}

		/// <summary>
		/// Width of year selector dropdown box. It is applied to specified child of YearSelectorPanel object.
		/// </summary>
		[
		LocalizedCategory( "LC_Appearance"),
		LocalizedDescription( "LD_WebCalendarView_YearSelectorWidth"),
		DefaultValue (typeof(Unit), "")
		]
		public Unit YearSelectorWidth
		{
			get
			{
				// Returning default value if value is empty.
				object savedValue = this.ViewState[YearSelectorWidthID];
				if (savedValue is Unit)
					return (Unit) savedValue;
				return Unit.Empty;
			}

			set 
			{ 
				this.SetValue(YearSelectorWidthID, value);
			}
		}

		#region Hiding REsetXXX and ShouldSerializeXXX methods
		[Browsable(false), EditorBrowsable( EditorBrowsableState.Never )]
		public override string AccessKey 
		{
			get { return base.AccessKey; }
			set { base.AccessKey = value; }
		}

		[EditorBrowsable( EditorBrowsableState.Never ), Browsable( false )]
		public override Style AppointmentStyle
		{
			get { return base.AppointmentStyle; }
		}

		[EditorBrowsable( EditorBrowsableState.Never ), Browsable( false )]
		public override Style SelectedAppointmentStyle
		{
			get { return base.SelectedAppointmentStyle; }
		}

		#endregion //Hiding REsetXXX and ShouldSerializeXXX methods

        #endregion //Appearance

        #region Styles
	
		// Style for day header cell style representing Day name and number
		[
        LocalizedCategory( "LC_Appearance"),
        LocalizedDescription( "LD_WebCalendarView_DayHeaderStyle"),
		TypeConverter(typeof(ExpandableObjectConverter)),
		PersistenceMode(PersistenceMode.InnerProperty),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content) ]
		public Style DayHeaderStyle
		{
			get
			{			
				Style dayHeaderStyle = this.GetSubObject( DayHeaderStyleId) as Style;
						   
				if ( dayHeaderStyle == null)				
				{
					dayHeaderStyle = new Style();
					this.InitializeStyle(DayHeaderStyleId, dayHeaderStyle);
							
					this.SetSubObject( DayHeaderStyleId, dayHeaderStyle);					
				}
						
				return dayHeaderStyle;
			}		
		}
		
		/// <summary>
		/// Determines whether the <see cref="DayHeaderStyle"/> should be serialized
		/// at design time by the WinEditors and code dom.
		/// </summary>		
		[
		EditorBrowsable( EditorBrowsableState.Never ),
		]
		protected bool ShouldSerializeDayHeaderStyle() 
		{
			return Style.HasData( this.GetSubObject( DayHeaderStyleId) as Style );
		}			
 
 
		/// <summary>
		/// Resets the <see cref="DayHeaderStyle"/> property to its default value.
		/// </summary>		
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetDayHeaderStyle() 
		{
			Style style = this.GetSubObject( DayHeaderStyleId ) as Style;
			if ( style == null )
				return;
							
			((System.Web.UI.WebControls.Style)style).Reset();				
			this.UpdateDesigner( DayHeaderStyleId );
		}


		// Style for cells with day dates
		[
        LocalizedCategory( "LC_Appearance"),
        LocalizedDescription( "LD_WebCalendarView_DayStyle"),
		TypeConverter(typeof(ExpandableObjectConverter)),
		PersistenceMode(PersistenceMode.InnerProperty),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content) ]
		public Style DayStyle
		{
			get
			{			
				Style dayStyle = this.GetSubObject( DayStyleId) as Style;
						   
				if ( dayStyle == null)				
				{
					dayStyle = new Style();
					this.InitializeStyle(DayStyleId, dayStyle);
							
					this.SetSubObject( DayStyleId, dayStyle);					
				}
						
				return dayStyle;
			}		
		}
		
		/// <summary>
		/// Determines whether the <see cref="DayStyle"/> should be serialized
		/// at design time by the WinEditors and code dom.
		/// </summary>		
		[
		EditorBrowsable( EditorBrowsableState.Never ),
		]
		protected bool ShouldSerializeDayStyle() 
		{
			return Style.HasData( this.GetSubObject( DayStyleId) as Style );
		}			
 
 
		/// <summary>
		/// Resets the <see cref="DayStyle"/> property to its default value.
		/// </summary>		
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetDayStyle() 
		{
			Style style = this.GetSubObject( DayStyleId ) as Style;
			if ( style == null )
				return;
							
			((System.Web.UI.WebControls.Style)style).Reset();				
			this.UpdateDesigner( DayStyleId );
		}


		// Style for cells with day dates of other Month
		[
        LocalizedCategory( "LC_Appearance"),
        LocalizedDescription( "LD_WebCalendarView_OtherMonthDayStyle"),
		TypeConverter(typeof(ExpandableObjectConverter)),
		PersistenceMode(PersistenceMode.InnerProperty),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content) ]
		public Style OtherMonthDayStyle
		{
			get
			{			
				Style otherMonthDayStyle = this.GetSubObject( OtherMonthDayStyleId) as Style;
						   
				if ( otherMonthDayStyle == null)				
				{
					otherMonthDayStyle = new Style();
					this.InitializeStyle(OtherMonthDayStyleId, otherMonthDayStyle);
							
					this.SetSubObject( OtherMonthDayStyleId, otherMonthDayStyle);					
				}
						
				return otherMonthDayStyle;
			}		
		}
		
		/// <summary>
		/// Determines whether the <see cref="OtherMonthDayStyle"/> should be serialized
		/// at design time by the WinEditors and code dom.
		/// </summary>		
		[
		EditorBrowsable( EditorBrowsableState.Never ),
		]
		protected bool ShouldSerializeOtherMonthDayStyle() 
		{
			return Style.HasData( this.GetSubObject( OtherMonthDayStyleId) as Style );
		}			
 
 
		/// <summary>
		/// Resets the <see cref="OtherMonthDayStyle"/> property to its default value.
		/// </summary>		
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetOtherMonthDayStyle() 
		{
			Style style = this.GetSubObject( OtherMonthDayStyleId ) as Style;
			if ( style == null )
				return;
							
			((System.Web.UI.WebControls.Style)style).Reset();				
			this.UpdateDesigner( OtherMonthDayStyleId );
		}


        // Style for cells with active day date
        [
        LocalizedCategory("LC_Appearance"),
        LocalizedDescription("LD_WebCalendarView_ActiveDayStyle"),
        TypeConverter(typeof(ExpandableObjectConverter)),
        PersistenceMode(PersistenceMode.InnerProperty),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public Style ActiveDayStyle
        {
            get
            {
                Style activeDayStyle = this.GetSubObject(ActiveDayStyleId) as Style;

                if (activeDayStyle == null)
                {
                    activeDayStyle = new Style();
                    this.InitializeStyle(ActiveDayStyleId, activeDayStyle);

                    this.SetSubObject(ActiveDayStyleId, activeDayStyle);
                }

                return activeDayStyle;
            }
        }

        /// <summary>
        /// Determines whether the <see cref="ActiveDayStyle"/> should be serialized
        /// </summary>		
        [
        EditorBrowsable(EditorBrowsableState.Never),
        ]
        protected bool ShouldSerializeActiveDayStyle()
        {
            return Style.HasData(this.GetSubObject(ActiveDayStyleId) as Style);
        }


        /// <summary>
        /// Resets the <see cref="ActiveDayStyle"/> property to its default value.
        /// </summary>		
        [EditorBrowsable(EditorBrowsableState.Never)]
        public void ResetActiveDayStyle()
        {
            Style style = this.GetSubObject(ActiveDayStyleId) as Style;
            if (style == null)
                return;

            ((System.Web.UI.WebControls.Style)style).Reset();
            this.UpdateDesigner(ActiveDayStyleId);
        }


		// Style for cells with month name and year
		[
        LocalizedCategory( "LC_Appearance"),
        LocalizedDescription( "LD_WebCalendarView_CaptionHeaderStyle"),
		TypeConverter(typeof(ExpandableObjectConverter)),
		PersistenceMode(PersistenceMode.InnerProperty),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content) ]
		public Style CaptionHeaderStyle
		{
			get
			{			
				Style captionHeaderStyle = this.GetSubObject( CaptionHeaderStyleId) as Style;
						   
				if ( captionHeaderStyle == null)				
				{
					captionHeaderStyle = new Style();
					this.InitializeStyle(CaptionHeaderStyleId, captionHeaderStyle);
							
					this.SetSubObject( CaptionHeaderStyleId, captionHeaderStyle);					
				}
						
				return captionHeaderStyle;
			}		
		}
		
		/// <summary>
		/// Determines whether the <see cref="CaptionHeaderStyle"/> should be serialized
		/// at design time by the WinEditors and code dom.
		/// </summary>		
		[
		EditorBrowsable( EditorBrowsableState.Never ),
		]
		protected bool ShouldSerializeCaptionHeaderStyle() 
		{
			return Style.HasData( this.GetSubObject( CaptionHeaderStyleId) as Style );
		}			
 
 
		/// <summary>
		/// Resets the <see cref="CaptionHeaderStyle"/> property to its default value.
		/// </summary>		
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetCaptionHeaderStyle() 
		{
			Style style = this.GetSubObject( CaptionHeaderStyleId ) as Style;
			if ( style == null )
				return;
							
			((System.Web.UI.WebControls.Style)style).Reset();				
			this.UpdateDesigner( CaptionHeaderStyleId );
		}


		
		// Style for cells with today date
		[
        LocalizedCategory( "LC_Appearance"),
        LocalizedDescription( "LD_WebCalendarView_TodayDayStyle"),
		TypeConverter(typeof(ExpandableObjectConverter)),
		PersistenceMode(PersistenceMode.InnerProperty),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content) ]
		public Style TodayDayStyle
		{
			get
			{			
				Style todayDayStyle = this.GetSubObject( TodayDayStyleId) as Style;
						   
				if ( todayDayStyle == null)				
				{
					todayDayStyle = new Style();
					this.InitializeStyle(TodayDayStyleId, todayDayStyle);
							
					this.SetSubObject( TodayDayStyleId, todayDayStyle);					
				}
						
				return todayDayStyle;
			}		
		}
		
		/// <summary>
		/// Determines whether the <see cref="TodayDayStyle"/> should be serialized
		/// at design time by the WinEditors and code dom.
		/// </summary>		
		[
		EditorBrowsable( EditorBrowsableState.Never ),
		]
		protected bool ShouldSerializeTodayDayStyle() 
		{
			return Style.HasData( this.GetSubObject( TodayDayStyleId) as Style );
		}			
 
 
		/// <summary>
		/// Resets the <see cref="TodayDayStyle"/> property to its default value.
		/// </summary>		
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetTodayDayStyle() 
		{
			Style style = this.GetSubObject( TodayDayStyleId ) as Style;
			if ( style == null )
				return;
							
			((System.Web.UI.WebControls.Style)style).Reset();				
			this.UpdateDesigner( TodayDayStyleId );
		}
		
		
		// Style for cells with day dates of Saturday and Sunday
		[
        LocalizedCategory( "LC_Appearance"),
        LocalizedDescription( "LD_WebCalendarView_WeekendDayStyle"),
		TypeConverter(typeof(ExpandableObjectConverter)),
		PersistenceMode(PersistenceMode.InnerProperty),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content) ]
		public Style WeekendDayStyle
		{
			get
			{			
				Style weekendDayStyle = this.GetSubObject( WeekendDayStyleId) as Style;
						   
				if ( weekendDayStyle == null)				
				{
					weekendDayStyle = new Style();
					this.InitializeStyle(WeekendDayStyleId, weekendDayStyle);
							
					this.SetSubObject( WeekendDayStyleId, weekendDayStyle);					
				}
						
				return weekendDayStyle;
			}		
		}
		
		/// <summary>
		/// Determines whether the <see cref="WeekendDayStyle"/> should be serialized
		/// at design time by the WinEditors and code dom.
		/// </summary>		
		[
		EditorBrowsable( EditorBrowsableState.Never ),
		]
		protected bool ShouldSerializeWeekendDayStyle() 
		{
			return Style.HasData( this.GetSubObject( WeekendDayStyleId) as Style );
		}			
 
 
		/// <summary>
		/// Resets the <see cref="WeekendDayStyle"/> property to its default value.
		/// </summary>		
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetWeekendDayStyle() 
		{
			Style style = this.GetSubObject( WeekendDayStyleId ) as Style;
			if ( style == null )
				return;
							
			((System.Web.UI.WebControls.Style)style).Reset();				
			this.UpdateDesigner( WeekendDayStyleId );
		}


		// Style for cells with today string and this day link
		[
        LocalizedCategory( "LC_Appearance"),
        LocalizedDescription( "LD_WebCalendarView_FooterStyle"),
		TypeConverter(typeof(ExpandableObjectConverter)),
		PersistenceMode(PersistenceMode.InnerProperty),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content) ]
		public Style FooterStyle
		{
			get
			{			
				Style footerStyle = this.GetSubObject( FooterStyleId) as Style;
						   
				if ( footerStyle == null)				
				{
					footerStyle = new Style();
					this.InitializeStyle(FooterStyleId, footerStyle);
							
					this.SetSubObject( FooterStyleId, footerStyle);					
				}
						
				return footerStyle;
			}		
		}
		
		/// <summary>
		/// Determines whether the <see cref="FooterStyle"/> should be serialized
		/// at design time by the WinEditors and code dom.
		/// </summary>		
		[
		EditorBrowsable( EditorBrowsableState.Never ),
		]
		protected bool ShouldSerializeFooterStyle() 
		{
			return Style.HasData( this.GetSubObject( FooterStyleId) as Style );
		}			
 
 
		/// <summary>
		/// Resets the <see cref="FooterStyle"/> property to its default value.
		/// </summary>		
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetFooterStyle() 
		{
			Style style = this.GetSubObject( FooterStyleId ) as Style;
			if ( style == null )
				return;
							
			((System.Web.UI.WebControls.Style)style).Reset();				
			this.UpdateDesigner( FooterStyleId );
		}
		

		// Style for small calendar dropdown box
		[
        LocalizedCategory( "LC_Appearance"),
        LocalizedDescription( "LD_WebCalendarView_DropDownStyle"),
		TypeConverter(typeof(ExpandableObjectConverter)),
		PersistenceMode(PersistenceMode.InnerProperty),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content) ]
		public Style DropDownStyle
		{
			get
			{			
				Style dropDownStyle = this.GetSubObject( DropDownStyleId) as Style;
						   
				if ( dropDownStyle == null)				
				{
					dropDownStyle = new Style();
					this.InitializeStyle(DropDownStyleId, dropDownStyle);
							
					this.SetSubObject( DropDownStyleId, dropDownStyle);					
				}
						
				return dropDownStyle;
			}		
		}
		
		/// <summary>
		/// Determines whether the <see cref="DropDownStyle"/> should be serialized
		/// at design time by the WinEditors and code dom.
		/// </summary>		
		[
		EditorBrowsable( EditorBrowsableState.Never ),
		]
		protected bool ShouldSerializeDropDownStyle() 
		{
			return Style.HasData( this.GetSubObject( DropDownStyleId) as Style );
		}			
 
 
		/// <summary>
		/// Resets the <see cref="DropDownStyle"/> property to its default value.
		/// </summary>		
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetDropDownStyle() 
		{
			Style style = this.GetSubObject( DropDownStyleId ) as Style;
			if ( style == null )
				return;
							
			((System.Web.UI.WebControls.Style)style).Reset();				
			this.UpdateDesigner( DropDownStyleId );
		}


		// Style for cells with dates that have appointments
		[
        LocalizedCategory( "LC_Appearance"),
        LocalizedDescription( "LD_WebCalendarView_ActivityDayStyle"),
		TypeConverter(typeof(ExpandableObjectConverter)),
		PersistenceMode(PersistenceMode.InnerProperty),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content) ]
		public Style ActivityDayStyle
		{
			get
			{			
				Style activityDayStyle = this.GetSubObject( ActivityDayStyleId) as Style;
						   
				if ( activityDayStyle == null)				
				{
					activityDayStyle = new Style();
					this.InitializeStyle(ActivityDayStyleId, activityDayStyle);
							
					this.SetSubObject( ActivityDayStyleId, activityDayStyle);					
				}
						
				return activityDayStyle;
			}		
		}
		
		/// <summary>
		/// Determines whether the <see cref="ActivityDayStyle"/> should be serialized
		/// at design time by the WinEditors and code dom.
		/// </summary>		
		[
		EditorBrowsable( EditorBrowsableState.Never ),
		]
		protected bool ShouldSerializeActivityDayStyle() 
		{
			return Style.HasData( this.GetSubObject( ActivityDayStyleId) as Style );
		}			
 
 
		/// <summary>
		/// Resets the <see cref="ActivityDayStyle"/> property to its default value.
		/// </summary>		
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetActivityDayStyle() 
		{
			Style style = this.GetSubObject( ActivityDayStyleId ) as Style;
			if ( style == null )
				return;
							
			((System.Web.UI.WebControls.Style)style).Reset();				
			this.UpdateDesigner( ActivityDayStyleId );
		}

        [
        EditorBrowsable(EditorBrowsableState.Never),
        Browsable(false)
        ]
        public override bool EnableAutoActivityDialog
        {
            get 
            {
                return base.EnableAutoActivityDialog;
            }

            set 
            {
            }
        }

		/// <summary>
		/// The reminder image
		/// </summary>
		[
		EditorBrowsable( EditorBrowsableState.Never ), 
		Browsable( false ),
		]
		public override Infragistics.WebUI.WebControls.Image ReminderImage
		{
			get 
			{ 
				return base.ReminderImage; 
			}
		}
		#endregion //Styles

        #region Misc

		// Client events
		[
        LocalizedCategory( "LC_Behavior"),
        LocalizedDescription( "LC_WebCalendarView_ClientEvents"),
		PersistenceMode( PersistenceMode.InnerProperty ),
		TypeConverter( typeof (ExpandableObjectConverter) )]
		public WebCalendarViewClientEvents ClientEvents
		{
			get
			{
				WebCalendarViewClientEvents clientEvents = base.GetSubObject("ClientEvents") as WebCalendarViewClientEvents;
				if (clientEvents == null)
				{
					clientEvents = new WebCalendarViewClientEvents(this, IsTrackingViewState);
					SetSubObject("ClientEvents", clientEvents);
				}
				return clientEvents;
			}
		}

		#endregion //Misc

		#endregion //Properties

		#region Overloads

        #region CreateSubObject
        /// <summary>
        /// Creates the sub-styles objects.
        /// </summary>
        /// <param name="id">The id.</param>
        /// <returns></returns>
        protected override IStateManager CreateSubObject(string id)
        {
            if (id == WebCalendarView.DayHeaderStyleId)
                return this.DayHeaderStyle;

            if (id == WebCalendarView.DayStyleId)
                return this.DayStyle;

            if (id == WebCalendarView.OtherMonthDayStyleId)
                return this.OtherMonthDayStyle;

            if (id == WebCalendarView.ActiveDayStyleId)
                return this.ActiveDayStyle;

            if (id == WebCalendarView.CaptionHeaderStyleId)
                return this.CaptionHeaderStyle;

            if (id == WebCalendarView.TodayDayStyleId)
                return this.TodayDayStyle;

            if (id == WebCalendarView.WeekendDayStyleId)
                return this.WeekendDayStyle;

            if (id == WebCalendarView.FooterStyleId)
                return this.FooterStyle;

            if (id == WebCalendarView.DropDownStyleId)
                return this.DropDownStyle;

            if (id == WebCalendarView.ActivityDayStyleId)
                return this.ActivityDayStyle;

            return base.CreateSubObject(id);
        }
        #endregion //CreateSubObject

		#endregion //Overloads     

        #region Private Members

		[Browsable( false ), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]	   
		public System.Collections.IList ActivityDays
		{
			get { return this.activityDays; }
			set { this.activityDays = value; }
		}


        internal static bool EqualDay(DateTime d1, DateTime d2)
        {
            return d1.Day == d2.Day && WebCalendarView.EqualMonth(d1, d2);
        }

        internal static bool EqualMonth(DateTime d1, DateTime d2)
        {
            return d1.Month == d2.Month && d1.Year == d2.Year;
        }

        #endregion //Private Members

        #region Indirect

        /// <summary>
        /// Get the Control Prefix
        /// </summary>
        protected override string ControlPrefix
        {
            get
            {
                return WebCalendarView.StylePrefix;
            }
        }

        [
        Browsable(false),
        EditorBrowsable(EditorBrowsableState.Never)
        ]
        public override bool Enabled
        {
            get
            {
                return base.Enabled;
            }

            set
            {
                base.Enabled = value;
            }
        }

        #endregion

        #region Internal Methods

		protected override string GetResourceCss( string cssStyleSheetName ) 
		{						
			if ( cssStyleSheetName.Length > 0 && !( Infragistics.WebUI.WebSchedule.WebCalendarView.ResourceStyleSheetName.Equals( cssStyleSheetName ) ) )
				return null;
			else			
				return ResourceStyleSheetName; 
		}
		#endregion //Internal Methods

        #region Public Methods

		// Method processes literal text
		// supporting '{' first character as well in formatted FooterFormat text
		[EditorBrowsable( EditorBrowsableState.Never)]
		public string GetInternalFooterText()
		{
			string footerText = this.FooterFormat;
			
			if (footerText.Length == 0)		
				footerText = "{0:d}";		
			if (footerText.IndexOf("{0") >= 0) 
				footerText = string.Format(this.CultureInfoResolved, footerText, this.WebScheduleInfo.TimeZoneNow.Value);						

			footerText = WebScheduleInfo.ToInnerText(footerText, false);
			return footerText;
		}

        /// <summary>
        /// Get the type of the control. Used for <see cref="WebControlManager"/> to detect similar controls on the page. This is useful for the ASP.NET only.
        /// </summary>
        /// <returns></returns>
        public override Type GetControlType()
        {
            return typeof(WebCalendarView);
        } 

		///////////////// START - ISmartCallbackRender implementation

		/// <summary>
		/// Renders the layout to a StringWriter for transferring to the client
		/// </summary>
		public System.IO.StringWriter Render( System.Collections.Hashtable context )
		{
			const string PARAM_OPERATION  = "operation";
			const string OP_NAVIGATE       = "Navigate";
			const string OP_UPDATE_ACTIVITY= "ActivityUpdate";
			const string OP_ACTIVE_DAY_SYNC= "ActiveDaySync";

			const string PARAM_REQUEST_TYPE = "requestType";
			const string REQUEST_TYPE_STYLES = "styles";
			const string REQUEST_TYPE_HTML = "html";
			const string REQUEST_TYPE_JSON = "json";


			string operation = (string)context[ PARAM_OPERATION ];

			StringWriter outputString = new StringWriter();
			string requestType = (string)context[ PARAM_REQUEST_TYPE ];
			if( requestType == REQUEST_TYPE_STYLES )
			{
				return Infragistics.WebUI.Shared.SmartCallback.GetStylesArray(this, this.WebAgent);
			}
			else if ( operation == OP_NAVIGATE || operation == OP_ACTIVE_DAY_SYNC || operation == OP_UPDATE_ACTIVITY )
			{								
				if( requestType == REQUEST_TYPE_HTML )
				{
                    HtmlTextWriter htmlWriter = new HtmlTextWriter(outputString);

					this.EnsureRenderer(); 
					((WebCalendarViewRenderer)this.renderer).initStyles(this.WebAgent);
					this.renderer.RenderContents( htmlWriter );
				}
				else if ( requestType == REQUEST_TYPE_JSON )
				{
					outputString.Write( ((WebCalendarViewRenderer)this.renderer).GetControlProps() );
				}
			}            

			return outputString;
		}
		///////////////// END - ISmartCallbackRender implementation
        #endregion //Public Methods
	}

	#endregion WebCalendarView class
}

#pragma warning restore 1591
