/*
 * The day view control. It hands rendering to a WebDayViewRenderer and, at run time, adds its
 * client script block and post-data field. It tells the schedule which days its frame covers,
 * starting at the active day. Styles are created on first use and stored as sub-objects under
 * "DV_" ids, so reads and state restoration share the same instances. The other settings are plain
 * values held through GetValue and SetValue with defaults.
 */
using System;
using System.ComponentModel;
using System.Web.UI;
using System.Web.UI.WebControls;
using Infragistics.WebUI.Shared;
using Infragistics.WebUI.WebControls;
using Style = Infragistics.WebUI.Shared.Style;

namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// Shows the activities of one or more days in time slots.
	/// (Written from its callers: WebDayViewRenderer, the day view UI elements and the schedule page.)
	/// </summary>
	[LicenseProvider(typeof(UltraLicenseProvider)), UltraLicense( "WebDayView" )]
	public partial class WebDayView : DayOrientedScheduleView
	{
		/// <summary>
		/// This default applies while AppointmentFormatString has no stored value.
		/// </summary>
		private const string DefaultAppointmentFormatString = "<SUBJECT> (<LOCATION>)&nbsp;<REMINDER_IMAGE>&nbsp;<RECURRENCE_IMAGE>&nbsp;<VARIANCE_IMAGE>";

		protected override SmartRenderer CreateRenderer()
		{
			return new WebDayViewRenderer( this, this.WebAgent );
		}

		protected override void OnPreRender( EventArgs e )
		{
			base.OnPreRender( e );
			// Design-time and callback requests skip the count, and every other request adds one
			// per day view that reaches prerender.
			if ( this.IsDesignMode || this.WebScheduleInfo.IsCallBack )
				return;
			this.WebScheduleInfo._scriptManagerCountrolCount++;
		}

		protected override void Render( HtmlTextWriter writer )
		{
			// The renderer must exist before RenderContents and the script calls below.
			this.EnsureRenderer();
			this.renderer.RenderContents( writer );
			// The client script block and post-data field are written only at run time, so design
			// surfaces get the table markup alone.
			if ( !this.IsDesignMode )
			{
				this.WebScheduleInfo.RegisterScriptBlock( this.renderer.RenderControlScript( "WebDayView" ).ToString(), false, writer );
				this.renderer.RenderPostDataField( writer );
			}
		}

		/// <summary>Widens the schedule's frame to the days this view shows.</summary>
		protected override bool SetFrameInterval( FrameInterval frameInterval )
		{
			// The frame starts at the active day, converted from UTC to the schedule's time zone
			// and cut to midnight, and ends VisibleDays days later. With VisibleDays 3, the end is
			// three days after the start, which covers the active day and the two days after it.
			SmartDate first = this.WebScheduleInfo.ConvertUtcToTimeZoneTime( this.WebScheduleInfo.ActiveDayUtc ).Date;
			frameInterval.StartDate = first;
			frameInterval.EndDate = first.AddDays( this.VisibleDays );
			return true;
		}

		private Style StyleOf( string id )
		{
			// A stored style is reused as is. On first access a new one is initialized for its id
			// and stored, so later reads and view-state loading see the same object.
			Style style = this.GetSubObject( id ) as Style;
			if ( style == null )
			{
				style = new Style();
				this.InitializeStyle( id, style );
				this.SetSubObject( id, style );
			}
			return style;
		}

		protected override IStateManager CreateSubObject( string id )
		{
			// Only ids that begin with "DV_" and end with "Style", such as
			// "DV_WorkingTimeSlotStyle", are built here, and all other ids go to the base. Ordinal
			// comparison keeps the match independent of culture.
			if ( id.EndsWith( "Style", StringComparison.Ordinal ) && id.StartsWith( "DV_", StringComparison.Ordinal ) )
				return this.StyleOf( id );
			return base.CreateSubObject( id );
		}

		#region Styles
		/// <summary>
		/// Each style property creates its style lazily through StyleOf under its own "DV_" id.
		/// </summary>
		public Style ActivityEdgeStyle { get { return StyleOf( "DV_ActivityEdgeStyle" ); } }
		public Style ActivityEdgeLeftStyle { get { return StyleOf( "DV_ActivityEdgeLeftStyle" ); } }
		public Style ActivityEdgeBusyStyle { get { return StyleOf( "DV_ActivityEdgeBusyStyle" ); } }
		public Style ActivityEdgeFreeStyle { get { return StyleOf( "DV_ActivityEdgeFreeStyle" ); } }
		public Style ActivityEdgeTentativeStyle { get { return StyleOf( "DV_ActivityEdgeTentativeStyle" ); } }
		public Style ActivityEdgeOutofOfficeStyle { get { return StyleOf( "DV_ActivityEdgeOutofOfficeStyle" ); } }
		public Style ActivityHoverStyle { get { return StyleOf( "DV_ActivityHoverStyle" ); } }
		public Style AllDayEventAreaStyle { get { return StyleOf( "DV_AllDayEventAreaStyle" ); } }
		public Style AllDayEventAreaSelectedStyle { get { return StyleOf( "DV_AllDayEventAreaSelectedStyle" ); } }
		public Style AllDayEventSelectedStyle { get { return StyleOf( "DV_AllDayEventSelectedStyle" ); } }
		public Style WorkingTimeSlotStyle { get { return StyleOf( "DV_WorkingTimeSlotStyle" ); } }
		public Style NonWorkingTimeSlotStyle { get { return StyleOf( "DV_NonWorkingTimeSlotStyle" ); } }
		public Style TimeSlotLabelStyle { get { return StyleOf( "DV_TimeSlotLabelStyle" ); } }
		public Style TimeSlotLabelMinutesStyle { get { return StyleOf( "DV_TimeSlotLabelMinutesStyle" ); } }
		#endregion Styles

		#region Behaviour
		public TimeSlotInterval TimeSlotInterval
		{
			// Slots last 30 minutes unless another interval has been stored.
			get { return GetValue( "TimeSlotInterval", TimeSlotInterval.ThirtyMinutes ); }
			set { SetValue( "TimeSlotInterval", value ); }
		}

		/// <summary>Number of days shown side by side, starting with the active day.</summary>
		public int VisibleDays
		{
			get { return GetValue( "VisibleDays", 1 ); }
			// Values below 1 are stored as 1, so 0 or -5 yields a single day, and the frame above
			// therefore always spans at least one day.
			set { SetValue( "VisibleDays", Math.Max( 1, value ) ); }
		}

		/// <summary>
		/// A minimum of 0 is the default and imposes no lower bound on activity height.
		/// </summary>
		public int ActivityHeightMinimum { get { return GetValue( "ActivityHeightMinimum", 0 ); } set { SetValue( "ActivityHeightMinimum", value ); } }
		public int ActivityWidthMinimum { get { return GetValue( "ActivityWidthMinimum", 0 ); } set { SetValue( "ActivityWidthMinimum", value ); } }
		public bool EnableActivityMoving { get { return GetValue( "EnableActivityMoving", true ); } set { SetValue( "EnableActivityMoving", value ); } }
		public bool EnableActivityResizing { get { return GetValue( "EnableActivityResizing", true ); } set { SetValue( "EnableActivityResizing", value ); } }
		public bool EnableInPlaceActivityEditing { get { return GetValue( "EnableInPlaceActivityEditing", true ); } set { SetValue( "EnableInPlaceActivityEditing", value ); } }
		public bool TimeSlotLabelAreaVisible { get { return GetValue( "TimeSlotLabelAreaVisible", true ); } set { SetValue( "TimeSlotLabelAreaVisible", value ); } }
		/// <summary>Pixel offset the client scrolls the time slots to; -1 scrolls to the start of the working day.</summary>
		public int ScrollPosition { get { return GetValue( "ScrollPosition", -1 ); } set { SetValue( "ScrollPosition", value ); } }
		/// <summary>
		/// The caption and the multi-day arrow captions default to empty text, and the tooltip
		/// format defaults to the shared view default.
		/// </summary>
		public string CaptionHeaderText { get { return GetValue( "CaptionHeaderText", string.Empty ); } set { SetValue( "CaptionHeaderText", value ); } }
		public string AppointmentFormatString { get { return GetValue( "AppointmentFormatString", DefaultAppointmentFormatString ); } set { SetValue( "AppointmentFormatString", value ); } }
		public string AppointmentTooltipFormatString { get { return GetValue( "AppointmentTooltipFormatString", WebScheduleViewBase.DefaultAppointmentTooltipFormatString ); } set { SetValue( "AppointmentTooltipFormatString", value ); } }
		public string MultiDayEventFromArrowCaption { get { return GetValue( "MultiDayEventFromArrowCaption", string.Empty ); } set { SetValue( "MultiDayEventFromArrowCaption", value ); } }
		public string MultiDayEventToArrowCaption { get { return GetValue( "MultiDayEventToArrowCaption", string.Empty ); } set { SetValue( "MultiDayEventToArrowCaption", value ); } }
		#endregion Behaviour
	}
}
