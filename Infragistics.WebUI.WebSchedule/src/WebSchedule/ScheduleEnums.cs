using System;
using Infragistics.WebUI.Shared;

namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// Days of the week a recurrence falls on (combinable).
	/// </summary>
	[Flags]
	public enum RecurrenceDayOfWeekMask
	{
		None = 0,
		Sunday = 1,
		Monday = 2,
		Tuesday = 4,
		Wednesday = 8,
		Thursday = 16,
		Friday = 32,
		Saturday = 64,
		AllWeekdays = Monday | Tuesday | Wednesday | Thursday | Friday,
		AllWeekendDays = Saturday | Sunday,
		All = AllWeekdays | AllWeekendDays,
	}

	/// <summary>
	/// Unit of a recurrence's interval.
	/// </summary>
	public enum RecurrencePeriod
	{
		Daily = 0,
		Weekly = 1,
		Monthly = 2,
		Yearly = 3,
	}

	/// <summary>
	/// Which week of the month a monthly or yearly recurrence falls in.
	/// </summary>
	public enum RecurrenceDayOfMonth
	{
		None = 0,
		First = 1,
		Second = 2,
		Third = 3,
		Fourth = 4,
		Last = 5,
	}

	/// <summary>
	/// What an edit of a recurring activity applies to.
	/// </summary>
	public enum RecurrenceEditType
	{
		UserSelect = 0,
		Occurrence = 1,
		Series = 2,
	}

	/// <summary>
	/// Whether a recurrence's occurrences are calculated from its pattern or listed explicitly.
	/// </summary>
	public enum RecurrencePatternType
	{
		Calculated = 0,
		Explicit = 1,
	}

	/// <summary>
	/// Properties of a recurrence that are taken from its root appointment.
	/// </summary>
	public enum PropertyIds
	{
		RangeStartDate = 0,
	}

	/// <summary>
	/// Where snoozed reminders are kept between requests.
	/// </summary>
	public enum SnoozePersistenceType
	{
		ControlState = 0,
		Cookies = 1,
	}

	/// <summary>
	/// Importance of an activity.
	/// </summary>
	public enum Importance
	{
		Low = 0,
		Normal = 1,
		High = 2,
	}

	/// <summary>
	/// How the time of an activity shows in the owner's calendar.
	/// </summary>
	public enum ShowTimeAs
	{
		Free = 0,
		Tentative = 1,
		Busy = 2,
		OutofOffice = 3,
	}

	/// <summary>
	/// How the month view shows Saturday and Sunday.
	/// </summary>
	public enum WeekendDisplayFormat
	{
		Full = 0,
		Compressed = 1,
	}

	/// <summary>
	/// Clock used to display times.
	/// </summary>
	public enum TimeDisplayFormat
	{
		Default = 0,
		Time12Hour = 1,
		Time24Hour = 2,
	}

	/// <summary>
	/// Length of a day view time slot, in minutes.
	/// </summary>
	public enum TimeSlotInterval
	{
		FiveMinutes = 5,
		SixMinutes = 6,
		TenMinutes = 10,
		FifteenMinutes = 15,
		TwentyMinutes = 20,
		ThirtyMinutes = 30,
		SixtyMinutes = 60,
	}

	/// <summary>
	/// The fixed images of the views (an index into the views' fixed image names). Navigation
	/// image names of the single views stand for the previous/next button images.
	/// </summary>
	public enum ImageTypes
	{
		Reminder = 0,
		PrevButton = 1,
		NextButton = 2,
		Recurrence = 3,
		Variance = 4,
		Prev = PrevButton,
		PreviousButton = PrevButton,
		WeekPrev = PrevButton,
		Next = NextButton,
		WeekNext = NextButton,
	}

	/// <summary>
	/// Embedded background images of view headers.
	/// </summary>
	public enum ImageCssTypes
	{
		MonthHeader = 0,
		TodayHeader = 1,
	}

	/// <summary>
	/// Application-styling role numbers of the month view's styles.
	/// </summary>
	internal static class StyleRoleCodes
	{
		internal const int StyleWebMonthViewMonthStyle = 30;
		internal const int StyleWebMonthViewWeekHeaderStyle = 31;
		internal const int StyleWebMonthViewWeekNumberStyle = 32;
		internal const int StyleWebMonthViewOtherMonthDayHeaderStyle = 33;
		internal const int StyleWebMonthViewOtherMonthDayStyle = 34;
		internal const int StyleWebScheduleAppointmentDisabledStyle = 35;
		internal const int StyleNavButtonStyle = 36;
		internal const int StyleNavButtonActiveStyle = 37;
		internal const int StyleWebMonthViewResourceStyle = 38;
		internal const int StyleWebMonthViewCompressedDayStyle = 39;
		internal const int StyleWebMonthViewOtherCompressedDayStyle = 40;
	}

	/// <summary>
	/// An activity that replaces one occurrence of a recurrence.
	/// </summary>
	public interface IVariance
	{
		SmartDate OriginalStartDateTimeUtc { get; set; }
	}

	internal delegate void WebScheduleInfoConnectedEventHandler(object sender, WebScheduleInfoConnectedEventArgs e);
}
