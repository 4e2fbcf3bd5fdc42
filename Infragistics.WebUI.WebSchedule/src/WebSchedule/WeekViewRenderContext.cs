/*
 * Carries per-render state for the week view: the active day in the schedule's time zone, the
 * first date of its week, the day header format and the row height the renderer fills in.
 * Construction also sets the view's time pattern fields. The class compares DateTime values for
 * sorting as well.
 */
using System;
using System.Collections;
using Infragistics.WebUI.Shared;
using Infragistics.WebUI.WebSchedule;

namespace Infragistics.WebUI.WebSchedule
{
	internal class WeekViewRenderContext : RenderContextBase, IComparer
	{
		internal SmartDate	firstDate;
		internal string		dayFormat;
		internal DateTime	activeDay;
		private bool        section508Compliant;
		internal int        rowHeight;
		internal bool       isWeekend;
		internal int        designTimeRow = -1;
                                     
		internal WeekViewRenderContext(WebWeekView view, WebWeekViewRenderer renderer)
		{
			this.View = view;
			this.Renderer = renderer;

			// Converts the UTC active day to the schedule's time zone and drops the time part, so
			// week boundaries follow local dates.
			this.activeDay = view.WebScheduleInfo.ConvertUtcToTimeZoneTime( view.WebScheduleInfo.ActiveDayUtc).Value.Date;

			double dayOfWeek = (byte)view.WebScheduleInfo.FirstDayOfWeek;
			double active	 = (byte)this.activeDay.DayOfWeek;

			if(dayOfWeek == (byte)Infragistics.WebUI.WebSchedule.FirstDayOfWeek.Default)
				dayOfWeek = (byte)this.View.WebScheduleInfo.FirstDayOfWeekResolved; 

			if(dayOfWeek == 0)
				dayOfWeek = (byte)1;
			
			this.firstDate = new SmartDate(this.activeDay);		

			// Uses the same week-start rule as WebWeekView. With first day 1, a Friday (5) steps
			// back 4 days and a Sunday (0) steps back 7 - 1 = 6 days.
			if(active > dayOfWeek)
			{
				this.firstDate = this.firstDate.AddDays(- (active - dayOfWeek));
			}
			else if(active < dayOfWeek)
			{
				this.firstDate = this.firstDate.AddDays(-(7-(dayOfWeek-active)));
			}

			//Adjust active date in design mode.
			if(view.IsDesignMode)
			{
				if(this.activeDay == this.firstDate.Value && this.activeDay == this.View.WebScheduleInfo.UtcToday.Value.Date)
					this.activeDay = this.firstDate.AddDays(1).Value;
				else if(this.activeDay != this.firstDate.Value && this.activeDay == this.View.WebScheduleInfo.UtcToday.Value.Date)
					this.activeDay = this.firstDate.Value;
			}


			//Init time pattern.
			this.View.timePatternToLower = false;
			// An empty TimeLabelFormatString falls back to the default time display format. An
			// empty DayHeaderFormatString falls back to the culture's long date pattern without a
			// year.
			this.View.timePattern  = this.View.TimeLabelFormatString;
			if(this.View.timePattern.Length == 0)
				this.View.InitTimePattern(TimeDisplayFormat.Default);

			this.dayFormat = this.View.DayHeaderFormatString;
			if(this.dayFormat.Length == 0)
				this.dayFormat = WebScheduleInfo.LongDatePatternWithNoYear( this.View.CultureInfoResolved);

            this.section508Compliant = this.View.Section508Compliant;
		}

        public SmartDate FirstDate
        {
            get { return this.firstDate; }
        }
        
        public WebWeekView View
		{ 
			get 
			{
				return base.View as WebWeekView;
			}
			set 
			{
				base.View = value;
			}			
		}
			            
        internal WebWeekViewRenderer Renderer
		{
			get 
			{
				return base.Renderer as WebWeekViewRenderer;
			}
			set 
			{
				base.Renderer = value;
			}			
		}

		
		int IComparer.Compare(object x, object y)
		{		
			// Returns x minus y in ticks divided by 60,000, so values under 60,000 ticks (6 ms)
			// apart compare equal. Example: one minute apart gives 600,000,000 / 60,000 = 10,000.
			long diff = (((DateTime)x).Ticks - ((DateTime)y).Ticks)/(1000*60);
			
			return (int)(diff);
		}

		internal bool Section508Compliant
		{
			get { return this.section508Compliant; }
		}
	}
}
