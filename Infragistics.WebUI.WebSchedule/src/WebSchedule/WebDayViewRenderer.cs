using System;
using System.Collections;
using System.Text;
using System.Web.UI;

using System.Web.UI.WebControls;


using Infragistics.WebUI.Shared;
using Infragistics.WebUI.Shared.Render;

using Infragistics.WebUI.WebControls;

namespace Infragistics.WebUI.WebSchedule
{
    /// <summary>
    /// Class for rendering of client-side features of WebDayView.
    /// </summary>
    public class WebDayViewRenderer :	SmartRenderer
    {				
		#region Member Variables

        //DayViewRenderContext          lazily created context that stores information about the individual blocks of UI and layout that are needed when rendering. This context can be reset when a new publication occurs (rendering a child control, like a navbutton, to a string) by setting resetContext to true.
        private DayViewRenderContext context;
        //bool                          if true, the next time context is referenced, a new context object will be created.
        private bool resetContext;
		#endregion Member Variables

		#region Properties

        private WebDayView View
        {
            get { return this.smartWebControl as WebDayView; }
        }

        private DayViewRenderContext Context
        {
            get 
            {
                if (this.context == null || this.resetContext)
                    this.context = new DayViewRenderContext(this.View, this);
                return this.context;
            }
        }
		#endregion Properties

		#region Constructor
		public WebDayViewRenderer( WebDayView view, WebAgent webAgent ) : base( view, webAgent )
		{
		}
		#endregion Constructor

        #region Base class overrides

		#region InitializeStyles

		/// <summary>
		/// Ensures that the styling properties of the inherited web control have been resolved for rendering. 
		/// </summary>
		/// <param name="webAgent">The <see cref="WebAgent"/> object that has information about the requesting agent</param>        
		protected override void InitializeStyles( WebAgent webAgent ) 
		{ 

            WebDayView view = this.View;

			if ( !webAgent.EnableAppStylingResolved )
			{
				webAgent.InitializeStyle( view.ControlStyle as Infragistics.WebUI.Shared.Style, 0);

                webAgent.InitializeStyle( view.CaptionHeaderStyle, 0 );

                webAgent.InitializeStyle( view.DayHeaderStyle, 0 );
                webAgent.InitializeStyle( view.WorkingTimeSlotStyle, 5 );
                webAgent.InitializeStyle( view.NonWorkingTimeSlotStyle, 0 );
                webAgent.InitializeStyle( view.TodayHeaderStyle, 20 );
				webAgent.InitializeStyle( view.TimeSlotLabelStyle, 20 );
                webAgent.InitializeStyle(view.TimeSlotLabelMinutesStyle, 20);
                webAgent.InitializeStyle( view.AllDayEventAreaStyle, 15 );
                webAgent.InitializeStyle(view.AllDayEventAreaSelectedStyle, 20);
                webAgent.InitializeStyle( view.AllDayEventStyle, 15 );
                webAgent.InitializeStyle( view.AllDayEventSelectedStyle, 20 );
				webAgent.InitializeStyle( view.AppointmentStyle, 15 );

                webAgent.InitializeStyle(view.ActivityEdgeStyle, 15);
                webAgent.InitializeStyle(view.ActivityEdgeLeftStyle, 15);
                webAgent.InitializeStyle(view.ActivityHoverStyle, 20);
                webAgent.InitializeStyle(view.SelectedAppointmentStyle, 30);
                webAgent.InitializeStyle(view.ActivityEdgeBusyStyle, 25);
                webAgent.InitializeStyle(view.ActivityEdgeTentativeStyle, 25);
                webAgent.InitializeStyle( view.ActivityEdgeOutofOfficeStyle, 25 );
                webAgent.InitializeStyle(view.ActivityEdgeFreeStyle, 25);
                webAgent.InitializeStyle(view.NavigationButtonStyle, 25);

                webAgent.InitializeStyle(view.MultiDayEventArrowLeftStyle, 15);
                webAgent.InitializeStyle(view.MultiDayEventArrowRightStyle, 15);
                webAgent.InitializeStyle(view.FadedAppointmentStyle, 15);
                webAgent.InitializeStyle(view.ResourceButtonStyle, 15);
                webAgent.InitializeStyle(view.ResourceButtonActiveStyle, 15);
                
                

			}
            else
            {
				webAgent.InitializeStyleRole( view.ControlStyle as Infragistics.WebUI.Shared.Style, 0);

				webAgent.InitializeStyleRole( view.CaptionHeaderStyle, 1 );
				webAgent.InitializeStyleRole( view.DayHeaderStyle, 2 );
				
				webAgent.InitializeStyleRole( view.WorkingTimeSlotStyle, 11 );
				webAgent.InitializeStyleRole( view.NonWorkingTimeSlotStyle, 10 );
				webAgent.InitializeStyleRole( view.TodayHeaderStyle, 3 );
				webAgent.InitializeStyleRole( view.TimeSlotLabelStyle, 4 );
                webAgent.InitializeStyleRole(view.TimeSlotLabelMinutesStyle, 5);
                webAgent.InitializeStyleRole(view.AllDayEventAreaStyle, 6);
                webAgent.InitializeStyleRole(view.AllDayEventAreaSelectedStyle, 9);
                webAgent.InitializeStyleRole(view.AllDayEventStyle, 7);
                webAgent.InitializeStyleRole(view.AllDayEventSelectedStyle, 8);
                webAgent.InitializeStyleRole( view.AppointmentStyle, 12 );

                webAgent.InitializeStyleRole( view.ActivityEdgeStyle, 15 );
                webAgent.InitializeStyleRole( view.ActivityEdgeLeftStyle, 16 );
                webAgent.InitializeStyleRole(view.ActivityHoverStyle, 13);
                webAgent.InitializeStyleRole(view.SelectedAppointmentStyle, 14);
                webAgent.InitializeStyleRole(view.ActivityEdgeBusyStyle, 17);
                webAgent.InitializeStyleRole(view.ActivityEdgeTentativeStyle, 18);
                webAgent.InitializeStyleRole( view.ActivityEdgeOutofOfficeStyle, 19 );
                webAgent.InitializeStyleRole( view.ActivityEdgeFreeStyle, 20 );
                webAgent.InitializeStyleRole(view.NavigationButtonStyle, 21);
                webAgent.InitializeStyleRole(view.FadedAppointmentStyle, 24);
                webAgent.InitializeStyleRole(view.ResourceButtonStyle, 26);
                webAgent.InitializeStyleRole(view.ResourceButtonActiveStyle, 27);
                webAgent.InitializeStyleRole(view.WebScheduleInfo.VisibleResources.UnassignedResource.Style, 25);

                webAgent.InitializeStyleRole(view.MultiDayEventArrowLeftStyle, 22);
                webAgent.InitializeStyleRole(view.MultiDayEventArrowRightStyle, 23);
            }

			base.InitializeStyles( webAgent ); 
		}
		#endregion InitializeStyles

		#region RenderControlProperties
		/// <summary>
        /// This method is used to collect the minimal list of values necessary for the initialization of the frame extension
		/// </summary>
		/// <param name="propertyList">Ordered list of object to be serialized</param>
		/// <param name="buffer">StringBuffer</param>		
		protected override void RenderControlProperties( ArrayList propertyList, StringBuilder buffer ) 
		{
            WebDayView wc = this.View;

            //WebScheduleInfo id. Properties are all pulled from datasource
			propertyList.Add( wc.WebScheduleInfo.ClientID);

            StringBuilder visibleDaysString = new StringBuilder();
            int i;
            SmartDate date;
            for (i = 0; i < this.Context.VisibleDays.Length; i++)
            {
                date = this.Context.VisibleDays[i];
                if (i > 0)
                    visibleDaysString.Append("-");
                visibleDaysString.Append(date.Year).Append("-").Append(date.Month - 1).Append("-").Append(date.Day);
            }
            propertyList.Add(visibleDaysString.ToString());

            propertyList.Add(wc.ActivityHeightMinimum);
            propertyList.Add(wc.ActivityWidthMinimum);
            propertyList.Add((int)wc.TimeSlotInterval); 
            propertyList.Add(this.Context.ChildSlots);
            propertyList.Add( this.Context.View.ScrollPosition );

            propertyList.Add((this.Context.swapTimeSlots ? 0 : this.Context.StartWorkingSlot));

            propertyList.Add( this.Context.View.Section508Compliant );
            propertyList.Add( this.Context.View.EnableKeyboardNavigation );

            //force an empty day from midnight to midnight
            int startTime = 0;
            int endTime = 1440 * 60 * 1000;

            propertyList.Add(startTime);
            propertyList.Add(endTime);

            propertyList.Add(wc.EnableActivityMoving);
            propertyList.Add(wc.EnableActivityResizing);
            propertyList.Add(wc.EnableAutoActivityDialog);
            propertyList.Add(wc.EnableInPlaceActivityEditing);
            propertyList.Add(wc.Enabled);	

			propertyList.Add(wc.ActivityHoverStyle);
            propertyList.Add(wc.AllDayEventAreaSelectedStyle);
            propertyList.Add(wc.AllDayEventSelectedStyle);
            propertyList.Add(wc.ActivityEdgeBusyStyle);
            propertyList.Add(wc.ActivityEdgeTentativeStyle);
            propertyList.Add(wc.ActivityEdgeOutofOfficeStyle);
            propertyList.Add(wc.ActivityEdgeFreeStyle);
            propertyList.Add(wc.SelectedAppointmentStyle);
            propertyList.Add(wc.CaptionHeaderVisible);
            propertyList.Add((int)((WebScheduleViewBase)this.smartWebControl).NavigationAnimation);

            //faded appt
            propertyList.Add(wc.FadedAppointmentStyle);
            
			base.RenderControlProperties( propertyList, buffer);
		}
		#endregion RenderControlProperties

        internal string GetControlProps()
        {
            System.Collections.ArrayList propertyList = new System.Collections.ArrayList();
            StringBuilder sb = new StringBuilder();
            this.RenderControlProperties(propertyList, sb);
            sb.Remove(sb.ToString().LastIndexOf(","), 1);            
            return sb.ToString();
        }

        internal void initStyles(WebAgent webAgent)
        {
            this.InitializeStyles(webAgent);    
        }

		#region RenderContents
		/// <summary>
		/// Renders the html tag of the WebDayView. 
		/// </summary>
		/// <param name="writer">The html writer with which the specific web control is to be rendered.</param>
        public override void RenderContents(HtmlTextWriter writer)
		{
            IUIHierarchyNode uieFrameUie = null;
            DayViewFrameUie frameUie = new DayViewFrameUie( this.Context, null , out uieFrameUie );

            //reset the context so we avoid any bizarre problems caused by us rendering a child control to a string (e.g. a navbutton).
            this.resetContext = true;

            frameUie.Render(writer);                        
		}		
		#endregion RenderContents		
		#endregion Base class overrides
	}	
}
