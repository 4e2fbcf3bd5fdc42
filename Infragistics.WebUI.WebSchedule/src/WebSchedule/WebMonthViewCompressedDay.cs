/*
 * Builds and renders one day cell of the month grid in its compressed form. The constructor turns
 * each activity of the day context into an all-day or appointment child element. Render writes a
 * table cell with an inner scrolling div, then renders the children that ShouldRenderChild
 * accepts. RenderBegin and RenderEnd are public so the same cell shell can be opened and closed
 * separately, and each RenderBegin call needs a matching RenderEnd.
 */
namespace Infragistics.WebUI.WebSchedule
{
	using System;
	using Infragistics.WebUI.Shared.Render;
	using System.Web.UI;
	
	internal class WebMonthViewCompressedDay : UIElement
	{
		private MonthDayRenderContext rc;
		private bool isEmpty = false;

		internal WebMonthViewCompressedDay(MonthDayRenderContext context, object target) : base (target)
		{
			rc = context;
			Implementation.GetHierarchyBuilder();		
			for(int i = 0; i < rc.Count; i++)	
			{
				ActivityProxy p = rc[i];
				UIElement ae = null;
				IUIHierarchyNode hierarchyNode;
				// An activity counts as all-day when it is flagged so or spans calendar dates,
				// e.g. 23:00 to 01:00 the next day becomes an AllDayUIElement.
				if ((p.AllDayEvent || p.Start.Date != p.End.Date))
					ae = new AllDayUIElement(rc, p, out hierarchyNode);
				else
					ae = new AppointmentUIElement(rc, p, out hierarchyNode);
				Children.Add(ae);
			}					
			// An empty day later writes a non-breaking space so the cell still has content.
			isEmpty = rc.Count == 0;
		}
		
		public override void Render(HtmlTextWriter sink)
		{
			//wrapping div element
			RenderBegin(sink, false);
			//Empty Cell
			if (isEmpty)
			{
				sink.Write("&nbsp;");
			}
			else if (container != null && container.HasChildNodes)
			{
				// Children are reached through the container's hierarchy nodes here, not through
				// the Children list filled in the constructor.
				foreach(IUIHierarchyNode node in (container as IUIHierarchyNode).ChildNodes)
				{
					UIElement element = node.Node;
					if (this.ShouldRenderChild(element))
					{
						element.Render(sink);
						this.PostRenderChild(sink, element);
					}
				}
			}
            
			RenderEnd(sink);
		}

		public void RenderBegin(HtmlTextWriter sink, bool forAllDayEventBanner)
		{
			WebMonthView view = rc.View as WebMonthView;
			Infragistics.WebUI.Shared.Style style = null;
			// The base style depends on whether the date belongs to the displayed month; today and
			// active-day styles are layered on top only for the normal cell.
			style = rc.IsActiveMonth ? view.CompressedDayStyle : view.OtherCompressedDayStyle;
			
			if (!forAllDayEventBanner)
			{
                if ( rc.IsToday)
                    style = this.AppendStyle(style, view.TodayStyle);

                if (rc.IsDayActive(rc.Date))
                 style = this.AppendStyle(style, view.ActiveDayStyle);

			}
			
			RenderStyle(sink, style);

			// Sunday cells are tagged differently from other days, and ShouldRenderChild also
			// treats Sunday as a special case.
			if (rc.Date.DayOfWeek == DayOfWeek.Sunday)
			{
				sink.AddAttribute("uie", "COMPDAY");
			}
			else
			{
				sink.AddAttribute("uie", "DAY");
			}

			// The banner variant drops the fixed height and the top and bottom borders so it sits
			// flush against the neighbouring rows.
			if (forAllDayEventBanner)
             sink.AddAttribute(HtmlTextWriterAttribute.Style, "height:auto; border-top-width:0px; border-top-style:none; border-bottom-width:0px; border-bottom-style:none;");

			sink.RenderBeginTag(HtmlTextWriterTag.Td);
			
			//these second level div is used to position the child element
			sink.AddAttribute("style", "height:100%; width:100%; white-space:nowrap; overflow:auto; overflow-x:hidden;");
			sink.AddAttribute("uie", "APPTAREA");
			sink.RenderBeginTag(HtmlTextWriterTag.Div);
		}

		public void RenderEnd(HtmlTextWriter sink)
		{
			// Closes the APPTAREA div first, then the cell, in the order RenderBegin opened them.
			sink.RenderEndTag();            
			sink.RenderEndTag();
		}

		protected override bool ShouldRenderChild(UIElement child)
		{
			if (child == null)
				return false;

			// On Sunday every child is rendered, all-day items included, even when the multi-day
			// banner is on.
			if (rc.Date.DayOfWeek == DayOfWeek.Sunday)
				return true;

			// On other days, all-day items are left out when the schedule draws multi-day events
			// as a banner instead.
			if (child is AllDayUIElement && rc.ScheduleInfo.EnableMultiDayEventBanner
				)
				return false;

			return true;
		}
	}
}
