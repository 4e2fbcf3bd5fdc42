/*
 * Builds the week view's HTML as a tree of UI elements: a frame owning a caption header and seven
 * day areas, one for each day counted from the render context's FirstDate. The frame renders a
 * two-column table in which row r puts day r on the left and day r+3 on the right. The last right
 * cell instead nests a table stacking the sixth and seventh days. Each day area writes its heading
 * and the active resource's appointments, using WebScheduleInfo's shared text builders.
 */
namespace Infragistics.WebUI.WebSchedule
{
	using System;
	using System.Globalization;
	using System.Web.UI;
	using Infragistics.WebUI.Shared;
	using Infragistics.WebUI.Shared.Render;

	// The week view's UI elements that WebWeekViewRenderer builds (written from that caller): a frame
	// with a caption and the seven days in two columns of three rows, Saturday and Sunday sharing one.

	internal class WebWeekViewFrame : WeekViewUieBase
	{
		internal WebWeekViewFrame( WeekViewRenderContext context, object target ) : base( context, target )
		{
			this.Children.Add( new WebWeekViewCaptionHeader( context, target ) );
			// Children order is fixed: index 0 the caption and 1 to 7 the days, which Render
			// addresses by index.
			for ( int i = 0; i < 7; i++ )
				this.Children.Add( new WebWeekViewDayArea( context, context.FirstDate.AddDays( i ).Value ) );
			this.InitializeRenderer( context.Renderer );
		}

		public override void Render( HtmlTextWriter sink )
		{
			WebWeekView view = this.Context.View;
			sink.AddAttribute( HtmlTextWriterAttribute.Id, view.ClientID );
			sink.AddAttribute( "ig_mark", view.ClientID );
			sink.AddAttribute( HtmlTextWriterAttribute.Cellpadding, "0" );
			sink.AddAttribute( HtmlTextWriterAttribute.Cellspacing, "0" );
			sink.AddStyleAttribute( "table-layout", "fixed" );
			sink.AddStyleAttribute( "width", "100%" );
			sink.AddStyleAttribute( "height", "100%" );
			sink.RenderBeginTag( HtmlTextWriterTag.Table );
			if ( view.CaptionHeaderVisible )
				this.Children[0].Render( sink );
			for ( int row = 0; row < 3; row++ )
			{
				// A positive row height from the context fixes each row's height; otherwise rows
				// size themselves.
				if ( this.Context.rowHeight > 0 )
					sink.AddStyleAttribute( "height", this.Context.rowHeight + "px" );
				sink.RenderBeginTag( HtmlTextWriterTag.Tr );
				// Left cell: days 0, 1 and 2 down the rows.
				this.Children[1 + row].Render( sink );
				if ( row < 2 )
					this.Children[4 + row].Render( sink );
				else
				{
					// Saturday over Sunday in the last cell
					sink.AddStyleAttribute( "vertical-align", "top" );
					sink.RenderBeginTag( HtmlTextWriterTag.Td );
					sink.AddAttribute( HtmlTextWriterAttribute.Cellpadding, "0" );
					sink.AddAttribute( HtmlTextWriterAttribute.Cellspacing, "0" );
					sink.AddStyleAttribute( "width", "100%" );
					sink.AddStyleAttribute( "height", "100%" );
					sink.RenderBeginTag( HtmlTextWriterTag.Table );
					// Children 6 and 7, the sixth and seventh days from FirstDate, take one nested
					// row each.
					for ( int w = 5; w < 7; w++ )
					{
						sink.RenderBeginTag( HtmlTextWriterTag.Tr );
						this.Children[1 + w].Render( sink );
						sink.RenderEndTag();
					}
					sink.RenderEndTag();
					sink.RenderEndTag();
				}
				sink.RenderEndTag();
			}
			sink.RenderEndTag();
		}
	}

	internal class WebWeekViewCaptionHeader : WeekViewUieBase
	{
		internal WebWeekViewCaptionHeader( WeekViewRenderContext context, object target ) : base( context, target )
		{
			// Index 0 is the previous button and 1 the next, rendered on either side of the date
			// range.
			this.Children.Add( new NavButtonUIElement( context, "Prev" ) );
			this.Children.Add( new NavButtonUIElement( context, "Next" ) );
		}

		public override void Render( HtmlTextWriter sink )
		{
			WebWeekView view = this.Context.View;
			CultureInfo ci = view.CultureInfoResolved;
			sink.RenderBeginTag( HtmlTextWriterTag.Tr );
			// Spans both day columns of the frame table.
			sink.AddAttribute( HtmlTextWriterAttribute.Colspan, "2" );
			RenderStyle( sink, view.CaptionHeaderStyle );
			sink.AddAttribute( "uie", "CAPT" );
			sink.RenderBeginTag( HtmlTextWriterTag.Td );
			if ( view.NavigationButtonsVisible )
				this.Children[0].Render( sink );
			DateTime first = this.Context.FirstDate.Value;
			string pattern = ci.DateTimeFormat.LongDatePattern;
			// The range runs from FirstDate to six days later, both in the culture's long date
			// pattern and encoded together.
			sink.Write( WebScheduleInfo.ToInnerText( first.ToString( pattern, ci ) + " - " + first.AddDays( 6 ).ToString( pattern, ci ), false ) );
			if ( view.NavigationButtonsVisible )
				this.Children[1].Render( sink );
			sink.RenderEndTag();
			sink.RenderEndTag();
		}
	}

	/// <summary>One day of the week view: its heading and the texts of its activities.</summary>
	internal class WebWeekViewDayArea : WeekViewUieBase
	{
		private DateTime date;

		internal WebWeekViewDayArea( WeekViewRenderContext context, DateTime date ) : base( context, date )
		{
			this.date = date;
		}

		public override void Render( HtmlTextWriter sink )
		{
			WebWeekView view = this.Context.View;
			WebScheduleInfo info = view.WebScheduleInfo;
			CultureInfo ci = view.CultureInfoResolved;

			Style style = view.WeekViewDayAreaStyle;
			// The active-day style is added on top of the day style only on an exact DateTime
			// match with the context's active day.
			if ( this.date == this.Context.activeDay )
				style = AppendStyle( style, view.ActiveDayStyle );
			RenderStyle( sink, style );
			sink.AddAttribute( "uie", "DAY" );
			// The month is written zero-based, so a day in March gives "year,2,day".
			sink.AddAttribute( "date", this.date.Year + "," + ( this.date.Month - 1 ) + "," + this.date.Day );
			sink.AddStyleAttribute( "vertical-align", "top" );
			sink.RenderBeginTag( HtmlTextWriterTag.Td );

			RenderStyle( sink, view.DayHeaderStyle );
			sink.AddAttribute( "uie", "DAYHEADER" );
			sink.RenderBeginTag( HtmlTextWriterTag.Div );
			sink.Write( WebScheduleInfo.ToInnerText( this.date.ToString( this.Context.dayFormat, ci ), false ) );
			sink.RenderEndTag();

			// Design mode shows no appointments; a null result for a day outside the frame ends
			// the loop at once.
			AppointmentsSubsetCollection apps = view.IsDesignMode ? null : info.GetAppointmentsForDate( info.ActiveResource, new SmartDate( this.date ) );
			for ( int i = 0; apps != null && i < apps.Count; i++ )
			{
				Appointment a = apps[i];
				if ( !a.Visible )
					continue;
				// Multi-day appointments are treated like all-day ones: no times in the text and
				// the all-day style.
				bool allDay = a.AllDayEvent || a.IsMultiDay;
				// Parts alternate text and image placeholders; the text parts are already
				// HTML-encoded, so they are written raw below.
				string[] parts = WebScheduleInfo.BuildText( view.AppointmentFormatString, view, a.Subject, a.Location, a.Description,
					a.StartDateTime.Value, a.EndDateTime.Value, !allDay, a.EnableReminderResolved, false, a.Kind, a.ShowTimeAs, allDay );
				Style appStyle = allDay ? view.AllDayEventStyle : view.AppointmentStyle;
				// An appointment's own style is appended on top of the view's style.
				if ( a.HasStyle )
					appStyle = AppendStyle( appStyle, a.Style );
				RenderStyle( sink, appStyle );
				sink.AddAttribute( "uie", "APPT" );
				sink.AddAttribute( "key", a.Key );
				string tip = WebScheduleInfo.BuildTooltipText( view.AppointmentTooltipFormatString, view, a.Subject, a.Location, a.Description,
					a.StartDateTime.Value, a.EndDateTime.Value, !allDay, a.ShowTimeAs, allDay, a.IsMultiDay );
				// An empty tooltip writes no title attribute.
				if ( tip.Length > 0 )
					sink.AddAttribute( HtmlTextWriterAttribute.Title, tip );
				sink.RenderBeginTag( HtmlTextWriterTag.Div );
				foreach ( string part in parts )
				{
					if ( part == "<REMINDER_IMAGE>" ) view.WriteImage( sink, ImageTypes.Reminder );
					else if ( part == "<RECURRENCE_IMAGE>" ) view.WriteImage( sink, ImageTypes.Recurrence );
					else if ( part == "<VARIANCE_IMAGE>" ) view.WriteImage( sink, ImageTypes.Variance );
					else sink.Write( part );
				}
				sink.RenderEndTag();
			}
			sink.RenderEndTag();
		}
	}
}
