/*
 * Renders the week-number cell at the left of a week's header row. Its rowspan is 4 plus, when
 * multi-day banners are on, the parent week's MaxTasks, which matches the rows that week writes.
 * The target must be a boxed int or the constructor's cast throws.
 */
#region Using directives

using System;
using System.Web.UI;

using Infragistics.WebUI.WebSchedule;
using Infragistics.WebUI.Shared;
using Infragistics.WebUI.Shared.Render;

#endregion // Using directives

namespace Infragistics.WebUI.WebSchedule
{
	internal class WebMonthViewWeekNumber : UIElement
	{
		private int weekNumber;
		private MonthWeekRenderContext rc;
		internal WebMonthViewWeekNumber( MonthWeekRenderContext context, Object target ) : base( target )
		{
			this.weekNumber = ((int)target);
			this.rc = context;
		}

		public override void Render( HtmlTextWriter sink )
		{
			WebMonthView view = (WebMonthView)this.rc.View;
			this.RenderStyle( sink, view.WeekNumberStyle );

			// rendering a rowspan for all of the max apps for the week.

			int max = 4;
			if ( this.rc.ScheduleInfo.EnableMultiDayEventBanner )
			{
				// The parent is reached through the hierarchy node; if it is not a
				// WebMonthViewWeek, the rowspan stays 4.
				WebMonthViewWeek parent = this.container.ParentNode.Node as WebMonthViewWeek;
				
				if ( parent != null )
				{
					AppointmentsInfo fo = parent.GetAppInfo();
					max += fo.MaxTasks;
				}
			}
			
			sink.AddAttribute( HtmlTextWriterAttribute.Rowspan, max.ToString() );	
			
			if (rc.Section508Compliant)
				sink.AddAttribute("scope", "row");

			sink.RenderBeginTag( HtmlTextWriterTag.Td );
			sink.Write( this.weekNumber.ToString() );
			sink.RenderEndTag();
		}
	}
}
