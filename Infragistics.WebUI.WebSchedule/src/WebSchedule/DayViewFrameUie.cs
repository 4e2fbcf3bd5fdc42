/*
 * Builds the day view's child tree and renders the outer frame around it. The constructor appends
 * children in a fixed order: optional multi-resource caption, optional caption header, day
 * headers, optional all-day section, time-slot section, then appointments. Render re-tests the
 * same conditions and walks those children by position with nChildIndex, so the two orders must
 * stay in step. The output is an outer table or div, then a fixed-layout header table with day
 * headers and all-day rows, then a scrolling div holding time slots and appointments.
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
    /// Represents a UIE that renders the frame of the day view.
    /// </summary>
    internal class DayViewFrameUie : Infragistics.WebUI.WebSchedule.DayViewUieBase
    {
        #region DayViewFrameUie constructor

        /// <summary>
        /// Number of visible days, passed to the day headers, the all-day section and the
        /// appointments.
        /// </summary>
        int visibleDays;
        WebScheduleInfo scheduleInfo;

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="context">Information about the current day view.</param>
        /// <param name="target">Target object of the UIE.</param>
        /// <param name="node">Node in a UI element hierarchy.</param>
        public DayViewFrameUie(
			DayViewRenderContext context, 
			object target, 
			out IUIHierarchyNode node) 
			: base(context, target, out node)
        {
            IUIHierarchyNode childNode;

			IUIHierarchyBuilder nodeBuilder = this.Implementation.GetHierarchyBuilder();
			this.visibleDays = context.VisibleDays.Length;

            this.scheduleInfo = context.View.WebScheduleInfo;


			if (scheduleInfo.EnableMultiResourceView)
			{
				// With multi-resource view on, the caption child is added whenever the view's
				// EnableMultiResourceCaption is true. Render tests the same expression to decide
				// whether child 0 is this caption.
				if ( (scheduleInfo.EnableMultiResourceCaption && context.View.EnableMultiResourceCaption) || 
					   context.View.EnableMultiResourceCaption)
				{
					IUIHierarchyNode caption;
					MultiResourceViewCaption multiResourceViewCaption = new MultiResourceViewCaption(context, out caption);
					nodeBuilder.AppendChild(node, caption);
				}
			}

			if (this.Context.View.CaptionHeaderVisible)
			{
				CaptionUie captionUie = new CaptionUie(context, this.Context.View.CaptionHeaderText, out childNode);
				nodeBuilder.AppendChild(node, childNode);
			}

			DayHeadersUie dayHeadersUie = new DayHeadersUie(context, this.visibleDays, out childNode);
			nodeBuilder.AppendChild(node, childNode);

			if (this.Context.allowAllDayEvents)
			{
				AllDayEventSectionUie allDayEventSectionUie = new AllDayEventSectionUie(context, this.visibleDays, out childNode);
				nodeBuilder.AppendChild(node, childNode);
			}

			TimeSlotSectionUie timeSlotSectionUie = new TimeSlotSectionUie(context, null, out childNode);
			nodeBuilder.AppendChild(node, childNode);

			AppointmentsUie appointmentsUie = new AppointmentsUie(context, this.visibleDays, out childNode);
			nodeBuilder.AppendChild(node, childNode);

			// The renderer is initialized only after every child has been appended.
			this.InitializeRenderer(context.Renderer);
        }

        #endregion // DayViewFrameUie constructor

        #region Methods Overrides

        #region Render

        /// <summary>
        /// Renders the UIE.
        /// </summary>
        /// <param name="sink">Output stream associated with the HTML TextWriter class that renders HTML content on the client.</param>
        public override void Render(HtmlTextWriter sink)
        {
            sink.AddAttribute(HtmlTextWriterAttribute.Id, this.Context.View.ClientID);
            sink.AddAttribute("ig_mark", this.Context.View.ClientID);

            if (this.Context.View.EnableKeyboardNavigation || this.Context.View.Section508Compliant)
            {
                sink.AddAttribute(HtmlTextWriterAttribute.Tabindex, this.Context.View.TabIndex.ToString());
            }

            if (!this.Context.IsFullHeight)
                sink.AddAttribute("uie", "MAIN");

            string title = this.Context.View.ToolTip;

            if (title.Length > 0)
            {
                sink.AddAttribute(HtmlTextWriterAttribute.Title, title);
            }

            // This stays 100% for a table layout outside Firefox; otherwise the branch below
            // replaces it with a pixel height.
            string height = "100%";

            Unit viewHeight = this.Context.ControlStyle.Height;

            if (this.Context.IsFullHeight)
            {
                sink.AddAttribute("uie", "FULL");
            }
            else if (!this.Context.IsTable || this.Context.View.Client.IsFirefox)
            {
                // The header height is subtracted from the control's pixel height, or from 300
                // when the height is not in pixels, with a floor of 20. For example, 400px with
                // 120px of headers gives "280px", and 300 minus 290 gives "20px".
                int totalHeight = 300;
                if (viewHeight.Type.Equals(UnitType.Pixel)) totalHeight = (int)viewHeight.Value;
                totalHeight -= this.Context.HeightOfHeaders;
                if (totalHeight < 20) totalHeight = 20;

                height = String.Format("{0}px", totalHeight);
            }

            bool widthSet = false;

            AttributeCollection attributes = this.Context.View.Attributes;
            if (attributes != null)
            {
                if (attributes.CssStyle != null)
                {
                    // Style entries from the control's attributes are copied onto the frame. A
                    // WIDTH key in any letter case sets widthSet, so the control width is not
                    // written a second time below.
                    foreach (string key in attributes.CssStyle.Keys)
                    {
                        sink.AddStyleAttribute(key, attributes.CssStyle[key]);
                        string idName = key.ToUpper(System.Globalization.CultureInfo.InvariantCulture);

                        if (idName.Equals("WIDTH"))
                        {
                            widthSet = true;
                        }
                    }
                }

                foreach (string key in attributes.Keys)
                {
                    // The style attribute is skipped because its entries were already written one
                    // by one above.
                    if (!key.ToUpper(System.Globalization.CultureInfo.InvariantCulture).Equals("STYLE"))
                    {
                        sink.AddAttribute(key, attributes[key]);
                    }
                }
            }

            Infragistics.WebUI.Shared.Style controlStyle = this.Context.ViewStyle;

            if (!viewHeight.IsEmpty)
            {
                // The height is written only in design mode or as a percentage. Pixel heights go
                // only into the scrolling area's computed height.
                if (this.Context.View.IsDesignMode || viewHeight.Type.Equals(UnitType.Percentage))
                {
                    sink.AddStyleAttribute(HtmlTextWriterStyle.Height, viewHeight.ToString(System.Globalization.CultureInfo.InvariantCulture));
                }
            }

            if (!widthSet)
            {
                Unit viewWidth = this.Context.ControlStyle.Width;
                if (!viewWidth.IsEmpty)
                {
                    sink.AddStyleAttribute(HtmlTextWriterStyle.Width, viewWidth.ToString(System.Globalization.CultureInfo.InvariantCulture));
                }
            }

            if (!controlStyle.Height.IsEmpty && !this.Context.View.IsDesignMode) // keep the height in design mode - this is because of headers
            {
                controlStyle.Height = Unit.Empty;
            }

            if (this.Context.IsTable)
            {
                sink.AddAttribute(HtmlTextWriterAttribute.Border, "0");
                sink.AddAttribute(HtmlTextWriterAttribute.Cellspacing, "0");
                sink.AddAttribute(HtmlTextWriterAttribute.Cellpadding, "0");
                // Fixed table layout is used only when the view is not full height.
                if (!this.Context.IsFullHeight)
                    sink.AddStyleAttribute("table-layout", "fixed");
                this.RenderStyle(sink, controlStyle);
                sink.RenderBeginTag(HtmlTextWriterTag.Table);

                sink.RenderBeginTag(HtmlTextWriterTag.Tr);
                sink.RenderBeginTag(HtmlTextWriterTag.Td);
            }
            else
            {
                this.RenderStyle(sink, controlStyle);
                sink.RenderBeginTag(HtmlTextWriterTag.Div);
            }

			// Index of the next child to render; it advances in the same order the constructor
			// appended the children.
			int nChildIndex = 0;

			if (scheduleInfo.EnableMultiResourceView)
			{
				if ( (scheduleInfo.EnableMultiResourceCaption && this.Context.View.EnableMultiResourceCaption) || 
					 this.Context.View.EnableMultiResourceCaption)
				{
					sink.AddAttribute("uie", "MRC");
					ChildNode(nChildIndex++).Render(sink);
				}
			}

			if (this.Context.View.CaptionHeaderVisible)
			{
				sink.AddAttribute("uie", "TOP1");
				ChildNode(nChildIndex++).Render(sink);
			}

			sink.AddAttribute("uie", "TOP2");
            sink.AddAttribute(HtmlTextWriterAttribute.Border, "0");
            sink.AddAttribute(HtmlTextWriterAttribute.Cellspacing, "0");
            sink.AddAttribute(HtmlTextWriterAttribute.Cellpadding, "0");
			sink.AddStyleAttribute("table-layout", "fixed");
			sink.AddStyleAttribute(HtmlTextWriterStyle.Width, "100%");
			sink.RenderBeginTag(HtmlTextWriterTag.Table);

			sink.RenderBeginTag(HtmlTextWriterTag.Tr);

			if (this.Context.View.TimeSlotLabelAreaVisible)
			{
				Infragistics.WebUI.Shared.Style timeSlotLabelStyle = this.Context.View.TimeSlotLabelStyle;
				this.RenderStyle(sink, timeSlotLabelStyle);

				// By default the label cell spans the day header row and one all-day row. In
				// banner mode it spans MaxTasks plus one, so 3 banner rows give 4. Child
				// nChildIndex + 1 is the all-day section only when all-day events are allowed;
				// otherwise it is the time-slot section, the type test fails, and the span stays
				// 2.
				int rowSpan = 2;

				// MultiDayEventBanner
				if (scheduleInfo.EnableMultiDayEventBanner && ChildNode(nChildIndex + 1) is Infragistics.WebUI.WebSchedule.AllDayEventSectionUie)
				{
					AppointmentsInfo appInfo = ((Infragistics.WebUI.WebSchedule.AllDayEventSectionUie)ChildNode(nChildIndex + 1)).GetAppInfo();

					if (appInfo.MaxTasks > 0)
					{
						rowSpan = appInfo.MaxTasks + 1;
					}

				}

				sink.AddAttribute("rowspan", rowSpan.ToString());
				sink.RenderBeginTag(HtmlTextWriterTag.Td);

				sink.Write("&nbsp;");
				sink.RenderEndTag();
			}

			// Renders the day headers inside the header row opened above.
			ChildNode(nChildIndex++).Render(sink);

			sink.RenderEndTag();

			//All Day Events
			if (this.Context.allowAllDayEvents)
			{
				// All-day rows are written into the same header table, after the day header row.
				ChildNode(nChildIndex++).Render(sink);
			}

			sink.RenderEndTag();

			// In table mode, this closes the first cell and row of the outer table, before the
			// scrolling row is opened.
			if (this.Context.IsTable)
			{
				sink.RenderEndTag();
                sink.RenderEndTag();
			}

			// In table mode, the scrolling area is a div at 100% height inside a second row whose
			// cell has the computed height. Otherwise the div itself takes the computed height.
			if (this.Context.IsTable)
			{
				sink.RenderBeginTag(HtmlTextWriterTag.Tr);
				if (!this.Context.IsFullHeight)
					sink.AddAttribute("uie", "BOTT");
				sink.AddStyleAttribute(HtmlTextWriterStyle.Height, height);
				sink.RenderBeginTag(HtmlTextWriterTag.Td);

				
				sink.AddAttribute("uie", "SCRL");
				sink.AddStyleAttribute(HtmlTextWriterStyle.Height, "100%");
			} 
			else 
			{
				sink.AddAttribute("uie", "SCRL1");
				sink.AddStyleAttribute(HtmlTextWriterStyle.Height, height);
			}

            // The scroll div scrolls only when the view is not full height, and it is always
            // relatively positioned.
            if (!this.Context.IsFullHeight)
                sink.AddStyleAttribute("overflow", "auto");

			sink.AddStyleAttribute("position", "relative");

			sink.RenderBeginTag(HtmlTextWriterTag.Div);

			//TimeSlotSection
			ChildNode(nChildIndex++).Render(sink);

			//Appointments
			ChildNode(nChildIndex++).Render(sink);

			sink.RenderEndTag();

			if (this.Context.IsTable)
			{
				// close the bottom cell
				sink.RenderEndTag();
				// close the bottom row
				sink.RenderEndTag();
			}

			// Closes the outer table or div opened before the header content.
			sink.RenderEndTag();
        }

        #endregion // Render

        #endregion // Methods Overrides
    }
}
