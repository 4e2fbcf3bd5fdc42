/*
 * Builds the HTML for a day view's timed appointments and all-day events as a tree of UI elements
 * that share one DayViewRenderContext. AppointmentsUie walks the visible days and creates an
 * AppointmentUie child for each visible entry that Context.appTypes marks with 2.
 * AllDayEventAreaUie does the same for one day's entries marked 1, creating AllDayEventUie rows,
 * and records the largest per-day count in the shared context. Each element then writes a table or
 * cell whose "uie" attributes join a fixed prefix to a running index. In design mode, sample
 * appointments built from localized strings stand in for real data.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Text;
using System.Web;
using System.Web.UI;

using Infragistics.WebUI.Shared;
using Infragistics.WebUI.Shared.Render;

namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// Base for the day view elements: keeps the render context given at construction and passes
	/// the target and hierarchy node on to UIElement.
	/// </summary>
	abstract internal class DayViewUieBase : UIElement
	{
		private DayViewRenderContext	context;

		protected DayViewUieBase(DayViewRenderContext context, object target,out IUIHierarchyNode node) : base(target,out node) 
		{
			this.context = context;
		}

		/// <summary>
		/// RenderContext accessor
		/// </summary>
		public	DayViewRenderContext Context
		{ 
			get
			{
				return context;
			}
		}
	}

	/// <summary>
	/// Appointment UIE.
	/// </summary>

	/* ------
		<UIE style="position:absolute;left:60px;top:20px;width:500px;height:40px;background-color:red" JVT_WebSchedule>
			<UIE style="left:0px;top:0px;width:5px;height:5px" JVT_DayView_Top_Left>&nbsp;</UIE>
			<UIE style="left:5px;top:0px;width:490px;height:5px;margin:auto;overflow:hidden" ToolTip="#Appointment#"  JVT_DayView_Top_Resizing>&nbsp;</UIE>
			<UIE style="vertical-align:top;padding-left:2px" JVT_WebSchedule>Занятия по английскому языку</UIE> 
			<UIE style="left:0px;top:35px;width:500px;height:5px" JVT_DayView_Bottom_Resizing>&nbsp;</UIE>
		</UIE>
  
		----- */
	internal class AppointmentUie : DayViewUieBase
	{
		/// <summary>
		/// Set for the sample selected appointment in design mode; it adds SelectedAppointmentStyle
		/// and gives the top edge the show-time colour.
		/// </summary>
		internal bool selected;

		/// <summary>
		/// Running number assigned by AppointmentsUie through Index; it becomes the suffix of every
		/// "uie" value, so index 3 gives "ATBL3", "ALEF3" and so on.
		/// </summary>
		private int index = -1;
		/// <summary>
		/// Day offset from the active day; it is written as a "day" attribute only when above 0 and
		/// is clamped to 0 for accessibility headers.
		/// </summary>
		private int indexOfDay = -1;
		
		public AppointmentUie(DayViewRenderContext context,Appointment appointment, out IUIHierarchyNode node): base(context,appointment,out node)
		{
		}		

		internal int Index { set { index = value; } }

		internal int IndexOfDay { set { indexOfDay = value; } }
		
		/// <summary>
		/// Writes a three-row table. Row one holds a left edge cell spanning all three rows plus a
		/// top edge cell, row two holds the content, and row three holds the bottom edge. Outside
		/// design mode the table is emitted hidden at 5x5 pixels.
		/// </summary>
		public override void Render(HtmlTextWriter sink)
		{			
			Appointment appointment = (Appointment) Target;

			// The tooltip is built only outside design mode and when a format string is set; an
			// empty result leaves out the title attribute.
			string txt = Context.View.AppointmentTooltipFormatString;

			if(!Context.View.IsDesignMode && txt.Length > 0)
			{
				txt = WebScheduleInfo.BuildTooltipText(txt,Context.View,appointment.Subject,appointment.Location,
					appointment.Description,appointment.StartDateTime.Value,appointment.EndDateTime.Value,
					!appointment.AllDayEvent,appointment.ShowTimeAs,appointment.AllDayEvent,appointment.IsMultiDay);
				
				if(txt.Length > 0)
					sink.AddAttribute(HtmlTextWriterAttribute.Title,txt);
			}

			// In design mode the reminder always shows. Otherwise the activity must not be expired
			// and must have reminders enabled. For a recurrence with a recorded last reminder, it
			// shows only if this occurrence starts later in UTC ticks.
			bool showReminder = Context.View.IsDesignMode;

			if(!showReminder)
				showReminder = (appointment.Status != ActivityStatus.Expired && appointment.EnableReminderResolved);

			if(showReminder && appointment.Recurrence != null && !appointment.Recurrence.LastReminderDateTimeUtc.IsEmpty)
			{
				showReminder = appointment.StartDateTimeUtc.Ticks > appointment.Recurrence.LastReminderDateTimeUtc.Ticks;
			}

			// The code below treats the parts as follows: with more than one part, parts[0] is the
			// leading text and the last part is the trailing text. Image markers such as
			// "<REMINDER_IMAGE>" inside any part become images.
			string [] parts = WebScheduleInfo.BuildText(Context.View.AppointmentFormatString,Context.View,appointment.Subject,appointment.Location,
								appointment.Description,appointment.StartDateTime.Value,appointment.EndDateTime.Value,true,showReminder,true,
								appointment.Kind,appointment.ShowTimeAs,appointment.AllDayEvent);			

			sink.AddAttribute("uie",string.Format("{0}{1}","ATBL",index)); 
			sink.AddAttribute("key",appointment.Key);

			if(appointment.Kind == ActivityKind.Occurrence)
			{
				// Writes a JavaScript Date constructor expression; the month is reduced by one
				// because JavaScript months count from zero, so month 3 is written as 2.
				sink.AddAttribute("ig_occur","new Date(" + appointment.StartDateTime.Value.Year + "," + (appointment.StartDateTime.Value.Month-1) +
					"," + appointment.StartDateTime.Value.Day + "," + appointment.StartDateTime.Value.Hour + "," + appointment.StartDateTime.Value.Minute + "," + appointment.StartDateTime.Value.Second + ")");
			}

			if(appointment.Kind == ActivityKind.Variance || appointment.Kind == ActivityKind.Occurrence)
			{
				if(appointment.PreviousOccurrence != null)
				{
					// The previous occurrence contributes its end time and the next occurrence its
					// start time; a missing neighbour gives an empty attribute.
					sink.AddAttribute("ig_prevOccur","new Date(" + appointment.PreviousOccurrence.EndDateTime.Value.Year + "," + (appointment.PreviousOccurrence.EndDateTime.Value.Month-1) +
						"," + appointment.PreviousOccurrence.EndDateTime.Value.Day + "," + appointment.PreviousOccurrence.EndDateTime.Value.Hour 
						+ "," + appointment.PreviousOccurrence.EndDateTime.Value.Minute + "," + appointment.PreviousOccurrence.EndDateTime.Value.Second + ")");
				}
				else
					sink.AddAttribute("ig_prevOccur","");

				if(appointment.NextOccurrence != null)
				{					
					sink.AddAttribute("ig_nextOccur","new Date(" + appointment.NextOccurrence.StartDateTime.Value.Year + "," + (appointment.NextOccurrence.StartDateTime.Value.Month-1) +
						"," + appointment.NextOccurrence.StartDateTime.Value.Day + "," + appointment.NextOccurrence.StartDateTime.Value.Hour + "," + 
						appointment.NextOccurrence.StartDateTime.Value.Minute + "," + appointment.NextOccurrence.StartDateTime.Value.Second + ")");
				}
				else
					sink.AddAttribute("ig_nextOccur","");
			}

			// Day 0 gets no "day" attribute.
			if(indexOfDay > 0) {
				sink.AddAttribute("day", indexOfDay.ToString());
			}

			sink.AddStyleAttribute("table-layout","fixed");

			sink.AddStyleAttribute("position","absolute");
			
			// In design mode the samples are stacked at 20 + index*60 pixels, so index 1 sits at
			// 80px.
			string top = "0px";

			if(Context.View.IsDesignMode)
				top = string.Format("{0}px",20 + (index * 60));

			sink.AddStyleAttribute("top",top);
			sink.AddStyleAttribute("left","60px");

			sink.AddStyleAttribute(HtmlTextWriterStyle.Height,Context.View.IsDesignMode ? "40px" : "5px");
			
			// Design-mode width uses integer division: with 7 visible days, 55/7 is 7, giving
			// "12%".
			sink.AddStyleAttribute(HtmlTextWriterStyle.Width,Context.View.IsDesignMode ? (5 + (55 / Context.View.VisibleDays)) + "%" : "5px");
			
			if(!Context.View.IsDesignMode)
				sink.AddStyleAttribute("display", "none");				

			Style tempStyle = null;
			
			// Chooses the edge colour from ShowTimeAs; every value other than Tentative,
			// OutofOffice and Free gets the busy style.
			switch(appointment.ShowTimeAs)
			{
				case ShowTimeAs.Tentative :
					tempStyle = Context.View.ActivityEdgeTentativeStyle;
					break;
				case ShowTimeAs.OutofOffice :
					tempStyle = Context.View.ActivityEdgeOutofOfficeStyle;
					break;
				case ShowTimeAs.Free:
					tempStyle = Context.View.ActivityEdgeFreeStyle;
					break;
				default:
					tempStyle = Context.View.ActivityEdgeBusyStyle;
					break;
			}

			// Styles are applied in this order: base appointment style, then faded (resource key
			// set and different from the active resource), then the appointment's own style, then
			// selected, then the looped resource style in multi-resource view, then the resource
			// style.
			Style style = Context.View.AppointmentStyle;

			if(appointment.ResourceKey != null && !appointment.ResourceKey.Equals(appointment.ScheduleInfo.ActiveResource.Key))
				style = AppendStyle(style,Context.View.FadedAppointmentStyle);

			if(appointment.HasStyle)
				style = AppendStyle(style,appointment.Style);
			
			if(selected)
				style = AppendStyle(style,Context.View.SelectedAppointmentStyle);			

			if(Context.View.webScheduleInfo.EnableMultiResourceView && appointment.Resource.LoopedStyle != null)
				style = AppendStyle(style,appointment.Resource.LoopedStyle);

			// Unlike the faded check above, this test also skips an empty resource key.
			if(!string.IsNullOrEmpty(appointment.ResourceKey) && !appointment.Resource.Style.IsEmpty())
				style = AppendStyle(style,appointment.Resource.Style);			

			RenderStyle(sink,style);
			
			sink.AddAttribute(HtmlTextWriterAttribute.Cellspacing,"0");
			sink.AddAttribute(HtmlTextWriterAttribute.Cellpadding,"0");
			sink.AddAttribute(HtmlTextWriterAttribute.Border,"0");
			sink.RenderBeginTag(HtmlTextWriterTag.Table);
			
			sink.RenderBeginTag(HtmlTextWriterTag.Tr);
			// Rowspan 3 makes the left edge run the full height, so the content and bottom rows
			// each need only one cell.
			sink.AddAttribute("uie",string.Format("{0}{1}","ALEF",index)); 
			sink.AddAttribute(HtmlTextWriterAttribute.Rowspan,"3");

				// The style variable is reused for the edges. The left edge always carries the
				// show-time colour, while the top edge carries it only when selected.
				style  = Context.View.ActivityEdgeLeftStyle;
				
				style = AppendStyle(style,tempStyle);

				// A default cursor marks the left edge as not draggable when moving is off or the
				// view is disabled.
				if(!Context.View.EnableActivityMoving || !Context.View.Enabled)
					sink.AddStyleAttribute("cursor","default");
				
				RenderStyle(sink,style);	

				sink.RenderBeginTag(HtmlTextWriterTag.Td);			
					sink.Write("&nbsp;");
				sink.RenderEndTag();
				
				sink.AddAttribute("uie",string.Format("{0}{1}","ATOP",index)); 
				
				style = Context.View.ActivityEdgeStyle;

				if(selected)
					style = AppendStyle(style,tempStyle);

				// The top edge is both a move and resize handle, so any of the three switches
				// being off gives the default cursor.
				if(!Context.View.EnableActivityResizing || !Context.View.EnableActivityMoving || !Context.View.Enabled)
					sink.AddStyleAttribute("cursor","default");

				RenderStyle(sink,style);
				
				sink.RenderBeginTag(HtmlTextWriterTag.Td);
					sink.Write("&nbsp;");
				sink.RenderEndTag();
			sink.RenderEndTag();
		
			sink.RenderBeginTag(HtmlTextWriterTag.Tr);
			sink.AddAttribute("uie",string.Format("{0}{1}","A_TD",index)); 
			sink.AddStyleAttribute("vertical-align","top");

			sink.AddStyleAttribute(HtmlTextWriterStyle.Height,"100%");

			// The header id joins the client id and the day of month of the active day plus the
			// day offset. The local index here hides the field only inside this block, so the
			// "uie" values below still use the field.
			if(Context.View.Section508Compliant)
			{
				int index = Math.Max(0,this.indexOfDay);				
				DateTime eventDay = Context.WebScheduleInfo.ActiveDayUtc.Value.AddDays(index);							
				sink.AddAttribute("headers",string.Format("{0}_Day{1}",Context.View.ClientID,eventDay.Day));
			}

			sink.RenderBeginTag(HtmlTextWriterTag.Td);
				
				sink.AddAttribute("uie",string.Format("{0}{1}","ADIV",index)); 
				sink.AddStyleAttribute(HtmlTextWriterStyle.Height,"100%");
				sink.AddStyleAttribute("overflow", "hidden");
				sink.RenderBeginTag(HtmlTextWriterTag.Div);

				// The leading text gets its own padded span. It receives the ATXT id only when
				// parts[1] is empty.
				if(parts.Length > 1 && parts[0].Length > 0)
				{
					if(parts[1].Length == 0)
						sink.AddAttribute("uie",string.Format("{0}{1}","ATXT",index));
					
					sink.AddStyleAttribute("vertical-align","top");
					sink.AddStyleAttribute("padding-left","2px");
					sink.RenderBeginTag(HtmlTextWriterTag.Span);
					sink.Write(parts[0]);
					sink.RenderEndTag(); 
				}
				
				// Each part is checked for one marker at most, in the order reminder, recurrence,
				// variance. The marker is stripped from the array and an image is written with its
				// own "uie" prefix. Because stripping happens before the trailing text is read,
				// markers never reach the written text.
				for(int i = 0; i < parts.Length; i++)
				{
					if(parts[i].IndexOf("<REMINDER_IMAGE>") >= 0)
					{
						parts[i] = parts[i].Replace("<REMINDER_IMAGE>","");

						sink.AddAttribute("uie",string.Format("{0}{1}","AIMA",index)); 
						Context.View.WriteImage(sink,ImageTypes.Reminder);
					}
					else if(parts[i].IndexOf("<RECURRENCE_IMAGE>") >= 0)
					{
						parts[i] = parts[i].Replace("<RECURRENCE_IMAGE>","");

						sink.AddAttribute("uie",string.Format("{0}{1}","AIMR",index)); 
						Context.View.WriteImage(sink,ImageTypes.Recurrence);
					}
					else if(parts[i].IndexOf("<VARIANCE_IMAGE>") >= 0)
					{
						parts[i] = parts[i].Replace("<VARIANCE_IMAGE>","");

						sink.AddAttribute("uie",string.Format("{0}{1}","AIMV",index)); 
						Context.View.WriteImage(sink,ImageTypes.Variance);
					}				
				}
				
				// A single part is the whole text, and an empty one becomes a non-breaking space
				// so the span is not empty. Otherwise the last part is the trailing text, and
				// padding is left to the leading span.
				if(parts.Length == 1)
				{
					txt = parts[0];

					if(txt.Length == 0)
						txt = "&nbsp;";					
				}
				else
					txt = parts[parts.Length - 1];

				if(txt.Length > 0)
				{
					sink.AddAttribute("uie",string.Format("{0}{1}","ATXT",index)); 
					sink.AddStyleAttribute("vertical-align","top");

					if(parts.Length == 1)
						sink.AddStyleAttribute("padding-left","2px");

					sink.RenderBeginTag(HtmlTextWriterTag.Span);
					sink.Write(txt);
					sink.RenderEndTag();
				}
				// Closes the div, the content cell and the second row, in that order.
				sink.RenderEndTag();
			sink.RenderEndTag();
			sink.RenderEndTag();
		
			sink.RenderBeginTag(HtmlTextWriterTag.Tr);
			// The bottom edge reuses the style left from the top edge: ActivityEdgeStyle, plus the
			// show-time colour when selected.
			sink.AddAttribute("uie",string.Format("{0}{1}","ABOT",index));

			if(!Context.View.EnableActivityResizing || !Context.View.Enabled)
				sink.AddStyleAttribute("cursor","default");

			// Only resizing and the enabled state decide the bottom cursor, since this edge only
			// resizes.
			RenderStyle(sink,style);

				sink.RenderBeginTag(HtmlTextWriterTag.Td);			
				sink.Write("&nbsp;");
				sink.RenderEndTag();
			sink.RenderEndTag();	
			
			sink.RenderEndTag(); // Table				
		}
	}
	
	internal class AppointmentsUie : DayViewUieBase
	{
		/// <summary>
		/// The target is the number of visible days; the constructor only builds children, and
		/// rendering is left to the base element.
		/// </summary>
		public AppointmentsUie(DayViewRenderContext context,int visibleDays,out IUIHierarchyNode node) : base(context,visibleDays,out node)
		{
			IUIHierarchyNode tempNode;
			IUIHierarchyBuilder builder = Implementation.GetHierarchyBuilder();
			
			int index = 0;

			// Design mode adds two 40-minute samples, one and two hours from now; the second is
			// marked selected. The return skips real data.
			if(Context.View.IsDesignMode)
			{
				Appointment designTimeAppointment = new Appointment(Context.WebScheduleInfo,"",
					new SmartDate(DateTime.Now.AddHours(1)),new TimeSpan(0,40,0));

				designTimeAppointment.Subject = SR.GetString("LS_Appointment");
				designTimeAppointment.Location = SR.GetString("LS_Demo");
				designTimeAppointment.Description = SR.GetString("LS_Description");

				AppointmentUie item = new AppointmentUie(context,designTimeAppointment,out tempNode);
				item.Index = index++;

				builder.AppendChild(node,tempNode);

				// SELECTED APPOINTMENT				
				designTimeAppointment = new Appointment(Context.WebScheduleInfo,"",
					new SmartDate(DateTime.Now.AddHours(2)),new TimeSpan(0,40,0));

				designTimeAppointment.Subject = SR.GetString("LS_SelectedAppointment");
				designTimeAppointment.Location = SR.GetString("LS_Demo");
				designTimeAppointment.Description = SR.GetString("LS_Description");

				item  = new AppointmentUie(context,designTimeAppointment,out tempNode);
				item.selected = true;
				item.Index = index++;

				builder.AppendChild(node,tempNode);

				return;				
			}
			
			// A day with no collection is skipped. appTypes[i][j] runs parallel to the day's
			// collection, and 2 marks a timed appointment.
			for(int i = 0; i < visibleDays; i++)
			{				
				AppointmentsSubsetCollection apps = Context.GetAppointments(i);

				if(apps == null)
					continue;

				for(int j = 0;j < apps.Count;j++)
				{
					if(Context.appTypes[i][j] == 2)
					{
						Appointment appointment = apps[j];
						
						if(appointment.Visible)
						{
							AppointmentUie item = new AppointmentUie(context,appointment,out tempNode);
							// The index keeps counting across days, so every child gets a distinct
							// id suffix: two items on day 0 make day 1's first item index 2.
							item.Index = index++;
							item.IndexOfDay = i;

							builder.AppendChild(node,tempNode);
						}
					}
				}
			}
		}		
	}

	/* ------
		<UIE class="UIE:AllDayEvent">
			<UIE class="UIE:AllDayEvent:Left">
				<UIE class="UIE:AllDayEvent:Top">&nbsp;</UIE>
			</UIE>
			
			<UIE class="UIE:AllDayEvent:Right">
				<UIE class="UIE:AllDayEvent:Content" style="height:100%;vertical-align:top;" >
					Demo Event
				</UIE>
			</UIE>		
			
		</UIE>
  
		----- */
	
	internal class AllDayEventUie : DayViewUieBase
	{
		/// <summary>
		/// Set from outside; the arrows are drawn only when the multi-day banner and arrows are
		/// both enabled.
		/// </summary>
		private bool prevArrow = false;
		private bool nextArrow = false;
		private int index = -1;
		private int indexOfDay = -1;

		public AllDayEventUie(DayViewRenderContext context,Activity activity,out IUIHierarchyNode node) : base(context,activity,out node) 
		{
		}

		internal int Index { set { index = value; } }

		internal int IndexOfDay { set { indexOfDay = value; } }						
		
		public bool PrevArrow { get { return prevArrow; } set { prevArrow = value; } }

		public bool NextArrow { get { return nextArrow; } set { nextArrow = value; } }

		/// <summary>
		/// Wraps the cell in its own row. RenderNoTr writes only the td, so it can be used without
		/// this wrapper.
		/// </summary>
		public override void Render(HtmlTextWriter sink)
		{			
			sink.RenderBeginTag(HtmlTextWriterTag.Tr);
			RenderNoTr(sink);
			sink.RenderEndTag();			
		}

		public void RenderNoTr(HtmlTextWriter sink)
		{			
			Appointment appointment = Target as Appointment;
			
			// Ids use the "_ADE" prefix and the index within the day, so they repeat across days.
			sink.AddAttribute("uie",string.Format("{0}{1}","_ADE",index));
			sink.AddAttribute("key",((Activity)Target).Key);

			if(indexOfDay > 0) {
				sink.AddAttribute("day", indexOfDay.ToString());
			}

			string txt = Context.View.AppointmentTooltipFormatString;

			if(!Context.View.IsDesignMode && txt.Length > 0)
			{
				txt = WebScheduleInfo.BuildTooltipText(txt,Context.View,appointment.Subject,appointment.Location,
					appointment.Description,appointment.StartDateTime.Value,appointment.EndDateTime.Value,
					!appointment.AllDayEvent,appointment.ShowTimeAs,appointment.AllDayEvent,appointment.IsMultiDay);

				if(txt.Length > 0)
					sink.AddAttribute(HtmlTextWriterAttribute.Title,txt);
			}		

			// The order here differs from timed appointments: the event's own style comes before
			// the faded style, and no selected or resource style is added.
			Style style = Context.View.AllDayEventStyle;

			if(appointment.HasStyle)
				style = AppendStyle(style,appointment.Style);

			if(appointment.ResourceKey != null && !appointment.ResourceKey.Equals(Context.WebScheduleInfo.ActiveResource.Key))
				style = AppendStyle(style,Context.View.FadedAppointmentStyle);

			if(Context.View.webScheduleInfo.EnableMultiResourceView && appointment.Resource.LoopedStyle != null)
				style = AppendStyle(style,appointment.Resource.LoopedStyle);
			
			RenderStyle(sink,style);
			
			if(Context.View.Section508Compliant)
			{
				int index = Math.Max(0,this.indexOfDay);				
				DateTime eventDay = Context.WebScheduleInfo.ActiveDayUtc.Value.AddDays(index);							
				sink.AddAttribute("headers",string.Format("{0}_Day{1}",Context.View.ClientID,eventDay.Day));
			}

			sink.RenderBeginTag(HtmlTextWriterTag.Td);			
			
			// The left arrow floats left, followed by the "from" caption and the start date. The
			// right arrow floats right after the "to" caption and the end date. Empty captions
			// fall back to localized strings, and dates use the culture's month-day pattern.
			if(Context.WebScheduleInfo.EnableMultiDayEventBanner && Context.WebScheduleInfo.EnableMultiDayEventArrows)
			{
				CultureInfo ci = Context.View.CultureInfoResolved;
				if(prevArrow)
				{
					sink.AddStyleAttribute("float", "left");
					sink.RenderBeginTag(HtmlTextWriterTag.Div);
					Style arrowStyle = Context.View.MultiDayEventArrowLeftStyle;			
					RenderStyle(sink,arrowStyle);
					sink.RenderBeginTag(HtmlTextWriterTag.Span);
					sink.RenderEndTag();		
					
					string date = appointment.StartDateTime.Value.ToString(ci.DateTimeFormat.MonthDayPattern, ci);
					
					string fromStr = Context.View.MultiDayEventFromArrowCaption;
					if (string.IsNullOrEmpty(fromStr))
						fromStr = SR.GetString("LD_WebDayView_P_From");

					sink.Write("&nbsp;" + fromStr + "&nbsp;" + date);
					sink.RenderEndTag();
				}
				if(nextArrow)
				{
					sink.AddStyleAttribute("float", "right");
					sink.RenderBeginTag(HtmlTextWriterTag.Div);
					string date = appointment.EndDateTime.Value.ToString(ci.DateTimeFormat.MonthDayPattern, ci);
					
					string toStr = Context.View.MultiDayEventToArrowCaption;
					if (string.IsNullOrEmpty(toStr))
						toStr = SR.GetString("LD_WebDayView_P_To");

					sink.Write(toStr + "&nbsp;" + date + "&nbsp;");
					Style arrowStyle = Context.View.MultiDayEventArrowRightStyle;			
					RenderStyle(sink,arrowStyle);
					sink.RenderBeginTag(HtmlTextWriterTag.Span);
					sink.RenderEndTag();		
					sink.RenderEndTag();
				}
			}

			// When the context asks for it, the content is wrapped in a div with hidden overflow,
			// closed after the text.
			if(Context.IsOverflowDiv)
			{
				sink.AddStyleAttribute("overflow", "hidden");
					sink.RenderBeginTag(HtmlTextWriterTag.Div);
			}
			
			bool showReminder = Context.View.IsDesignMode;

			if(!showReminder)
				showReminder = (appointment.Status != ActivityStatus.Expired && appointment.EnableReminderResolved);

			if(showReminder && appointment.Recurrence != null && !appointment.Recurrence.LastReminderDateTimeUtc.IsEmpty)
			{
				showReminder = appointment.StartDateTimeUtc.Ticks > appointment.Recurrence.LastReminderDateTimeUtc.Ticks;
			}

			// Called with different flags from the timed appointment, including true for the final
			// argument.
			string [] parts = WebScheduleInfo.BuildText(Context.View.AppointmentFormatString,Context.View,appointment.Subject,appointment.Location,
								appointment.Description,appointment.StartDateTime.Value,appointment.EndDateTime.Value,
								false,showReminder,false,appointment.Kind,appointment.ShowTimeAs,true);

			// Leading text is written directly into the cell, without the span and id that timed
			// appointments use.
			if(parts.Length > 1 && parts[0].Length > 0)
				sink.Write(parts[0]);			

			for(int i = 0; i < parts.Length; i++)
			{
				if(parts[i].IndexOf("<REMINDER_IMAGE>") >= 0)
				{
					parts[i] = parts[i].Replace("<REMINDER_IMAGE>","");

					Context.View.WriteImage(sink,ImageTypes.Reminder);
				}
				else if(parts[i].IndexOf("<RECURRENCE_IMAGE>") >= 0)
				{
					parts[i] = parts[i].Replace("<RECURRENCE_IMAGE>","");

					Context.View.WriteImage(sink,ImageTypes.Recurrence);
				}
				else if(parts[i].IndexOf("<VARIANCE_IMAGE>") >= 0)
				{
					parts[i] = parts[i].Replace("<VARIANCE_IMAGE>","");

					Context.View.WriteImage(sink,ImageTypes.Variance);
				}				
			}
					
			if(parts.Length == 1)
			{
				txt = parts[0];

				if(txt.Length == 0)
					txt = "&nbsp;";					
			}
			else
				txt = parts[parts.Length - 1];

			if(txt.Length > 0)
				sink.Write(txt);			

			if(Context.IsOverflowDiv)
			{
					sink.RenderEndTag();
			}
			
			// Closes the td opened before the arrows.
			sink.RenderEndTag();
		}
	}

	/* ------
		<UIE class="UIE:AllDayEventArea" JVT_WebSchedule>
			<TR UIE_Refer="AllDayEvent">
			</TR>
			<TR UIE_Refer="AllDayEvent">
			</TR>
		</UIE>
  
		----- */

	internal class AllDayEventAreaUie : DayViewUieBase
	{
		/// <summary>
		/// When set, the area cell drops its right border and an extra "FIX1" filler cell is
		/// written after it.
		/// </summary>
		bool extraTD = false;

		/// <summary>
		/// The target is the day offset, which Render casts back to int.
		/// </summary>
		public AllDayEventAreaUie(DayViewRenderContext context,int indexOfDay,out IUIHierarchyNode node) : base(context,indexOfDay,out node) 
		{
			IUIHierarchyNode tempNode;
			IUIHierarchyBuilder builder = Implementation.GetHierarchyBuilder();			
		
			ActivitiesSubsetCollection appointments = context.GetAppointments(indexOfDay);

			int index = 0;
						
			if(appointments != null)
			{
				for(int j = 0;j < appointments.Count;j++)
				{
					// appTypes value 1 marks an all-day event at this position in the day's
					// collection.
					if(Context.appTypes[indexOfDay][j] == 1)
					{
						Activity appointment = appointments[j];

						AllDayEventUie item = new AllDayEventUie(context,appointment,out tempNode);
						item.Index = index++;
						item.IndexOfDay = indexOfDay;

						builder.AppendChild(node,tempNode);
					}
				}
			}

			// Keeps a running maximum over every area built with this context; days with 2, 3 and
			// 1 events leave 3. The design-time sample added below is not counted.
			if(index > Context.maxNumberOfAllDayEventsInDay)
				Context.maxNumberOfAllDayEventsInDay = index;

			// The sample event appears only for day 0 in design mode when that day has no
			// collection.
			if(appointments == null && indexOfDay == 0 && Context.View.IsDesignMode)
			{
				Appointment designTimeAppointment = new Appointment(context.WebScheduleInfo);

				designTimeAppointment.Subject = SR.GetString("LS_AllDayEvent");
				designTimeAppointment.Location = SR.GetString("LS_Demo"); 
				designTimeAppointment.Description = SR.GetString("LS_Description"); 

				AllDayEventUie item = new AllDayEventUie(context,designTimeAppointment,out tempNode);
				item.Index = 0;
				item.IndexOfDay = 0;

				builder.AppendChild(node,tempNode);					
			}
		}

		internal bool ExtraTD { set { extraTD = value; } }		

		public override void Render(HtmlTextWriter sink)
		{
			sink.AddAttribute("uie","_ADA");

			int day = (int)Target;

			// dt is used only for the accessibility header of the placeholder row.
			DateTime dt = Context.View.WebScheduleInfo.ActiveDayUtc.Date.AddDays(day).Value;

			if(day > 0) {
				sink.AddAttribute("day", day.ToString());
			}

			Style style = Context.View.AllDayEventAreaStyle;

			if(extraTD)
				sink.AddStyleAttribute("border-right","0");										

			RenderStyle(sink,style);
			
			sink.RenderBeginTag(HtmlTextWriterTag.Td);			
			
			   sink.AddAttribute(HtmlTextWriterAttribute.Cellspacing,"3");
			   sink.AddAttribute(HtmlTextWriterAttribute.Cellpadding,"0");
			   sink.AddAttribute(HtmlTextWriterAttribute.Border,"0");
			   sink.AddStyleAttribute("table-layout","fixed");
			   sink.AddStyleAttribute(HtmlTextWriterStyle.Width,"100%");
			   sink.RenderBeginTag(HtmlTextWriterTag.Table);
				   
				   // in this case that's good enough just to loop through and render each
				   bool hasChildren = true;

				   foreach(IUIHierarchyNode child in Container.ChildNodes)
				   {				   
					   // Each child is an AllDayEventUie whose Render writes its own row.
					   child.Node.Render(sink);
					   hasChildren = false;
				   }

				   if(hasChildren) 
				   {
					   sink.RenderBeginTag(HtmlTextWriterTag.Tr);
						if(Context.View.Section508Compliant) 
						{
							sink.AddAttribute("headers", string.Format("{0}_Day{1}", Context.View.ClientID, dt.Day));
						}

						sink.RenderBeginTag(HtmlTextWriterTag.Td);
						sink.Write("&nbsp;");
						sink.RenderEndTag();
						
						sink.RenderEndTag();						
				   }
			   sink.RenderEndTag(); // table
			sink.RenderEndTag(); // td

			// The filler cell keeps the area's style but has no left or right border.
			if(extraTD)
			{
				sink.AddAttribute("uie","FIX1"); 
				sink.AddStyleAttribute("border-left","0");
				sink.AddStyleAttribute("border-right","0");
				
				RenderStyle(sink,style);
			
				sink.RenderBeginTag(HtmlTextWriterTag.Td);			
					sink.Write("&nbsp;");
				sink.RenderEndTag();
			}
		}
	}
}
