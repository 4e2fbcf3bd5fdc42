/*
 * Builds one week as a hierarchy of child elements and renders it as a single table row. That
 * row's one cell spans every column and holds a nested full-size table. The constructor appends an
 * optional week number, then one frame per column: a DayFrameUIElement for an ordinary day or,
 * with a compressed weekend, a WeekendFrameUIElement for Saturday that also covers Sunday.
 * base.Render writes the children into the nested table's only row.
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
	/// <seealso cref="Infragistics.WebUI.WebSchedule.RenderContext"/>
	internal class WeekUIElement : UIElement
	{
		private MonthWeekRenderContext rc;
		private int colSpan;

		public WeekUIElement(MonthWeekRenderContext rc, 
														Object target, 
														out IUIHierarchyNode node) : base( target, out node )
		{
			IUIHierarchyNode child;
			IUIHierarchyBuilder builder = Implementation.GetHierarchyBuilder();
			this.rc = rc;
			this.colSpan = rc.DaysPerWeek;
			
			if ( rc.HasWeekNumbers )
			{
				new WeekNumberUIElement( rc, rc.WeekNumber, out child );
				builder.AppendChild( node, child );
				// colSpan counts the outer columns; for example, 6 days plus a week number gives
				// 7.
				this.colSpan += 1;
			}
			
			DateTime fDate = rc.FirstDate;
			for(int i = 0; i < rc.DaysPerWeek; i++)
			{
				if (fDate.DayOfWeek == System.DayOfWeek.Sunday && rc.IsWeekendCompressed)
				{
					fDate = fDate.AddDays(1.0);
					continue;
				}
				else if (fDate.DayOfWeek == System.DayOfWeek.Saturday && rc.IsWeekendCompressed)
				{
					// The weekend frame covers Saturday and Sunday, so the date moves two days
					// while the loop counts one column.
					new WeekendFrameUIElement(rc, fDate, out child);
					builder.AppendChild( node, child);
					fDate = fDate.AddDays(2.0);
					continue;
				}
				else
				{
					MonthDayRenderContext dayContext = rc.GetMonthDayRenderContext( fDate );
					new DayFrameUIElement(dayContext, fDate, out child );
					builder.AppendChild( node, child );	
				}

				fDate = fDate.AddDays(1.0);
			}
		}

		public override void Render(	HtmlTextWriter sink )
		{

			if ( this.rc.IsFirstWeek )
			{
				sink.AddAttribute( HtmlTextWriterAttribute.Id, ((Control)this.rc.View).ClientID + "_FirstWeek" );
			}
			
			// The closing tags below come in reverse order: inner row, table, cell, outer row.
			sink.RenderBeginTag( HtmlTextWriterTag.Tr );
			sink.AddAttribute( HtmlTextWriterAttribute.Colspan, this.colSpan.ToString());
			sink.RenderBeginTag( HtmlTextWriterTag.Td );

			// add table

			sink.AddAttribute( HtmlTextWriterAttribute.Cellpadding, "0" );
			sink.AddAttribute( HtmlTextWriterAttribute.Cellspacing, "0" );
			sink.AddAttribute( HtmlTextWriterAttribute.Border, "0" );
			sink.AddAttribute( HtmlTextWriterAttribute.Height, "100%" );
			sink.AddAttribute( HtmlTextWriterAttribute.Width, "100%" );

			sink.RenderBeginTag( HtmlTextWriterTag.Table );

			// add a row

			sink.RenderBeginTag( HtmlTextWriterTag.Tr );

			// render through them

			base.Render( sink );

			// end row

			sink.RenderEndTag();

			// end table

			sink.RenderEndTag();

			// end td

			sink.RenderEndTag();

			// end row

			sink.RenderEndTag();
		}


		
	}
}
