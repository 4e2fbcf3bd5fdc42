/*
 * Renders one month-navigation button, either previous or next, chosen by the string target passed
 * to the constructor. Its style combines the shared navigation style with the style of its
 * direction. The button is hidden with display:none when navigation buttons or the caption header
 * are turned off. In design mode it is left out entirely instead.
 */
using System;
using Infragistics.WebUI.Shared;
using Infragistics.WebUI.Shared.Render;
using System.Web.UI;

using System.Web;

namespace Infragistics.WebUI.WebSchedule
{
	internal class WebMonthViewNavigationButtons : UIElement
	{
		private string type = "";
		private MonthRenderContext rc;

		internal WebMonthViewNavigationButtons(MonthRenderContext context, object target): base ( target )
		{
			this.rc = context;
			this.type = (string)target;			
		}

		public override void Render(HtmlTextWriter sink)
		{
			WebMonthView view = rc.View as WebMonthView;	
			Infragistics.WebUI.Shared.Style old = ((WebMonthView)rc.View).NavigationButtonStyle;
			Infragistics.WebUI.Shared.Style newStyle = type == "Prev" ? view.NavigationButtonPrevStyle : view.NavigationButtonNextStyle;
			// At design time nothing is written. At run time the button is still emitted but
			// hidden, so it keeps its place in the markup.
			if (!view.NavigationButtonsVisible || !view.CaptionHeaderVisible)
			{
				if (((Infragistics.WebUI.WebControls.WebControlBase)(view as Control)).IsDesignMode)
				{
					return;
				}
				sink.AddStyleAttribute("display", "none");
			}
			
			Infragistics.WebUI.Shared.Style navStyle = this.AppendStyle(old, newStyle); 
			RenderStyle(sink, navStyle);

			// With keyboard navigation or Section 508 support, the button takes the view's tab
			// index. Otherwise it is taken out of the tab order with -1 and hidefocus.
			if (view.EnableKeyboardNavigation || view.Section508Compliant)
				sink.AddAttribute(HtmlTextWriterAttribute.Tabindex, view.TabIndex.ToString());
			else
			{
				sink.AddAttribute("hidefocus", "true");
				sink.AddAttribute(HtmlTextWriterAttribute.Tabindex, "-1");
			}

			// The uie marker is the type in upper case, e.g. "PREV" or "NEXT".
			sink.AddAttribute("uie", type.ToUpper());
			sink.AddAttribute(HtmlTextWriterAttribute.Type, "button");
			sink.RenderBeginTag(HtmlTextWriterTag.Button);
			
			//WRITE IMAGE
			sink.AddAttribute(HtmlTextWriterAttribute.Align, "middle");
			view.WriteImage(sink, type == "Prev" ? ImageTypes.Prev : ImageTypes.Next);

			sink.RenderEndTag();						
		}				
	}
}
