using System;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization;
using System.Web;
using System.Web.UI;
using Infragistics.WebUI.Data;
using Infragistics.WebUI.Shared;
using Infragistics.WebUI.WebControls;
using Infragistics.WebUI.WebSchedule;
using Xunit;

namespace GarroNex.Tests
{
	/// <summary>
	/// The schedule page (ASP schedule.aspx) shows WebScheduleInfo's appointments through a day
	/// view and a month view. The views validate their licence in their constructor; there is no
	/// key, so the check refuses (first test). The other tests work from behind that check: the
	/// views are made without running their licensed constructor (only the base control's), put on
	/// a page with the WebScheduleInfo that holds the appointments, and the page is rendered
	/// through the controls' own renderers.
	/// </summary>
	public class WebScheduleTests
	{
		private const string Subject = "Boiler service 4711";
		private const string AllDaySubject = "Site survey 0815";
		private const string NightSubject = "Night shift 2200";
		private const string AfternoonSubject = "Pump check 1500";
		private const string MorningSubject = "Valve check 0900";
		private const string SinceYesterdaySubject = "Roof repair 1d";
		private const string LongSubject = "Yard rebuild 200d";
		private static readonly string[] Subjects = { Subject, AllDaySubject, NightSubject, AfternoonSubject, MorningSubject, SinceYesterdaySubject, LongSubject };
		private static readonly DateTime Day = new DateTime( 2024, 3, 14 );

		private static void Add( WebScheduleInfo info, string subject, DateTime start, TimeSpan duration )
		{
			Appointment appointment = new Appointment( info );
			appointment.DataKey = subject;
			appointment.Subject = subject;
			appointment.StartDateTimeUtc = new SmartDate( start );
			appointment.Duration = duration;
			info.Activities.Add( appointment );
		}

		/// <summary>The day and month views as ASP's schedule page builds them, over the given info.</summary>
		private static string RenderSchedulePage( WebScheduleInfo info, out string monthHtml )
		{
			WebDayView dayView = BehindLicenceCheck<WebDayView>();
			dayView.ID = "WebDayView1";
			dayView.WebScheduleInfoID = "info";
			dayView.NavigationButtonsVisible = false;
			dayView.TimeSlotInterval = TimeSlotInterval.TenMinutes;
			dayView.CaptionHeaderVisible = false;
			WebMonthView monthView = BehindLicenceCheck<WebMonthView>();
			monthView.ID = "WebMonthView1";
			monthView.WebScheduleInfoID = "info";
			monthView.WeekNumbersVisible = false;
			monthView.NavigationButtonsVisible = false;
			string html = RenderPage( dayView, monthView, info );
			monthHtml = Between( html, "id=\"WebMonthView1_main\"", "<script" );
			return Between( html, "ig_mark=\"WebDayView1\"", "<script" );
		}

		private static WebScheduleInfo InfoWithAppointments()
		{
			WebScheduleInfo info = new WebScheduleInfo();
			info.ID = "info";
			info.EnableReminders = false;
			info.ActiveDayUtc = new SmartDate( Day );

			Appointment appointment = new Appointment( info );
			appointment.DataKey = "A4711";
			appointment.Subject = Subject;
			appointment.Location = "Basement";
			appointment.StartDateTimeUtc = new SmartDate( Day.AddHours( 10 ) );
			appointment.Duration = TimeSpan.FromHours( 1 );
			info.Activities.Add( appointment );

			Appointment allDay = new Appointment( info );
			allDay.DataKey = "A0815";
			allDay.Subject = AllDaySubject;
			allDay.AllDayEvent = true;
			allDay.StartDateTimeUtc = new SmartDate( Day.AddDays( 6 ) );
			allDay.Duration = TimeSpan.FromDays( 1 );
			info.Activities.Add( allDay );
			return info;
		}

		/// <summary>A view made without its licensed constructor: only the base control is constructed.</summary>
		private static T BehindLicenceCheck<T>() where T : WebScheduleViewBase
		{
			T view = (T)FormatterServices.GetUninitializedObject( typeof(T) );
			typeof(SmartWebControl).GetConstructor( BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public, null, Type.EmptyTypes, null )
				.Invoke( view, null );
			return view;
		}

		private static string RenderPage( params Control[] controls )
		{
			StringWriter output = new StringWriter();
			HttpContext context = new HttpContext( new HttpRequest( "schedule.aspx", "http://localhost/schedule.aspx", "" ), new HttpResponse( output ) );
			new SchedulePage( controls ).ProcessRequest( context );
			context.Response.Flush();
			return output.ToString();
		}

		private static string Between( string html, string startMarker, string endMarker )
		{
			int start = html.IndexOf( startMarker, StringComparison.Ordinal );
			Assert.True( start >= 0, "missing " + startMarker );
			int end = endMarker == null ? -1 : html.IndexOf( endMarker, start + startMarker.Length, StringComparison.Ordinal );
			return end < 0 ? html.Substring( start ) : html.Substring( start, end - start );
		}

		[Fact]
		public void DayAndMonthViews_AreRefusedByTheLicenceCheck()
		{
			Assert.Throws<LicenseException>( () => new WebDayView() );
			Assert.Throws<LicenseException>( () => new WebMonthView() );
		}

		[Fact]
		public void ScheduleInfo_HoldsTheAppointmentsOfItsDaysAndRendersThem()
		{
			WebScheduleInfo info = InfoWithAppointments();

			ActivitiesSubsetCollection ofDay = info.GetActivitiesForDate( info.ActiveResource, info.ActiveDayUtc );
			Assert.NotNull( ofDay );
			Assert.Equal( 1, ofDay.Count );
			Assert.Equal( Subject, ( (Appointment)ofDay[0] ).Subject );

			string html = RenderPage( info );
			Assert.Contains( "id=\"info\"", html );
			Assert.Contains( Subject, html );
			Assert.Contains( "A4711", html );
		}

		[Fact]
		public void DayView_RendersTheAppointmentsOfTheActiveDayInItsTimeSlots()
		{
			WebScheduleInfo info = InfoWithAppointments();
			WebDayView dayView = BehindLicenceCheck<WebDayView>();
			dayView.ID = "WebDayView1";
			dayView.WebScheduleInfoID = "info";
			dayView.TimeSlotInterval = TimeSlotInterval.TenMinutes;
			dayView.Height = System.Web.UI.WebControls.Unit.Pixel( 610 );
			dayView.CaptionHeaderVisible = false;

			string html = Between( RenderPage( info, dayView ), "ig_mark=\"WebDayView1\"", "<script" );

			// the day's heading, 144 ten-minute slots, the appointment's table with its text
			Assert.Contains( "uie=\"TOP2\"", html );
			Assert.Contains( "uie=\"SLOT143\"", html );
			Assert.DoesNotContain( "uie=\"SLOT144\"", html );
			Assert.Contains( "uie=\"WTS\"", html );
			Assert.Contains( ">10:00<", html );
			Assert.Contains( "uie=\"ATBL0\"", html );
			Assert.Contains( Subject + " (Basement)", html );
			// only the active day's appointment: the all-day event is six days later
			Assert.DoesNotContain( AllDaySubject, html );
		}

		[Fact]
		public void MonthView_RendersTheAppointmentsOfTheVisibleWeeksInTheirDays()
		{
			WebScheduleInfo info = InfoWithAppointments();
			WebMonthView monthView = BehindLicenceCheck<WebMonthView>();
			monthView.ID = "WebMonthView1";
			monthView.WebScheduleInfoID = "info";
			monthView.NavigationButtonsVisible = false;

			string html = Between( RenderPage( info, monthView ), "id=\"WebMonthView1_main\"", "<script" );

			Assert.Contains( "uie=\"CAPT\"", html );
			// each week: a row of day headings, then a row of day cells holding the days' activities
			Assert.Equal( Subject, ActivityTextOfDay( html, "2024,2,14" ) );
			Assert.Equal( AllDaySubject, ActivityTextOfDay( html, "2024,2,20" ) );
			Assert.Null( ActivityTextOfDay( html, "2024,2,15" ) );
		}

		[Fact]
		public void ScheduleActiveAtATimeOfDay_ShowsANightItemOnTheDaysItSpans()
		{
			WebScheduleInfo info = InfoWithAppointments();
			// the schedule page makes the working date and time the active day
			info.ActiveDayUtc = new SmartDate( Day.AddHours( 14.5 ) );
			Add( info, NightSubject, Day.AddHours( 22 ), TimeSpan.FromHours( 4 ) );

			string monthHtml;
			string dayHtml = RenderSchedulePage( info, out monthHtml );

			Assert.Contains( NightSubject, dayHtml );
			Assert.Equal( Subject + "|" + NightSubject, ActivityTextOfDay( monthHtml, "2024,2,14" ) );
			Assert.Equal( NightSubject, ActivityTextOfDay( monthHtml, "2024,2,15" ) );
			Assert.Null( ActivityTextOfDay( monthHtml, "2024,2,16" ) );
		}

		[Fact]
		public void ScheduleShowsTheItemsOfADayByTheirStartTimes()
		{
			WebScheduleInfo info = new WebScheduleInfo();
			info.ID = "info";
			info.EnableReminders = false;
			info.ActiveDayUtc = new SmartDate( Day.AddHours( 8 ) );
			// in the order a fetch may bring them; of the items running over several days one began 200 days before
			Add( info, AfternoonSubject, Day.AddHours( 15 ), TimeSpan.FromHours( 1 ) );
			Add( info, MorningSubject, Day.AddHours( 9 ), TimeSpan.FromHours( 1 ) );
			Add( info, SinceYesterdaySubject, Day.AddHours( -16 ), TimeSpan.FromDays( 2 ) );
			Add( info, LongSubject, Day.AddDays( -200 ), TimeSpan.FromDays( 202 ) );

			string monthHtml;
			string dayHtml = RenderSchedulePage( info, out monthHtml );

			Assert.Equal( string.Join( "|", LongSubject, SinceYesterdaySubject, MorningSubject, AfternoonSubject ), Shown( dayHtml ) );
		}

		[Fact]
		public void ScheduleShowsTheItemsThatFollowAnItemOfAResourceItDoesNotShow()
		{
			WebScheduleInfo info = new WebScheduleInfo();
			info.ID = "info";
			info.EnableReminders = false;
			info.ActiveDayUtc = new SmartDate( Day.AddHours( 8 ) );
			Appointment ofOtherResource = new Appointment( info );
			ofOtherResource.DataKey = AfternoonSubject;
			ofOtherResource.Subject = AfternoonSubject;
			ofOtherResource.ResourceKey = "R9";
			ofOtherResource.StartDateTimeUtc = new SmartDate( Day.AddHours( 15 ) );
			ofOtherResource.Duration = TimeSpan.FromHours( 1 );
			info.Activities.Add( ofOtherResource );
			Add( info, MorningSubject, Day.AddHours( 9 ), TimeSpan.FromHours( 1 ) );

			string monthHtml;
			string dayHtml = RenderSchedulePage( info, out monthHtml );

			Assert.Equal( MorningSubject, Shown( dayHtml ) );
			Assert.Equal( MorningSubject, ActivityTextOfDay( monthHtml, "2024,2,14" ) );
		}

		/// <summary>The subjects shown in the day cell under the heading of the given date, in their order, or null for an empty day.</summary>
		private static string ActivityTextOfDay( string html, string date )
		{
			int heading = html.IndexOf( "date=\"" + date + "\"", StringComparison.Ordinal );
			Assert.True( heading >= 0, "no heading for " + date );
			int rowStart = html.LastIndexOf( "<tr", heading, StringComparison.Ordinal );
			int column = Between( html.Substring( rowStart, heading - rowStart ), "<tr", null ).Split( new[] { "uie=\"DAYHEADER\"" }, StringSplitOptions.None ).Length - 1;
			int cellsRow = html.IndexOf( "<tr", html.IndexOf( "</tr>", heading, StringComparison.Ordinal ), StringComparison.Ordinal );
			string row = html.Substring( cellsRow, html.IndexOf( "</tr>", cellsRow, StringComparison.Ordinal ) - cellsRow );
			string cell = row.Split( new[] { "uie=\"DAY\"" }, StringSplitOptions.None )[column];
			return Shown( cell );
		}

		/// <summary>The subjects the html shows, in their order, or null when it shows none.</summary>
		private static string Shown( string html )
		{
			string shown = string.Join( "|", Subjects.Where( html.Contains ).OrderBy( html.IndexOf ) );
			return shown.Length == 0 ? null : shown;
		}

		[Fact]
		public void DataProviders_FillTheScheduleThroughTheirFetch_TheLicensedOnesAreRefused()
		{
			Assert.Throws<LicenseException>( () => new WebScheduleGenericDataProvider() );

			WebScheduleInfo info = new WebScheduleInfo();
			info.ID = "info";
			info.EnableReminders = false;
			info.ActiveDayUtc = new SmartDate( Day );
			ListProvider provider = new ListProvider();
			provider.WebScheduleInfo = info;
			WebDayView dayView = BehindLicenceCheck<WebDayView>();
			dayView.ID = "WebDayView1";
			dayView.WebScheduleInfoID = "info";

			string html = Between( RenderPage( info, provider, dayView ), "ig_mark=\"WebDayView1\"", "<script" );

			Assert.Contains( Subject + " (Basement)", html );
			Assert.Equal( 1, info.Activities.Count );
			Assert.Equal( Day, provider.FetchedFrom );
		}

		/// <summary>A provider without a licence of its own (as the page's provider is) that answers from a list.</summary>
		private class ListProvider : WebScheduleDbProvider
		{
			public DateTime FetchedFrom;

			protected override void FetchActivities( FetchActivitiesContext context )
			{
				this.FetchedFrom = context.FrameInterval.StartDate.Value;
				Appointment appointment = new Appointment( this.WebScheduleInfo );
				appointment.DataKey = "A4711";
				appointment.Subject = Subject;
				appointment.Location = "Basement";
				appointment.StartDateTimeUtc = new SmartDate( Day.AddHours( 10 ) );
				appointment.Duration = TimeSpan.FromHours( 1 );
				this.OnInitializeActivity( appointment, context.Activities );
			}
		}

		private class SchedulePage : Page
		{
			private readonly Control[] controls;

			public SchedulePage( Control[] controls )
			{
				this.controls = controls;
			}

			protected override void FrameworkInitialize()
			{
				base.FrameworkInitialize();
				// no server form: the form asks the request's browser capabilities, which a test request has not
				foreach ( Control c in this.controls )
					this.Controls.Add( c );
				this.EnableEventValidation = false;
			}
		}
	}
}
