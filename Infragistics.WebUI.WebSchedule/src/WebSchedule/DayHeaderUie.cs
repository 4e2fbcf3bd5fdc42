/*
 * Renders one day's header cell, formatting the date with the context's day text format and the
 * view's resolved culture. When the flag is set, it adds a narrow filler cell after the header.
 * DayHeadersUie sets ExtraTD, IsToday and Index before rendering.
 */
namespace Infragistics.WebUI.WebSchedule
{
	using System;
	using Infragistics.WebUI.Shared;
	using Infragistics.WebUI.Shared.Render;
	using System.Web;
	using System.Web.UI;
	using System.Web.UI.WebControls;
    using WSC = Infragistics.WebUI.WebSchedule;

    /// <summary>
    /// Represents a UIE that renders a day header.
    /// </summary>
    internal class DayHeaderUie : Infragistics.WebUI.WebSchedule.DayViewUieBase
    {
		/// <summary>
		/// When true, Render adds a 16px filler cell after the header cell.
		/// </summary>
		bool extraTD;
		/// <summary>
		/// When true, the today header style is appended over the day header style.
		/// </summary>
		bool isToday;
		int index = -1;

        #region DayHeaderUie constructor

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="context">Information about the current day view.</param>
        /// <param name="day">Day to which the day header corresponds.</param>
        /// <param name="node">Node in a UI element hierarchy.</param>
        public DayHeaderUie(DayViewRenderContext context, SmartDate day, out IUIHierarchyNode node) : base(context, day, out node)
        {
        }

        #endregion // DayHeaderUie constructor

		internal bool ExtraTD
		{
			set { this.extraTD = value; }
		}

		internal bool IsToday
		{
			set { this.isToday = value; }
		}

		internal int Index
		{
			set { this.index = value; }
		}

        #region Methods Overrides

        #region Render

        /// <summary>
        /// Renders the UIE.
        /// </summary>
        /// <param name="sink">Output stream associated with the HTML TextWriter class that renders HTML content on the client.</param>
        public override void Render(HtmlTextWriter sink)
        {
            SmartDate day = (SmartDate)this.Target;

			// The header cell drops its right border here, and the filler cell drops its left
			// border below, so no border shows between them.
			if (this.extraTD) 
			{
				sink.AddStyleAttribute("border-right", "0");
			}

            Infragistics.WebUI.Shared.Style style = this.Context.View.DayHeaderStyle;

			if (this.isToday)
			{
                // The merged style is kept in the same variable, so the filler cell below also
                // uses the today styling.
                style = this.AppendStyle(style, this.Context.View.TodayHeaderStyle);
				this.Context.View.WriteEmbeddedBackImage(sink, style, ImageCssTypes.TodayHeader);;
			}
            this.RenderStyle(sink, style);

            sink.AddAttribute("uie", "DayHeader");

            if (this.Context.View.Section508Compliant)
            {
                // The id combines the client id with the day of month; a view "S1" on the 5th gets
                // "S1_Day5".
                sink.AddAttribute(HtmlTextWriterAttribute.Id, String.Format("{0}_Day{1}", this.Context.View.ClientID, day.Day));
            }

			sink.RenderBeginTag(HtmlTextWriterTag.Td);

			// In overflow-div mode, the text is wrapped in a div with overflow hidden, and the div
			// is closed before the cell.
			if (this.Context.IsOverflowDiv)
			{
				sink.AddStyleAttribute("overflow", "hidden");
				sink.RenderBeginTag(HtmlTextWriterTag.Div);
			}

			string text = Context.dayTextFormat;
			text = day.Value.ToString(text, this.Context.View.CultureInfoResolved);
            text = WebScheduleInfo.ToInnerText(text, false);
			sink.Write(text);

            if (this.Context.IsOverflowDiv)
            {
				sink.RenderEndTag();
            }

			sink.RenderEndTag();

			if (!this.extraTD) 
			{
				return;
			}

			// The filler is 16px wide with a 1px font, so its non-breaking space does not widen
			// it.
			sink.AddAttribute("uie", "FIX0");
			sink.AddStyleAttribute(HtmlTextWriterStyle.Width, "16px");
			sink.AddStyleAttribute("font-size", "1px");
			sink.AddStyleAttribute("border-left", "0");
			
            this.RenderStyle(sink, style);
			
            sink.RenderBeginTag(HtmlTextWriterTag.Td);
			sink.Write("&nbsp;");
			sink.RenderEndTag();
        }

        #endregion // Render

        #endregion // Methods Overrides
    }
}
