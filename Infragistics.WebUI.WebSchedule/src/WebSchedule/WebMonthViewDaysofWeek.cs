/*
 * Renders the row of weekday names above the month grid. The row begins with an empty cell when
 * week numbers are shown. It then writes seven name cells, or six when the weekend is compressed.
 */
namespace Infragistics.WebUI.WebSchedule
{
	using System;
	using Infragistics.WebUI.Shared;
	using Infragistics.WebUI.Shared.Render;
    
	using System.Web.UI;
	using System.Web.UI.WebControls;

	internal class WebMonthViewDaysofWeek : UIElement
	{
		private MonthRenderContext rc;

		internal WebMonthViewDaysofWeek(MonthRenderContext context, object target): base ( target )
		{
			rc = context;				
		}

		public override void Render(HtmlTextWriter sink)
		{				
			WebMonthView view = rc.View as WebMonthView;			
			DowRenderContext ctxt = rc.GetDayOfWeekRenderContext();
    
			int count = 7;
			if (ctxt.IsCompressedWeekend) 
				count--;
            
			sink.RenderBeginTag(HtmlTextWriterTag.Tr);	
			if (ctxt.HasWeekNumbers)
			{
				RenderStyle(sink, AppendStyle(view.MonthDayOfWeekHeaderStyle, view.WeekNumberStyle));
				sink.RenderBeginTag(HtmlTextWriterTag.Td);
				sink.Write("&nbsp;");
				sink.RenderEndTag();
			}
			int j = 0;
			string name = string.Empty;
			// Column i shows weekday (FirstDayOfWeek + i + j) mod 7. The offset j grows by one
			// each time a day has an empty name, so that day is skipped and later columns shift.
			// For example, with Monday (1) first and i = 5, Saturday (6) is tried. If its name is
			// empty, j becomes 1 and the column shows (1+5+1) mod 7 = 0, Sunday.
			for( int i = 0; i < count; i++ )	
			{
				RenderStyle(sink, view.MonthDayOfWeekHeaderStyle);
				if (ctxt.Section508Compliant)	
				    sink.AddAttribute("scope", "col");
				sink.RenderBeginTag(HtmlTextWriterTag.Td);
				name = ctxt.GetDayName((DayOfWeek)((((int)ctxt.FirstDayOfWeek) + i + j) % 7));
				if (name == string.Empty)
				{
                    j++;
					name = ctxt.GetDayName((DayOfWeek)((((int)ctxt.FirstDayOfWeek) + i + j) % 7));
				}
				sink.Write(name);
				sink.RenderEndTag();				
			}
			sink.RenderEndTag();			
		}				
	}
}
