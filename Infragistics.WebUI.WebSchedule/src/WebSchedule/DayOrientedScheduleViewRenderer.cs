using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Text;

using Infragistics.WebUI.Shared;
using Infragistics.WebUI.WebControls;
using Style = Infragistics.WebUI.Shared.Style;

namespace Infragistics.WebUI.WebSchedule
{
	internal class DayOrientedScheduleViewRenderer : SmartRenderer
	{
		[EditorBrowsable( EditorBrowsableState.Never )]
		protected object view;

		private DayOrientedScheduleView View
		{
			get { return this.view as DayOrientedScheduleView; }
		}

		[EditorBrowsable( EditorBrowsableState.Never )]
		internal StyleContext	styleContext;

		/// <summary>
		/// Constructor for a renderer for static UI elements
		/// </summary>
		public DayOrientedScheduleViewRenderer( DayOrientedScheduleView view, WebAgent webAgent ): 
			base( view, webAgent )
		{
			if( this.view == null ) this.view = view;

			this.styleContext = new StyleContext();
		}

		private void InitializeResourceStyles()
		{
			// Initialize style from all registered resource styles
			foreach( Resource resrc in View.WebScheduleInfo.VisibleResources ) 
			{
				this.webAgent.InitializeStyle( resrc.Style, 150 );
			}
		}

		/// <summary>
		/// Helper method to initialize the StyleContext class with all customized active Style references.
		/// </summary>
		/// <param name="webAgent"><see cref="WebAgent"/> used to initialize all <see cref="Style"/> references as necessary</param>
		protected override void InitializeStyles( WebAgent webAgent )
		{
			this.InitializeResourceStyles();

			// Check to see if we can use App Styling references
			if( webAgent.EnableAppStylingResolved ) 
			{
				webAgent.InitializeStyleRole( ((WebControlBase)View).ControlStyle as Style, 0 );
				webAgent.InitializeStyleRole( View.CaptionHeaderStyle, 1 );
				webAgent.InitializeStyleRole( View.DayHeaderStyle, 2 );
				webAgent.InitializeStyleRole( View.TodayHeaderStyle, 3 );
				webAgent.InitializeStyleRole( View.ActiveDayHeaderStyle, 4 );
				webAgent.InitializeStyleRole( View.DayStyle, 5 );
				webAgent.InitializeStyleRole( View.ActiveDayStyle, 6 );
				webAgent.InitializeStyleRole( View.TodayStyle, 7 );
				webAgent.InitializeStyleRole( View.AppointmentStyle, 8);
				webAgent.InitializeStyleRole( View.SelectedAppointmentStyle, 9 );
				webAgent.InitializeStyleRole( View.AllDayEventStyle, 10 );
				webAgent.InitializeStyleRole( View.NavigationButtonStyle, 11 );
				webAgent.InitializeStyleRole( View.MultiDayEventArrowLeftStyle, 12 );
				webAgent.InitializeStyleRole( View.MultiDayEventArrowRightStyle, 13 );
				webAgent.InitializeStyleRole( View.FadedAppointmentStyle, 17 );
				webAgent.InitializeStyleRole( View.ResourceButtonStyle, 15 );
				webAgent.InitializeStyleRole( View.ResourceButtonActiveStyle, 16 );
			}
			else
			{
				// Just initialize the rendered styles with user, theme, or Default Styles
				webAgent.InitializeStyle( View.CaptionHeaderStyle, 0 );
				webAgent.InitializeStyle( View.DayHeaderStyle, 0 );
				webAgent.InitializeStyle( View.TodayHeaderStyle, 15 );
				webAgent.InitializeStyle( View.ActiveDayHeaderStyle, 99 );
				webAgent.InitializeStyle( View.DayStyle, 0 );
				webAgent.InitializeStyle( View.ActiveDayStyle, 99 );
				webAgent.InitializeStyle( View.TodayStyle, 15 );
				webAgent.InitializeStyle( View.AppointmentStyle, 0);
				webAgent.InitializeStyle( View.SelectedAppointmentStyle, 20 );
				webAgent.InitializeStyle( View.AllDayEventStyle, 0 );
				webAgent.InitializeStyle( View.NavigationButtonStyle, 0 );
				webAgent.InitializeStyle( View.MultiDayEventArrowLeftStyle, 0 );
				webAgent.InitializeStyle( View.MultiDayEventArrowRightStyle, 0 );
				webAgent.InitializeStyle( View.FadedAppointmentStyle, 0 );
				webAgent.InitializeStyle( View.ResourceButtonStyle, 0 );
				webAgent.InitializeStyle( View.ResourceButtonActiveStyle, 0 );
			}

			// WebMonth support - add web month styles
			if( View is WebMonthView )
			{
				Style dayDivStyle = new Style(false);
				dayDivStyle.Width  = Unit.Percentage(100);
				dayDivStyle.Height = Unit.Percentage(100);
				ClientMachine capabilities = ((WebControlBase)View).Client;
           
				// don't do the trick for Netscape
				if (capabilities.IsFirefox || capabilities.IsNetscape)
					dayDivStyle.CustomRules = "overflow:auto; white-space:nowrap; ";
				else
					dayDivStyle.CustomRules = "table-layout:fixed; overflow-x: hidden; overflow-y: auto;";

				dayDivStyle.Cursor = Cursors.Default;

				Style allDayDivStyle = new Style( false );
				allDayDivStyle.Width  = Unit.Percentage(100);
				allDayDivStyle.Height = Unit.Percentage(1);
				allDayDivStyle.Cursor = Cursors.Default;

				// these are actually internal class names than can be used by the ControlPropertiesDynaMastoid 
				// to initialize the style context via reflection -- but they will not be rendered as part of the JS.
				webAgent.InitializeStyle(allDayDivStyle, 999);
				webAgent.InitializeStyle(dayDivStyle, 999);
				this.Structures.Add("DayDiv",   dayDivStyle);
				this.Structures.Add("AllDayDiv", allDayDivStyle);
				this.Structures.Add("DayHeaderDiv", allDayDivStyle); // same style as all day div
			}

			// Intialize the custom StyleContext class that will be used to support identifying specific Styles in a div-context when 
			// RenderStyle... calls are made on the WebAgent object; this also enables accurate Style rendering as necessary for AppStyling.
			//
			// It's important to note that AppStyling does not necessarily equal class > div > control style cascade...
			if( styleContext == null ) styleContext = new StyleContext();

			// individual appointment
			styleContext.AddStyle( typeof(AppointmentUIElement), "Appointment", View.AppointmentStyle ); 
			styleContext.AddStyle( typeof(AppointmentUIElement), "FadedAppointment", View.FadedAppointmentStyle ); 
			styleContext.AddStyle( typeof(AppointmentUIElement), "AllDayEvent", View.AllDayEventStyle );
			styleContext.AddStyle( typeof(AppointmentUIElement), "MultiDayEventArrowLeft", View.MultiDayEventArrowLeftStyle );
			styleContext.AddStyle( typeof(AppointmentUIElement), "MultiDayEventArrowRight", View.MultiDayEventArrowRightStyle );
			styleContext.AddStyle( typeof(AppointmentUIElement), "Resource", View.WebScheduleInfo.VisibleResources.UnassignedResource.Style );
			styleContext.AddStyle( typeof(NavButtonUIElement), "ResourceButton", View.ResourceButtonStyle );
			styleContext.AddStyle( typeof(NavButtonUIElement), "ResourceButtonActive", View.ResourceButtonActiveStyle );

			// Day styles
			styleContext.AddStyle( typeof(DayFrameUIElement), "ActiveDay", View.ActiveDayStyle );
			styleContext.AddStyle( typeof(DayFrameUIElement), "Today", View.TodayStyle );
			styleContext.AddStyle( typeof(DayFrameUIElement), "Day", View.DayStyle );
			styleContext.AddStyle( typeof(DayHeadingUIElement), "DayHeader", View.DayHeaderStyle );
			styleContext.AddStyle( typeof(DayHeadingUIElement), "TodayHeader", View.TodayHeaderStyle );
			styleContext.AddStyle( typeof(DayHeadingUIElement), "ActiveDayHeader", View.ActiveDayHeaderStyle );

			// Navigation buttons classes
			styleContext.AddStyle( typeof(NavButtonUIElement), "NavButton", View.NavigationButtonStyle );

			base.InitializeStyles( webAgent );
		}

		/// <summary>
		/// Adds the style properties of the view to the list of control properties to be rendered.
		/// </summary>
		/// <param name="propertyList">List of Control properties that need to be rendered</param>
		/// <param name="buffer">StringBuilder buffer to add ControlProperties to</param>
		protected override void RenderControlProperties( ArrayList propertyList, StringBuilder buffer )
		{
			// All the styles that belong to this view are set
			// to be a property of this view.  This allows configuration
			// peristence to be achieved.
			propertyList.Add( ((DayOrientedScheduleView)smartWebControl).ActiveDayHeaderStyle );
			propertyList.Add( ((DayOrientedScheduleView)smartWebControl).ActiveDayStyle );
			propertyList.Add( ((DayOrientedScheduleView)smartWebControl).AllDayEventStyle );
			propertyList.Add( ((DayOrientedScheduleView)smartWebControl).AppointmentStyle );
			propertyList.Add( ((DayOrientedScheduleView)smartWebControl).SelectedAppointmentStyle );
			propertyList.Add( ((DayOrientedScheduleView)smartWebControl).DayHeaderStyle );
			propertyList.Add( ((DayOrientedScheduleView)smartWebControl).DayStyle );
			propertyList.Add( ((DayOrientedScheduleView)smartWebControl).TodayHeaderStyle );
			propertyList.Add( ((DayOrientedScheduleView)smartWebControl).TodayStyle );
			propertyList.Add( ((DayOrientedScheduleView)smartWebControl).MultiDayEventArrowLeftStyle );
			propertyList.Add( ((DayOrientedScheduleView)smartWebControl).MultiDayEventArrowRightStyle );
			propertyList.Add( ((DayOrientedScheduleView)smartWebControl).FadedAppointmentStyle );
			propertyList.Add( ((DayOrientedScheduleView)smartWebControl).ResourceButtonStyle );
			propertyList.Add( ((DayOrientedScheduleView)smartWebControl).ResourceButtonActiveStyle );

			// Render the ControlProperties JSON structure
			base.RenderControlProperties( propertyList, buffer);
		}
	}
}
