/*
 * Builds a six-week month grid from week contexts numbered 1 to 6 and renders the weeks in order.
 * One pair of occurrence tables is shared by all six renders, so each activity's first and latest
 * nodes are tracked across the grid. Only week 0 is flagged as first and week 5 as last for
 * arrows.
 */
#region Using directives

using System;
using System.Collections;
using System.Web.UI;

using Infragistics.WebUI.WebSchedule;
using Infragistics.WebUI.Shared;
using Infragistics.WebUI.Shared.Render;

#endregion // Using directives

namespace Infragistics.WebUI.WebSchedule
{
	internal class WebMonthViewWeeks : UIElement
	{
		internal WebMonthViewWeeks( MonthRenderContext context, Object target ) : base( target )
		{		

			for ( int i = 0; i < 6; i++ )
			{
				WebMonthViewWeek week = new WebMonthViewWeek( context.GetMonthWeekRenderContext( i + 1 ), target );
				this.Children.Add( week );
			}

		}

		public override void Render( HtmlTextWriter sink )
		{
			Hashtable firstOccurences = new Hashtable();
			Hashtable lastOccurences = new Hashtable();

			for ( int i = 0; i < 6; i++ )
			{
				WebMonthViewWeek w = this.Children[i] as WebMonthViewWeek;
				if ( w != null )
				{
					w.RenderWithArrows( sink, firstOccurences, lastOccurences, i == 0, i == 5 );
				}
				else
				{
					this.Children[i].Render( sink );
				}
			}
		}
	}
}
