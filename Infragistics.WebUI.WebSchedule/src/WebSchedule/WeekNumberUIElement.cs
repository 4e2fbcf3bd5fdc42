#region Using directives

using System;
using System.Web.UI;

using Infragistics.WebUI.WebSchedule;
using Infragistics.WebUI.Shared;
using Infragistics.WebUI.Shared.Render;

#endregion // Using directives

namespace Infragistics.WebUI.WebSchedule
{
	/// <seealso cref="Infragistics.WebUI.WebSchedule.RenderContext"/>
	internal class WeekNumberUIElement : UIElement
	{
		/// <summary>
		/// Constructs an instance of an UIElement for a week number.
		/// <param name="rc">The RenderContext for the week number.</param>
		/// <param name="target">The user object for this week number.</param>
		/// </summary>
		public WeekNumberUIElement(MonthWeekRenderContext rc, Object target, out IUIHierarchyNode node) : base( target, out node )
		{
			this.isSection508compliant = rc.Section508Compliant;
  		this.clientId = ((Control)rc.View).ClientID;

			this.weekNumber = (int) target;
			this.isAlternateMonth = rc.IsAlternateMonth;
			this.sc = rc.StyleContext;
		}

		/// <summary>
		/// Renders this UIElement to the provided HtmlTextWriter.
		/// </summary>
		/// <param name="sink">The HtmlTextWriter to write to.</param>
		public override void Render(HtmlTextWriter sink )
		{
			// [591] BR19523 
			// Use the alternate week number style if the date has a specified month style
			Style ws = (this.isAlternateMonth ? this.sc.GetStyle(typeof(WeekNumberUIElement), "AlternateMonthWeekNumber") : this.sc.GetStyle(typeof(WeekNumberUIElement), "WeekNumber"));
			base.RenderStyle(sink, ws);

			// [FB926] render ID attribute for week number anchors.  This
			// contributes to the accessibility compliance of the control in
			// support of Sections 508 and 11.
  		if (isSection508compliant && clientId != null)
  		{
  			sink.AddAttribute(HtmlTextWriterAttribute.Id, String.Format("{0}_Wk{1}", this.clientId, weekNumber));
  		}

			sink.RenderBeginTag( HtmlTextWriterTag.Td );
			if (this.weekNumber < 10)
			{
				sink.AddStyleAttribute("visibility", "hidden");
				sink.RenderBeginTag( HtmlTextWriterTag.Span );
				sink.Write("0");
				sink.RenderEndTag();
				sink.Write(this.weekNumber);
			}
			else
			{
				sink.Write( this.weekNumber );
			}			
			sink.RenderEndTag();
		}
		private int weekNumber;
		private bool isAlternateMonth;
		private bool isSection508compliant;
		private string clientId;
		private StyleContext sc;
	}
}
