/*
 * Produces the week view's markup and its client property list. RenderContents sizes the outer
 * element and derives a per-row height in a WeekViewRenderContext. It then passes rendering to a
 * WebWeekViewFrame built on that context. InitializeStyles rebuilds the style context on each
 * call, and initStyles lets WebWeekView run it during callbacks.
 */
using System;
using System.Collections;
using System.Web.UI;
using System.Web.UI.WebControls;

using Infragistics.WebUI.Shared;
using Infragistics.WebUI.WebControls;

namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// Renders the WebWeekView control.
	/// </summary>
	internal class WebWeekViewRenderer : DayOrientedScheduleViewRenderer
	{					
		/// <summary>
		/// DefaultCaptionHeight is taken off the usable height when the caption header shows.
		/// DefaultHeaderHeight is the value passed with the day-area style role.
		/// </summary>
		internal const int DefaultCaptionHeight = 26;
		internal const int DefaultHeaderHeight  = 18;

		/// <summary>
		/// Used when the view's Width or Height is empty.
		/// </summary>
		private const int DefaultHeight		= 350;
		private const int DefaultWidth		= 550;

		private WebWeekView View
		{
			get { return this.view as WebWeekView; }
		}		

		public WebWeekViewRenderer(WebWeekView view, Infragistics.WebUI.Shared.WebAgent webAgent) : base(view, webAgent)
		{
			if(this.view == null)
				this.view = view;
		}

		protected override void InitializeStyles(Infragistics.WebUI.Shared.WebAgent webAgent)
		{
			// Clearing first stops repeated calls, such as a callback after a page render, from
			// adding entries twice. Close runs only after the base and both local entries have
			// been added.
			this.styleContext.Clear();
			
			if(webAgent.EnableAppStylingResolved)
			{
				webAgent.InitializeStyleRole( this.View.WeekViewDayAreaStyle, DefaultHeaderHeight);
				webAgent.InitializeStyleRole( this.View.FadedAppointmentStyle, 17);
				webAgent.InitializeStyleRole( this.View.ResourceButtonStyle, 15);
				webAgent.InitializeStyleRole( this.View.ResourceButtonActiveStyle, 16);
			}
			else
			{
				webAgent.InitializeStyle( this.View.WeekViewDayAreaStyle, 0);
			}
			
			base.InitializeStyles(webAgent);

			this.styleContext.AddStyle(typeof(WebWeekViewCaptionHeader), "WeekCaptionHeader", this.View.CaptionHeaderStyle);
			this.styleContext.AddStyle(typeof(WebWeekViewDayArea), "DayArea", this.View.WeekViewDayAreaStyle);
			this.styleContext.Close();
		}

		protected override void RenderControlProperties(System.Collections.ArrayList propertyList, System.Text.StringBuilder buffer)
		{
			// Entries are appended in this fixed order before the base adds its own. Inserting or
			// moving one shifts the position of every entry after it.
			propertyList.Add( ((WebWeekView)this.smartWebControl).CaptionHeaderVisible);
			propertyList.Add( ((WebWeekView)this.smartWebControl).EnableAutoActivityDialogResolved);

			propertyList.Add( ((WebWeekView)this.smartWebControl).WebScheduleInfo.ClientID);
			propertyList.Add( ((WebWeekView)this.smartWebControl).ControlStyle);
			propertyList.Add( ((WebWeekView)this.smartWebControl).CaptionHeaderStyle);
			propertyList.Add( ((WebWeekView)this.smartWebControl).WeekViewDayAreaStyle);
			
			propertyList.Add( (int)((WebWeekView)this.smartWebControl).NavigationAnimation);

            propertyList.Add( ((WebWeekView)this.smartWebControl).Section508Compliant);
			propertyList.Add( ((WebWeekView)this.smartWebControl).EnableKeyboardNavigation);
			
			base.RenderControlProperties(propertyList, buffer);
		}

		public override void RenderContents(System.Web.UI.HtmlTextWriter writer)
		{
			WeekViewRenderContext ctx = new WeekViewRenderContext(this.View, this);
			
			WebWeekViewFrame frame = new WebWeekViewFrame(ctx, null);
			
			
			// Width falls back to 550 pixels when unset and is otherwise written as given.
			Unit width;
			if((width = this.View.Width).IsEmpty)
				width = Unit.Pixel(DefaultWidth);

			writer.AddStyleAttribute(HtmlTextWriterStyle.Width, width.ToString());

				
			Unit height;
			if((height = this.View.Height).IsEmpty)
				height = Unit.Pixel(DefaultHeight);

			// Only a pixel height yields a row height. Percent or other units leave rowHeight at 0
			// and skip the clamping below.
			ctx.rowHeight = height.Type.Equals(UnitType.Pixel) ? (int)height.Value : 0;

			// The expression reduces to EnableMultiResourceView on the schedule info combined with
			// EnableMultiResourceCaption on the view, because the last operand of the OR alone
			// decides it.
			bool multiResViewVisible = this.View.WebScheduleInfo.EnableMultiResourceView && 
										((this.View.WebScheduleInfo.EnableMultiResourceCaption && this.View.EnableMultiResourceCaption) 
										||  this.View.EnableMultiResourceCaption);

			if (ctx.rowHeight > 0)
			{
				if (this.View.CaptionHeaderVisible)
					ctx.rowHeight -= DefaultCaptionHeight;

				if (multiResViewVisible)
					ctx.rowHeight -= 27;


				
				// The remaining height is split across three rows. Example: the default 350 with
				// the caption shown gives (350 - 26) / 3 = 108.
				ctx.rowHeight = ctx.rowHeight/3;

				const int minRowHeight = 44;

				// Rows below 44 pixels are clamped, and the element height is recomputed from
				// them. Example: a height of 150 with the caption gives 124 / 3 = 41, so rows
				// become 44 and the height becomes 44 * 3 + 26 = 158.
				if (ctx.rowHeight < minRowHeight)
				{
					ctx.rowHeight = minRowHeight;
					height = Unit.Pixel(minRowHeight*3 + (this.View.CaptionHeaderVisible ? DefaultCaptionHeight : 0));	
				}				
			}

			writer.AddStyleAttribute(HtmlTextWriterStyle.Height, height.ToString());
			RenderStyle(writer, this.View.ControlStyle as Infragistics.WebUI.Shared.Style);
			
			frame.Render(writer);
		}

		/// <summary>
		/// Exposes the protected InitializeStyles so WebWeekView.Render can rebuild styles before
		/// rendering a callback.
		/// </summary>
		internal void initStyles(Infragistics.WebUI.Shared.WebAgent webAgent)
		{
			this.InitializeStyles(webAgent);
		}
	}
	

}
