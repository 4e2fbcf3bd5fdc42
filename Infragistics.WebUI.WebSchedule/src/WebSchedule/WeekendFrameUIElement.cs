#region Using directives

using System;
using System.Web.UI;

using Infragistics.WebUI.WebSchedule;
using Infragistics.WebUI.Shared;
using Infragistics.WebUI.Shared.Render;

#endregion // Using directives

namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	///		Wrapper UIElement for a compressed weekend.
	/// </summary>
	/// <seealso cref="Infragistics.WebUI.WebSchedule.RenderContext"/>
	internal class WeekendFrameUIElement : UIElement
	{
		/// <summary>
		///		Constructs an instance of an UIElement for a weekend.
		/// </summary>
		/// <param name="rc">The RenderContext for the week.</param>
		/// <param name="target">The user object for this weekend.</param>
		public WeekendFrameUIElement(MonthWeekRenderContext rc, 
													Object target, 
													out IUIHierarchyNode node) : base( target, out node )
		{
			IUIHierarchyBuilder builder = Implementation.GetHierarchyBuilder() ;

			this.sc = rc.StyleContext;
			IUIHierarchyNode child;
			// create half day rc's
			DateTime satDate = rc.FirstDate;
			while (satDate.DayOfWeek != DayOfWeek.Saturday)
			{
				satDate = satDate.AddDays(1.0);
			}
			MonthDayRenderContext satRC = rc.GetMonthDayRenderContext(satDate);
			MonthDayRenderContext sunRC = rc.GetMonthDayRenderContext(satDate.AddDays(1));

			// render two half day frames
			new HalfDayFrameUIElement(satRC, satDate, out child );
			builder.AppendChild( node, child );

			new HalfDayFrameUIElement(sunRC, sunRC.Date, out child );
			builder.AppendChild( node, child );	

			this.itemStructClass = rc.IsWeekendCompressed ? "MonthCItem" : "MonthFItem";
		}

		internal bool SideBySide
		{
			get { return this.sideBySide; }
			set { this.sideBySide = value; }
		}

		private void CascadeSideBySide(IUIHierarchyNodeList children)
		{
			foreach (IUIHierarchyNode c in children)
			{
				HalfDayFrameUIElement hdFrame = c.Node as HalfDayFrameUIElement ;
				if (hdFrame != null)
				{
					hdFrame.SideBySide = sideBySide;
				}
			}
		}

		/// <summary>
		///		Renders this UIElement to the provided HtmlTextWriter.
		/// </summary>
		/// <param name="sink">The HtmlTextWriter to write to.</param>
		public override void Render(HtmlTextWriter sink )
		{
			if (this.container != null && this.container.HasChildNodes)
			{
				this.CascadeSideBySide (this.container.ChildNodes);
			}

			RenderStyle(sink, this.itemStructClass);

			sink.RenderBeginTag( HtmlTextWriterTag.Td );
			sink.AddAttribute( HtmlTextWriterAttribute.Cellpadding, "0" );
			sink.AddAttribute( HtmlTextWriterAttribute.Cellspacing, "0" );
			sink.AddAttribute( HtmlTextWriterAttribute.Border, "0" );
			sink.AddAttribute( HtmlTextWriterAttribute.Height, "100%" );
			sink.AddAttribute( HtmlTextWriterAttribute.Width, "100%" );
			sink.AddStyleAttribute("overflow", "visible" );
			sink.AddStyleAttribute( "table-layout", "fixed" );
			sink.RenderBeginTag( HtmlTextWriterTag.Table );

			if ( this.sideBySide)
			{
				sink.RenderBeginTag( HtmlTextWriterTag.Tr );
				base.Render(sink);
				sink.RenderEndTag();				
			}
			else
			{
				base.Render(sink);
			}
			
			sink.RenderEndTag();
			sink.RenderEndTag();	
		}
		private bool sideBySide;
		private StyleContext sc;
		private string itemStructClass;
	}
}
