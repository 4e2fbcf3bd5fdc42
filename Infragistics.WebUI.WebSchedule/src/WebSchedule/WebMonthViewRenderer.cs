/*
 * Renders the month view control. InitializeStyles registers the view's styles with the WebAgent,
 * adds two percentage-sized day-cell structures and maps UIElement types to styles in the style
 * context. RenderControlProperties appends view settings to a positional property list, ending
 * with the base class's entries. RenderContents picks an HTML or XHTML frame element by resolved
 * doc type and renders it inside a div carrying size, custom attributes, tooltip and ids.
 * GetControlProps runs the property rendering outside a page render and returns the buffer without
 * its trailing comma.
 */
using System;
using System.Collections;
using System.Text;
using System.Web.UI;
using System.Web.UI.WebControls;

using Infragistics.WebUI.Shared;
using Infragistics.WebUI.Shared.Render;

namespace Infragistics.WebUI.WebSchedule
{
	internal class WebMonthViewRenderer : DayOrientedScheduleViewRenderer
	{
		#region Private Constants
		/// <summary>
		/// Used by RenderContents when the view's Height or Width is empty, so an unset Width
		/// renders as "500px".
		/// </summary>
		private const int DefaultHeight = 500;
		private const int DefaultWidth	= 500;
		#endregion // Private Constants

		#region Private Properties
		/// <summary>
		/// Returns null when the stored view is not a WebMonthView.
		/// </summary>
		private WebMonthView View
		{
			get 
			{ 
				return this.view as WebMonthView; 
			}
		}
		#endregion // Private Properties

		#region Constructors
		public WebMonthViewRenderer(WebMonthView view, WebAgent webAgent)
			: base(view, webAgent)
		{
			// The base constructor may already have stored the view; it is assigned here only if
			// that left it null.
			if ( null == this.view )
				this.view = view;
		}
		#endregion // Constructors

		#region Base Class Overrides
		protected override void InitializeStyles(WebAgent webAgent)
		{
			// clear out any previously cached style-related objects in case we were called
			// because we're streaming (webAgent.EnableStreaming == true)
			//
			this.styleContext.Clear();

			// With app styling, each view style is bound to a style role code. Otherwise styles
			// are initialized by numeric index, and the faded appointment, resource button and
			// unassigned resource styles are not initialized here at all.
			if ( webAgent.EnableAppStylingResolved )
			{
				webAgent.InitializeStyleRole(this.View.MonthStyle, StyleRoleCodes.StyleWebMonthViewMonthStyle);
				webAgent.InitializeStyleRole(this.View.MonthDayOfWeekHeaderStyle, StyleRoleCodes.StyleWebMonthViewWeekHeaderStyle);
				webAgent.InitializeStyleRole(this.View.WeekNumberStyle, StyleRoleCodes.StyleWebMonthViewWeekNumberStyle);
				webAgent.InitializeStyleRole(this.View.OtherMonthDayHeaderStyle, StyleRoleCodes.StyleWebMonthViewOtherMonthDayHeaderStyle);
				webAgent.InitializeStyleRole(this.View.OtherMonthDayStyle, StyleRoleCodes.StyleWebMonthViewOtherMonthDayStyle);
				webAgent.InitializeStyleRole(this.View.FadedAppointmentStyle, StyleRoleCodes.StyleWebScheduleAppointmentDisabledStyle);
				webAgent.InitializeStyleRole(this.View.ResourceButtonStyle, StyleRoleCodes.StyleNavButtonStyle);
				webAgent.InitializeStyleRole(this.View.ResourceButtonActiveStyle, StyleRoleCodes.StyleNavButtonActiveStyle);
				webAgent.InitializeStyleRole(this.View.WebScheduleInfo.VisibleResources.UnassignedResource.Style, StyleRoleCodes.StyleWebMonthViewResourceStyle);
				webAgent.InitializeStyleRole(this.View.CompressedDayStyle, StyleRoleCodes.StyleWebMonthViewCompressedDayStyle);
				webAgent.InitializeStyleRole(this.View.OtherCompressedDayStyle, StyleRoleCodes.StyleWebMonthViewOtherCompressedDayStyle);
			}
			else
			{
				webAgent.InitializeStyle(this.View.MonthStyle, 0);
				webAgent.InitializeStyle(this.View.MonthDayOfWeekHeaderStyle, 0);
				webAgent.InitializeStyle(this.View.WeekNumberStyle, 0);
				webAgent.InitializeStyle(this.View.OtherMonthDayHeaderStyle, 0);
				webAgent.InitializeStyle(this.View.OtherMonthDayStyle, 10);
				webAgent.InitializeStyle(this.View.CompressedDayStyle, 10);
				webAgent.InitializeStyle(this.View.OtherCompressedDayStyle, 10);
			}

			Infragistics.WebUI.Shared.Style cdayItemStyle;
			Infragistics.WebUI.Shared.Style fdayItemStyle;

			// The two cell structures are built the same way except for width, 16% versus 14%;
			// both use 16% height.
			cdayItemStyle = new Infragistics.WebUI.Shared.Style(false);
			cdayItemStyle.Width = Unit.Percentage(16);
			cdayItemStyle.Height = Unit.Percentage(16);

			fdayItemStyle = new Infragistics.WebUI.Shared.Style(false);
			fdayItemStyle.Width = Unit.Percentage(14);
			fdayItemStyle.Height = Unit.Percentage(16);

			// Both structures are initialized with the same index.
			int styleIndex = 999;

			webAgent.InitializeStyle(cdayItemStyle, styleIndex);
			webAgent.InitializeStyle(fdayItemStyle, styleIndex);

			// Cleared first so a repeated call, such as when streaming, starts from an empty set
			// rather than adding the same keys again.
			this.Structures.Clear();
			this.Structures.Add("MonthCItem", cdayItemStyle);
			this.Structures.Add("MonthFItem", fdayItemStyle);

			// Runs after the structures are registered and before the type-to-style mappings below
			// are added.
			base.InitializeStyles(webAgent);

			// IMPORTANT: keep the UIElement types in the order in which they will first need the given style
			this.styleContext.AddStyle(
				typeof(DayFrameUIElement),
				"OtherMonthDay",
				this.View.OtherMonthDayStyle);

			this.styleContext.AddStyle(
				typeof(MonthFrameUIElement),
				"Month",
				this.View.MonthStyle);

			this.styleContext.AddStyle(
				typeof(DayOfWeekHeadersUIElement),
				"MonthDayOfWeekHeader",
				this.View.MonthDayOfWeekHeaderStyle);

			this.styleContext.AddStyle(
				typeof(MonthHeaderCaptionUIElement),
				"CaptionHeader",
				this.View.CaptionHeaderStyle);

			this.styleContext.AddStyle(
				typeof(DayHeadingUIElement),
				"OtherMonthDayHeader",
				this.View.OtherMonthDayHeaderStyle);

			this.styleContext.AddStyle(
				typeof(WeekNumberUIElement),
				"WeekNumber",
				this.View.WeekNumberStyle);
		}

		/// <devdoc>
		/// Override this method to render control properties specific to each RenderControlType. 
		/// </devdoc>
		protected override void RenderControlProperties(ArrayList propertyList, StringBuilder buffer)
		{
			// Entries are positional, so inserting, removing or reordering one shifts every later
			// entry.
			WebMonthView view = (WebMonthView)this.view;
			DocType resolvedDocType = view.ResolveDocType();

			propertyList.Add(this.View.DayOfWeekHeaderFormat);
			propertyList.Add(this.View.DayOfWeekHeadersVisible);
			propertyList.Add(this.View.WeekNumbersVisible);
			propertyList.Add(this.View.CaptionHeaderVisible);
			propertyList.Add(this.View.EnableAutoActivityDialog);
			propertyList.Add(this.View.WebScheduleInfo.ClientID);
			propertyList.Add(this.View.FirstVisibleDay.Value);
			propertyList.Add(this.View.CurrentMonth.Value);
			propertyList.Add(this.View.WeekNumbersVisible);
			propertyList.Add(this.View.MonthDayOfWeekHeaderStyle);
			propertyList.Add(this.View.CaptionHeaderStyle);
			propertyList.Add(this.View.MonthStyle);
			propertyList.Add(this.View.OtherMonthDayHeaderStyle);
			propertyList.Add(this.View.OtherMonthDayStyle);

			// Outside XHTML, two empty strings fill the compressed-day slots so that later entries
			// keep their positions.
			if (resolvedDocType == DocType.XHTML)
			{
				propertyList.Add(this.View.CompressedDayStyle);
				propertyList.Add(this.View.OtherCompressedDayStyle);
			}
			else
			{
				propertyList.Add("");
				propertyList.Add("");
			}
			
			// The doc type is added as its integer value in string form.
			propertyList.Add(((int)resolvedDocType).ToString());

			propertyList.Add((int)this.View.NavigationAnimation);

			propertyList.Add(this.View.Section508Compliant);
			propertyList.Add(this.View.EnableKeyboardNavigation);

			// NOTE: this will throw the call off so it must be the last thing added
			base.RenderControlProperties(propertyList, buffer);
		}

		/// <summary>
		/// Called to render the root container element for an entire component.
		/// </summary>
		/// <param name="writer">The HTML output writer where the info is to be rendered to</param>
		public override void RenderContents(HtmlTextWriter writer)
		{
			WebMonthView view			= (WebMonthView)this.view;
			DocType resolvedDocType		= view.ResolveDocType();
			IUIHierarchyNode navController		= null;

			MonthRenderContext context	= new MonthRenderContext(
				this.view as WebMonthView, 
				(this.view as WebMonthView).WebScheduleInfo,
                this, this.styleContext);             

			// Create the control
            //
			UIElement uiMonthView = null;

			// HTML builds a MonthFrameUIElement starting at FirstVisibleDay, which also outputs a
			// navigation controller that is not used further here. XHTML builds a
			// WebMonthViewFrame instead.
			if (resolvedDocType == DocType.HTML)
				uiMonthView = new MonthFrameUIElement(context, this.View.FirstVisibleDay, out navController);
            else if (resolvedDocType == DocType.XHTML)
            {
				uiMonthView = new WebMonthViewFrame(context, null);
            }

			// Set dimensions
			Unit width = this.View.Width;
			// Dimensions fall back to the 500-pixel defaults only when empty; any set Unit,
			// including percentages, is written as given.
			if (width.IsEmpty) width = Unit.Pixel(DefaultWidth); 
			writer.AddStyleAttribute(HtmlTextWriterStyle.Width, width.ToString());

			Unit height = this.View.Height;
			if (height.IsEmpty) height = Unit.Pixel(DefaultHeight); 
			writer.AddStyleAttribute(HtmlTextWriterStyle.Height, height.ToString());

			// Add any customized attributes
			AttributeCollection attr = this.View.Attributes;

			if (null != attr)
			{
				// HTML Style
				if (null != attr.CssStyle)
				{
					// CssStyle entries become style attributes. The loop below skips the "style"
					// key so the inline style is not written a second time as a raw attribute.
					foreach (string key in attr.CssStyle.Keys)
						writer.AddStyleAttribute(key, attr.CssStyle[key]);
				}
				
				// All the attributes except the styles above will be randered here.
				foreach (string key in attr.Keys)
				{
					// ToUpper makes the "style" check case-insensitive, so "Style" or "STYLE" are
					// skipped as well.
					if (!key.ToUpper().Equals("STYLE"))
						writer.AddAttribute(key, attr[key]);
				}
			}

			// ToolTip
			string tooltip = this.View.ToolTip;

			// A title attribute is emitted only for a non-empty tooltip.
			if (tooltip.Length > 0)
				writer.AddAttribute(HtmlTextWriterAttribute.Title, tooltip);

			// Render the actual controls contents
			//
			if (resolvedDocType == DocType.XHTML)
			{

				// In XHTML the month style is also written onto the outer div.
				RenderStyle(writer, this.View.MonthStyle);

                writer.AddAttribute("ig_mark", this.View.ClientID);
            }

            // need the ig_mark for section 508
            writer.AddAttribute("ig_mark", this.View.ClientID);
            // The id is the client id with a suffix; a ClientID of "MonthView1" gives
            // "MonthView1_main".
            writer.AddAttribute(HtmlTextWriterAttribute.Id, string.Format("{0}_main", this.View.ClientID));

			// A tabindex is emitted only when keyboard navigation or Section 508 mode is on, so
			// the div is focusable only in those modes.
			if (view.EnableKeyboardNavigation || view.Section508Compliant)
				writer.AddAttribute(HtmlTextWriterAttribute.Tabindex, this.View.TabIndex.ToString());

			if (this.View.CssClass.Length > 0)
				writer.AddAttribute(HtmlTextWriterAttribute.Class, this.View.CssClass);

			// All attributes and styles queued above attach to this div, so they must be added
			// before RenderBeginTag.
			writer.RenderBeginTag(HtmlTextWriterTag.Div);
            uiMonthView.Render(writer);
            
            writer.RenderEndTag();
		}
		#endregion // Base Class Overrides

		#region Internal Methods

		/// <summary>
		/// Exposes the protected InitializeStyles to callers inside the assembly.
		/// </summary>
		internal void initStyles(WebAgent webAgent)
		{
			InitializeStyles(webAgent);
		}

		/// <summary>
		/// The list starts with UniqueID and ClientID, followed by the view entries from
		/// RenderControlProperties.
		/// </summary>
		internal string GetControlProps()
		{
			ArrayList propertyList = new ArrayList();
			StringBuilder buffer = new StringBuilder();
			propertyList.Add(UniqueID);
			propertyList.Add(ClientID);
			
			RenderControlProperties(propertyList, buffer);
			// Drops the final comma left in the buffer, so "a,b," becomes "a,b".
			buffer.Remove(buffer.ToString().LastIndexOf(","),1); //get rid of last comma
			return buffer.ToString();
		}
		#endregion // Internal Methods
	}
}
