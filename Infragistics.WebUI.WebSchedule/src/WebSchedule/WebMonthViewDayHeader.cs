/*
 * Renders the header cell of one month-grid day, showing the day number. Styles are chosen by
 * whether the day is in the displayed month, then extended for today and for the active date. The
 * cell carries a uie marker and a date attribute that a script can read.
 */
namespace Infragistics.WebUI.WebSchedule
{
	using System;
	using Infragistics.WebUI.Shared.Render;
    
	using System.Web.UI;

	internal class WebMonthViewDayHeader : UIElement
	{
		public MonthDayRenderContext rc;

		internal WebMonthViewDayHeader(MonthDayRenderContext context, object target): base ( target )
		{
			rc = context;				
		}

		public override void Render(HtmlTextWriter sink)
		{
			WebMonthView view = rc.View as WebMonthView;
			Infragistics.WebUI.Shared.Style style = null;
			style = rc.IsActiveMonth ? view.DayHeaderStyle : view.OtherMonthDayHeaderStyle;

            if (view.WebScheduleInfo.TimeZoneToday.Value == rc.Date) 
            {
                style = AppendStyle(style,view.TodayHeaderStyle);
                view.WriteEmbeddedBackImage(sink, style, ImageCssTypes.TodayHeader);
            }

			// The active day's header also gets an id built from the view's client id.
			if (rc.ActiveDate == rc.Date)
			{
				style = AppendStyle(style, view.ActiveDayHeaderStyle);
				sink.AddAttribute(HtmlTextWriterAttribute.Id, view.ClientID + "_ActiveDay");
			}

            DateTime dat = rc.Date;
			// Attributes added before RenderBeginTag are queued and written onto the td that
			// follows.
			RenderStyle(sink, style);

            if (rc.IsWeekendCompressed && rc.Date.DayOfWeek == DayOfWeek.Sunday)
                sink.AddAttribute("uie", "COMPDAYHEADER");
            else
                sink.AddAttribute("uie", "DAYHEADER");
			
			// The month is written zero-based: the 5th of March of year Y becomes "Y,2,5".
			sink.AddAttribute("date", dat.Year +  "," + (dat.Month - 1) + "," + dat.Day);

			sink.RenderBeginTag(HtmlTextWriterTag.Td);			
			sink.Write(rc.DayNumber);
			sink.RenderEndTag();
		}
	}	
}
