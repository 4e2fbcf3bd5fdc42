/*
 * Implements a server control that shows one week of the schedule held by its WebScheduleInfo, and
 * leaves all markup to the WebWeekViewRenderer made in CreateRenderer. Full page requests pass
 * through OnPreRender and RenderContents. Client callbacks reach Render, which returns either the
 * styles array or the inner markup of the rendered frame. Postback arguments starting with Next or
 * Prev shift the shared ActiveDayUtc and FrameInterval by seven days, while SetFrameInterval sets
 * the data window around the active day. Styles and client events are lazily created sub-objects
 * keyed by string ids.
 */
using System;
using System.ComponentModel;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.Design;
using System.Collections;
using System.Data;
using System.Security.Permissions;
using System.IO;
using System.Xml.Serialization;

using Infragistics.WebUI.Shared;
using Infragistics.WebUI.WebControls;
using Infragistics.WebUI.Design;
using Infragistics.WebUI.WebSchedule;

using Style = Infragistics.WebUI.Shared.Style;

namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// The Infragistics WebWeekView control displays activiteis and resources for days in a week. 
	/// </summary>
	[ToolboxData("<{0}:WebWeekView runat='server'></{0}:WebWeekView>")]
	[DefaultProperty("WebScheduleInfoID")]
	[DefaultEvent("")]
	[ParseChildren(true)]
	[Designer("Infragistics.WebUI.WebSchedule.Design.WebWeekViewDesigner,Infragistics.WebUI.WebSchedule.v10.3.Design, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb")]
	[Infragistics.WebUI.Shared.UltraLicense("WebWeekView")]
	[LicenseProviderAttribute(typeof(Infragistics.WebUI.Shared.UltraLicenseProvider))] 
	public class WebWeekView : DayOrientedScheduleView, ISmartCallbackRender
	{
		/// <summary>
		/// Both defaults are empty. The constructor, the DefaultValue attributes and the
		/// StyleSheetFileName null fallback all use them, so changing one also changes the designer
		/// default.
		/// </summary>
		private const string DefaultJavaScriptFileName = "";
		private const string DefaultStyleSheetFileName = "";

		private const string FirstVisibleDayId = "FirstVisibleDay";
		/// <summary>
		/// AppointmentFormatString returns this when nothing is stored. Its DefaultValue attribute
		/// names the same constant, so a property left at this text counts as unchanged for
		/// persistence.
		/// </summary>
		private const string DefaultAppointmentFormatString = "<START_DATE_TIME> - <END_DATE_TIME>&nbsp;<REMINDER_IMAGE>&nbsp;<RECURRENCE_IMAGE>&nbsp;<VARIANCE_IMAGE>&nbsp;<SUBJECT> (<LOCATION>)";

		private const string WeekViewFrameStyleId = "WeekViewFrame";
		private const string WeekViewDayAreaStyleId = "DayArea";

		/// <summary>
		/// The base constructor has already run, so these assignments to inherited fields replace
		/// whatever it set. They cover the script key, the script file, the embedded script
		/// resource and the style info name.
		/// </summary>
		public WebWeekView() : base()
		{
			this.clientScriptRegisterKey   = "ig_webweekview";
			this.defaultJavaScriptFileName = DefaultJavaScriptFileName;
			this.defaultStyleSheetFileName = DefaultStyleSheetFileName;
			this.styleInfoName   = Infragistics.WebUI.Shared.AppStyling.StyleInfoNames.WebWeekViewStyles;
			this.javaScriptFile  = "ig_webweekview.js";
			this.resourceJavaScript = "Infragistics.WebUI.WebSchedule.js.ig_webweekview.js";
		}
		
		#region Creation Methods

		/// <summary>
		/// Builds the control style with the control's own view-state tracking state and
		/// initializes it under the WeekViewFrame id.
		/// </summary>
		protected override System.Web.UI.WebControls.Style CreateControlStyle()
		{
			Style style = new Style(base.IsTrackingViewState);
			base.InitializeStyle( WeekViewFrameStyleId, style);

			return style;
		}		

		/// <summary>
		/// A request for the DayArea id goes through the WeekViewDayAreaStyle getter, which creates
		/// and registers the style on first use. Every other id is left to the base.
		/// </summary>
		protected override IStateManager CreateSubObject(string id)
		{
			if (id == WeekViewDayAreaStyleId)				
				return this.WeekViewDayAreaStyle;   
			
			return base.CreateSubObject(id);
		}

		#endregion // Creation Methods

		#region Virtual Method overrides

		/// <summary>
		/// Navigation is chosen by prefix, so any argument beginning with Next or Prev moves one
		/// week. The base handler then runs in every case and sees the already shifted active day.
		/// </summary>
		protected override void OnRaisePostBackEvent(string eventArgument)
		{
			if(eventArgument.StartsWith("Next"))
			{
				this.MoveNextWeek();
			}
			else if(eventArgument.StartsWith("Prev"))
			{
				this.MovePrevWeek();
			}
	
			base.OnRaisePostBackEvent (eventArgument);
		}

		protected override SmartRenderer CreateRenderer()
		{
			return new WebWeekViewRenderer(this, this.WebAgent);
		}

		protected  override void OnPreRender(EventArgs e)
		{
			// The counter on the shared WebScheduleInfo is bumped and the renderer ensured even
			// during a callback. Only the base pre-render is skipped then.
			this.WebScheduleInfo._scriptManagerCountrolCount++;
			this.EnsureRenderer();
			if (this.WebScheduleInfo.IsCallBack)
				return;

			base.OnPreRender (e);
		}

		/// <summary>
		/// At run time this writes the contents, then the client script block registered through
		/// WebScheduleInfo, then the post data field. In the designer only the contents are
		/// written, and nothing is written when no renderer exists.
		/// </summary>
		protected override void RenderContents(HtmlTextWriter writer)
		{
			this.EnsureRenderer();

			if(this.renderer != null)
			{
				if(!this.IsDesignMode)
				{
					renderer.RenderContents(writer);
					this.WebScheduleInfo.RegisterScriptBlock(renderer.RenderControlScript("WebWeekView").ToString(), false, writer);
					renderer.RenderPostDataField(writer);
				}
				else
				{
					//For first rendering at design time
					renderer.RenderContents(writer);
				}
			}
		}

		protected override void InitializeStyles()
		{
			// The day-area style is initialized here only when application styling is off and the
			// page is in design mode. Otherwise its setup is left to the renderer's
			// InitializeStyles.
			if (!this.WebAgent.EnableAppStylingResolved)
			{
				if ( this.WebAgent.IsDesignMode )
					base.InitializeStyle( WeekViewDayAreaStyleId, this.WeekViewDayAreaStyle);
			}

			base.InitializeStyles();
		}

		/// <summary>
		/// This property allows you to specify the default StyleSheet file used by the control.
		/// </summary>		
		[DefaultValue(DefaultStyleSheetFileName)]
		public override string StyleSheetFileName
		{
			set
			{
				base.StyleSheetFileName = value;
			}

			// A null from the base falls back to the empty default, so this getter never returns
			// null.
			get
			{
				string val = base.StyleSheetFileName;
                if (val == null)
                    val = DefaultStyleSheetFileName;
                return val;
			}
		}

		[DefaultValue(DefaultJavaScriptFileName)]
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

		[NotifyParentProperty(true)]
		[LocalizedDescription("LC_WebWeekView_P_WeekViewDayAreaStyle")]
		[TypeConverter(typeof(ExpandableObjectConverter))]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		public Style WeekViewDayAreaStyle
		{
			get
			{
				// Created on first read, initialized under the DayArea id and stored as a
				// sub-object. Later reads and CreateSubObject then return the same instance.
				Style weekViewDayAreaStyle = base.GetSubObject(WeekViewDayAreaStyleId) as Style;
				if ( weekViewDayAreaStyle == null )
				{
					weekViewDayAreaStyle = new Style();
					base.InitializeStyle( WeekViewDayAreaStyleId, weekViewDayAreaStyle);
					base.SetSubObject( WeekViewDayAreaStyleId, weekViewDayAreaStyle );
				}

				return weekViewDayAreaStyle as Style;
			}
		}

        [EditorBrowsable(EditorBrowsableState.Never)]
        protected bool ShouldSerializeWeekViewDayAreaStyle()
        {
            // Reads the sub-object directly, not the property, so the serialization check never
            // creates an empty style.
            return WebUI.Shared.Style.HasData( base.GetSubObject(WeekViewDayAreaStyleId) as Style ); 
        }

        [EditorBrowsable(EditorBrowsableState.Never)]
        public void ResetWeekViewDayAreaStyle()
		{
			// Resets the style only if one was already created, then notifies the designer. When
			// none exists there is nothing to do.
			Style obj = base.GetSubObject(WeekViewDayAreaStyleId) as Style;

			if (obj != null)
			{				
				obj.Reset();
				
				this.UpdateDesigner(WeekViewDayAreaStyleId);
			}
		}

		protected override string ControlPrefix
		{
			get { return "igwv_"; }
		}
		
		[PersistenceMode(PersistenceMode.InnerProperty), LocalizedCategory("LC_Behavior"), LocalizedDescription("LC_WebDayView_P_ClientEvents"), TypeConverter(typeof(ExpandableObjectConverter))]
		public WebWeekViewClientEvents ClientEvents
		{
			get 
			{
				// Created lazily with the control's current view-state tracking state and cached
				// under the ClientEvents key.
				WebWeekViewClientEvents clientEvents = this.GetSubObject("ClientEvents") as WebWeekViewClientEvents;
				if(clientEvents == null)
				{
					clientEvents = new WebWeekViewClientEvents(this, this.IsTrackingViewState);
					this.SetSubObject("ClientEvents", clientEvents);
				}

				return clientEvents;
			}
		}
		#endregion


		#region Public Properties

		[DefaultValue(DefaultAppointmentFormatString)]
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LC_WebScheduleView_P_AppointmentFormatString")]		
		public string AppointmentFormatString
		{
			get{ return this.GetValue( AppointmentFormatStringId, DefaultAppointmentFormatString); }
			set{ this.SetValue( AppointmentFormatStringId, value ); }			
		}

		[DefaultValue("<START_DATE_TIME> - <END_DATE_TIME><NEW_LINE><SUBJECT><NEW_LINE>(<LOCATION>)")]
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LC_WebScheduleView_P_AppointmentTooltipFormatString")]
		public string AppointmentTooltipFormatString
		{
			get{ return this.GetValue( AppointmentTooltipFormatStringId, DefaultAppointmentTooltipFormatString); }
			set{ this.SetValue( AppointmentTooltipFormatStringId, value ); }			
		}

		#endregion

		/// <summary>
		/// Finds the start of the week that holds the active day, moves the frame end to fourteen
		/// days after that start, and moves the active day forward seven days. Example: with a
		/// first day of 1 and an active weekday of 3, the start is two days back, and the end is
		/// that start plus 14 days.
		/// </summary>
		private void MoveNextWeek()
		{
			SmartDate MondayDate = new SmartDate();
			Double dayOfWeek = (byte)this.WebScheduleInfo.FirstDayOfWeek;
			Double active    = (byte)this.WebScheduleInfo.ActiveDayUtc.DayOfWeek;
			
			// Default defers to the resolved first day. A value of 0 is then replaced by 1.
			if(dayOfWeek == (byte)Infragistics.WebUI.WebSchedule.FirstDayOfWeek.Default)
				dayOfWeek = (byte)this.WebScheduleInfo.FirstDayOfWeekResolved; 

			if(dayOfWeek == 0)
				dayOfWeek = (byte)1;

			// Steps back to the week start. Equal days need no move, and a later weekday steps
			// back by the difference. An earlier weekday wraps into the previous week: first day 1
			// and active 0 give -(7 - 1) = -6 days.
			if(active == dayOfWeek)
				MondayDate = this.WebScheduleInfo.ActiveDayUtc;
			else if(active < dayOfWeek)
				MondayDate = this.WebScheduleInfo.ActiveDayUtc.AddDays(- (7 - (dayOfWeek - active)));
			else
				MondayDate = this.WebScheduleInfo.ActiveDayUtc.AddDays(-(active - dayOfWeek));
                                                        
			SmartDate SundayDate = MondayDate.AddDays(7);
            
			// SundayDate is seven days after MondayDate, so the frame end lands fourteen days
			// after the current week's start.
			this.WebScheduleInfo.FrameInterval.EndDate	= SundayDate.AddDays(7);
			this.WebScheduleInfo.ActiveDayUtc			= this.WebScheduleInfo.ActiveDayUtc.AddDays(7);
		}

		/// <summary>
		/// Uses the same week-start rule as MoveNextWeek. It then moves the frame start to seven
		/// days before that start and the active day back seven days, and leaves the frame end
		/// unchanged.
		/// </summary>
		private void MovePrevWeek()
		{
			SmartDate MondayDate = new SmartDate();
			Double dayOfWeek = (byte)this.WebScheduleInfo.FirstDayOfWeek;
			Double active	 = (byte)this.WebScheduleInfo.ActiveDayUtc.DayOfWeek;

			if(dayOfWeek == (byte)Infragistics.WebUI.WebSchedule.FirstDayOfWeek.Default)
				dayOfWeek = (byte)this.WebScheduleInfo.FirstDayOfWeekResolved; 

			if(dayOfWeek == 0)
				dayOfWeek = (byte)1;	
												
			if(active == dayOfWeek)
				MondayDate = this.WebScheduleInfo.ActiveDayUtc;
			else if(active < dayOfWeek)
				MondayDate = this.WebScheduleInfo.ActiveDayUtc.AddDays(- (7 - (dayOfWeek - active)));
			else
				MondayDate = this.WebScheduleInfo.ActiveDayUtc.AddDays(-(active - dayOfWeek));

			// Holds the previous week's start, seven days before MondayDate.
			SmartDate SundayDate = MondayDate.AddDays(-7);
	
			this.WebScheduleInfo.FrameInterval.StartDate	= SundayDate ;
			this.WebScheduleInfo.ActiveDayUtc				= this.WebScheduleInfo.ActiveDayUtc.AddDays(-7);
		}

		/// <summary>
		/// Sets a 28-day UTC window from 21 days before the active day to 7 days after it, whatever
		/// the first day of the week. It always returns true.
		/// </summary>
		protected override bool SetFrameInterval(FrameInterval frameInterval)
		{
			frameInterval.StartDateUTC = this.WebScheduleInfo.ActiveDayUtc.AddDays(-21);
			frameInterval.EndDateUTC   = this.WebScheduleInfo.ActiveDayUtc.AddDays(7);

			return true;                                     
		}

		protected override string GetResourceCss(string cssStyleSheetName)
		{
			// Only the built-in week view sheet is served. An empty name or that exact name
			// returns it, and any other name returns null.
			if(cssStyleSheetName.Length > 0 && !"Infragistics.WebUI.WebSchedule.ResCss.Default.ig_webweekview.css".Equals(cssStyleSheetName))
				return null;

			return "Infragistics.WebUI.WebSchedule.ResCss.Default.ig_webweekview.css";
		}

		#region ISmartCallbackRender Members

		public override System.Type GetControlType()
		{
			return typeof(Infragistics.WebUI.WebSchedule.WebWeekView);
		}

		/// <summary>
		/// This method initiates rendering for the control. Actual implementation of the rendering is the responsibility of the particular control.
		/// </summary>
		/// <param name="context">A hashTable with parameters necessary to for rendering</param>
		/// <returns>StringWriter that contains the client callback results</returns>
#pragma warning disable 675
        public System.IO.StringWriter Render(System.Collections.Hashtable context)
		{
			// A styles request returns the styles array before the operation is looked at. The
			// four listed operations return the rendered frame's inner markup, and any other
			// operation returns an empty writer.
			string operation = (string)context["operation"];

			System.IO.StringWriter sw = new StringWriter();

			string data = null;
			string requestType = (string)context["requestType"];
			
			if(requestType == "styles")
			{
				return SmartCallback.GetStylesArray(this, this.WebAgent);
			}

			switch(operation) 
			{
				case "Navigate" :
				case "ActiveDaySync":
				case "ActivityUpdate":
				case "SetActiveResource": 
				{
					HtmlTextWriter writer =  new HtmlTextWriter(sw);

					EnsureRenderer();
					// Fixed image names and renderer styles are set up explicitly here before the
					// contents are rendered into the writer.
					this.SetupFixedImageNames();
					((WebWeekViewRenderer)(object)this.renderer).initStyles(this.WebAgent);
					this.renderer.RenderContents(writer);
				
					data = sw.ToString();
				
					// A fresh writer replaces the one the HtmlTextWriter wrapped, so only the
					// trimmed text is returned.
					sw = new StringWriter();

					// Strips the outer element by removing everything through the first '>' and
					// from the last '<' onward. Example: <div x>AB</div> becomes AB.
					int idx = data.IndexOf(">");
					data = data.Remove(0, idx + 1);
					int lastIdx = data.LastIndexOf("<");
					data = data.Remove(lastIdx, data.Length-lastIdx);

					sw.Write(data);

					break;
				}
			}
			return sw;		
		}

		#endregion
#pragma warning restore 675
    }
}
