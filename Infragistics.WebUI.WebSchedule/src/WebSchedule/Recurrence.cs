/*
 * Holds the recurrence pattern of one root Activity and derives dates and text from it. The stored
 * values are period, interval, day-of-week mask, day or ordinal of the month, month, end date,
 * edit type, offset and last reminder, kept through the inherited GetValue/SetValue under string
 * keys. The property setters also set a Changed flag. The day-of-week mask is stored in UTC terms
 * and shifted by one weekday on the way in and out whenever the root activity's start falls on a
 * different weekday locally than in UTC. MaxOccurrences is never stored: its getter counts
 * occurrences up to EndDateUtc, and its setter turns a count into an end date, partly by
 * enumerating a RecurrenceEngine. Description builds a resource key and its arguments in step from
 * the pattern, and static helpers format durations, weekday lists and ordinals.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.Text;

using Infragistics.WebUI.Shared;



namespace Infragistics.WebUI.WebSchedule
{
	#region RecurrenceState

	/// <summary>
	/// Persistent state of an recurring Activity recurrence.
	/// </summary>
	public class Recurrence: WebDataObject
	{
		#region Constants

		// Default values for properties. Internal visibility is used, because
		// property accessors are using these defaults. If we use the 'protected' 
		// modifier, it will prohibit this. In order to avoid openings for vendors,
		// we are using internal visibility.
		internal static readonly Guid defaultRecurrenceId = Guid.Empty;
		internal static readonly TimeSpan defaultDuration = TimeSpan.Zero;
		/// <summary>
		/// Zero makes PatternType report Calculated, because only a positive DayOfMonth counts as
		/// an explicit calendar day.
		/// </summary>
		internal static readonly int defaultDayOfMonth = 0;
		internal static readonly RecurrenceDayOfWeekMask defaultDayOfWeekMask = RecurrenceDayOfWeekMask.None;
		internal static readonly RecurrencePeriod defaultPeriod = RecurrencePeriod.Weekly;
		internal static readonly int defaultPeriodMultiple = 1; // every 1 day/week/month/year; that is; every day, every week, every month, every year, respectively
		internal static readonly int defaultMonthOfYear = 0;
		/// <summary>
		/// An end date of SmartDate.MaxValue means the recurrence has no end; the MaxOccurrences
		/// getter reports 0 for it, and the setter stores it for a count of 0 or less.
		/// </summary>
		internal static readonly SmartDate defaultEndDateUtc = SmartDate.MaxValue;
		internal static readonly SmartDate defaultStartDateUtc = SmartDate.MinValue;
		internal static readonly int defaultMaxOccurrences = 0;
		internal static readonly RecurrenceEditType defaultEditType = RecurrenceEditType.UserSelect;
		internal static readonly int maxMaxOccurrences = 999;

		/// <summary>
		/// Keys for values kept in the inherited value store; StartDateUtc has no stored value of
		/// its own and is read from the root activity.
		/// </summary>
		protected const string RecurrenceIdId = "RecurrenceId";
		protected const string PeriodId = "Period";
		protected const string PeriodMultipleId = "PeriodMultiple";
		protected const string StartDateUtcId = "StartDate";
		protected const string EndDateUtcId = "EndDate";
		protected const string MaxOccurrencesId = "MaxOccurrences";
		protected const string DayOfWeekMaskId = "DaysOfWeek";
		protected const string DayOfMonthId = "DayOfMonth";
		protected const string MonthOfYearId = "MonthOfYear";
		
		private const string EditTypeId = "EditType";
		private const string LastReminderDateTimeUtcId = "LastReminderDateTimeUtc";
		private const string UtcOffsetId = "UtcOffset";
		/// <summary>
		/// Flag key that the property setters write as true alongside the value they change.
		/// </summary>
		private const string ChangedId = "Changed";

		#endregion Constants

		/// <summary>
		/// Supplies the start time, duration and schedule info that most derived values depend on;
		/// InitializeFromAppointment refuses to replace it once it is set.
		/// </summary>
		private Activity rootActivity;
		/// <summary>
		/// Created on first read of Variances; until then HasVariances is false.
		/// </summary>
		private VariancesCollection variances;
		/// <summary>
		/// Counter raised only by BumpVariancesVersion and exposed through VariancesVersion.
		/// </summary>
		private int variancesVersion;


		internal bool bypassEndDateCheck;
		/// <summary>
		/// Raw count last passed to the MaxOccurrences setter; the getter does not read it and
		/// recounts from EndDateUtc instead.
		/// </summary>
		internal int origMaxOccurrences;

		#region Constructor(s)

		/// <summary>
		/// The activity is not checked; with null, StartDateUtc and ScheduleInfo return null.
		/// </summary>
		public Recurrence( Activity rootActivity )
		{
			this.rootActivity = rootActivity;
		}
		#endregion

		#region Properties

		#region Public

		[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		[LocalizedDescription("LD_P_Recurrence_Id")]
		[LocalizedCategory("LC_Behavior")]
		public int RecurrenceId
		{
			// Read-only here; -1 when no id has been stored.
			get	{  return GetValue( RecurrenceIdId, -1 ); }
		}


		[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		[LocalizedDescription("LD_P_Recurrence_PatternDayOfMonth")]
		[LocalizedCategory("LC_Behavior")]
		public int DayOfMonth
		{
			get
			{
				// DayOfMonth and RecurrenceDayOfMonth share DayOfMonthId, so the same stored int
				// is read here as a plain day number and there as an ordinal; PatternType treats
				// positive values as explicit days.
				return GetValue(DayOfMonthId,defaultDayOfMonth);
			}
			set
			{
				SetValue(ChangedId,true);
				SetValue( DayOfMonthId, value );
			}
			
		}
		/// <summary>
		/// Raw stored mask in UTC terms with no conversion; DayOfWeekMask reads and writes through
		/// the same key with shifting.
		/// </summary>
		[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		[LocalizedDescription("LD_P_Recurrence_PatternDaysOfWeekUtc")]
		[LocalizedCategory("LC_Behavior")]
		public RecurrenceDayOfWeekMask DayOfWeekMaskUtc
		{
			get {  return (RecurrenceDayOfWeekMask) GetValue( DayOfWeekMaskId, defaultDayOfWeekMask ); }
			set 
			{
				
				SetValue(ChangedId, true);
				SetValue( DayOfWeekMaskId, value );
			}
		}

		[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		[LocalizedDescription("LD_P_Recurrence_PatternDaysOfWeek")]
		[LocalizedCategory("LC_Behavior")]
		public RecurrenceDayOfWeekMask DayOfWeekMask
		{
			get 
			{
				// Daily and Weekly patterns convert with the schedule's resolved offset, Monthly
				// and Yearly with this recurrence's own UtcOffset; BuildDescription uses the same
				// split.
				if ( this.Period == RecurrencePeriod.Daily || this.Period == RecurrencePeriod.Weekly )
					// convert to time zone time
					return this.GetDayOfWeekMaskForTimezone( ScheduleInfo.TimeZoneOffsetResolved() );
				else 
					return this.GetDayOfWeekMaskForTimezone( UtcOffset );
			}
			set 
			{
				// Bits are Sunday = 1 up to Saturday = 64, one per weekday, as the shifts and the
				// 128 correction below show. The local mask is moved into UTC terms by comparing
				// the root activity's local and UTC start weekdays.
				RecurrenceDayOfWeekMask dayOfWeekMask = value;	
			
				// check if the week day changes because of the bias
				if ( this.rootActivity.StartDateTime.DayOfWeek > this.rootActivity.StartDateTimeUtc.DayOfWeek )
				{
					// Local weekday later than UTC: each bit moves one day back, e.g. Monday (2)
					// becomes Sunday (1); Sunday would fall off the bottom, so Saturday is added
					// in its place.
					dayOfWeekMask = (RecurrenceDayOfWeekMask)( (int)value >> 1 );
					if ( (value & RecurrenceDayOfWeekMask.Sunday) != 0 )
						dayOfWeekMask |= RecurrenceDayOfWeekMask.Saturday;
					else if ( (value & RecurrenceDayOfWeekMask.Saturday) != 0 ) // Saturday moves to Friday
					{
						dayOfWeekMask = (RecurrenceDayOfWeekMask)( (int)value >> 1 );
					}
				}
				else if ( this.rootActivity.StartDateTime.DayOfWeek < this.rootActivity.StartDateTimeUtc.DayOfWeek )
				{
					// Local weekday earlier than UTC: each bit moves one day forward; Saturday
					// (64) becomes 128, outside the seven bits, so 128 is removed and Sunday set,
					// e.g. Friday|Saturday = 96 becomes 192 and then 65, Saturday|Sunday.
					dayOfWeekMask = (RecurrenceDayOfWeekMask)( (int)value << 1 );
					if ( (value & RecurrenceDayOfWeekMask.Saturday) != 0 ) // clear Sunday
					{
						dayOfWeekMask = (RecurrenceDayOfWeekMask)( (int)dayOfWeekMask - 128 );
						dayOfWeekMask |= RecurrenceDayOfWeekMask.Sunday;
					}
					else if ( (value & RecurrenceDayOfWeekMask.Sunday) != 0 && this.rootActivity.StartDateTimeUtc.DayOfWeek == System.DayOfWeek.Saturday )
					{
						dayOfWeekMask = (RecurrenceDayOfWeekMask)( (int)value + 127 );
						dayOfWeekMask = (RecurrenceDayOfWeekMask)( (int)dayOfWeekMask >> 1 );
					}
				}

				this.SetValue(ChangedId, true);
				// store it UTC, this is the only value stored in UTC
				this.SetValue( DayOfWeekMaskId, dayOfWeekMask );
			}
		}

		/// <summary>
		/// Moves the stored UTC mask into the weekdays seen at the given offset, by comparing the
		/// root activity's UTC start weekday with that start shifted by the offset. The two
		/// Saturday/Sunday cases come first because Sunday = 0 and Saturday = 6 would otherwise
		/// send the shift the wrong way. Example: a UTC start on Saturday evening with an offset
		/// that reaches Sunday turns Saturday (64) into 128, then into Sunday (1).
		/// </summary>
		private RecurrenceDayOfWeekMask GetDayOfWeekMaskForTimezone( TimeSpan utcOffset )
		{
			SmartDate startDateTimeOffset = this.rootActivity.StartDateTimeUtc.Add( utcOffset );
			SmartDate startDateTimeUtc = this.rootActivity.StartDateTimeUtc;

			RecurrenceDayOfWeekMask dayOfWeekMask = this.DayOfWeekMaskUtc;

			// check if the week day is different because of the timezone
			if ( startDateTimeOffset.DayOfWeek == System.DayOfWeek.Sunday && startDateTimeUtc.DayOfWeek == System.DayOfWeek.Saturday )
			{
				dayOfWeekMask = (RecurrenceDayOfWeekMask)( (int)this.DayOfWeekMaskUtc << 1 );
				if ( (this.DayOfWeekMaskUtc & RecurrenceDayOfWeekMask.Saturday) != 0 ) // move Saturday to the next day
				{
					dayOfWeekMask = (RecurrenceDayOfWeekMask)( (int)dayOfWeekMask - 128 );
					dayOfWeekMask |= RecurrenceDayOfWeekMask.Sunday;
				}
			}
			else if ( startDateTimeOffset.DayOfWeek == System.DayOfWeek.Saturday && startDateTimeUtc.DayOfWeek == System.DayOfWeek.Sunday )
			{
				// Offset day is Saturday while UTC is Sunday, so every day moves one back;
				// Sunday|Monday = 3 shifts to 1, and the dropped Sunday comes back as Saturday,
				// giving 65.
				dayOfWeekMask = (RecurrenceDayOfWeekMask)( (int)this.DayOfWeekMaskUtc >> 1 );
				if ( (this.DayOfWeekMaskUtc & RecurrenceDayOfWeekMask.Sunday) != 0 )
					dayOfWeekMask |= RecurrenceDayOfWeekMask.Saturday;
			}
			else if ( startDateTimeOffset.DayOfWeek > startDateTimeUtc.DayOfWeek )
			{
				dayOfWeekMask = (RecurrenceDayOfWeekMask)( (int)this.DayOfWeekMaskUtc << 1 );
				if ( (this.DayOfWeekMaskUtc & RecurrenceDayOfWeekMask.Saturday) != 0 ) // move Saturday to the next day
				{
					dayOfWeekMask = (RecurrenceDayOfWeekMask)( (int)dayOfWeekMask - 128 );
					dayOfWeekMask |= RecurrenceDayOfWeekMask.Sunday;
				}
			}
			else if ( startDateTimeOffset.DayOfWeek < startDateTimeUtc.DayOfWeek )
			{
				dayOfWeekMask = (RecurrenceDayOfWeekMask)( (int)this.DayOfWeekMaskUtc >> 1 );
				if ( (this.DayOfWeekMaskUtc & RecurrenceDayOfWeekMask.Sunday) != 0 )
					dayOfWeekMask |= RecurrenceDayOfWeekMask.Saturday;
			}
			
			return dayOfWeekMask;
		}

		[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		[LocalizedDescription("LD_P_Recurrence_PatternFrequency")]
		[LocalizedCategory("LC_Behavior")]
		public RecurrencePeriod Period
		{
			get
			{
                return (RecurrencePeriod)GetValue(PeriodId, defaultPeriod);
			}
			set 
			{
				SetValue( PeriodId, value );
				SetValue(ChangedId, true);
			}
		}

		[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		[LocalizedDescription("LD_P_Recurrence_PatternInterval")]
		[LocalizedCategory("LC_Behavior")]
		public int PeriodMultiple
		{
            get { return GetValue(PeriodMultipleId, defaultPeriodMultiple); }
			set	
			{
				// Clamped to 1 and to MaxPeriodMultiple, which depends on Period at the time of
				// the call; setting 500 while Weekly stores 99, and switching to Daily later does
				// not restore 500, so Period should be set first.
				if (value < 1)
					value = 1;
				if (value > this.MaxPeriodMultiple)
					value = this.MaxPeriodMultiple;

				SetValue( PeriodMultipleId, value );
				SetValue(ChangedId, true);
			}
		}

		[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		[LocalizedDescription("LD_P_Recurrence_MonthOfYear")]
		[LocalizedCategory("LC_Behavior")]
		public int MonthOfYear
		{
			get { return GetValue(MonthOfYearId, defaultMonthOfYear); }
			set 
			{
				SetValue(MonthOfYearId, value);
				SetValue(ChangedId, true);
			}
		}

		[LocalizedCategory("LC_Behavior")]
		[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		[LocalizedDescription("LD_P_Recurrence_DayOfMonth")]
		public RecurrenceDayOfMonth RecurrenceDayOfMonth
		{            
			get { return (RecurrenceDayOfMonth)GetValue(DayOfMonthId, defaultDayOfMonth); }
			set 
			{
				SetValue(DayOfMonthId, value);
				SetValue(ChangedId, true);
			}
		}

		[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		[LocalizedDescription("LD_P_Recurrence_EndDateUtc")]
		[LocalizedCategory("LC_Behavior")]
		public SmartDate EndDateUtc
		{
			get
			{
				return GetValue( EndDateUtcId, defaultEndDateUtc );
			}
			set
			{
				// the bypassEndDateCheck was added to make it possible to set the end date before
				// the start date, but doing it in this order StartDate, EndDate. The user interface
				// requires this because end date validation is performed along side setting the start date
				if (!bypassEndDateCheck && value!=null && !value.IsEmpty && StartDateUtc!=null && !StartDateUtc.IsEmpty && value < StartDateUtc)
					throw new ArgumentException( string.Format(SR.GetString("LE_RecurrenceEndBeforeStart"), value==null ? "null": value.ToShortDateString(),StartDateUtc==null?"null":StartDateUtc.ToShortDateString()) );

				SetValue( EndDateUtcId, value );
				SetValue(ChangedId, true);
			}
		}
		
		[LocalizedDescription("LD_P_Recurrence_MaxOccurrences")]
		[LocalizedCategory("LC_Behavior")]
		[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		public int MaxOccurrences
		{
			// Recomputed on every read from the dates and the pattern. Only the year is compared,
			// so any end date in MaxValue's year counts as open-ended.
			get
			{
				// 0 indicates no end date
				if ( this.EndDateUtc.Year == SmartDate.MaxValue.Year )
					return 0;

				int occurrences = 0;
				TimeSpan timeSpan;

				// always compare on dates
				SmartDate startDate = this.rootActivity.StartDateTime.Date;
				SmartDate endDateUtc = this.EndDateUtc.Date;

				// when we include recurring apps for days and weeks, then we have to include
				// this logic too

				switch ( this.Period )
				{
					case RecurrencePeriod.Daily:
						if ( this.DayOfWeekMask == RecurrenceDayOfWeekMask.None 
							|| this .DayOfWeekMask == RecurrenceDayOfWeekMask.All )
						{
							// Inclusive count of every n-th day; a start and end nine days apart
							// with PeriodMultiple 3 gives 9 / 3 + 1 = 4.
							timeSpan = endDateUtc - startDate;							
							occurrences = timeSpan.Days / this.PeriodMultiple + 1;
						} 
						else
						{
							// when we have a DayOfkWeekMask set, then find the number
							// of occurrences in the effictive range
							int actualOccurrences = 0;
							RecurrenceEngine re;

							// With a partial weekday mask the occurrences are counted one by one:
							// an engine is run from the local start date to the end converted to
							// schedule time, and each MoveNext counts once; the result is returned
							// at once instead of falling to the common return.
							re = RecurrenceEngine.RecurrenceEngineFactory( this, new FrameInterval( this.ScheduleInfo, startDate, this.ScheduleInfo.ConvertUtcToTimeZoneTime( this.EndDateUtc ) ) );
						
							while ( re.MoveNext() )
								actualOccurrences++;

							return actualOccurrences;
						}
						break;

					case RecurrencePeriod.Weekly:
						if ( this.DayOfWeekMask == RecurrenceDayOfWeekMask.None )
						{
							timeSpan = endDateUtc - startDate;							
							// Whole periods in the span with no extra one added, unlike Daily; a
							// 14-day span at multiple 1 gives 2, and a 28-day span at multiple 2
							// gives 2.
							occurrences = timeSpan.Days / (this.PeriodMultiple * 7 );
						} 
						else
						{
							// when we have a DayOfkWeekMask set, then find the number
							// of occurrences in the effictive range
							int actualOccurrences = 0;
							RecurrenceEngine re;

							re = RecurrenceEngine.RecurrenceEngineFactory( this, new FrameInterval( this.ScheduleInfo, startDate, this.ScheduleInfo.ConvertUtcToTimeZoneTime( this.EndDateUtc ) ) );
						
							while ( re.MoveNext() )
								actualOccurrences++;

							return actualOccurrences;
						}
						break;

					case RecurrencePeriod.Monthly:
						// Monthly counting works on dates shifted by this recurrence's own
						// UtcOffset instead of the schedule's.
						startDate = this.rootActivity.StartDateTimeUtc.Add( this.UtcOffset ).Date;
						endDateUtc = this.rootActivity.Recurrence.EndDateUtc.Add( this.UtcOffset ).Date;
						RecurrenceEngine re2 = RecurrenceEngine.RecurrenceEngineFactory( this, new FrameInterval( this.ScheduleInfo, startDate, endDateUtc ) );
						// Counts one per period: each step advances PeriodMultiple months and then
						// snaps to the pattern day of that month through IdoToDate, using
						// DayOfMonth and DayOfWeekMask, until the date passes the end.
						while ( startDate <= endDateUtc )
						{
							occurrences++;
							startDate = startDate.AddMonths( this.PeriodMultiple );
							startDate = re2.IdoToDate( (RecurrenceDayOfMonth)this.DayOfMonth, this.DayOfWeekMask, startDate.Month, startDate.Year );
						} 
						break;

					case RecurrencePeriod.Yearly:
						// Inclusive yearly count; a start and end exactly three years apart at
						// multiple 1 gives 4.
						while ( startDate <= endDateUtc )
						{
							occurrences++;
							startDate = startDate.AddYears( this.PeriodMultiple );
						}
						break;
					
				}
				// A Period outside the four cases returns 0.
				return occurrences;
			}
			// Turns a count into EndDateUtc; the getter later recounts from that date, so the two
			// may not agree for every pattern.
			set 
			{
				this.origMaxOccurrences = value;

				// 0 == no end date
				if ( value <= 0 )
				{
					this.EndDateUtc = SmartDate.MaxValue;
					return;
				}

				// endDate starts at the start date, so a Period outside the cases stores the start
				// itself.
				SmartDate startDate = this.rootActivity.StartDateTimeUtc.Date;
				SmartDate endDate = startDate;

				switch ( this.Period )
				{
					case RecurrencePeriod.Daily:
						// Plain daily: the last occurrence is (count - 1) periods after the start;
						// 4 occurrences every 3 days end 9 days later, which the getter counts
						// back as 9 / 3 + 1 = 4.
						if ( this.DayOfWeekMask == RecurrenceDayOfWeekMask.None )
							endDate = startDate.AddDays( ( value - 1 ) * this.PeriodMultiple );
						else
						{
							// With a weekday mask the engine is enumerated from the local start
							// date and the date of the count-th occurrence is kept; with a count
							// of 3 the loop keeps the third date and stops before the fourth.
							startDate = this.rootActivity.StartDateTime.Date;
							int occurrences = 0;
							// use Smartdate.MaxValue - 1 year to compare it with the Bounds of the
							// DateTimes on the the calendar (contols)
							RecurrenceEngine re = RecurrenceEngine.RecurrenceEngineFactory( this, new FrameInterval( this.ScheduleInfo, startDate, SmartDate.MaxValue.AddYears( -1 ) ) );
							foreach ( SmartDate occurrence in re )
							{
								if ( occurrences >= value )
									break;

								endDate = occurrence;
								occurrences++;
							}
						}
						break;
					case RecurrencePeriod.Weekly:
						// Weekly without a mask: count whole periods of seven days; 2 occurrences
						// weekly end 14 days later, which the getter reads back as 14 / 7 = 2.
						if ( this.DayOfWeekMask == RecurrenceDayOfWeekMask.None )
							endDate = startDate.AddDays( value * 7 * this.PeriodMultiple );
						else
						{
							// With a mask the range covers count whole periods less one day from
							// the local start; 2 weeks end 13 days after it.
							startDate = this.rootActivity.StartDateTime.Date;
							endDate = startDate.AddDays( value * 7 * this.PeriodMultiple - 1 );
						}
						break;
					
					// Goes count periods past the local start, then one period back in most cases,
					// so the end lands in the month of the last occurrence, counting the start
					// month as the first.
					case RecurrencePeriod.Monthly:
						endDate = this.rootActivity.StartDateTime;
						endDate = endDate.AddMonths( value * this.PeriodMultiple );				
						// Calculated pattern: the pattern day in the start month is found and
						// converted to UTC. If it falls on or after the start, the start month
						// holds occurrence 1 and the extra period is removed. Otherwise the first
						// occurrence is one period later, and the full count of periods is kept.
						// The end is then snapped to the pattern day of that month.
						if ( this.PatternType == RecurrencePatternType.Calculated )
						{
							// use Smartdate.MaxValue - 1 year to compare it with the Bounds of the
							// DateTimes on the the calendar (contols)
							MonthlyRecurrenceEngine mre = new MonthlyRecurrenceEngine( this, new FrameInterval( this.ScheduleInfo, startDate, SmartDate.MaxValue.AddYears( -1 ) ) );
							SmartDate monthlyOccurrence = mre.IdoToDate( (RecurrenceDayOfMonth)this.DayOfMonth, this.DayOfWeekMask, startDate.Month, startDate.Year );
							monthlyOccurrence = monthlyOccurrence.Add( this.rootActivity.StartDateTime.TimeOfDay );
							monthlyOccurrence = this.ScheduleInfo.ConvertTimeZoneTimeToUtc( monthlyOccurrence );
							if ( monthlyOccurrence.Date >= startDate.Date )
								endDate = endDate.AddMonths( -this.PeriodMultiple );
							endDate = mre.IdoToDate( (RecurrenceDayOfMonth)this.DayOfMonth, this.DayOfWeekMask, endDate.Month, endDate.Year );
						}
						else
						{
							// Explicit day: step back one period. AddMonths may have clipped the
							// day or started from a smaller day, so DayOfMonth is restored, capped
							// at the month's length; the last day is found as the first of the
							// next month minus one day, e.g. 31 in a 30-day month gives 30.
							endDate = endDate.AddMonths( -this.PeriodMultiple );
							if ( this.DayOfMonth > endDate.Day )
							{
								DateTime daysInMonth = new DateTime( endDate.Year, endDate.Month, 1 );
								daysInMonth = daysInMonth.AddMonths(1).AddDays(-1);
								if(this.DayOfMonth <= daysInMonth.Day)
									endDate.Day = this.DayOfMonth;
								else
									endDate.Day = daysInMonth.Day;
							}
						}
						// The end keeps the root activity's local hour and minute with seconds
						// dropped, and is then converted to UTC.
						endDate = new SmartDate( endDate.Year, endDate.Month, endDate.Day, this.rootActivity.StartDateTime.Hour,
							this.rootActivity.StartDateTime.Minute, 0 );
						// convert back to UTC
						endDate = this.ScheduleInfo.ConvertTimeZoneTimeToUtc( endDate );
						break;

					case RecurrencePeriod.Yearly:
						// Same scheme as Monthly but in years and without the time-of-day rebuild;
						// an explicit pattern with a count of 3 at multiple 1 ends two years after
						// the start, which the getter counts as 3.
						endDate = endDate.AddYears( value * this.PeriodMultiple );						
						if ( this.PatternType == RecurrencePatternType.Calculated )
						{
							// use Smartdate.MaxValue - 1 year to compare it with the Bounds of the
							// DateTimes on the the calendar (controls)
							YearlyRecurrenceEngine yre = new YearlyRecurrenceEngine( this, new FrameInterval( this.ScheduleInfo, startDate, SmartDate.MaxValue.AddYears( -1 ) ) );
							SmartDate yearlyOccurrence = yre.IdoToDate( (RecurrenceDayOfMonth)this.DayOfMonth, this.DayOfWeekMask, startDate.Month, startDate.Year );
							yearlyOccurrence = yearlyOccurrence.Add( this.rootActivity.StartDateTime.TimeOfDay );
							yearlyOccurrence = this.ScheduleInfo.ConvertTimeZoneTimeToUtc( yearlyOccurrence );
							if ( yearlyOccurrence.Date >= startDate.Date )
								endDate = endDate.AddYears( -this.PeriodMultiple );
							endDate = yre.IdoToDate( (RecurrenceDayOfMonth)this.DayOfMonth, this.DayOfWeekMask, endDate.Month, endDate.Year );
						}
						else
							endDate = endDate.AddYears( -this.PeriodMultiple );						
						break;
					
				}
				
				// Assigning through EndDateUtc applies its end-before-start check unless
				// bypassEndDateCheck is set.
				this.EndDateUtc = endDate;
			}
		}

        [EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetMaxOccurrences()
		{
			// The default of 0 makes the setter store SmartDate.MaxValue, so the recurrence
			// becomes open-ended.
			this.MaxOccurrences = Recurrence.defaultMaxOccurrences;
		}

		[LocalizedCategory("LC_Behavior")]
		[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		[LocalizedDescription("LD_P_Recurrence_RangeStartDate")]
		public SmartDate StartDateUtc
		{
			get
			{
				// Has no stored value: always the root activity's UTC start, or null without a
				// root activity.
				if ( RootActivity == null )
					return null;

				return RootActivity.StartDateTimeUtc;
			}
			
		}

		#endregion Public 

		#region Internal/Private

		[LocalizedCategory("LC_Behavior")]
		[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		[LocalizedDescription("LD_P_AppointmentRecurrence_PatternType")]
		internal RecurrencePatternType PatternType
		{
			get
			{
				// Positive DayOfMonth means a fixed calendar day; zero or negative means an
				// ordinal weekday pattern. This choice drives the Monthly and Yearly branches of
				// the MaxOccurrences setter and of BuildDescription.
				if ( this.DayOfMonth > 0 )
					return RecurrencePatternType.Explicit;
				else
					return RecurrencePatternType.Calculated;
			}
		}

		[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		[LocalizedDescription("LD_P_AppointmentRecurrence_EditType")]
		[LocalizedCategory("LC_Behavior")]
		public RecurrenceEditType EditType
		{
			get
			{
				return (RecurrenceEditType)GetValue( EditTypeId, defaultEditType );
			}
			set 
			{ 
				SetValue( EditTypeId, value );
				SetValue(ChangedId, true);
			}
		}

		[LocalizedCategory("LC_Behavior")]
		[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		[LocalizedDescription("LD_P_Recurrence_RootAppointment")]
		public Activity RootActivity
		{
			get { return this.rootActivity; }
		}
	

		public VariancesCollection Variances
		{
			get
			{
				// Reading this creates the collection, so HasVariances turns true after the first
				// read even if nothing was added.
				if ( this.variances == null )
					this.variances = new VariancesCollection( this );
				return this.variances;
			}
		}

		public bool HasVariances
		{
			get { return (this.variances != null); }
		}

		[LocalizedCategory("LC_Data")]
		[LocalizedDescription("LD_P_Recurrence_Description")]
		[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		public string Description
		{
			// Rebuilt on every read; nothing is cached.
			get { return this.BuildDescription(); }
		}


		#endregion Internal/Private
		#endregion Properties

		#region Methods
		#region Private/Protected

		/// <summary>
		/// Builds a resource key from fragments and fills args in the same order as the fragments,
		/// so key and argument positions must match the resource strings. Example: Weekly, multiple
		/// 2, Monday and Wednesday, with start and end dates and a short timed activity, gives
		/// "Weekly_Weeks_Effective_Until_From_To" with six arguments. The largest combinations,
		/// relative Monthly with a multiple or relative Yearly, fill all seven slots.
		/// </summary>
		private string BuildDescription()
		{
			StringBuilder strBuilder = new StringBuilder();

			object [] args = new object[7];
			int argIndex = 0;

			switch ( this.Period )
			{
				case RecurrencePeriod.Daily:
					strBuilder.Append("Daily");
					// Every day or no mask at multiple 1 yields plain "Daily"; weekdays yields
					// "Daily_WeekDay"; any other mask adds nothing to the key.
					if ( this.DayOfWeekMask == RecurrenceDayOfWeekMask.All 
						|| this.DayOfWeekMask == RecurrenceDayOfWeekMask.None )
					{
						if ( this.PeriodMultiple != 1 )
						{
							strBuilder.Append("_Days");
							args[argIndex++] = this. PeriodMultiple.ToString();
						}
					}
					else if ( this.DayOfWeekMask == RecurrenceDayOfWeekMask.AllWeekdays )
						strBuilder.Append("_WeekDay");
					break;
				case RecurrencePeriod.Weekly:
					strBuilder.Append("Weekly");
					if ( this.PeriodMultiple > 1 )
					{
						strBuilder.Append("_Weeks");
						args[argIndex++] = this.PeriodMultiple.ToString();
					}
					args[argIndex++] = GetDaysOfWeekMaskAsString( this.DayOfWeekMask );
					break;
				case RecurrencePeriod.Monthly:
					strBuilder.Append("Monthly");
					// absolute day of month
					if ( this.PatternType == RecurrencePatternType.Explicit )
					{
						args[argIndex++] = this.DayOfMonth.ToString();
						if ( this.PeriodMultiple != 1 )
						{
							strBuilder.Append("_Months");
							args[argIndex++] = this.PeriodMultiple.ToString();
						}
					}
					else // relative day of month
					{
						strBuilder.Append("_DayOfMonth");
						// The ordinal is written as the enum name in lower case, e.g. First
						// becomes "first".
						args[argIndex++] = ((RecurrenceDayOfMonth)this.DayOfMonth).ToString().ToLower();
						args[argIndex++] = GetDaysOfWeekMaskAsString( this.DayOfWeekMask );
						if ( this.PeriodMultiple != 1 )
						{
							// Turns "_DayOfMonth" into "_DayOfMonths" for the key variant that
							// carries an interval.
							strBuilder.Append("s");
							args[argIndex++] = this.PeriodMultiple.ToString();
						}
					}
					break;
				case RecurrencePeriod.Yearly:
                    strBuilder.Append("Yearly");
					// MonthOfYear is used as a 1-based index, so Yearly descriptions need a value
					// from 1 to 12; the default of 0 is out of range.
					string monthOfYear = Recurrence.MonthsOfYear[ this.MonthOfYear - 1 ];
					if ( this.PatternType == RecurrencePatternType.Explicit )
					{
						args[argIndex++] = monthOfYear;
						args[argIndex++] = this.DayOfMonth.ToString();
					}
					else
					{
						strBuilder.Append("_DOM");
						args[argIndex++] = ((RecurrenceDayOfMonth)this.DayOfMonth).ToString().ToLower();
						args[argIndex++] = GetDaysOfWeekMaskAsString( this.DayOfWeekMask );
						args[argIndex++] = monthOfYear;
					}
					break;
			}

			if ( this.StartDateUtc.IsEmpty == false )
			{
				strBuilder.Append("_Effective");
				if ( this.Period == RecurrencePeriod.Daily || this.Period == RecurrencePeriod.Weekly )
					args[argIndex++] = ScheduleInfo.ConvertUtcToTimeZoneTime( this.StartDateUtc ).ToShortDateString();
				else
					args[argIndex++] = this.StartDateUtc.Add( this.UtcOffset ).ToShortDateString();
			}
            // An open-ended recurrence, whose end date falls on MaxValue's date, gets no "_Until"
            // part.
            if (this.EndDateUtc.Date != SmartDate.MaxValue.Date)
			{
				strBuilder.Append("_Until");
                if (this.Period == RecurrencePeriod.Daily || this.Period == RecurrencePeriod.Weekly)
                    args[argIndex++] = ScheduleInfo.ConvertUtcToTimeZoneTime(this.EndDateUtc).ToShortDateString();
                else
                    args[argIndex++] = this.EndDateUtc.Add(this.UtcOffset).ToShortDateString();
			}
			// All-day here means a UTC start at exactly midnight and a duration of exactly one
			// day; such activities get no time part.
			bool isAllDay = ( this.RootActivity.StartDateTimeUtc.Hour == 0 
				&& this.RootActivity.StartDateTimeUtc.Minute == 0 
				&& this.RootActivity.Duration.TotalDays == 1 );

			// display the time from/to or for
			if ( !isAllDay )
			{
				strBuilder.Append( "_From" );
				if ( this.Period == RecurrencePeriod.Daily || this.Period == RecurrencePeriod.Weekly )
					args[argIndex++] = ScheduleInfo.ConvertUtcToTimeZoneTime( this.RootActivity.StartDateTimeUtc ).ToShortTimeString();
				else
					args[argIndex++] = this.RootActivity.StartDateTimeUtc.Add( this.UtcOffset ).ToShortTimeString();
				
				// A duration of a day or more is shown as a length through FormatTimeSpan; a
				// shorter one is shown as an end time.
				if ( this.RootActivity.Duration.TotalDays >= 1 )
				{
					strBuilder.Append( "_For" );
					args[argIndex++] = Recurrence.FormatTimeSpan( this.RootActivity.Duration, false );
				}
				else
				{
					strBuilder.Append("_To");
					if ( this.Period == RecurrencePeriod.Daily || this.Period == RecurrencePeriod.Weekly )
						args[argIndex++] = ScheduleInfo.ConvertUtcToTimeZoneTime( this.RootActivity.StartDateTimeUtc.Add( this.RootActivity.Duration ) ).ToShortTimeString();
					else
						args[argIndex++] = this.RootActivity.StartDateTimeUtc.Add( this.RootActivity.Duration ).Add( this.UtcOffset ).ToShortTimeString();
				}
			}
			StringBuilder builder = new System.Text.StringBuilder();
			// The finished key is looked up together with the collected arguments.
			builder.Append( string.Format( Infragistics.WebUI.WebSchedule.SR.GetString( strBuilder.ToString(), args ) ) );
			// if different UTC offset, add the UTC offset for this recurrence
			if ( this.UtcOffset != this.ScheduleInfo.TimeZoneOffsetResolved() &&
				this.Period != RecurrencePeriod.Daily && this.Period != RecurrencePeriod.Weekly )
				builder.Append( string.Concat( " (UTC ", string.Format( "{00,2:d2}", this.UtcOffset.Hours ), ":", string.Format( "{00,2:d2}", this.UtcOffset.Minutes ), ")" ) );
			
			builder.Append(".");
            return builder.ToString();
		}

        /// <summary>
        /// A stored value wins. Otherwise the schedule's resolved offset is used, and the machine's
        /// current local offset only when there is no schedule info.
        /// </summary>
        public TimeSpan UtcOffset
		{
			get
			{
				// default offset so that a value is available when there is no schedule info
				TimeSpan defaultOffset = TimeZone.CurrentTimeZone.GetUtcOffset(System.DateTime.Now);
				if (this.ScheduleInfo != null)
					defaultOffset = this.ScheduleInfo.TimeZoneOffsetResolved();
				return GetValue( UtcOffsetId, defaultOffset);
			}
			set
			{
				SetValue( UtcOffsetId, value );
				SetValue(ChangedId, true);
			}
		}

		[LocalizedCategory("LC_Behavior")]
		[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		[LocalizedDescription("LD_Recurrence_P_LastReminderDateTimeUtc")]
		public SmartDate LastReminderDateTimeUtc
		{
			get
			{
                // MinValue when no reminder time has been stored.
                return GetValue(LastReminderDateTimeUtcId, SmartDate.MinValue);
			}
			set
			{
				SetValue( LastReminderDateTimeUtcId, value );
				SetValue(ChangedId, true);
			}
		}

		internal int VariancesVersion
		{
			get { return this.variancesVersion; }
		}

		/// <summary>
		/// Null when there is no root activity; callers such as the MaxOccurrences getter and
		/// BuildDescription dereference it directly.
		/// </summary>
		internal WebScheduleInfo ScheduleInfo
		{
			get
			{
				if ( this.RootActivity == null )
					return null;
				return this.RootActivity.ScheduleInfo;	
			}
		}

		/// <summary>
		/// Open-ended recurrences return MaxValue. When the end date is within one Duration of
		/// MaxValue, MaxValue is also returned, so the addition below cannot pass it. Otherwise the
		/// result is the end day at the root start's UTC hour and minute plus Duration; a 09:30
		/// start lasting one hour ends at 10:30 on that day.
		/// </summary>
		internal SmartDate EndOfRecurrence
		{
			get
			{
				if ( this.EndDateUtc.Date == SmartDate.MaxValue.Date )
					return SmartDate.MaxValue;
				else
				{
					// one might run into problems when reccurence apps will 
					// span over multiple days.
					if ( SmartDate.MaxValue.Subtract( this.RootActivity.Duration ) < this.EndDateUtc )
						return SmartDate.MaxValue;
					// set the time to the recur end date to the start time of the root appointment
					SmartDate endOfRecurence = new SmartDate( ( this.EndDateUtc ).Year, this.EndDateUtc.Month, this.EndDateUtc.Day, this.RootActivity.StartDateTimeUtc.Hour, this.RootActivity.StartDateTimeUtc.Minute, 0 ); 
					return endOfRecurence.Add( this.RootActivity.Duration );
				}
			}
		}

		// a recurring app should repeat every 1 to 99 periods (1 to 999 days when daily)
		internal int MaxPeriodMultiple
		{
			get
			{
				if ( this.Period == RecurrencePeriod.Daily )
					return 999;
				return 99;
			}
		}
		#endregion Private/protected

		#region Private/Protected

		private void InitializePropertyValuesFromRootAppointment()
		{
			this.InitializePropertyValuesFromRootAppointment( PropertyIds.RangeStartDate, true, false );
		}
		internal void InitializePropertyValuesFromRootAppointment( PropertyIds propertyId, bool all, bool overwriteExistingValue )
		{
		}

		/// <summary>
		/// True when the Variances indexer returns an entry for the date; reading Variances creates
		/// the collection if needed.
		/// </summary>
		private bool HasVariance( SmartDate date )
		{
			return (this.Variances[date] != null);
		}
		internal void BumpVariancesVersion()
		{
			this.variancesVersion++;
		}
		#endregion Private/Protected 

		/// <summary>
		/// The occurrence's day combined with the root activity's UTC hour and minute; seconds are
		/// dropped.
		/// </summary>
		private SmartDate GetExactOccurrenceStartDateTime( SmartDate occurrenceDate )
		{
			return new SmartDate( occurrenceDate.Year, occurrenceDate.Month, occurrenceDate.Day, this.RootActivity.StartDateTimeUtc.Hour, this.RootActivity.StartDateTimeUtc.Minute, 0 );
		}

		private SmartDate GetExactOccurrenceEndDateTime( SmartDate occurrenceDate )
		{
			return this.GetExactOccurrenceStartDateTime( occurrenceDate ).Add( this.RootActivity.Duration );
		}
		/// <summary>
		/// StartDateUtc is the root activity's own start, so this keeps its day, hour and minute,
		/// drops the seconds, and sets the end to start plus Duration. Duration is read before the
		/// start is reassigned, so the original length is kept.
		/// </summary>
		private void VerifyRootAppointmentTimes()
		{
			if ( this.rootActivity == null )
				return;

			// Left untouched when the start is still MinValue.
			if ( this.StartDateUtc != SmartDate.MinValue )
			{
				// the time starts at the time of day starutcDateTime and runs for duration, 
				// occurrences are all on the calculated dates with the appointments start time of 
				// day
				SmartDate startDateTimeUtc = new SmartDate( this.StartDateUtc.Year, this.StartDateUtc.Month, this.StartDateUtc.Day, this.RootActivity.StartDateTimeUtc.Hour, this.RootActivity.StartDateTimeUtc.Minute, 0 );
				SmartDate endDateTimeUtc = startDateTimeUtc.Add( this.RootActivity.Duration );
				this.rootActivity.StartDateTimeUtc = startDateTimeUtc;
				this.rootActivity.EndDateTimeUtc = endDateTimeUtc;
			}
		}

		/// <summary>
		/// Uses the largest unit in which the absolute amount is at least one and a multiple of a
		/// quarter: 30-day months, then weeks, days and hours, then minutes. Examples: 60 days
		/// gives 2 months, 14 days gives 2 weeks, and 90 minutes gives 1.5 hours with format f1.
		/// </summary>
		internal static string FormatTimeSpan( TimeSpan timeSpan, bool encloseInParentheses )
		{
			// make sure to display 15 minutes for 15 minutes, 30 minutes for 30 minutes, one hour for 60 minutes
			// an hour and a half for 90 minutes, two hours for 120 minutes; don't display decimals.
			double timeMinutes = timeSpan.TotalMinutes;
			double timeHours = Math.Abs( timeSpan.TotalHours );
			double timeDays = Math.Abs( timeSpan.TotalDays );
			double timeWeeks = Math.Abs( timeDays / 7 );
			double timeMonths = Math.Abs( timeDays / 30 );

            string decimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator;

			// A zero span returns the zero-minutes text at once, with or without parentheses.
			if ( timeMinutes == 0 )
				if ( encloseInParentheses == false )
					return SR.GetString("LOC_ZeroMinutes");
				else
					return string.Format("({0})", SR.GetString("LOC_ZeroMinutes"));

			string selectedFormatString = "f0";           
			string timeDisplayString = string.Empty;
			
			// Each failing IsFormattable call leaves the format at f0, so the minute fallback
			// always prints whole minutes; 100 minutes fails as 1.67 hours and prints as 100
			// minutes.
			if ( Recurrence.IsFormattable( timeMonths, out selectedFormatString ) )
			   timeDisplayString = ( timeMonths > 1 ) ? SR.GetString("LOC_Months", timeMonths.ToString(selectedFormatString)): 
				   SR.GetString("LOC_Month", timeMonths.ToString(selectedFormatString));
			
			else if ( Recurrence.IsFormattable( timeWeeks, out selectedFormatString ) )
				timeDisplayString = ( timeWeeks > 1 ) ? SR.GetString("LOC_Weeks", timeWeeks.ToString(selectedFormatString)): 
					SR.GetString("LOC_Week", timeWeeks.ToString(selectedFormatString));
            
			else if ( Recurrence.IsFormattable( timeDays, out selectedFormatString ) )
				timeDisplayString = ( timeDays > 1 ) ? SR.GetString("LOC_Days", timeDays.ToString(selectedFormatString)): 
					SR.GetString("LOC_Day", timeDays.ToString(selectedFormatString));
            
			else if ( Recurrence.IsFormattable( timeHours, out selectedFormatString ) )
				timeDisplayString =  ( timeHours > 1 ) ? SR.GetString("LOC_Hours", timeHours.ToString(selectedFormatString)): 
					SR.GetString("LOC_Hour", timeHours.ToString(selectedFormatString));
            
			else
				timeDisplayString =  ( timeMinutes > 1 ) ? SR.GetString("LOC_Minutes", timeMinutes.ToString(selectedFormatString)): 
					SR.GetString("LOC_Minute", timeMinutes.ToString(selectedFormatString));            

			
			if(encloseInParentheses)
			{
				StringBuilder enclosedString = new StringBuilder(10);
				enclosedString.Append("(");
				enclosedString.Append(timeDisplayString);
				enclosedString.Append(")");
				timeDisplayString = enclosedString.ToString();
			}

			return timeDisplayString;			
		}

		/// <summary>
		/// Each weekday's bit is 2 raised to its DayOfWeek number: Sunday (0) gives 1, Saturday (6)
		/// gives 64.
		/// </summary>
		internal static RecurrenceDayOfWeekMask GetDayOfWeekMaskFromDayOfWeek( System.DayOfWeek dayOfWeek )
		{
			int dayOfWeekIndex = (int)dayOfWeek;
			int dayOfWeekMask = (int)Math.Pow( 2, dayOfWeekIndex );
			return (RecurrenceDayOfWeekMask)dayOfWeekMask;
		}

		/// <summary>
		/// Only single-day masks map to a weekday; combined masks and None fall to the default,
		/// Sunday.
		/// </summary>
		internal static System.DayOfWeek GetDayOfWeekFromRecurrencePatternDaysOfWeek( RecurrenceDayOfWeekMask dayOfWeek )
		{
			switch ( dayOfWeek )
			{
				case RecurrenceDayOfWeekMask.Sunday:
					return DayOfWeek.Sunday;
					
				case RecurrenceDayOfWeekMask.Monday:
					return DayOfWeek.Monday;
					
				case RecurrenceDayOfWeekMask.Tuesday:
					return DayOfWeek.Tuesday;
					
				case RecurrenceDayOfWeekMask.Wednesday:
					return DayOfWeek.Wednesday;
					
				case RecurrenceDayOfWeekMask.Thursday:
					return DayOfWeek.Thursday;
					
				case RecurrenceDayOfWeekMask.Friday:
					return DayOfWeek.Friday;
					
				case RecurrenceDayOfWeekMask.Saturday:
					return DayOfWeek.Saturday;
					
				default:
					return DayOfWeek.Sunday;
					
			}		
		}

		internal static string[] MonthsOfYear
		{
			get 
            {
                // A new array is built on each read; the culture's MonthNames has thirteen
                // entries, so only the first twelve are copied.
                string[] monthList = new string[12];
                string[] monthNames = CultureInfo.CurrentCulture.DateTimeFormat.MonthNames;

                for (int monthIndex = 0; monthIndex < 12; monthIndex++)
                {
                    monthList[monthIndex] = monthNames[monthIndex];
                }

                return monthList;
            }
		}

        /// <summary>
        /// Names start at Sunday, so index n matches the mask bit 2 to the power n, as
        /// GetDaysOfWeekMaskAsString relies on.
        /// </summary>
        internal static string[] DaysOfWeek
        {
            get 
            {
                // the CurrentCulture.DateTimeFormat.DayNames are read-only so we are safe in returning this and not making a copy of it
                return System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.DayNames;
            }
        }


		/// <summary>
		/// Finds the first date in the month with the same weekday, then steps a week at a time to
		/// name the ordinal. A fifth occurrence reaches the final return and is Last; for example,
		/// when that weekday first falls on the 1st, a date on the 29th misses the checks at 1, 8,
		/// 15 and 22.
		/// </summary>
		internal static RecurrenceDayOfMonth GetRecurrenceDayOfMonth( SmartDate date )
		{
			// First find out the first occurrence of the day of the week in that particular month.
			// As an adjunct we should find out how many other occurrences of that day of the week in the month there are.
			SmartDate check = new SmartDate( date.Year, date.Month, 1, 0, 0, 0 );

			int index;
			// At most seven steps from the 1st always reach the first matching weekday.
			for ( index=1; index<=7; index++ )
			{
				if ( check.DayOfWeek == date.DayOfWeek )
					break;

				check = check.AddDays( 1 );
			}

			// Check first date
			if ( check.Date == date.Date )
				return RecurrenceDayOfMonth.First;

			SmartDate nextDate = check.Date.AddDays( 7 );

			// Check last date
			if ( nextDate.Month != date.Month )
				return RecurrenceDayOfMonth.Last;

			// Check second date
			if ( nextDate == date.Date )
				return RecurrenceDayOfMonth.Second;

			nextDate = check.Date.AddDays( 7 * 2 );

			// Check last date
			if ( nextDate.Month != date.Month )
				return RecurrenceDayOfMonth.Last;

			// Check third date
			if ( nextDate == date.Date )
				return RecurrenceDayOfMonth.Third;

			nextDate = check.Date.AddDays( 7 * 3 );

			// Check last date
			if ( nextDate.Month != date.Month )
				return RecurrenceDayOfMonth.Last;

			// Check fourth date
			if ( nextDate == date.Date )
				return RecurrenceDayOfMonth.Fourth;

			return RecurrenceDayOfMonth.Last;
		}

		/// <summary>
		/// Checks whether the value is at least one and a multiple of a quarter, and picks the matching number format.
		/// </summary>
		/// <param name="value">The value to check.</param>
		/// <param name="formatSpecifier">The number format to display the value with.</param>
		private static bool IsFormattable( double value, out string formatSpecifier )
		{
			// by default, round off to whole number
			formatSpecifier = "f0";
			bool returnValue = false;
			if (value < 1)
				return false;
			// whole number -- don't display a decimal
			if ( value % 1 == 0 )
			{
				returnValue = true;
				formatSpecifier = "f0";
			}				
			// round to one decimal place
			else if ( value % .5 == 0 )
			{
				returnValue = true;
				formatSpecifier = "f1";
			}
			// round to two decimal places
			else if ( value % .25 == 0 ||
				value % .75 == 0 )
			{
				returnValue = true;
				formatSpecifier = "f2";
			}				

			return returnValue;
		}
		/// <summary>
		/// Named masks (None, every day, weekdays, weekend days) return fixed words. Any other mask
		/// is listed in Sunday-first order: nothing before the first day, ", " before middle days
		/// and " and " before the last. Monday|Wednesday|Friday gives "Monday, Wednesday and
		/// Friday" in the culture's day names.
		/// </summary>
		internal static string GetDaysOfWeekMaskAsString( RecurrenceDayOfWeekMask daysOfWeekMask )
		{
			if ( daysOfWeekMask == RecurrenceDayOfWeekMask.None )
				return daysOfWeekMask.ToString();
			else if ( daysOfWeekMask == RecurrenceDayOfWeekMask.All ) 
				return "day";
			else if ( daysOfWeekMask == RecurrenceDayOfWeekMask.AllWeekdays )
				return "weekday";
			else if ( daysOfWeekMask == RecurrenceDayOfWeekMask.AllWeekendDays )
				return "weekend day";

			StringBuilder sb = new StringBuilder(string.Empty,100);

			int numberOfDays = 0;
			int highestDay = 0;
			int lowestDay = 0;
            // First pass finds the count and the lowest and highest set bits, which decide the
            // separators in the second pass.
            for (int i = (int)RecurrenceDayOfWeekMask.Sunday; i <= (int)RecurrenceDayOfWeekMask.Saturday; i *= 2)
			{
                if (( (int)daysOfWeekMask & i) == i)
				{
					numberOfDays++;
					highestDay = i;
					if ( lowestDay == 0 )
						lowestDay = i;
				}
			}

			string[] daysOfWeek = Recurrence.DaysOfWeek;

			// count advances on every bit, set or not, so daysOfWeek[count] is the culture name
			// for that bit's weekday.
			int count = 0;
			for ( int dayOfWeek = (int)RecurrenceDayOfWeekMask.Sunday; dayOfWeek <= (int)RecurrenceDayOfWeekMask.Saturday; dayOfWeek *= 2 )
			{
				if ( ( ( (int)daysOfWeekMask & dayOfWeek )== dayOfWeek ) )
				{
					if (dayOfWeek != lowestDay && dayOfWeek != highestDay)
						sb.Append(", ");
					else if ( dayOfWeek == highestDay && numberOfDays > 1 )
						sb.Append(" and ");

					sb.Append(daysOfWeek[count]);
				}
				count++;
			}
			return sb.ToString();
		}

		#region Set_InitializeFromAppointment
		/// <summary>
		/// Binds the recurrence to its root exactly once and throws if a root is already set,
		/// including one given to the constructor. The root must be assigned before
		/// VerifyRootAppointmentTimes, which does nothing while the root is null.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		[ Browsable( false ) ]
		public void InitializeFromAppointment( Appointment appointment )
		{
			if ( this.rootActivity != null )
				throw new Exception( SR.GetString("LE_Recurrence_CannotAssignToMultipleAppointments") );
			
			this.rootActivity = appointment;

			this.VerifyRootAppointmentTimes();
			this.InitializePropertyValuesFromRootAppointment();
		}
		#endregion Set_InitializeFromAppointment
		#endregion Methods
	}
	#endregion Recurrence State 
}
