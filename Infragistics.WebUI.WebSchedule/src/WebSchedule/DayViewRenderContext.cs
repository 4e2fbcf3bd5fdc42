using System;
using System.Web.UI.WebControls;
using Infragistics.WebUI.Shared;

namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// Layout of a day view rendering: visible days, slots and the appointments of each day.
	/// (Written from its callers: WebDayViewRenderer and the day view UI elements.)
	/// </summary>
	internal class DayViewRenderContext : RenderContextBase
	{
		private readonly SmartDate[] visibleDays;
		private readonly AppointmentsSubsetCollection[] appointments;

		/// <summary>Per visible day, per appointment of that day: 1 = shown in the all-day area, 2 = shown in the time slots.</summary>
		internal int[][] appTypes;
		internal bool allowAllDayEvents;
		internal int maxNumberOfAllDayEventsInDay;
		internal bool swapTimeSlots;
		internal string dayTextFormat;

		public DayViewRenderContext( WebDayView view, WebDayViewRenderer renderer )
		{
			base.View = view;
			this.Renderer = renderer;

			WebScheduleInfo info = view.WebScheduleInfo;
			int count = view.VisibleDays;
			SmartDate first = view.IsDesignMode ? new SmartDate( DateTime.Today )
				: info.ConvertUtcToTimeZoneTime( info.ActiveDayUtc ).Date;

			this.visibleDays = new SmartDate[count];
			this.appointments = new AppointmentsSubsetCollection[count];
			this.appTypes = new int[count][];
			this.allowAllDayEvents = info.AllowAllDayEvents;
			this.dayTextFormat = view.DayHeaderFormatString.Length > 0 ? view.DayHeaderFormatString
				: WebScheduleInfo.LongDatePatternWithNoYear( view.CultureInfoResolved );
			if ( this.dayTextFormat.Length == 0 )
				this.dayTextFormat = "D";

			for ( int i = 0; i < count; i++ )
			{
				this.visibleDays[i] = first.AddDays( i );
				AppointmentsSubsetCollection apps = view.IsDesignMode ? null : info.GetAppointmentsForDate( info.ActiveResource, this.visibleDays[i] );
				this.appointments[i] = apps;
				int n = apps == null ? 0 : apps.Count;
				this.appTypes[i] = new int[n];
				for ( int j = 0; j < n; j++ )
				{
					Activity a = apps[j];
					this.appTypes[i][j] = this.allowAllDayEvents && ( a.AllDayEvent || a.IsMultiDay ) ? 1 : 2;
				}
			}
		}

		public new WebDayView View { get { return (WebDayView)base.View; } }

		public WebScheduleInfo WebScheduleInfo { get { return this.View.WebScheduleInfo; } }

		public SmartDate[] VisibleDays { get { return this.visibleDays; } }

		/// <summary>The appointments of the index'th visible day, or null when it has none.</summary>
		public AppointmentsSubsetCollection GetAppointments( int index )
		{
			return index < 0 || index >= this.appointments.Length ? null : this.appointments[index];
		}

		public System.Web.UI.WebControls.Style ControlStyle { get { return this.View.ControlStyle; } }

		/// <summary>A copy of the control's style for the outer element (the frame clears its height).</summary>
		public Infragistics.WebUI.Shared.Style ViewStyle
		{
			get
			{
				Infragistics.WebUI.Shared.Style style = new Infragistics.WebUI.Shared.Style();
				style.CopyFrom( this.View.ControlStyle );
				return style;
			}
		}

		/// <summary>No height given: the view grows to show every slot instead of scrolling.</summary>
		public bool IsFullHeight { get { return this.View.ControlStyle.Height.IsEmpty; } }

		public bool IsTable { get { return true; } }

		public bool IsOverflowDiv { get { return !this.IsFullHeight; } }

		public int MinutesPerSlot { get { return (int)this.View.TimeSlotInterval; } }

		/// <summary>Time slots per hour.</summary>
		public int ChildSlots { get { return 60 / this.MinutesPerSlot; } }

		public int SlotCount { get { return 24 * this.ChildSlots; } }

		public int StartWorkingSlot { get { return SlotOf( this.WebScheduleInfo.WorkDayStartTime ); } }

		public int EndWorkingSlot { get { return SlotOf( this.WebScheduleInfo.WorkDayEndTime ); } }

		private int SlotOf( SmartDate time )
		{
			if ( time == null || time.IsEmpty )
				return 0;
			return ( time.Hour * 60 + time.Minute ) / this.MinutesPerSlot;
		}

		/// <summary>Pixel height of the caption, day headers and all-day area above the time slots.</summary>
		public int HeightOfHeaders
		{
			get
			{
				int height = 22;
				if ( this.View.CaptionHeaderVisible ) height += 22;
				if ( this.allowAllDayEvents ) height += 22 * Math.Max( 1, this.maxNumberOfAllDayEventsInDay );
				return height;
			}
		}
	}
}
