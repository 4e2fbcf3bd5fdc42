/*
 * Writes a day view's time-slot grid as one HTML table with one row per slot. Each row has an
 * optional hour label cell that spans that hour's rows, then one cell per visible day, styled as
 * working or non-working time. Slot counts, slot length, working bounds and the visible days all
 * come from the shared render context. Every element carries a "uie" tag (SLOTS, SLOTn, LBL, WTS,
 * NTS) that identifies it in the output.
 */
namespace Infragistics.WebUI.WebSchedule
{
	using System;
	using System.Globalization;
	using System.Web.UI;
	using Infragistics.WebUI.Shared;
	using Infragistics.WebUI.Shared.Render;

	/// <summary>
	/// The grid of time slots of a day view: one row per slot, the hour label on the left and one
	/// cell per visible day, working and non-working slots in their styles.
	/// (Written from its caller DayViewFrameUie; the appointments are placed over it by AppointmentsUie.)
	/// </summary>
	internal class TimeSlotSectionUie : DayViewUieBase
	{
		public TimeSlotSectionUie( DayViewRenderContext context, object target, out IUIHierarchyNode node )
			: base( context, target, out node )
		{
		}

		public override void Render( HtmlTextWriter sink )
		{
			WebDayView view = this.Context.View;
			int perHour = this.Context.ChildSlots;
			int minutes = this.Context.MinutesPerSlot;
			int startWork = this.Context.StartWorkingSlot;
			int endWork = this.Context.EndWorkingSlot;
			int days = this.Context.VisibleDays.Length;
			CultureInfo culture = view.CultureInfoResolved;

			sink.AddAttribute( "uie", "SLOTS" );
			sink.AddAttribute( HtmlTextWriterAttribute.Border, "0" );
			sink.AddAttribute( HtmlTextWriterAttribute.Cellspacing, "0" );
			sink.AddAttribute( HtmlTextWriterAttribute.Cellpadding, "0" );
			sink.AddStyleAttribute( "table-layout", "fixed" );
			sink.AddStyleAttribute( HtmlTextWriterStyle.Width, "100%" );
			sink.RenderBeginTag( HtmlTextWriterTag.Table );

			for ( int slot = 0; slot < this.Context.SlotCount; slot++ )
			{
				// Only the first slot of each hour writes the label cell, and its rowspan covers
				// the hour's remaining rows. With ChildSlots 2, slots 0, 2 and 4 carry labels that
				// span two rows each. ChildSlots must be positive, because zero makes the modulo
				// throw.
				bool hourStart = slot % perHour == 0;
				sink.AddAttribute( "uie", "SLOT" + slot.ToString( CultureInfo.InvariantCulture ) );
				sink.RenderBeginTag( HtmlTextWriterTag.Tr );

				if ( view.TimeSlotLabelAreaVisible )
				{
					if ( hourStart )
					{
						this.RenderStyle( sink, view.TimeSlotLabelStyle );
						sink.AddAttribute( HtmlTextWriterAttribute.Rowspan, perHour.ToString( CultureInfo.InvariantCulture ) );
						sink.AddAttribute( "uie", "LBL" );
						sink.RenderBeginTag( HtmlTextWriterTag.Td );
						// The label time is midnight plus slot times slot length. Slot 16 with
						// 30-minute slots gives 08:00, and only the time part is printed, in the
						// view's pattern or the culture's short time pattern.
						DateTime time = DateTime.Today.AddMinutes( slot * minutes );
						string pattern = string.IsNullOrEmpty( view.timePattern ) ? culture.DateTimeFormat.ShortTimePattern : view.timePattern;
						string label = time.ToString( pattern, culture );
						sink.Write( WebScheduleInfo.ToInnerText( view.timePatternToLower ? label.ToLower( culture ) : label, true ) );
						sink.RenderEndTag();
					}
				}

				for ( int day = 0; day < days; day++ )
				{
					// A slot counts as working time when it falls in the half-open range from
					// StartWorkingSlot to EndWorkingSlot on a day that is not Saturday or Sunday.
					// With 30-minute slots, bounds 16 and 34 cover 8:00 up to 17:00.
					bool working = slot >= startWork && slot < endWork
						&& this.Context.VisibleDays[day].DayOfWeek != DayOfWeek.Saturday
						&& this.Context.VisibleDays[day].DayOfWeek != DayOfWeek.Sunday;
					this.RenderStyle( sink, working ? view.WorkingTimeSlotStyle : view.NonWorkingTimeSlotStyle );
					// The first day column has no "day" attribute; every later column carries its
					// zero-based index.
					if ( day > 0 )
						sink.AddAttribute( "day", day.ToString( CultureInfo.InvariantCulture ) );
					sink.AddAttribute( "uie", working ? "WTS" : "NTS" );
					sink.RenderBeginTag( HtmlTextWriterTag.Td );
					sink.Write( "&nbsp;" );
					sink.RenderEndTag();
				}
				sink.RenderEndTag();
			}
			sink.RenderEndTag();
		}
	}
}
