/*
 * Provides the week view's render elements: a base that carries the shared WeekViewRenderContext,
 * and a navigation button that writes a styled HTML button containing the previous or next arrow
 * image.
 */
using System;
using Infragistics.WebUI.Shared;
using Infragistics.WebUI.Shared.Render;
using System.Web.UI;

namespace Infragistics.WebUI.WebSchedule
{
	#region WeekViewUieBase

	internal class WeekViewUieBase : Infragistics.WebUI.Shared.Render.UIElement
	{
		private WeekViewRenderContext context;

		protected WeekViewUieBase(WeekViewRenderContext context, object target) : base(target)
		{
			this.context = context;
		}

		public WeekViewRenderContext Context
		{
			get
			{
				return context;
			}
		}
	}

	#endregion // WeekViewUieBase

	#region NavButtonUIElement

	internal class NavButtonUIElement : WeekViewUieBase
	{

		internal NavButtonUIElement(WeekViewRenderContext context, object target) : base(context, target)
		{
		}

		/// <summary>
		/// The button can take focus only when keyboard navigation or Section 508 compliance is on;
		/// otherwise tabindex -1 and hidefocus keep it out of the tab order.
		/// </summary>
		public override void Render(HtmlTextWriter sink)
		{
			Style style = Context.View.NavigationButtonStyle;
			
			// Setup style pre, write the style/class attribute and any inline scripts
			this.RenderStyle(sink, style);
					
			//  there is no UIE type for nav button, but attach UIE anyway for completeness 
			sink.AddAttribute("uie", (string)this.Target);

			// Implement TabIndex for KeyNavigation
			if (Context.View.EnableKeyboardNavigation || Context.View.Section508Compliant)
				sink.AddAttribute(HtmlTextWriterAttribute.Tabindex, Context.View.TabIndex.ToString());
			else
			{
				sink.AddAttribute(HtmlTextWriterAttribute.Tabindex, "-1");
				sink.AddAttribute("hidefocus", "true");
			}
			sink.AddAttribute(HtmlTextWriterAttribute.Type, "button");
			sink.RenderBeginTag(HtmlTextWriterTag.Button);
			
			// HtmlTextWriter applies attributes to the next begin tag, so this alignment goes to
			// the image written just below, not to the button.
			sink.AddAttribute(HtmlTextWriterAttribute.Align, "middle");

			// A target equal to "Prev" selects WeekPrev; any other target selects WeekNext.
			Context.View.WriteImage(sink, Target.Equals("Prev") ? 
				ImageTypes.WeekPrev : ImageTypes.WeekNext);
			
			sink.RenderEndTag();
		}
	}

	#endregion // NavButtonUIElement

}
