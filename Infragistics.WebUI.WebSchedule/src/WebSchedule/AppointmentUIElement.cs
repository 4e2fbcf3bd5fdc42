/*
 * Renders one appointment as a div in the month view. It builds an optional tooltip and splits the
 * view's format string into text blocks. It then layers a style, writes attributes that identify
 * the appointment and its neighbours in a recurrence, and writes optional multi-day arrows, images
 * and the final text. View settings are read by casting the render context's view to WebMonthView
 * or WebScheduleViewBase. PrevArrow and NextArrow must be set before Render, because Render only
 * reads them.
 */
using System;
using System.Globalization;
using System.Text;

using Infragistics.WebUI.Shared.Render;
using Infragistics.WebUI.Shared;

using System.Web;
using System.Web.UI;


namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// Summary description for AppointmentUIElement.
	/// </summary>
	internal class AppointmentUIElement : UIElement
	{
        private ActivityProxy			appointment;
		protected StyleContext			sc;
		DayOrientedScheduleViewRenderContext rc;

		private bool					prevArrow;
		private bool					nextArrow;

		/// <summary>
		/// Keeps the render context for view and schedule lookups during Render and caches its
		/// StyleContext. The proxy goes to the base constructor, which supplies the hierarchy node
		/// through the out parameter.
		/// </summary>
		public AppointmentUIElement(DayOrientedScheduleViewRenderContext rc,                     
                                     ActivityProxy appointment,  
                                     out IUIHierarchyNode node )
            : base(appointment, out node)
        {
            this.appointment = appointment;
            this.sc			 = rc.StyleContext;
			this.rc = rc;
		}

		public bool PrevArrow
		{
			get { return this.prevArrow; }
			set { this.prevArrow = value; }
		}

		public bool NextArrow
		{
			get { return this.nextArrow; }
			set { this.nextArrow = value; }
		}

		internal bool IsSelected { get { return this.appointment.IsSelected; } }

		/// <summary>
		/// Reports false in this class, so the Appointment style and the timed flags passed to the
		/// text builders apply unless a derived type overrides it.
		/// </summary>
		protected virtual bool IsAllDay { get { return false; } }

		#region RenderReminderIcon

		protected virtual void RenderReminderIcon( HtmlTextWriter sink )
		{
			( (WebMonthView) this.rc.View ).WriteImage( sink, ImageTypes.Reminder );
		}

		#endregion //RenderReminderIcon

		#region Render
		public override void Render(HtmlTextWriter sink)
        {
            string tooltipText = ((WebMonthView) this.rc.View).AppointmentTooltipFormatString;
			// don't render tooltip in design mode.
			if (!this.rc.View.IsDesignMode && tooltipText.Length > 0)
			{
                // When the end falls exactly at midnight after the start date, the span counts as
                // all-day only if this element is all-day. Otherwise it counts whenever start and
                // end fall on different dates. For example, 10:00 on day D to 00:00 on D+1 takes
                // IsAllDay, while 10:00 on D to 09:00 on D+1 gives true.
                bool isAllDayTimeSpan = this.appointment.End == this.appointment.End.Date && this.appointment.End.AddDays( -1 ).Date == this.appointment.Start.Date ?
                    this.IsAllDay : this.appointment.Start.Date != this.appointment.End.Date;

                tooltipText = WebScheduleInfo.BuildTooltipText(tooltipText, 
                    (WebMonthView) this.rc.View, 
                    this.appointment.Subject,
                    this.appointment.Location,
                    this.appointment.Description,
                    this.appointment.Start,
                    this.appointment.End,
                    !this.IsAllDay,
                    this.appointment.ShowTimeAs, 
					this.IsAllDay, isAllDayTimeSpan);

				if (tooltipText.Length > 0)
					sink.AddAttribute("title", tooltipText);
			}

            string appointmentText = ((WebMonthView) this.rc.View).AppointmentFormatString;


			// Starts as true in design mode or when the proxy has a reminder. If the series
			// records a last reminder time, the flag is recomputed: the occurrence start,
			// converted from the schedule's time zone to UTC, must be later than that time.
			// Occurrences at or before it lose the icon.
			bool bReminder = this.rc.View.IsDesignMode || this.appointment.HasReminder;
			
			if (bReminder && this.appointment.Recurrence != null && this.appointment.Recurrence.LastReminderDateTimeUtc.IsEmpty == false)
			{
				bReminder = ((WebMonthView)this.rc.View).WebScheduleInfo.ConvertTimeZoneTimeToUtc(new SmartDate(this.appointment.Start)).Ticks 
					> this.appointment.Recurrence.LastReminderDateTimeUtc.Ticks;
			}

			string[] blocks = WebScheduleInfo.BuildText(appointmentText, 
                (WebMonthView) this.rc.View, 
                this.appointment.Subject,
                this.appointment.Location,
                this.appointment.Description,
                this.appointment.Start,
                this.appointment.End, 
				!this.IsAllDay,
                bReminder,
                false,
                this.appointment.Kind,
                this.appointment.ShowTimeAs, this.IsAllDay);

			#region Styling
            // Style is layered in a fixed order: the all-day or appointment base, then the proxy's
            // own style, then selection, fading and the resource's looped style.
            Style appStyle = null;

            if (this.IsAllDay)
            {
                Style style = new Style(false);

                style.CssClass = "AllDayDiv";

				Style appointmentStyle = this.sc.GetStyle(typeof(AppointmentUIElement), "AllDayEvent");
                appStyle = AppendStyle(appointmentStyle, style);
            }
            else
            {
                appStyle = this.sc.GetStyle(typeof(AppointmentUIElement), "Appointment");
			}

            if (this.appointment.HasStyle)
				appStyle = AppendStyle(appStyle, this.appointment.Style);

			// Plain assignment rather than AppendStyle: a selected appointment drops the base and
			// per-appointment styles built so far. The fading and looped styles below are still
			// appended afterwards.
			if (IsSelected)
                appStyle = this.sc.GetStyle(typeof(AppointmentUIElement), "SelectedAppointment");
			
			// An appointment owned by a resource other than the active one gets the view's faded
			// style appended; a null ResourceKey skips this step.
			if ( this.appointment.ResourceKey != null && 
					!this.appointment.ResourceKey.Equals(this.rc.ScheduleInfo.ActiveResource.Key) )
			{
				appStyle = this.AppendStyle( appStyle, ((WebScheduleViewBase)this.rc.View).FadedAppointmentStyle );
			}

			if( ((WebScheduleViewBase)this.rc.View).webScheduleInfo.EnableMultiResourceView )
			{
				Resource resource = 
					((WebScheduleViewBase)this.rc.View).webScheduleInfo.VisibleResources.GetResourceFromKey( 
					this.appointment.ResourceKey );

				if( resource != null && resource.LoopedStyle != null )
				{
					appStyle = this.AppendStyle( appStyle, resource.LoopedStyle );
				}
			}

            RenderStyle(sink, appStyle);
			#endregion //Styling
			
			sink.AddAttribute("uie", "Appt");

			sink.AddAttribute("ig_key", this.appointment.DataKey);

			if ( this.appointment.Kind == ActivityKind.Occurrence )
			{
				DateTime occurStartTime = this.appointment.Start;
				// Written as a JavaScript Date constructor expression. JavaScript months are
				// zero-based, so Month 3 is written as 2.
				string occurString = "new Date(" + occurStartTime.Year + "," + (occurStartTime.Month - 1) + "," + occurStartTime.Day + "," + occurStartTime.Hour + "," + occurStartTime.Minute + "," + occurStartTime.Second + ")";
				sink.AddAttribute( "ig_occur", occurString );
			}

			// For occurrences and variances, ig_prevOccur holds the previous occurrence's end and
			// ig_nextOccur holds the next occurrence's start, both in the same new Date(...) form.
			// Each is written as an empty value when there is no neighbour.
			if ((this.appointment.Kind == ActivityKind.Variance) ||
				(this.appointment.Kind == ActivityKind.Occurrence))
			{
				if (this.appointment.PreviousOccurrence != null)
				{
				    DateTime prevOccurStartTime = this.appointment.PreviousOccurrence.EndDateTime.Value;
				    string prevOccurString = "new Date(" + prevOccurStartTime.Year + "," + (prevOccurStartTime.Month - 1) + "," + prevOccurStartTime.Day + "," + prevOccurStartTime.Hour + "," + prevOccurStartTime.Minute + "," + prevOccurStartTime.Second + ")";
				    sink.AddAttribute("ig_prevOccur", prevOccurString);
				}
				else
				{
					sink.AddAttribute("ig_prevOccur", "");
				}

				if (this.appointment.NextOccurrence != null)
				{
				    DateTime nextOccurStartTime = this.appointment.NextOccurrence.StartDateTime.Value;
				    string nextOccurString = "new Date(" + nextOccurStartTime.Year + "," + (nextOccurStartTime.Month - 1) + "," + nextOccurStartTime.Day + "," + nextOccurStartTime.Hour + "," + nextOccurStartTime.Minute + "," + nextOccurStartTime.Second + ")";
				    sink.AddAttribute("ig_nextOccur", nextOccurString);
				}
				else
				{
					sink.AddAttribute("ig_nextOccur", "");
				}
			}

			sink.RenderBeginTag(HtmlTextWriterTag.Div);

			// Arrows need both the banner setting and the arrow setting. Dates use the culture's
			// month-day pattern. Captions fall back to localized resource strings when the view's
			// caption is null or empty.
			if (this.rc.ScheduleInfo.EnableMultiDayEventBanner && 	this.rc.ScheduleInfo.EnableMultiDayEventArrows)
			{
				CultureInfo culture = ((WebMonthView)this.rc.View).CultureInfoResolved;

				if (this.prevArrow)
				{
					sink.AddStyleAttribute("float", "left");
					sink.RenderBeginTag(HtmlTextWriterTag.Div);
					
					Style appointmentStyle = this.sc.GetStyle(typeof(AppointmentUIElement), "MultiDayEventArrowLeft");
		            this.RenderStyle(sink, appointmentStyle);
					sink.RenderBeginTag(HtmlTextWriterTag.Span);
					sink.RenderEndTag();
								
					string startDateString = this.appointment.Start.ToString( culture.DateTimeFormat.MonthDayPattern, culture );
	
					string fromString = ((WebMonthView)this.rc.View).MultiDayEventFromArrowCaption;
					if ( string.IsNullOrEmpty( fromString ) )
						fromString = SR.GetString( "LD_WebMonthView_P_From" );
					
					sink.Write("&nbsp;" + fromString + "&nbsp;" + startDateString );

					sink.RenderEndTag();
				}

				// Mirrors the left block: caption and end date come first and the arrow span comes
				// last, so the arrow sits at the outer edge.
				if (this.nextArrow)
				{
					sink.AddStyleAttribute("float", "right");
					sink.RenderBeginTag(HtmlTextWriterTag.Div);
								
					string endDateString = this.appointment.End.ToString( culture.DateTimeFormat.MonthDayPattern, culture );
	
					string toString = ((WebMonthView)this.rc.View).MultiDayEventToArrowCaption;
	
					if ( string.IsNullOrEmpty( toString ) )
						toString = SR.GetString( "LD_WebMonthView_P_To" );
					
					sink.Write( toString + "&nbsp;" + endDateString + "&nbsp;" );

					Style appointmentStyle = this.sc.GetStyle(typeof(AppointmentUIElement), "MultiDayEventArrowRight");
		            this.RenderStyle(sink, appointmentStyle);
					sink.RenderBeginTag(HtmlTextWriterTag.Span);
					
					sink.RenderEndTag();
					
					sink.RenderEndTag();
				}
			}

			// With several blocks, the first holds text that comes before any image and is written
			// ahead of the image loop.
			if (blocks.Length > 1 && blocks[0].Length > 0)
				sink.Write(blocks[0]);

			// A block holding a placeholder token writes the matching image here and has the token
			// removed. Because the checks are else-if, each block turns at most one token into an
			// image, tested in reminder, recurrence, variance order.
			for (int i = 0; i < blocks.Length; i++)
			{
				if (blocks[i].IndexOf("<REMINDER_IMAGE>") >= 0)
				{
					blocks[i] = blocks[i].Replace("<REMINDER_IMAGE>", "");
					((WebMonthView)this.rc.View).WriteImage( sink, ImageTypes.Reminder );
				}
				else if (blocks[i].IndexOf("<RECURRENCE_IMAGE>") >= 0)
				{
					blocks[i] = blocks[i].Replace("<RECURRENCE_IMAGE>", "");
					((WebMonthView)this.rc.View).WriteImage( sink, ImageTypes.Recurrence );
				}
				else if (blocks[i].IndexOf("<VARIANCE_IMAGE>") >= 0)
				{
					blocks[i] = blocks[i].Replace("<VARIANCE_IMAGE>", "");
					((WebMonthView)this.rc.View).WriteImage(sink, ImageTypes.Variance);
				}
			}

			// A single block is the whole text; otherwise the last block is the text written after
			// the images.
			if (blocks.Length == 1)
			{
				appointmentText = blocks[0];
				
				// Make sure appointments without any text still show up.
				if ( appointmentText.Length == 0 )
					appointmentText = "&nbsp;";
			} 
			else
			{
				appointmentText = blocks[blocks.Length - 1];
			}

			if (appointmentText.Length > 0)
                sink.Write(appointmentText);

			sink.RenderEndTag();
        }

		#endregion //Render
	}
}
