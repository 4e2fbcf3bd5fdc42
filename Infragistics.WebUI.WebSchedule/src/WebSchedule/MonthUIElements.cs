/*
 * Builds the month view's markup from a tree of UI elements. MonthFrameUIElement's constructor
 * creates the tree through the hierarchy builder: an optional caption, a day-of-week row when the
 * context supplies one, and six week elements, each with its own render context. DayFrameUIElement
 * likewise adds a heading and one element per activity. At render time each element writes its own
 * tags from its render context's styles and dates. The frame and day elements call the base Render
 * between their own begin and end tags, so the children's markup nests inside them.
 */
namespace Infragistics.WebUI.WebSchedule
{
	using System;
	using System.Globalization;
	using System.Web.UI;
	using Infragistics.WebUI.Shared;
	using Infragistics.WebUI.Shared.Render;

	// The month view's UI elements that its renderers, WebMonthView and the week elements build.
	// (Written from those callers: the XHTML frame uses WebMonthViewCaptionHeader and AllDayUIElement,
	// the HTML frame MonthFrameUIElement and the elements below it.)

	/// <summary>An all-day or multi-day activity in a month day: an appointment element drawn as all-day.</summary>
	internal class AllDayUIElement : AppointmentUIElement
	{
		public AllDayUIElement( DayOrientedScheduleViewRenderContext rc, ActivityProxy appointment, out IUIHierarchyNode node )
			: base( rc, appointment, out node )
		{
		}

		/// <summary>
		/// Always true, so whatever the base element decides from IsAllDay applies to every
		/// activity wrapped here, including the multi-day ones that DayFrameUIElement routes to
		/// this class.
		/// </summary>
		protected override bool IsAllDay { get { return true; } }
	}

	/// <summary>The caption row of the XHTML month view: previous button, month and year, next button.</summary>
	internal class WebMonthViewCaptionHeader : UIElement
	{
		private MonthRenderContext rc;

		internal WebMonthViewCaptionHeader( MonthRenderContext context, object target ) : base( target )
		{
			this.rc = context;
		}

		/// <summary>
		/// Set by the caller after construction; either may stay null, and RenderButton then writes
		/// no cell for it.
		/// </summary>
		internal WebMonthViewNavigationButtons NextBtn;
		internal WebMonthViewNavigationButtons PrevBtn;

		public override void Render( HtmlTextWriter sink )
		{
			WebMonthView view = (WebMonthView)this.rc.View;
			// Six columns when the weekend is compressed, since Saturday and Sunday share one,
			// plus one for week numbers: compressed with week numbers gives 7, normal with week
			// numbers 8.
			int columns = view.WeekendDisplayFormat == WeekendDisplayFormat.Compressed ? 6 : 7;
			if ( view.WeekNumbersVisible )
				columns++;

			sink.RenderBeginTag( HtmlTextWriterTag.Tr );
			sink.AddAttribute( HtmlTextWriterAttribute.Colspan, columns.ToString( CultureInfo.InvariantCulture ) );
			Infragistics.WebUI.Shared.Style style = view.CaptionHeaderStyle;
			// Attributes added to the HtmlTextWriter attach to the next RenderBeginTag, so what
			// these calls and the uie attribute add lands on the caption td.
			view.WriteEmbeddedBackImage( sink, style, ImageCssTypes.MonthHeader );
			RenderStyle( sink, style );
			sink.AddAttribute( "uie", "CAPTION" );
			sink.RenderBeginTag( HtmlTextWriterTag.Td );

			// A nested full-width table whose middle cell also asks for 100% width, leaving the
			// button cells only as wide as their content.
			sink.AddAttribute( HtmlTextWriterAttribute.Cellpadding, "0" );
			sink.AddAttribute( HtmlTextWriterAttribute.Cellspacing, "0" );
			sink.AddStyleAttribute( "width", "100%" );
			sink.RenderBeginTag( HtmlTextWriterTag.Table );
			sink.RenderBeginTag( HtmlTextWriterTag.Tr );
			RenderButton( sink, this.NextBtn );
			sink.AddStyleAttribute( "width", "100%" );
			sink.AddAttribute( "uie", "CAPT" );
			sink.RenderBeginTag( HtmlTextWriterTag.Td );
			sink.Write( MonthCaption( this.rc, view ) );
			sink.RenderEndTag();
			RenderButton( sink, this.PrevBtn );
			sink.RenderEndTag();
			sink.RenderEndTag();

			sink.RenderEndTag();
			sink.RenderEndTag();
		}

		private static void RenderButton( HtmlTextWriter sink, UIElement button )
		{
			if ( button == null )
				return;
			sink.RenderBeginTag( HtmlTextWriterTag.Td );
			button.Render( sink );
			sink.RenderEndTag();
		}

		/// <summary>The month and year shown: the month the middle of the visible grid falls in.</summary>
		internal static string MonthCaption( MonthRenderContext rc, WebMonthView view )
		{
			// Fourteen days past the first visible day: the 28th of a 31-day month plus 14 days is
			// the 11th of the next month, whose year and month are shown.
			DateTime month = rc.FirstVisibleDay.AddDays( 14 );
			return WebScheduleInfo.ToInnerText( month.ToString( view.CultureInfoResolved.DateTimeFormat.YearMonthPattern, view.CultureInfoResolved ), false );
		}
	}

	/// <summary>The HTML month view: caption, day-of-week headers and six weeks.</summary>
	internal class MonthFrameUIElement : UIElement
	{
		private MonthRenderContext rc;

		/// <summary>
		/// Appends, in this order, the caption when CaptionHeaderVisible, the day-of-week row when
		/// GetDayOfWeekRenderContext returns one, and the week rows.
		/// </summary>
		public MonthFrameUIElement( MonthRenderContext rc, object target, out IUIHierarchyNode node ) : base( target, out node )
		{
			this.rc = rc;
			IUIHierarchyBuilder builder = Implementation.GetHierarchyBuilder();
			IUIHierarchyNode child;
			WebMonthView view = (WebMonthView)rc.View;

			if ( view.CaptionHeaderVisible )
			{
				new MonthHeaderCaptionUIElement( rc, target, out child );
				builder.AppendChild( node, child );
			}
			DowRenderContext dow = rc.GetDayOfWeekRenderContext();
			if ( dow != null )
			{
				new DayOfWeekHeadersUIElement( dow, null, out child );
				builder.AppendChild( node, child );
			}
			// Always six week rows, indexed 1 to 6, whatever the month's length.
			for ( int week = 1; week <= 6; week++ )
			{
				new WeekUIElement( rc.GetMonthWeekRenderContext( week ), null, out child );
				builder.AppendChild( node, child );
			}
			this.InitializeRenderer( rc.Renderer );
		}

		public override void Render( HtmlTextWriter sink )
		{
			sink.AddAttribute( HtmlTextWriterAttribute.Cellpadding, "0" );
			sink.AddAttribute( HtmlTextWriterAttribute.Cellspacing, "0" );
			sink.AddAttribute( HtmlTextWriterAttribute.Border, "0" );
			sink.AddStyleAttribute( "height", "100%" );
			sink.AddStyleAttribute( "width", "100%" );
			// Looked up by element type and the name "Month"; it is added before the table tag
			// opens, so it applies to the table.
			RenderStyle( sink, this.rc.StyleContext.GetStyle( typeof(MonthFrameUIElement), "Month" ) );
			sink.RenderBeginTag( HtmlTextWriterTag.Table );
			base.Render( sink );
			sink.RenderEndTag();
		}
	}

	/// <summary>The caption row of the HTML month view.</summary>
	internal class MonthHeaderCaptionUIElement : UIElement
	{
		private MonthRenderContext rc;

		public MonthHeaderCaptionUIElement( MonthRenderContext rc, object target, out IUIHierarchyNode node ) : base( target, out node )
		{
			this.rc = rc;
		}

		public override void Render( HtmlTextWriter sink )
		{
			WebMonthView view = (WebMonthView)this.rc.View;
			// Same column count as WebMonthViewCaptionHeader, so the caption cell spans every day
			// column and the week-number column.
			int columns = ( view.WeekendDisplayFormat == WeekendDisplayFormat.Compressed ? 6 : 7 ) + ( view.WeekNumbersVisible ? 1 : 0 );
			sink.RenderBeginTag( HtmlTextWriterTag.Tr );
			sink.AddAttribute( HtmlTextWriterAttribute.Colspan, columns.ToString( CultureInfo.InvariantCulture ) );
			RenderStyle( sink, this.rc.StyleContext.GetStyle( typeof(MonthHeaderCaptionUIElement), "CaptionHeader" ) );
			sink.AddAttribute( "uie", "CAPT" );
			sink.RenderBeginTag( HtmlTextWriterTag.Td );
			// type=button keeps the element from acting as a submit button, which is the HTML
			// default for a button inside a form.
			if ( view.NavigationButtonsVisible )
			{
				sink.AddAttribute( "uie", "PREV" );
				sink.AddAttribute( HtmlTextWriterAttribute.Type, "button" );
				sink.RenderBeginTag( HtmlTextWriterTag.Button );
				view.WriteImage( sink, ImageTypes.Prev );
				sink.RenderEndTag();
			}
			sink.Write( WebMonthViewCaptionHeader.MonthCaption( this.rc, view ) );
			if ( view.NavigationButtonsVisible )
			{
				sink.AddAttribute( "uie", "NEXT" );
				sink.AddAttribute( HtmlTextWriterAttribute.Type, "button" );
				sink.RenderBeginTag( HtmlTextWriterTag.Button );
				view.WriteImage( sink, ImageTypes.Next );
				sink.RenderEndTag();
			}
			sink.RenderEndTag();
			sink.RenderEndTag();
		}
	}

	/// <summary>The row of day-of-week names of the HTML month view.</summary>
	internal class DayOfWeekHeadersUIElement : UIElement
	{
		private DowRenderContext rc;

		public DayOfWeekHeadersUIElement( DowRenderContext rc, object target, out IUIHierarchyNode node ) : base( target, out node )
		{
			this.rc = rc;
		}

		public override void Render( HtmlTextWriter sink )
		{
			Infragistics.WebUI.Shared.Style style = this.rc.StyleContext.GetStyle( typeof(DayOfWeekHeadersUIElement), "MonthDayOfWeekHeader" );
			sink.RenderBeginTag( HtmlTextWriterTag.Tr );
			// A blank cell above the week-number column keeps the names aligned with the day
			// columns.
			if ( this.rc.HasWeekNumbers )
			{
				RenderStyle( sink, style );
				sink.RenderBeginTag( HtmlTextWriterTag.Td );
				sink.Write( "&nbsp;" );
				sink.RenderEndTag();
			}
			for ( int i = 0; i < 7; i++ )
			{
				// Walks seven days from FirstDayOfWeek, wrapping modulo 7: starting on Monday (1),
				// i = 6 gives 7 % 7 = 0, Sunday.
				DayOfWeek dow = (DayOfWeek)( ( (int)this.rc.FirstDayOfWeek + i ) % 7 );
				// With a compressed weekend, Sunday gets no cell and Saturday's label becomes both
				// names joined by a slash, giving six cells to match the six columns.
				if ( this.rc.IsCompressedWeekend && dow == DayOfWeek.Sunday )
					continue;
				RenderStyle( sink, style );
				// scope=col marks each name cell as the header of its column for assistive
				// technology.
				if ( this.rc.Section508Compliant )
					sink.AddAttribute( "scope", "col" );
				sink.RenderBeginTag( HtmlTextWriterTag.Td );
				string name = this.rc.GetDayName( dow );
				if ( this.rc.IsCompressedWeekend && dow == DayOfWeek.Saturday )
					name += "/" + this.rc.GetDayName( DayOfWeek.Sunday );
				sink.Write( name );
				sink.RenderEndTag();
			}
			sink.RenderEndTag();
		}
	}

	/// <summary>The heading (day number) of a day of the HTML month view.</summary>
	internal class DayHeadingUIElement : UIElement
	{
		private MonthDayRenderContext rc;

		public DayHeadingUIElement( MonthDayRenderContext rc, object target, out IUIHierarchyNode node ) : base( target, out node )
		{
			this.rc = rc;
		}

		public override void Render( HtmlTextWriter sink )
		{
			StyleContext sc = this.rc.StyleContext;
			// Starts from the current-month or other-month header style, then appends the today
			// and active-day styles; a day that is both gets both, active-day last.
			Infragistics.WebUI.Shared.Style style = this.rc.IsActiveMonth ? sc.GetStyle( typeof(DayHeadingUIElement), "DayHeader" )
				: sc.GetStyle( typeof(DayHeadingUIElement), "OtherMonthDayHeader" );
			if ( this.rc.IsToday )
				style = AppendStyle( style, sc.GetStyle( typeof(DayHeadingUIElement), "TodayHeader" ) );
			if ( this.rc.IsDayActive( this.rc.Date ) )
				style = AppendStyle( style, sc.GetStyle( typeof(DayHeadingUIElement), "ActiveDayHeader" ) );
			RenderStyle( sink, style );
			DateTime d = this.rc.Date;
			sink.AddAttribute( "uie", "DAYHEADER" );
			// The month is written zero-based: day 5 of month 3 of year Y becomes "Y,2,5".
			sink.AddAttribute( "date", d.Year + "," + ( d.Month - 1 ) + "," + d.Day );
			sink.RenderBeginTag( HtmlTextWriterTag.Div );
			sink.Write( this.rc.DayNumber );
			sink.RenderEndTag();
		}
	}

	/// <summary>A day of the HTML month view: its heading and its activities.</summary>
	internal class DayFrameUIElement : UIElement
	{
		protected MonthDayRenderContext rc;

		public DayFrameUIElement( MonthDayRenderContext rc, object target, out IUIHierarchyNode node ) : base( target, out node )
		{
			this.rc = rc;
			IUIHierarchyBuilder builder = Implementation.GetHierarchyBuilder();
			IUIHierarchyNode child;
			new DayHeadingUIElement( rc, target, out child );
			builder.AppendChild( node, child );
			for ( int i = 0; i < rc.Count; i++ )
			{
				ActivityProxy p = rc[i];
				// A span whose start and end dates differ counts as multi-day even when short,
				// such as 23:00 to 01:00, and so does one ending exactly at the next midnight;
				// both get AllDayUIElement.
				if ( p.AllDayEvent || p.Start.Date != p.End.Date )
					new AllDayUIElement( rc, p, out child );
				else
					new AppointmentUIElement( rc, p, out child );
				builder.AppendChild( node, child );
			}
		}

		protected Infragistics.WebUI.Shared.Style DayStyle
		{
			get
			{
				StyleContext sc = this.rc.StyleContext;
				// Same layering as DayHeadingUIElement, with the day-cell style names.
				Infragistics.WebUI.Shared.Style style = this.rc.IsActiveMonth ? sc.GetStyle( typeof(DayFrameUIElement), "Day" )
					: sc.GetStyle( typeof(DayFrameUIElement), "OtherMonthDay" );
				if ( this.rc.IsToday )
					style = AppendStyle( style, sc.GetStyle( typeof(DayFrameUIElement), "Today" ) );
				if ( this.rc.IsDayActive( this.rc.Date ) )
					style = AppendStyle( style, sc.GetStyle( typeof(DayFrameUIElement), "ActiveDay" ) );
				return style;
			}
		}

		public override void Render( HtmlTextWriter sink )
		{
			RenderStyle( sink, this.DayStyle );
			sink.AddAttribute( "uie", "DAY" );
			sink.AddStyleAttribute( "vertical-align", "top" );
			sink.RenderBeginTag( HtmlTextWriterTag.Td );
			this.RenderInner( sink );
			sink.RenderEndTag();
		}

		/// <summary>
		/// Wraps the children in a div with overflow hidden, so activities that don't fit the cell
		/// are clipped; full and half day cells share it.
		/// </summary>
		protected void RenderInner( HtmlTextWriter sink )
		{
			sink.AddAttribute( "uie", "APPTAREA" );
			sink.AddStyleAttribute( "overflow", "hidden" );
			sink.RenderBeginTag( HtmlTextWriterTag.Div );
			base.Render( sink );
			sink.RenderEndTag();
		}
	}

	/// <summary>Saturday or Sunday of a compressed weekend: half a day cell, in a row or side by side.</summary>
	internal class HalfDayFrameUIElement : DayFrameUIElement
	{
		public HalfDayFrameUIElement( MonthDayRenderContext rc, object target, out IUIHierarchyNode node ) : base( rc, target, out node )
		{
		}

		/// <summary>
		/// False: each half-day opens its own row at 50% height, so two stacked halves fill the
		/// cell. True: only the cell is written, at full height, and the caller supplies the row.
		/// </summary>
		internal bool SideBySide;

		public override void Render( HtmlTextWriter sink )
		{
			if ( !this.SideBySide )
				sink.RenderBeginTag( HtmlTextWriterTag.Tr );
			RenderStyle( sink, this.DayStyle );
			sink.AddAttribute( "uie", "DAY" );
			sink.AddStyleAttribute( "vertical-align", "top" );
			sink.AddStyleAttribute( "height", this.SideBySide ? "100%" : "50%" );
			sink.RenderBeginTag( HtmlTextWriterTag.Td );
			this.RenderInner( sink );
			sink.RenderEndTag();
			if ( !this.SideBySide )
				sink.RenderEndTag();
		}
	}
}
