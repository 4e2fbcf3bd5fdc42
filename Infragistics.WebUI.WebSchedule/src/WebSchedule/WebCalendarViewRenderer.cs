/*
 * Renders the calendar view as a table made of a caption row with the month, an optional row of
 * day names, six weeks of day cells that start on the resolved first day of the week, and an
 * optional footer. InitMembers stores the shown month and first weekday and, outside design mode,
 * collects which of the 42 grid days hold appointments for the active resource. RenderContents
 * runs InitMembers itself if it has not run yet. Each day cell's style is built up in a fixed
 * order of month, weekend, activity, today and active day. GetControlProps produces the
 * comma-joined client property list.
 */
using System;
using System.Collections;
using System.Globalization;
using System.Text;
using System.Web.UI;
using System.Web.UI.WebControls;
using Infragistics.WebUI.Shared;
using Infragistics.WebUI.WebControls;
using Style = Infragistics.WebUI.Shared.Style;

namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// Renders WebCalendarView: a month of day numbers (six weeks) with a caption, day names and a
	/// footer; days with activities take the activity-day style.
	/// (Written from its caller WebCalendarView.)
	/// </summary>
	internal class WebCalendarViewRenderer : SmartRenderer
	{
		/// <summary>
		/// This is the first day of the shown month. It stays DateTime.MinValue until InitMembers
		/// runs, which RenderContents checks before it draws.
		/// </summary>
		private DateTime month;

		public WebCalendarViewRenderer( WebCalendarView view, WebAgent webAgent ) : base( view, webAgent )
		{
		}

		private WebCalendarView View { get { return (WebCalendarView)this.smartWebControl; } }

		/// <summary>Works out the month shown, its first week day and the days that hold activities.</summary>
		internal void InitMembers()
		{
			WebCalendarView view = this.View;
			DateTime day = view.IsDesignMode ? DateTime.Today : view.GetValidatedDay();
			this.month = new DateTime( day.Year, day.Month, 1 );
			view.firstDayOfWeek = view.IsDesignMode ? CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek : view.WebScheduleInfo.FirstDayOfWeekResolved;
			if ( view.IsDesignMode )
				return;
			WebScheduleInfo info = view.WebScheduleInfo;
			ArrayList days = new ArrayList();
			DateTime first = this.FirstVisible;
			// 42 is six weeks of seven days, the same grid RenderContents draws, and each day gets
			// its own appointment query.
			for ( int i = 0; i < 42; i++ )
			{
				AppointmentsSubsetCollection apps = info.GetAppointmentsForDate( info.ActiveResource, new SmartDate( first.AddDays( i ) ) );
				if ( apps != null && apps.Count > 0 )
					days.Add( first.AddDays( i ) );
			}
			// The stored days are midnight values, because the grid start derives from the month's
			// first day. This lets RenderContents match cells with Contains.
			view.activityDays = days;
		}

		private DateTime FirstVisible
		{
			get
			{
				// This is the number of days to step back from the 1st to the week start, and
				// adding 7 keeps the remainder non-negative. If the 1st is a Wednesday (3) and
				// weeks start on Monday (1), then (3 - 1 + 7) % 7 = 2, so the grid begins two days
				// earlier. A 1st that falls on the first weekday gives 0.
				int back = ( (int)this.month.DayOfWeek - (int)this.View.firstDayOfWeek + 7 ) % 7;
				return this.month.AddDays( -back );
			}
		}

		internal void initStyles( WebAgent webAgent )
		{
			this.InitializeStyles( webAgent );
		}

		internal string GetControlProps()
		{
			ArrayList propertyList = new ArrayList();
			StringBuilder sb = new StringBuilder();
			propertyList.Add( this.UniqueID );
			propertyList.Add( this.ClientID );
			this.RenderControlProperties( propertyList, sb );
			string s = sb.ToString();
			// The trailing comma left by the property writer is trimmed from the end of the list.
			return s.EndsWith( "," ) ? s.Substring( 0, s.Length - 1 ) : s;
		}

		protected override void RenderControlProperties( ArrayList propertyList, StringBuilder buffer )
		{
			WebCalendarView view = this.View;
			propertyList.Add( view.WebScheduleInfo.ClientID );
			// The month is sent zero-based after the year, so month 3 goes out as "-2". Day cells'
			// date attributes use the same convention.
			propertyList.Add( this.month.Year + "-" + ( this.month.Month - 1 ) );
			propertyList.Add( (int)view.firstDayOfWeek );
			propertyList.Add( view.Enabled );
			base.RenderControlProperties( propertyList, buffer );
		}

		public override void RenderContents( HtmlTextWriter writer )
		{
			WebCalendarView view = this.View;
			// If the month is still unset, InitMembers has not run, so the members are computed
			// here before anything is drawn.
			if ( this.month == DateTime.MinValue )
				this.InitMembers();
			CultureInfo ci = view.CultureInfoResolved;
			IList activityDays = view.activityDays;

			writer.AddAttribute( HtmlTextWriterAttribute.Id, view.ClientID );
			writer.AddAttribute( HtmlTextWriterAttribute.Cellspacing, view.CellSpacing.ToString( CultureInfo.InvariantCulture ) );
			writer.AddAttribute( HtmlTextWriterAttribute.Cellpadding, view.CellPadding.ToString( CultureInfo.InvariantCulture ) );
			if ( !view.Width.IsEmpty )
				writer.AddStyleAttribute( HtmlTextWriterStyle.Width, view.Width.ToString( CultureInfo.InvariantCulture ) );
			if ( view.BorderCollapse )
				writer.AddStyleAttribute( "border-collapse", "collapse" );
			this.RenderStyle( writer, view.ControlStyle as Style );
			writer.RenderBeginTag( HtmlTextWriterTag.Table );

			writer.RenderBeginTag( HtmlTextWriterTag.Tr );
			writer.AddAttribute( HtmlTextWriterAttribute.Colspan, "7" );
			this.RenderStyle( writer, view.CaptionHeaderStyle );
			writer.AddAttribute( "uie", "CAPT" );
			writer.RenderBeginTag( HtmlTextWriterTag.Td );
			writer.Write( WebScheduleInfo.ToInnerText( this.month.ToString( ci.DateTimeFormat.YearMonthPattern, ci ), false ) );
			writer.RenderEndTag();
			writer.RenderEndTag();

			if ( view.DayNamesVisibility != DayNamesVisibility.None )
			{
				writer.RenderBeginTag( HtmlTextWriterTag.Tr );
				for ( int i = 0; i < 7; i++ )
				{
					// Day names rotate from the first day of the week. With Monday (1), i = 6
					// gives (1 + 6) % 7 = 0, which is Sunday.
					DayOfWeek dow = (DayOfWeek)( ( (int)view.firstDayOfWeek + i ) % 7 );
					this.RenderStyle( writer, view.DayHeaderStyle );
					writer.RenderBeginTag( HtmlTextWriterTag.Td );
					// FirstLetter takes the first character of the full name, and any format not
					// listed here falls back to the abbreviated name.
					string name = view.DayNameFormat == DayNameFormat.Full ? ci.DateTimeFormat.GetDayName( dow )
						: view.DayNameFormat == DayNameFormat.FirstLetter ? ci.DateTimeFormat.GetDayName( dow ).Substring( 0, 1 )
						: view.DayNameFormat == DayNameFormat.Shortest ? ci.DateTimeFormat.GetShortestDayName( dow )
						: ci.DateTimeFormat.GetAbbreviatedDayName( dow );
					bool weekend = dow == DayOfWeek.Saturday || dow == DayOfWeek.Sunday;
					// WeekDays visibility blanks the weekend headers but still writes their cells,
					// which keeps all seven columns aligned.
					writer.Write( view.DayNamesVisibility == DayNamesVisibility.WeekDays && weekend ? "&nbsp;" : WebScheduleInfo.ToInnerText( name, false ) );
					writer.RenderEndTag();
				}
				writer.RenderEndTag();
			}

			DateTime day = this.FirstVisible;
			DateTime today = view.IsDesignMode ? DateTime.Today : view.WebScheduleInfo.TimeZoneToday.Value;
			for ( int week = 0; week < 6; week++ )
			{
				writer.RenderBeginTag( HtmlTextWriterTag.Tr );
				for ( int i = 0; i < 7; i++, day = day.AddDays( 1 ) )
				{
					Style style = day.Month == this.month.Month ? view.DayStyle : view.OtherMonthDayStyle;
					if ( day.DayOfWeek == DayOfWeek.Saturday || day.DayOfWeek == DayOfWeek.Sunday )
						style = this.AppendStyle( style, view.WeekendDayStyle );
					if ( activityDays != null && activityDays.Contains( day ) )
						style = this.AppendStyle( style, view.ActivityDayStyle );
					// Today comes from the schedule's time-zone date at run time. The active day
					// is compared by its date part only.
					if ( day == today )
						style = this.AppendStyle( style, view.TodayDayStyle );
					if ( day == view.activeDay.Date )
						style = this.AppendStyle( style, view.ActiveDayStyle );
					this.RenderStyle( writer, style );
					writer.AddAttribute( "uie", "D" );
					writer.AddAttribute( "date", day.Year + "," + ( day.Month - 1 ) + "," + day.Day );
					writer.RenderBeginTag( HtmlTextWriterTag.Td );
					writer.Write( day.Day.ToString( ci ) );
					writer.RenderEndTag();
				}
				writer.RenderEndTag();
			}

			if ( view.FooterVisible )
			{
				writer.RenderBeginTag( HtmlTextWriterTag.Tr );
				writer.AddAttribute( HtmlTextWriterAttribute.Colspan, "7" );
				this.RenderStyle( writer, view.FooterStyle );
				writer.AddAttribute( "uie", "FOOT" );
				writer.RenderBeginTag( HtmlTextWriterTag.Td );
				// In design mode the footer shows the local short date, and at run time it shows
				// the view's footer text.
				writer.Write( view.IsDesignMode ? WebScheduleInfo.ToInnerText( DateTime.Today.ToString( "d", ci ), false ) : view.GetInternalFooterText() );
				writer.RenderEndTag();
				writer.RenderEndTag();
			}
			writer.RenderEndTag();
		}
	}
}
