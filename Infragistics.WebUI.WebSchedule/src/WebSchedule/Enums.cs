/*
 * Public enumerations of schedule settings and activity states; every member has an explicit
 * value, so its number does not depend on member order.
 */
namespace Infragistics.WebUI.WebSchedule
{
	public enum ActiveDayClientSynchronization
	{
		Always = 0,
		None = 1,
	}

	public enum ActivityKind
	{
		StandAlone = 0,
		RecurrenceRoot = 1,
		Occurrence = 2,
		Variance = 3,
	}

	public enum ActivityStatus
	{
		Deleted = -1,
		Normal = 0,
		OutsideWebScheduleRange = 1,
		StatusNone = 2,
		Expired = 3,
	}

	public enum AnimationRate
	{
		None = 0,
		Accelerate = 1,
		Decelerate = 2,
		AccelDecel = 3,
		Linear = 4,
	}

	public enum DayNamesVisibility
	{
		AllDays = 0,
		WeekDays = 1,
		None = 2,
	}

	public enum DisplayIntervalUnits
	{
		Minutes = 0,
		Hours = 1,
		Days = 2,
		Months = 3,
	}

	public enum DocType
	{
		NotSet = 0,
		HTML = 1,
		XHTML = 2,
	}

	/// <summary>
	/// Sunday to Saturday match System.DayOfWeek's values 0 to 6; Default, 7, has no DayOfWeek
	/// counterpart.
	/// </summary>
	public enum FirstDayOfWeek
	{
		Sunday = 0,
		Monday = 1,
		Tuesday = 2,
		Wednesday = 3,
		Thursday = 4,
		Friday = 5,
		Saturday = 6,
		Default = 7,
	}
}
