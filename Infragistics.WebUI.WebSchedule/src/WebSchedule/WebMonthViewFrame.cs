/*
 * Builds the whole month view as one table. The constructor adds child elements in a fixed order:
 * previous button, next button, caption header, weekday row, weeks and multi-resource caption.
 * Render reads them back by position, so indexes 2 to 5 depend on that order. The renderer is
 * initialised only after all children exist. Render opens the table and body, adds optional rows
 * according to the view's visibility flags, always renders the weeks, and then closes both tags.
 */
using Infragistics.WebUI.Shared;
using Infragistics.WebUI.Shared.Render;
using System.Web.UI;

namespace Infragistics.WebUI.WebSchedule
{
	internal class WebMonthViewFrame : UIElement
	{
 		private MonthRenderContext rc;
            		
		internal WebMonthViewFrame(MonthRenderContext context, object target): base ( target )
		{
			rc = context;			
			// Both navigation buttons receive their type name as the target, and
			// WebMonthViewNavigationButtons reads it as a string.
			WebMonthViewNavigationButtons n = new WebMonthViewNavigationButtons(context, "Prev");				
			Children.Add(n);
			
			WebMonthViewNavigationButtons p = new WebMonthViewNavigationButtons(context, "Next");
			Children.Add(p);	
			   
			WebMonthViewCaptionHeader captionHeader = new WebMonthViewCaptionHeader ( context, target );
			captionHeader.NextBtn = n;
			captionHeader.PrevBtn = p;

			Children.Add(captionHeader);

			WebMonthViewDaysofWeek daysofWeek = new WebMonthViewDaysofWeek (context, target);
			Children.Add ( daysofWeek );
			
			WebMonthViewWeeks weeks = new WebMonthViewWeeks(context, target);
			Children.Add (weeks);
		
		
			// The hierarchy node output of MultiResourceViewCaption is not used here.
			IUIHierarchyNode unused = null;	        
            MultiResourceViewCaption multiResourceCaption = new MultiResourceViewCaption(context, out unused);
            Children.Add(multiResourceCaption);

			InitializeRenderer(context.Renderer);
		}

		public override void Render(HtmlTextWriter sink)
		{
            
            bool showCalConMultiResCaption = ((WebMonthView)rc.View).WebScheduleInfo.EnableMultiResourceCaption;
			bool calShowMultiResCaption = ((WebMonthView)rc.View).EnableMultiResourceCaption;
			
			// True exactly when the schedule enables multi-resource view and the month view's own
			// EnableMultiResourceCaption is set, whatever the schedule-level caption flag holds.
			bool needMultiResCaptionHidden = ((WebMonthView)rc.View).WebScheduleInfo.EnableMultiResourceView &&
				(showCalConMultiResCaption && calShowMultiResCaption || showCalConMultiResCaption == false && calShowMultiResCaption == true);

			sink.AddAttribute(HtmlTextWriterAttribute.Cellpadding, "0");
			sink.AddAttribute(HtmlTextWriterAttribute.Cellspacing, "0");
			// Fixed table layout takes column widths from the first row, which is why the hidden
			// row below is emitted first in multi-resource mode.
			sink.AddStyleAttribute("table-layout", "fixed");
			sink.AddStyleAttribute("height", "100%");
			sink.AddStyleAttribute("width", "100%");
			
			// MonthStyle is applied to the table only under the HTML doctype.
			if (((WebMonthView)rc.View).DocType == DocType.HTML)
			{
				RenderStyle(sink, ((WebMonthView)rc.View).MonthStyle);	
			}

			sink.RenderBeginTag(HtmlTextWriterTag.Table);
			sink.RenderBeginTag(HtmlTextWriterTag.Tbody);
                    
			if (needMultiResCaptionHidden)
			{
				// special row emitted to get the right width in terms of columns when schedule is in
				// multiresource mode and each day area emits all days in month.
            
				MonthWeekRenderContext ctxt = this.rc.GetMonthWeekRenderContext(1);
				// The column count comes from the first week, plus one for week numbers. For
				// example, 7 days with week numbers give 8 empty cells and a colspan of 8.
				int columnCount = ctxt.DaysPerWeek;
                
				if (((WebMonthView)rc.View).WeekNumbersVisible)
					columnCount++;
                
				sink.AddStyleAttribute(HtmlTextWriterStyle.Display, "none");
				sink.RenderBeginTag(HtmlTextWriterTag.Tr);
				
				for (int i = 0; i < columnCount; i++)			
				{			
					sink.RenderBeginTag(HtmlTextWriterTag.Td);			
					sink.RenderEndTag();			
				}
				sink.RenderEndTag();			
				
				sink.AddAttribute(HtmlTextWriterAttribute.Height, "1%");
				sink.RenderBeginTag(HtmlTextWriterTag.Tr);
				sink.AddAttribute(HtmlTextWriterAttribute.Colspan, columnCount.ToString());
				sink.RenderBeginTag(HtmlTextWriterTag.Td);
				// Index 5 is the multi-resource caption added last in the constructor.
				this.Children[5].Render(sink);				
				sink.RenderEndTag();
				sink.RenderEndTag();
			}
            
			if (((WebMonthView)rc.View).CaptionHeaderVisible)
			{
				Children[2].Render(sink);			
			}
                    
			if (((WebMonthView)rc.View).DayOfWeekHeadersVisible)
			{
				Children[3].Render(sink);			
			}
                    
			// The weeks are always rendered; only the caption header and weekday row depend on
			// visibility flags.
			Children[4].Render(sink);			
                        
			sink.RenderEndTag();
			sink.RenderEndTag();
			
		}			
	}
}
