/*
 * Carries a flat, read-only set of display values for one activity or recurrence occurrence, for
 * renderers to read through internal getters. The values are filled once by the constructor, and
 * only ResourceKey can change afterwards. The constructor turns a null subject, location or
 * description into an empty string, so renderers can check Length directly. The data key, style,
 * recurrence and neighbouring occurrences are stored as given and may be null.
 */
using System;

using Infragistics.WebUI.Shared;

namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// ActivityProxy is used to facilitate rendering of Activities.  This class is necessary since an occurrence of
	/// of a recurrence may never derive from a "real" Activity.
	/// </summary>
	internal class ActivityProxy
	{
		private bool			showReminder;
		private bool			showRecurrence;
		private bool			showRecurrenceCanceled;
		private DateTime		startingTime;
		private DateTime		endingTime;
		private string			description;
		private bool			selected;
		private bool			allDay;
		private string			datakey;
		private Style			style;
		private string			location;
		private string			subject;
		/// <summary>
		/// Neighbouring occurrences in the same series. AppointmentUIElement turns them into client
		/// date attributes, or into empty values when they are null.
		/// </summary>
		private Activity		prevOccur;
		private Activity		nextOccur;
		private ShowTimeAs		showTimeAs;
		private string			resourceKey;
		private ActivityKind	kind;
		private Recurrence		recurrence;


		internal bool HasReminder
		{
			get{ return this.showReminder; }
		}

		internal bool ShowRecurrence
		{
			get{ return this.showRecurrence; }
		}

		internal bool ShowCanceled
		{
			get{ return this.showRecurrenceCanceled; }
		}

		internal DateTime Start
		{
			get{ return this.startingTime; }
		}

		internal DateTime End
		{
			get{ return this.endingTime; }
		}

		internal string Description
		{
			get{ return this.description; }
		}

		internal bool IsSelected
		{
			get{ return this.selected; }
		}

		internal bool AllDayEvent
		{
			get{ return this.allDay; }
		}

		/// <summary>
		/// Derived from the stored style rather than from a separate flag, so it is false only when
		/// the constructor was given a null style.
		/// </summary>
		internal bool HasStyle
		{
			get{ return this.style != null; }
		}

		internal string DataKey
		{
			get{ return this.datakey; }
		}
		internal Style Style
		{
			get{ return this.style; }
		}
		
		internal string Location
		{
			get{ return this.location; }
		}
	
		internal string Subject
		{
			get{ return this.subject; }
		}

		internal ShowTimeAs ShowTimeAs
		{
			get { return this.showTimeAs; }
		}

		internal ActivityKind Kind
		{
			get { return this.kind; }
		}

		internal Recurrence Recurrence
		{
			get { return this.recurrence; }
		}

		internal Activity PreviousOccurrence
		{
			get{ return this.prevOccur; }
		}
		internal Activity NextOccurrence
		{
			get{ return this.nextOccur; }
		}

		internal string ResourceKey
		{
			get{ return this.resourceKey; }
			// Settable after construction. AppointmentUIElement compares it with the active
			// resource key to decide whether to fade the appointment, and uses it to look up the
			// looped resource style.
			set{ this.resourceKey = value; }
		}

		/// <summary>
		/// The three booleans after hasReminder become the recurrence, canceled and selected flags
		/// in that sequence, so call sites must keep this parameter order.
		/// </summary>
		internal ActivityProxy(DateTime start, DateTime end, string subject, bool hasReminder, bool isRecurrence, bool isCanceled, bool isSelected, bool isAllDay, string datakey, Style activityStyle, string location, string description, ShowTimeAs showTimeAs, ActivityKind kind, Recurrence recurrence, Activity prevOccur, Activity nextOccur )
		{
			this.startingTime			= start;
			this.endingTime				= end;
			this.subject				= (subject == null ? String.Empty : subject);
			this.showReminder			= hasReminder;
			this.showRecurrence			= isRecurrence;
			this.showRecurrenceCanceled	= isCanceled;
			this.selected				= isSelected;
			this.allDay					= isAllDay;
			this.datakey				= datakey;
			this.style					= activityStyle; 
			this.location				= (location == null ? String.Empty : location); 
			this.description			= (description == null ? String.Empty : description);
			this.showTimeAs				= showTimeAs;
			this.kind					= kind;
			this.recurrence				= recurrence;

			this.nextOccur				= nextOccur;
			this.prevOccur				= prevOccur;
		}
	}
}
