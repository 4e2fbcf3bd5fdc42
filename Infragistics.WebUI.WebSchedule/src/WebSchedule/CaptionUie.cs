/*
 * Renders the caption header as a full-width borderless table with one row. The row holds an
 * optional previous-button cell, the caption text cell, and an optional next-button cell. The
 * caption string arrives as the UIE target. RenderButton writes each navigation button inside its
 * own vertically centered cell, marking it BUT1 or BUT2 through the "uie" attribute.
 */
namespace Infragistics.WebUI.WebSchedule
{
    using System;
    using System.Web;
    using System.Web.UI;
    using System.Web.UI.WebControls;
    using Infragistics.WebUI.Shared;
    using Infragistics.WebUI.Shared.Render;

    /// <summary>
    /// Represents a UIE that renders the caption header.
    /// </summary>
    internal class CaptionUie : Infragistics.WebUI.WebSchedule.DayViewUieBase
    {
        #region CaptionUie constructor

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="context">Information about the current day view.</param>
        /// <param name="text">Text of the caption.</param>
        /// <param name="node">Node in a UI element hierarchy.</param>
        public CaptionUie(
			DayViewRenderContext context, 
			string text, 
			out IUIHierarchyNode node) : base(context, text, out node)
        {
        }

        #endregion // CaptionUie constructor

        #region Methods Overrides

        #region Render

        /// <summary>
        /// Renders the UIE.
        /// </summary>
        /// <param name="sink">Output stream associated with the HTML TextWriter class that renders HTML content on the client.</param>
        public override void Render(HtmlTextWriter sink)
        {
			Infragistics.WebUI.Shared.Style style = this.Context.View.CaptionHeaderStyle;

			sink.AddAttribute(HtmlTextWriterAttribute.Border, "0");
            sink.AddAttribute(HtmlTextWriterAttribute.Cellspacing, "0");
            sink.AddAttribute(HtmlTextWriterAttribute.Cellpadding, "0");
            sink.AddStyleAttribute("width", "100%");

			// The background image and style are queued before the table tag begins, so they
			// attach to the outer table rather than to a cell.
			this.Context.View.WriteEmbeddedBackImage(sink, style, ImageCssTypes.MonthHeader);
            this.RenderStyle(sink, style);
            sink.RenderBeginTag(HtmlTextWriterTag.Table);
            sink.RenderBeginTag(HtmlTextWriterTag.Tr);

            if (this.Context.View.NavigationButtonsVisible)
            {
                this.RenderButton(sink, true);
                // Queued after the left button's cell is closed, this width applies to the caption
                // cell, which then takes all remaining width. It is added only when the buttons
                // are shown.
                sink.AddStyleAttribute("width", "100%");
            }
            
			sink.AddAttribute("uie", "CAPT");
            sink.RenderBeginTag(HtmlTextWriterTag.Td);

            string text = (string)this.Target;
            // An empty or null caption writes a non-breaking space so the cell still renders.
            // Otherwise the text is passed through ToInnerText before it is written.
            if (text == null || text.Length == 0)
            {
                text = "&nbsp;";
            }
            else
            {
                text = Infragistics.WebUI.WebSchedule.WebScheduleInfo.ToInnerText(text, true);
            }

            sink.Write(text);
            sink.RenderEndTag();

            if (this.Context.View.NavigationButtonsVisible)
            {
                this.RenderButton(sink, false);
            }

            // These close the row and the table opened at the start of Render.
            sink.RenderEndTag();
            sink.RenderEndTag();
        }

        #endregion // Render

        #endregion // Methods Overrides
        
		#region Private Methods

        private void RenderButton(HtmlTextWriter sink, bool left)
        {
            sink.AddAttribute(HtmlTextWriterAttribute.Valign, "middle");
            sink.RenderBeginTag(HtmlTextWriterTag.Td);

			sink.AddAttribute("uie", left ? "BUT1" : "BUT2");
            this.RenderStyle(sink, this.Context.View.NavigationButtonStyle);

            // The button joins the tab order with the view's TabIndex only under keyboard
            // navigation or Section 508 mode. Otherwise it gets tabindex -1 and a hidefocus
            // attribute.
            if (this.Context.View.EnableKeyboardNavigation || this.Context.View.Section508Compliant)
            {
                sink.AddAttribute(HtmlTextWriterAttribute.Tabindex, this.Context.View.TabIndex.ToString());
            }
            else
            {
                sink.AddAttribute(HtmlTextWriterAttribute.Tabindex, "-1");
                sink.AddAttribute("hidefocus", "true");
            }

            if (!this.Context.View.Enabled)
            {
                sink.AddAttribute(HtmlTextWriterAttribute.Disabled, "true");
            }

            sink.AddAttribute(HtmlTextWriterAttribute.Type, "button");
            sink.RenderBeginTag(HtmlTextWriterTag.Button);

            // Queued before WriteImage, the alignment attaches to the next tag that method begins.
            sink.AddAttribute(HtmlTextWriterAttribute.Align, "middle");
            this.Context.View.WriteImage(sink, left ? ImageTypes.PreviousButton : ImageTypes.NextButton);

            // These close the button and its cell, in reverse order of opening.
            sink.RenderEndTag();
            sink.RenderEndTag();
        }

		#endregion // Private Methods
    }
}
