/*
 * Holds the schedule's shared state and builds the frame of days the views show. That state covers
 * activities, visible resources, recurrences, reminder and snooze lists, the active day and
 * resource, the time-zone offset and display settings. Reading FrameInterval builds a one-day
 * frame around the local active day and lets FrameIntervalChanging handlers widen it; each rebuild
 * bumps the combined Version that the schedule matrix watches. Pre-render and Render both call
 * EnsureDataFetched before the matrix is brought up to date, and the fetch runs only once per
 * frame. Static text helpers fill view format strings into appointment text and tooltips for the
 * renderers.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Text;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using Infragistics.WebUI.Shared;
using Infragistics.WebUI.WebControls;
using Infragistics.WebUI.WebDialog;
using Style = Infragistics.WebUI.Shared.Style;

namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// The schedule's data holder: the activities, resources and recurrences of the frame shown,
	/// the active day and resource, and the settings the views share.
	/// (Written from its callers: the views, renderers, activities and the schedule page.)
	/// </summary>
	public partial class WebScheduleInfo : SmartWebControl
	{
		private ActivitiesCollection activities;
		private ResourcesCollection visibleResources;
		private ScheduleMatrix matrix;
		private FrameInterval frameInterval;
		/// <summary>
		/// The local day the cached frameInterval was built for; once the active day moves to
		/// another local day, FrameInterval builds a new frame.
		/// </summary>
		private SmartDate frameActiveDay;
		private ArrayList recurrences = new ArrayList();
		private AppointmentsSubsetCollection reminderList;
		private ArrayList snoozeList = new ArrayList();
		private List<KeyValuePair<string, Style>> resourceStyles;
		private WebScheduleInfoClientEvents clientEvents;
		/// <summary>
		/// Offset added to the other counters in Version; the Version setter changes only this
		/// field.
		/// </summary>
		private int version;
		/// <summary>
		/// Counts frame rebuilds; Version weights it by 131.
		/// </summary>
		private int frameVersion;
		private string activeResourceName;
		private IDataFetch dataProvider;
		/// <summary>
		/// The frame the last fetch ran for; null makes the next EnsureDataFetched fetch again, as
		/// assigning a new data provider does.
		/// </summary>
		private FrameInterval fetchedFrame;

		internal int _scriptManagerCountrolCount;
		internal bool _webScheduleInitialized;
		internal WebDialogActivator appointmentActivator = new WebDialogActivator();
		internal WebDialogActivator reminderActivator = new WebDialogActivator();
		internal SnoozePersistenceType snoozePersistenceType = SnoozePersistenceType.ControlState;

		private FrameIntervalChangingEventHandler frameIntervalChanging;

		/// <summary>Raised when the frame is laid out; a view joining or leaving lays it out anew.</summary>
		public event FrameIntervalChangingEventHandler FrameIntervalChanging
		{
			// Changing the handler list drops the cached frame, so the next FrameInterval read
			// builds a new one and lets every current handler widen it.
			add { this.frameIntervalChanging += value; this.frameInterval = null; }
			remove { this.frameIntervalChanging -= value; this.frameInterval = null; }
		}
		internal event ActiveDayChangedEventHandler InternalActiveDayChanged;
		public event ActiveDayChangedEventHandler ActiveDayChanged;

		public WebScheduleInfo()
		{
			// The collections and the matrix receive this control as their owner.
			this.activities = new ActivitiesCollection( this );
			this.visibleResources = new ResourcesCollection( this );
			this.matrix = new ScheduleMatrix( this );
			this.appointmentActivator.ID = "AppointmentActivator";
			this.reminderActivator.ID = "ReminderActivator";
		}

		protected override SmartRenderer CreateRenderer()
		{
			return new WebScheduleInfoRenderer( this, this.WebAgent );
		}

		#region Data

		public ActivitiesCollection Activities { get { return this.activities; } }

		public ResourcesCollection VisibleResources { get { return this.visibleResources; } }

		public ArrayList Recurrences { get { return this.recurrences; } }

		internal void AddRecurrence( Recurrence recurrence )
		{
			// A null recurrence and one already listed are ignored; only an actual add bumps
			// Version, so the matrix rebuilds only then.
			if ( recurrence != null && !this.recurrences.Contains( recurrence ) )
			{
				this.recurrences.Add( recurrence );
				this.Version++;
			}
		}

		/// <summary>Activities of the frame whose reminders are due (filled as the frame is laid out).</summary>
		public AppointmentsSubsetCollection ReminderList
		{
			get
			{
				// Created empty on first read, so callers never see null.
				if ( this.reminderList == null )
					this.reminderList = new AppointmentsSubsetCollection( this );
				return this.reminderList;
			}
		}

		public ArrayList SnoozeList { get { return this.snoozeList; } }

		internal int AppointmentsVersion;

		/// <summary>Changes whenever activities, recurrences or the frame change; the schedule matrix rebuilds on change.</summary>
		internal int Version
		{
			// Sums four weighted counters, so a change in any single one changes the result:
			// version 0, activities.Version 2, AppointmentsVersion 1 and frameVersion 1 give 0 +
			// 62 + 7 + 131 = 200.
			get { return this.version + this.activities.Version * 31 + this.AppointmentsVersion * 7 + this.frameVersion * 131; }
			// Shifts the private offset so that Version then reads exactly the assigned value. For
			// example, at 200 Version++ assigns 201, version grows by 1 and the other counters
			// stay as they are.
			set { this.version += value - this.Version; }
		}

		public Resource ActiveResource
		{
			get
			{
				string name = this.ActiveResourceName;
				// An empty name, or a name no visible resource has, falls back to the unassigned
				// resource below.
				Resource r = name.Length == 0 ? null : this.visibleResources.GetResourceFromName( name );
				return r != null ? r : this.visibleResources.UnassignedResource;
			}
		}

		public string ActiveResourceName
		{
			// A value assigned through the setter is returned directly; otherwise the stored
			// value, empty by default.
			get { return this.activeResourceName == null ? GetValue( "ActiveResourceName", string.Empty ) : this.activeResourceName; }
			set { this.activeResourceName = value; SetValue( "ActiveResourceName", value ); }
		}

		public string LoggedOnUserName
		{
			get { return GetValue( "LoggedOnUserName", string.Empty ); }
			set { SetValue( "LoggedOnUserName", value ); }
		}

		public ActivitiesSubsetCollection GetActivitiesForDate( Resource resource, SmartDate date )
		{
			// Same lookup as GetAppointmentsForDate, returned as the base collection type.
			return this.GetAppointmentsForDate( resource, date );
		}

		public AppointmentsSubsetCollection GetAppointmentsForDate( Resource resource, SmartDate date )
		{
			// A null resource selects the unassigned resource's key.
			string key = resource == null ? Resource.UnassignedResourceKey : resource.Key;
			// A missing date, or a day outside the frame, gives null rather than an empty
			// collection, so callers must check.
			if ( date == null || date.IsEmpty )
				return null;
			// Only the day part is compared and used as the matrix key, so any time of day on the
			// same date finds the same cell.
			SmartDate day = date.Date;
			if ( day < this.FrameInterval.StartDate || day > this.FrameInterval.EndDate )
				return null;
			return this.matrix.GetActivityByResourceAndDate( key, day );
		}

		/// <summary>
		/// The interval of days the views show; the views widen it through FrameIntervalChanging.
		/// </summary>
		public FrameInterval FrameInterval
		{
			get
			{
				// The frame is keyed by the active day in local time: ActiveDayUtc shifted by the
				// offset, then cut to midnight.
				SmartDate active = this.ConvertUtcToTimeZoneTime( this.ActiveDayUtc ).Date;
				// Rebuild only when no frame is cached or the local active day changed; otherwise
				// the same object is returned, which lets EnsureDataFetched skip a second fetch.
				if ( this.frameInterval == null || this.frameActiveDay != active )
				{
					this.frameActiveDay = active;
					// Starts as the active day and the next; handlers get it through the event
					// args and may change it before it is cached.
					this.frameInterval = new FrameInterval( this, active, active.AddDays( 1 ) );
					if ( this.frameIntervalChanging != null )
						this.frameIntervalChanging( this, new FrameIntervalChangingEventArgs( this.frameInterval ) );
					// Bumping frameVersion changes Version, telling the matrix to lay out the new
					// frame.
					this.frameVersion++;
				}
				return this.frameInterval;
			}
		}

		internal void RedoRecurrenceReminders()
		{
			// Clears the list only if it exists; the ReminderList getter then creates it if needed
			// before it is refilled.
			if ( this.reminderList != null )
				this.reminderList.Clear();
			this.EnlistRecurrenceReminders( this.recurrences, this.ReminderList );
		}

		/// <summary>
		/// For each recurrence whose root activity has reminders enabled, walks its occurrences
		/// within the frame and enlists only the first one starting at or after the current UTC
		/// time.
		/// </summary>
		internal void EnlistRecurrenceReminders( ArrayList recurrences, AppointmentsSubsetCollection reminders )
		{
			// With reminders off nothing is enlisted and Mark is not called.
			if ( !this.EnableReminders )
				return;
			foreach ( Recurrence recurrence in recurrences )
			{
				Activity root = recurrence == null ? null : recurrence.RootActivity;
				if ( root == null || !root.EnableReminderResolved )
					continue;
				RecurrenceEngine engine = RecurrenceEngine.RecurrenceEngineFactory( recurrence, this.FrameInterval );
				while ( engine.MoveNext() )
				{
					Activity occurrence = engine.CurrentActivity;
					// Past occurrences are passed over; e.g. at 10:00 UTC, occurrences at 09:00
					// and 11:00 enlist only the 11:00 one.
					if ( occurrence.StartDateTimeUtc >= this.UtcNow )
					{
						reminders.Add( occurrence );
						// Stopping here keeps each recurrence to at most one reminder.
						break;
					}
				}
			}
			reminders.Mark();
		}

		internal bool DisplayReminderDialogResolved()
		{
			// Reading ReminderList creates it empty if needed, so this reports false rather than
			// failing when nothing was enlisted.
			return this.EnableReminders && this.ReminderList.Count > 0;
		}

		#endregion Data

		#region Active day and time zone

		public SmartDate ActiveDayUtc
		{
			get
			{
				object v = ViewState["ActiveDayUtc"];
				// Without a stored value the active day defaults to UtcToday, recomputed on every
				// read.
				return v == null ? this.UtcToday : new SmartDate( (DateTime)v );
			}
			set
			{
				// Read before storing so the events fire only on a real change.
				SmartDate old = this.ActiveDayUtc;
				// Storing null removes the stored day, so later reads return UtcToday again; no
				// event is raised for null.
				ViewState["ActiveDayUtc"] = value == null ? null : (object)value.Value;
				if ( value != null && old != value )
				{
					ActiveDayChangedEventArgs e = new ActiveDayChangedEventArgs( value );
					// Internal handlers run before public ones, both with the same event args.
					if ( this.InternalActiveDayChanged != null ) this.InternalActiveDayChanged( this, e );
					if ( this.ActiveDayChanged != null ) this.ActiveDayChanged( this, e );
				}
			}
		}

		public SmartDate LastActiveDate
		{
			get { object v = ViewState["LastActiveDate"]; return v == null ? null : new SmartDate( (DateTime)v ); }
			set { ViewState["LastActiveDate"] = value == null ? null : (object)value.Value; }
		}

		internal SmartDate PreviousMonth
		{
			// Day 1 of the month before the local active day. Stepping back from day 1 means month
			// lengths never matter, and any day in January gives day 1 of December of the previous
			// year.
			get { SmartDate d = this.ConvertUtcToTimeZoneTime( this.ActiveDayUtc ); return new SmartDate( d.Year, d.Month, 1 ).AddMonths( -1 ); }
		}

		public TimeSpan TimeZoneOffset
		{
			get { return GetValue( "TimeZoneOffset", TimeSpan.Zero ); }
			set { SetValue( "TimeZoneOffset", value ); }
		}

		internal TimeSpan TimeZoneOffsetResolved()
		{
			return this.TimeZoneOffset;
		}

		public SmartDate ConvertUtcToTimeZoneTime( SmartDate utc )
		{
			// Null, empty and the MinValue/MaxValue sentinels pass through unchanged, so the shift
			// cannot push them out of range or turn them into ordinary dates.
			if ( utc == null || utc.IsEmpty || utc == SmartDate.MinValue || utc == SmartDate.MaxValue )
				return utc;
			// Local = UTC + offset; with an offset of -5 hours, 14:00 UTC becomes 09:00.
			return utc.Add( this.TimeZoneOffsetResolved() );
		}

		public SmartDate ConvertTimeZoneTimeToUtc( SmartDate time )
		{
			if ( time == null || time.IsEmpty || time == SmartDate.MinValue || time == SmartDate.MaxValue )
				return time;
			// The inverse: UTC = local - offset, with the same sentinels passed through.
			return time.Subtract( this.TimeZoneOffsetResolved() );
		}

		public SmartDate UtcNow { get { return new SmartDate( DateTime.UtcNow ); } }
		/// <summary>
		/// Local midnight converted to UTC, so not always UTC midnight: with an offset of +2 hours
		/// it is 22:00 UTC on the previous day.
		/// </summary>
		public SmartDate UtcToday { get { return this.ConvertTimeZoneTimeToUtc( this.TimeZoneToday ); } }
		public SmartDate TimeZoneNow { get { return this.ConvertUtcToTimeZoneTime( this.UtcNow ); } }
		public SmartDate TimeZoneToday { get { return this.TimeZoneNow.Date; } }

		public FirstDayOfWeek FirstDayOfWeek
		{
			get { return GetValue( "FirstDayOfWeek", FirstDayOfWeek.Default ); }
			set { SetValue( "FirstDayOfWeek", value ); }
		}

		internal DayOfWeek FirstDayOfWeekResolved
		{
			get
			{
				FirstDayOfWeek f = this.FirstDayOfWeek;
				// Default takes the culture's first day; any other value is cast by its number to
				// DayOfWeek.
				return f == FirstDayOfWeek.Default ? this.CultureInfoResolved.DateTimeFormat.FirstDayOfWeek : (DayOfWeek)(int)f;
			}
		}

		public CalendarWeekRule WeekRule
		{
			// When nothing is stored, the culture's week rule is the default.
			get { return GetValue( "WeekRule", this.CultureInfoResolved.DateTimeFormat.CalendarWeekRule ); }
			set { SetValue( "WeekRule", value ); }
		}

		internal int GetWeekNumberForDate( SmartDate date )
		{
			// Uses the culture's calendar with the resolved rule and first day, so the same date
			// can get a different number under another culture or setting.
			return this.CultureInfoResolved.Calendar.GetWeekOfYear( date.Value, this.WeekRule, this.FirstDayOfWeekResolved );
		}

		public TimeDisplayFormat TimeDisplayFormat
		{
			get { return GetValue( "TimeDisplayFormat", TimeDisplayFormat.Default ); }
			set { SetValue( "TimeDisplayFormat", value ); }
		}

		internal TimeDisplayFormat TimeDisplayFormatResolved
		{
			get
			{
				TimeDisplayFormat f = this.TimeDisplayFormat;
				if ( f != TimeDisplayFormat.Default ) return f;
				// An 'H' in the culture's short time pattern means a 24-hour clock: "HH:mm" gives
				// Time24Hour, "h:mm tt" gives Time12Hour.
				return this.CultureInfoResolved.DateTimeFormat.ShortTimePattern.IndexOf( 'H' ) >= 0 ? TimeDisplayFormat.Time24Hour : TimeDisplayFormat.Time12Hour;
			}
		}

		public SmartDate WorkDayStartTime
		{
			// When nothing is stored, defaults to 08:00 on the server's local today, recomputed on
			// each read.
			get { object v = ViewState["WorkDayStartTime"]; return v == null ? new SmartDate( DateTime.Today.AddHours( 8 ) ) : new SmartDate( (DateTime)v ); }
			set { ViewState["WorkDayStartTime"] = value == null ? null : (object)value.Value; }
		}

		public SmartDate WorkDayEndTime
		{
			// Defaults to 17:00 in the same way.
			get { object v = ViewState["WorkDayEndTime"]; return v == null ? new SmartDate( DateTime.Today.AddHours( 17 ) ) : new SmartDate( (DateTime)v ); }
			set { ViewState["WorkDayEndTime"] = value == null ? null : (object)value.Value; }
		}

		public ActiveDayClientSynchronization ActiveDayClientSynchronization
		{
			get { return GetValue( "ActiveDayClientSynchronization", ActiveDayClientSynchronization.Always ); }
			set { SetValue( "ActiveDayClientSynchronization", value ); }
		}

		internal bool ActiveDayEventsRegistered()
		{
			// Counts only public ActiveDayChanged handlers; InternalActiveDayChanged is not
			// considered.
			return this.ActiveDayChanged != null;
		}

		#endregion Active day and time zone

		#region Behaviour settings

		public bool AllowAllDayEvents { get { return GetValue( "AllowAllDayEvents", true ); } set { SetValue( "AllowAllDayEvents", value ); } }
		public bool EnableReminders { get { return GetValue( "EnableReminders", true ); } set { SetValue( "EnableReminders", value ); } }
		public bool EnableEmailReminders { get { return GetValue( "EnableEmailReminders", false ); } set { SetValue( "EnableEmailReminders", value ); } }
		public bool EnableSmartCallbacks { get { return GetValue( "EnableSmartCallbacks", false ); } set { SetValue( "EnableSmartCallbacks", value ); } }
		public bool EnableProgressIndicator { get { return GetValue( "EnableProgressIndicator", true ); } set { SetValue( "EnableProgressIndicator", value ); } }
		public bool EnableRecurringActivities { get { return GetValue( "EnableRecurringActivities", true ); } set { SetValue( "EnableRecurringActivities", value ); } }
		public bool EnableMultiDayEventBanner { get { return GetValue( "EnableMultiDayEventBanner", false ); } set { SetValue( "EnableMultiDayEventBanner", value ); } }
		public bool EnableMultiDayEventArrows { get { return GetValue( "EnableMultiDayEventArrows", true ); } set { SetValue( "EnableMultiDayEventArrows", value ); } }
		public bool EnableMultiResourceView { get { return GetValue( "EnableMultiResourceView", false ); } set { SetValue( "EnableMultiResourceView", value ); } }
		public bool EnableMultiResourceCaption { get { return GetValue( "EnableMultiResourceCaption", false ); } set { SetValue( "EnableMultiResourceCaption", value ); } }
		public bool EnableUnassignedResource { get { return GetValue( "EnableUnassignedResource", true ); } set { SetValue( "EnableUnassignedResource", value ); } }
		public TimeSpan DefaultReminderInterval { get { return GetValue( "DefaultReminderInterval", TimeSpan.FromMinutes( 15 ) ); } set { SetValue( "DefaultReminderInterval", value ); } }
		public TimeSpan DefaultSnoozeInterval { get { return GetValue( "DefaultSnoozeInterval", TimeSpan.FromMinutes( 5 ) ); } set { SetValue( "DefaultSnoozeInterval", value ); } }

		public WebScheduleInfoClientEvents ClientEvents
		{
			get
			{
				if ( this.clientEvents == null )
					this.clientEvents = new WebScheduleInfoClientEvents( this, this.IsTrackingViewState );
				return this.clientEvents;
			}
		}

		/// <summary>Styles given to the first ten resources in a multi-resource view.</summary>
		internal List<KeyValuePair<string, Style>> ResourceStyles
		{
			get
			{
				if ( this.resourceStyles == null )
				{
					this.resourceStyles = new List<KeyValuePair<string, Style>>();
					// Ten entries keyed Resource0 to Resource9, each with its own empty style,
					// created on first read.
					for ( int i = 0; i < 10; i++ )
						this.resourceStyles.Add( new KeyValuePair<string, Style>( "Resource" + i, new Style() ) );
				}
				return this.resourceStyles;
			}
		}

		#endregion Behaviour settings

		#region Appointment dialog state (posted back by the client)

		/// <summary>
		/// Reads "-1" when no key is stored.
		/// </summary>
		public string AppointmentDialogDataKey { get { return GetValue( "AppointmentDialogDataKey", "-1" ); } set { SetValue( "AppointmentDialogDataKey", value ); } }
		public string AppointmentDialogID { get { return GetValue( "AppointmentDialogID", string.Empty ); } set { SetValue( "AppointmentDialogID", value ); } }
		internal bool AppointmentDialogIsOccurrence { get { return GetValue( "AppointmentDialogIsOccurrence", false ); } set { SetValue( "AppointmentDialogIsOccurrence", value ); } }
		/// <summary>
		/// These three dates read MinValue when nothing is stored, through DateOf; the setters
		/// store the DateTime itself.
		/// </summary>
		internal SmartDate AppointmentDialogStartTime { get { return DateOf( "AppointmentDialogStartTime" ); } set { ViewState["AppointmentDialogStartTime"] = value.Value; } }
		internal SmartDate AppointmentDialogPrevOccur { get { return DateOf( "AppointmentDialogPrevOccur" ); } set { ViewState["AppointmentDialogPrevOccur"] = value.Value; } }
		internal SmartDate AppointmentDialogNextOccur { get { return DateOf( "AppointmentDialogNextOccur" ); } set { ViewState["AppointmentDialogNextOccur"] = value.Value; } }

		private SmartDate DateOf( string id )
		{
			object v = ViewState[id];
			return v == null ? SmartDate.MinValue : new SmartDate( (DateTime)v );
		}

		#endregion

		#region Page plumbing

		/// <summary>True while the page answers one of the views' smart callbacks.</summary>
		internal bool IsCallBack
		{
			// False when the control is not on a page.
			get { return this.Page != null && this.Page.IsCallback; }
		}

		/// <summary>The data provider the schedule fetches its resources and the frame's activities through.</summary>
		[Browsable( false ), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public IDataFetch DataProvider
		{
			get { return this.dataProvider; }
			// A new provider clears the fetched frame so the next EnsureDataFetched goes through
			// it.
			set { this.dataProvider = value; this.fetchedFrame = null; }
		}

		/// <summary>Fetches resources and the activities of the frame through the data provider, once per frame.</summary>
		internal void EnsureDataFetched()
		{
			// With no provider, or in design mode, the collections keep whatever they already
			// hold.
			if ( this.dataProvider == null || this.IsDesignMode )
				return;
			FrameInterval frame = this.FrameInterval;
			// The same frame object as last time means its data is loaded. A new frame is built
			// when the local active day changes or a handler is added or removed, and that frame
			// is fetched again.
			if ( this.fetchedFrame == frame )
				return;
			// Recorded before fetching, so a provider that throws is not called again for this
			// frame.
			this.fetchedFrame = frame;
			ArrayList resources = new ArrayList();
			this.dataProvider.Fetch( new FetchResourcesContext( resources ) );
			// Resources merge by key: new keys are added, existing entries are kept as they are,
			// and none are removed.
			foreach ( Resource resource in resources )
				if ( this.visibleResources.GetResourceFromKey( resource.Key ) == null )
					this.visibleResources.Add( resource );
			AppointmentsSubsetCollection fetched = new AppointmentsSubsetCollection( this );
			// Activities are fetched for the frame and the visible resources, including any just
			// added.
			this.dataProvider.Fetch( new FetchActivitiesContext( frame, fetched, this.visibleResources ) );
			// The previous activities are replaced by the fetched ones wholesale.
			this.activities.Clear();
			foreach ( Activity activity in fetched )
				this.activities.Add( activity );
		}

		internal void OnPreRenderDependantControl()
		{
			// The order matters: mark initialized, fetch, then lay out, so the matrix sees the
			// fetched activities.
			this._webScheduleInitialized = true;
			this.EnsureDataFetched();
			// lay the frame out once the views have said which days they show
			this.matrix.VerifyIsUpToDate();
		}

		/// <summary>Moves this control's style sheet link ahead of the views' own.</summary>
		internal void PrioritizeCss()
		{
			// Skipped without a header or style sheet directory, and when a link with this ID
			// exists, so the link is added once per page.
			if ( this.Page == null || this.Page.Header == null || this.StyleSheetDirectory.Length == 0 )
				return;
			string id = this.ClientID + "_css";
			if ( this.Page.Header.FindControl( id ) != null )
				return;
			System.Web.UI.HtmlControls.HtmlLink link = new System.Web.UI.HtmlControls.HtmlLink();
			link.ID = id;
			// Trailing slashes are trimmed so exactly one separator joins the parts: "styles/" and
			// "a.css" give "styles/a.css".
			link.Href = this.StyleSheetDirectory.TrimEnd( '/' ) + "/" + this.StyleSheetFileName;
			link.Attributes["rel"] = "stylesheet";
			link.Attributes["type"] = "text/css";
			// Index 0 puts this link ahead of every other header control, so style sheets linked
			// later can override it.
			this.Page.Header.Controls.AddAt( 0, link );
		}

		/// <summary>Writes a view's client script: registered with the page when there is one, else inline.</summary>
		internal void RegisterScriptBlock( string script, bool addScriptTags, HtmlTextWriter writer )
		{
			// Registration happens only when no writer is passed; given a writer, as Render does,
			// the script is written inline in script tags.
			if ( this.Page != null && this.Page.ClientScript != null && writer == null )
			{
				// Keyed by the script's hash code, so the same script registered twice on one page
				// is emitted once.
				this.Page.ClientScript.RegisterStartupScript( typeof(WebScheduleInfo), script.GetHashCode().ToString( CultureInfo.InvariantCulture ), script, true );
				return;
			}
			writer.Write( "<script type=\"text/javascript\">" );
			writer.Write( script );
			writer.Write( "</script>" );
		}

		/// <summary>Renders the control's data island: its settings and the frame's appointments, reminders and snoozes.</summary>
		protected override void Render( HtmlTextWriter writer )
		{
			// The renderer must exist, the data be fetched and the matrix laid out before contents
			// are rendered from them.
			this.EnsureRenderer();
			this.EnsureDataFetched();
			this.matrix.VerifyIsUpToDate();
			writer.AddAttribute( HtmlTextWriterAttribute.Id, this.ClientID );
			writer.RenderBeginTag( HtmlTextWriterTag.Div );
			this.renderer.RenderContents( writer );
			writer.RenderEndTag();
			// A writer is passed here, so the control script is written inline right after the
			// div.
			this.RegisterScriptBlock( this.renderer.RenderControlScript( "WebScheduleInfo" ).ToString(), false, writer );
			this.renderer.RenderPostDataField( writer );
		}

		#endregion Page plumbing

		#region Text helpers

		internal static SmartDate RemoveSeconds( SmartDate value )
		{
			// Null and empty pass through; otherwise seconds and fractions are cut, so 10:42:37.5
			// becomes 10:42:00.
			if ( value == null || value.IsEmpty )
				return value;
			DateTime v = value.Value;
			return new SmartDate( new DateTime( v.Year, v.Month, v.Day, v.Hour, v.Minute, 0 ) );
		}

		/// <summary>HTML-encodes text for an element's content; spaces become non-breaking when asked.</summary>
		internal static string ToInnerText( string text, bool nonBreaking )
		{
			if ( string.IsNullOrEmpty( text ) )
				return string.Empty;
			// Encoding comes before the space swap, so the inserted &nbsp; entities are not
			// encoded again.
			string s = HttpUtility.HtmlEncode( text );
			return nonBreaking ? s.Replace( " ", "&nbsp;" ) : s;
		}

		internal static string LongDatePatternWithNoYear( CultureInfo culture )
		{
			string p = culture.DateTimeFormat.LongDatePattern;
			// Year tokens are removed longest first: "dddd, MMMM d, yyyy" becomes "dddd, MMMM d,
			// ", and the trim below leaves "dddd, MMMM d".
			p = p.Replace( "yyyy", "" ).Replace( "yy", "" ).Replace( "y", "" );
			// Strips separators left at the ends and tidies commas left where a year stood in the
			// middle.
			return p.Trim( ' ', ',', '.', '/', '-' ).Replace( ", ,", "," ).Replace( " ,", "," );
		}

		internal static string MiddleMonthDayNoComma( CultureInfo culture )
		{
			string p = culture.DateTimeFormat.MonthDayPattern;
			// "MMMM d" becomes "MMM d", and any comma in the pattern is removed.
			return p.Replace( ",", "" ).Replace( "MMMM", "MMM" );
		}

		private static string TimeText( WebScheduleViewBase view, DateTime time )
		{
			// The view's own pattern, or the standard short time "t" when there is no view or
			// pattern. The view's culture formats it, or the current culture when there is no
			// view.
			string pattern = view == null || string.IsNullOrEmpty( view.timePattern ) ? "t" : view.timePattern;
			string s = time.ToString( pattern, view == null ? CultureInfo.CurrentCulture : view.CultureInfoResolved );
			return view != null && view.timePatternToLower ? s.ToLower( CultureInfo.InvariantCulture ) : s;
		}

		private static string Fill( string format, WebScheduleViewBase view, string subject, string location, string description,
			DateTime start, DateTime end, bool showTime, bool encode )
		{
			string startText = showTime ? TimeText( view, start ) : string.Empty;
			string endText = showTime ? TimeText( view, end ) : string.Empty;
			// When start and end fall on different days, each gets its short date in front; 22:00
			// to 01:00 the next day shows both dates.
			if ( showTime && start.Date != end.Date )
			{
				CultureInfo ci = view == null ? CultureInfo.CurrentCulture : view.CultureInfoResolved;
				startText = start.ToString( ci.DateTimeFormat.ShortDatePattern, ci ) + " " + startText;
				endText = end.ToString( ci.DateTimeFormat.ShortDatePattern, ci ) + " " + endText;
			}
			// Only the user's fields are encoded, not the time texts; a null field becomes an
			// empty string either way.
			Func<string, string> enc = delegate( string v ) { return encode ? ToInnerText( v, false ) : ( v ?? string.Empty ); };
			string text = format
				.Replace( "<START_DATE_TIME>", startText )
				.Replace( "<END_DATE_TIME>", endText )
				.Replace( "<SUBJECT>", enc( subject ) )
				.Replace( "<DESCRIPTION>", enc( description ) );
			// an empty location drops the "(<LOCATION>)" around it
			if ( string.IsNullOrEmpty( location ) )
				text = text.Replace( "(<LOCATION>)", "" ).Replace( "<LOCATION>", "" );
			else
				text = text.Replace( "<LOCATION>", enc( location ) );
			return text;
		}

		/// <summary>
		/// Builds an appointment's text from a view's format string. The result is split at the image
		/// placeholders: the blocks between carry the reminder/recurrence/variance markers the renderers
		/// turn into images; the first and the last block are the text before and after them.
		/// </summary>
		internal static string[] BuildText( string format, WebScheduleViewBase view, string subject, string location, string description,
			DateTime start, DateTime end, bool showTime, bool showReminder, bool splitTime, ActivityKind kind, ShowTimeAs showTimeAs, bool allDay )
		{
			// Encoding the fields means a subject containing a placeholder's text becomes
			// &lt;...&gt; and is never taken for an image below. Times are left out for all-day
			// activities.
			string text = Fill( format ?? string.Empty, view, subject, location, description, start, end, showTime && !allDay, true );
			// Occurrences and recurrence roots show the recurrence image and variances the
			// variance image; the reminder image follows showReminder.
			bool recurring = kind == ActivityKind.Occurrence || kind == ActivityKind.RecurrenceRoot;
			string[] images = { "<REMINDER_IMAGE>", "<RECURRENCE_IMAGE>", "<VARIANCE_IMAGE>" };
			bool[] shown = { showReminder, recurring, kind == ActivityKind.Variance };
			ArrayList blocks = new ArrayList();
			StringBuilder current = new StringBuilder();
			int i = 0;
			// One pass over the filled text, copying characters into the current block until a
			// placeholder starts at the current position.
			while ( i < text.Length )
			{
				int which = -1;
				for ( int k = 0; k < images.Length; k++ )
					if ( string.CompareOrdinal( text, i, images[k], 0, images[k].Length ) == 0 ) { which = k; break; }
				if ( which < 0 ) { current.Append( text[i] ); i++; continue; }
				i += images[which].Length;
				if ( !shown[which] )
				{
					// a hidden image takes the &nbsp; that follows it along
					if ( string.CompareOrdinal( text, i, "&nbsp;", 0, 6 ) == 0 ) i += 6;
					continue;
				}
				// A shown image closes the current block and becomes its own element, so the
				// result alternates text, image, text, and so on, ending in text.
				blocks.Add( current.ToString() );
				current.Length = 0;
				blocks.Add( images[which] );
			}
			string last = current.ToString();
			while ( last.StartsWith( "&nbsp;" ) && blocks.Count > 0 ) last = last.Substring( 6 );
			blocks.Add( last );
			// No image shown: a single trimmed text, so the same format with the reminder hidden
			// gives {"Lunch"}.
			if ( blocks.Count == 1 )
				return new string[] { TrimSpaces( last ) };
			string first = (string)blocks[0];
			while ( first.EndsWith( "&nbsp;" ) ) first = first.Substring( 0, first.Length - 6 );
			blocks[0] = first.Trim();
			return (string[])blocks.ToArray( typeof(string) );
		}

		private static string TrimSpaces( string text )
		{
			// Strips whitespace and &nbsp; entities from both ends, repeating until neither end
			// has any.
			text = text.Trim();
			while ( text.StartsWith( "&nbsp;" ) ) text = text.Substring( 6 ).TrimStart();
			while ( text.EndsWith( "&nbsp;" ) ) text = text.Substring( 0, text.Length - 6 ).TrimEnd();
			return text;
		}

		/// <summary>Builds an appointment's tooltip from a view's tooltip format (plain text, new lines for NEW_LINE).</summary>
		internal static string BuildTooltipText( string format, WebScheduleViewBase view, string subject, string location, string description,
			DateTime start, DateTime end, bool showTime, ShowTimeAs showTimeAs, bool allDay, bool multiDay )
		{
			// Left unencoded because a tooltip is plain text; times show when asked or for a
			// multi-day activity.
			string text = Fill( format ?? string.Empty, view, subject, location, description, start, end, showTime || multiDay, false );
			text = text.Replace( "<NEW_LINE>", "\n" );
			// Image placeholders are dropped and &nbsp; becomes a plain space.
			text = text.Replace( "<REMINDER_IMAGE>", "" ).Replace( "<RECURRENCE_IMAGE>", "" ).Replace( "<VARIANCE_IMAGE>", "" ).Replace( "&nbsp;", " " );
			// Trimming spaces, dashes and new lines removes separators left by empty parts:
			// "<START_DATE_TIME> - <END_DATE_TIME><NEW_LINE><SUBJECT>" without times gives " -
			// \nLunch", then "Lunch".
			return text.Trim( ' ', '-', '\n' ).Trim();
		}

		#endregion Text helpers
	}
}
