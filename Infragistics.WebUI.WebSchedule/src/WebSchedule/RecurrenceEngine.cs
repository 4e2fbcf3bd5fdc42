using System;
using System.Collections;
using Infragistics.WebUI.Shared;

namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// Walks the occurrences of a recurrence that fall in a frame interval (time-zone time). The
	/// base engine serves daily and weekly patterns; the monthly and yearly ones pick their day
	/// explicitly (DayOfMonth) or by ordinal week day (IdoToDate).
	/// Enumerating yields the occurrences' start times; MoveNext/CurrentActivity yield the
	/// occurrence activities (a variance stands in for the occurrence it replaces).
	/// (Written from its callers: ScheduleMatrix, Recurrence, WebScheduleInfo.)
	/// </summary>
	internal class RecurrenceEngine : IEnumerable
	{
		protected readonly Recurrence recurrence;
		protected readonly FrameInterval frame;
		private DateTime next;          // next candidate start (time-zone time)
		private int period;             // index of the period the candidate is in
		private SmartDate currentStart;
		private Activity currentActivity;
		private int produced;

		internal RecurrenceEngine( Recurrence recurrence, FrameInterval frame )
		{
			this.recurrence = recurrence;
			this.frame = frame;
			this.Reset();
		}

		internal static RecurrenceEngine RecurrenceEngineFactory( Recurrence recurrence, FrameInterval frame )
		{
			switch ( recurrence.Period )
			{
				case RecurrencePeriod.Monthly: return new MonthlyRecurrenceEngine( recurrence, frame );
				case RecurrencePeriod.Yearly: return new YearlyRecurrenceEngine( recurrence, frame );
				default: return new RecurrenceEngine( recurrence, frame );
			}
		}

		protected Activity Root { get { return this.recurrence.RootActivity; } }

		protected DateTime RootStart
		{
			get { return this.Root.StartDateTime.Value; }
		}

		protected int Multiple { get { return Math.Max( 1, this.recurrence.PeriodMultiple ); } }

		internal void Reset()
		{
			this.next = this.RootStart;
			this.period = 0;
			this.produced = 0;
			this.currentActivity = null;
			this.currentStart = null;
		}

		/// <summary>The last start time the recurrence may have (time-zone time).</summary>
		private DateTime LastStart
		{
			get
			{
				SmartDate end = this.recurrence.EndDateUtc;
				if ( end == null || end.IsEmpty || end.Date == SmartDate.MaxValue.Date )
					return DateTime.MaxValue;
				WebScheduleInfo info = this.recurrence.ScheduleInfo;
				DateTime endLocal = info == null ? end.Value : info.ConvertUtcToTimeZoneTime( end ).Value;
				return endLocal.Date.AddDays( 1 ).AddTicks( -1 );
			}
		}

		private static bool InMask( RecurrenceDayOfWeekMask mask, DayOfWeek day )
		{
			return ( mask & Recurrence.GetDayOfWeekMaskFromDayOfWeek( day ) ) != 0;
		}

		/// <summary>Next start time of the pattern at or after the current candidate, or MaxValue when none.</summary>
		protected virtual DateTime NextCandidate( ref DateTime from, ref int periodIndex )
		{
			RecurrenceDayOfWeekMask mask = this.recurrence.DayOfWeekMask;
			DateTime root = this.RootStart;
			if ( this.recurrence.Period == RecurrencePeriod.Daily )
			{
				if ( mask == RecurrenceDayOfWeekMask.None || mask == RecurrenceDayOfWeekMask.All )
				{
					DateTime d = root.AddDays( (double)periodIndex * this.Multiple );
					periodIndex++;
					return d;
				}
				while ( true )
				{
					DateTime d = root.Date.AddDays( periodIndex ).Add( root.TimeOfDay );
					periodIndex++;
					if ( InMask( mask, d.DayOfWeek ) )
						return d;
					if ( d > DateTime.MaxValue.AddDays( -8 ) ) return DateTime.MaxValue;
				}
			}
			// weekly: the days of the mask (or the root's day) in every Multiple'th week from the root's week
			if ( mask == RecurrenceDayOfWeekMask.None )
				mask = Recurrence.GetDayOfWeekMaskFromDayOfWeek( root.DayOfWeek );
			DateTime weekStart = root.Date.AddDays( -(int)root.DayOfWeek );
			while ( true )
			{
				DateTime d = root.Date.AddDays( periodIndex ).Add( root.TimeOfDay );
				periodIndex++;
				int week = (int)( ( d.Date - weekStart ).TotalDays / 7 );
				if ( week % this.Multiple == 0 && InMask( mask, d.DayOfWeek ) && d >= root )
					return d;
				if ( d > DateTime.MaxValue.AddDays( -8 ) ) return DateTime.MaxValue;
			}
		}

		public bool MoveNext()
		{
			DateTime last = this.LastStart;
			DateTime frameEnd = this.frame.EndDate.Value;
			DateTime frameStart = this.frame.StartDate.Value;
			TimeSpan duration = this.Root.Duration;
			while ( true )
			{
				DateTime start = this.NextCandidate( ref this.next, ref this.period );
				if ( start == DateTime.MaxValue || start > last || start >= frameEnd )
					return false;
				int max = this.recurrence.origMaxOccurrences;
				if ( max > 0 && this.produced >= max )
					return false;
				this.produced++;
				if ( start.Add( duration ) <= frameStart && start < frameStart )
					continue;
				this.currentStart = new SmartDate( start );
				WebScheduleInfo info = this.recurrence.ScheduleInfo;
				SmartDate startUtc = info == null ? this.currentStart : info.ConvertTimeZoneTimeToUtc( this.currentStart );
				Activity variance = this.recurrence.HasVariances ? this.recurrence.Variances[startUtc] : null;
				this.currentActivity = variance != null ? variance : this.Root.CreateOccurrence( startUtc );
				return true;
			}
		}

		public Activity CurrentActivity { get { return this.currentActivity; } }

		public SmartDate Current { get { return this.currentStart; } }

		public IEnumerator GetEnumerator()
		{
			RecurrenceEngine engine = RecurrenceEngineFactory( this.recurrence, this.frame );
			while ( engine.MoveNext() )
				yield return engine.Current;
		}

		/// <summary>
		/// The date (midnight) of a day of a month: the ido'th (first .. fourth, or last) day that is in
		/// the mask of days; an explicit day of month when ido is beyond the ordinals.
		/// </summary>
		internal SmartDate IdoToDate( RecurrenceDayOfMonth ido, RecurrenceDayOfWeekMask mask, int month, int year )
		{
			int days = DateTime.DaysInMonth( year, month );
			int n = Math.Abs( (int)ido );
			if ( mask == RecurrenceDayOfWeekMask.None )
			{
				int day = n == 0 ? this.RootStart.Day : n;
				return new SmartDate( year, month, Math.Min( day, days ) );
			}
			if ( n == 0 ) n = 1;
			if ( n >= (int)RecurrenceDayOfMonth.Last )
			{
				for ( int day = days; day >= 1; day-- )
					if ( InMask( mask, new DateTime( year, month, day ).DayOfWeek ) )
						return new SmartDate( year, month, day );
			}
			int count = 0;
			for ( int day = 1; day <= days; day++ )
			{
				if ( InMask( mask, new DateTime( year, month, day ).DayOfWeek ) && ++count == n )
					return new SmartDate( year, month, day );
			}
			return new SmartDate( year, month, days );
		}

		/// <summary>
		/// The day of a month a monthly or yearly recurrence falls on: the day of month itself when no
		/// week days are given, else the ordinal week day (both are kept in the one day-of-month value).
		/// </summary>
		protected SmartDate DayInMonth( int month, int year )
		{
			return this.IdoToDate( (RecurrenceDayOfMonth)this.recurrence.DayOfMonth, this.recurrence.DayOfWeekMask, month, year );
		}
	}

	/// <summary>Every PeriodMultiple months from the root's month, on the pattern's day.</summary>
	internal class MonthlyRecurrenceEngine : RecurrenceEngine
	{
		internal MonthlyRecurrenceEngine( Recurrence recurrence, FrameInterval frame ) : base( recurrence, frame ) { }

		protected override DateTime NextCandidate( ref DateTime from, ref int periodIndex )
		{
			DateTime root = this.RootStart;
			while ( true )
			{
				DateTime month = new DateTime( root.Year, root.Month, 1 ).AddMonths( periodIndex * this.Multiple );
				periodIndex++;
				DateTime d = this.DayInMonth( month.Month, month.Year ).Value.Add( root.TimeOfDay );
				if ( d >= root.AddMinutes( -1 ) )
					return d;
				if ( periodIndex > 12000 ) return DateTime.MaxValue;
			}
		}
	}

	/// <summary>Every PeriodMultiple years from the root's year, in the pattern's month, on the pattern's day.</summary>
	internal class YearlyRecurrenceEngine : RecurrenceEngine
	{
		internal YearlyRecurrenceEngine( Recurrence recurrence, FrameInterval frame ) : base( recurrence, frame ) { }

		protected override DateTime NextCandidate( ref DateTime from, ref int periodIndex )
		{
			DateTime root = this.RootStart;
			int monthOfYear = this.recurrence.MonthOfYear > 0 ? this.recurrence.MonthOfYear : root.Month;
			while ( true )
			{
				int year = root.Year + periodIndex * this.Multiple;
				periodIndex++;
				if ( year > 9998 ) return DateTime.MaxValue;
				DateTime d = this.DayInMonth( monthOfYear, year ).Value.Add( root.TimeOfDay );
				if ( d >= root.AddMinutes( -1 ) )
					return d;
			}
		}
	}
}
