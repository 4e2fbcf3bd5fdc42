/*
 * Wraps a DateTime with an empty flag so a date can be absent. Accessors and arithmetic read
 * through Value, which yields DateTime.MinValue for an empty date, so arithmetic on an empty date
 * starts from MinValue and returns a non-empty result, while the formatting methods return an
 * empty string instead. Comparison, Equals and the operators go through Compare, where null and
 * empty rank equal to each other and below any real date.
 */
using System;
using System.ComponentModel;
using System.Globalization;

namespace Infragistics.WebUI.Shared
{
	/// <summary>
	/// A date and time that may be empty. The schedule keeps its times as SmartDates (mostly in UTC);
	/// arithmetic and comparison work on the wrapped DateTime, an empty date compares lowest.
	/// </summary>
	[Serializable]
	public class SmartDate : IComparable
	{
		/// <summary>
		/// Holds no meaningful date while isEmpty is true, so readers go through Value or check
		/// isEmpty first.
		/// </summary>
		private DateTime	value;
		private bool		isEmpty;

		public static readonly SmartDate MinValue = new SmartDate( DateTime.MinValue );
		public static readonly SmartDate MaxValue = new SmartDate( DateTime.MaxValue );

		/// <summary>
		/// Only the parameterless constructor produces an empty date, and Empty builds a new one on
		/// each call.
		/// </summary>
		public SmartDate()
		{
			this.isEmpty = true;
		}

		/// <summary>
		/// Leaves isEmpty false, so even DateTime.MinValue gives a non-empty date, which Compare
		/// ranks above an empty one.
		/// </summary>
		public SmartDate( DateTime value )
		{
			this.value = value;
		}

		public SmartDate( int year, int month, int day ) : this( new DateTime( year, month, day ) ) { }

		public SmartDate( int year, int month, int day, int hour, int minute, int second )
			: this( new DateTime( year, month, day, hour, minute, second ) ) { }

		public SmartDate( long ticks ) : this( new DateTime( ticks ) ) { }

		public static SmartDate Empty { get { return new SmartDate(); } }
		public static SmartDate Now { get { return new SmartDate( DateTime.Now ); } }
		public static SmartDate Today { get { return new SmartDate( DateTime.Today ); } }
		public static SmartDate UtcNow { get { return new SmartDate( DateTime.UtcNow ); } }

		/// <summary>
		/// The wrapped DateTime (DateTime.MinValue when empty).
		/// </summary>
		public DateTime Value
		{
			get { return this.isEmpty ? DateTime.MinValue : this.value; }
			set { this.value = value; this.isEmpty = false; }
		}

		public bool IsEmpty { get { return this.isEmpty; } }

		public int Year { get { return Value.Year; } }
		public int Month { get { return Value.Month; } }
		public int Day
		{
			get { return Value.Day; }
			// Rebuilds the DateTime with only the day replaced, keeping time and Kind. A day past
			// the month's end, such as 31 in April, throws from the DateTime constructor.
			set { DateTime v = Value; this.Value = new DateTime( v.Year, v.Month, value, v.Hour, v.Minute, v.Second, v.Millisecond, v.Kind ); }
		}
		public int Hour { get { return Value.Hour; } }
		public int Minute { get { return Value.Minute; } }
		public int Second { get { return Value.Second; } }
		public int Millisecond { get { return Value.Millisecond; } }
		public long Ticks { get { return Value.Ticks; } }
		public DayOfWeek DayOfWeek { get { return Value.DayOfWeek; } }
		public int DayOfYear { get { return Value.DayOfYear; } }
		public TimeSpan TimeOfDay { get { return Value.TimeOfDay; } }
		public SmartDate Date { get { return new SmartDate( Value.Date ); } }

		public SmartDate Add( TimeSpan span ) { return new SmartDate( Value.Add( span ) ); }
		public SmartDate Subtract( TimeSpan span ) { return new SmartDate( Value.Subtract( span ) ); }
		public TimeSpan Subtract( SmartDate date ) { return Value.Subtract( date.Value ); }
		public SmartDate AddTicks( long ticks ) { return new SmartDate( Value.AddTicks( ticks ) ); }
		public SmartDate AddMilliseconds( double ms ) { return new SmartDate( Value.AddMilliseconds( ms ) ); }
		public SmartDate AddSeconds( double seconds ) { return new SmartDate( Value.AddSeconds( seconds ) ); }
		public SmartDate AddMinutes( double minutes ) { return new SmartDate( Value.AddMinutes( minutes ) ); }
		public SmartDate AddHours( double hours ) { return new SmartDate( Value.AddHours( hours ) ); }
		public SmartDate AddDays( double days ) { return new SmartDate( Value.AddDays( days ) ); }
		public SmartDate AddMonths( int months ) { return new SmartDate( Value.AddMonths( months ) ); }
		public SmartDate AddYears( int years ) { return new SmartDate( Value.AddYears( years ) ); }

		/// <summary>
		/// An empty date is returned as the same instance. Otherwise the stored Kind is overridden:
		/// ToLocalTime treats the value as UTC and ToUniversalTime treats it as local.
		/// </summary>
		public SmartDate ToLocalTime() { return this.isEmpty ? this : new SmartDate( DateTime.SpecifyKind( this.value, DateTimeKind.Utc ).ToLocalTime() ); }
		public SmartDate ToUniversalTime() { return this.isEmpty ? this : new SmartDate( DateTime.SpecifyKind( this.value, DateTimeKind.Local ).ToUniversalTime() ); }

		/// <summary>
		/// Without a provider it parses with the invariant culture, the same culture ToString()
		/// writes with.
		/// </summary>
		public static SmartDate Parse( string s ) { return new SmartDate( DateTime.Parse( s, CultureInfo.InvariantCulture ) ); }
		public static SmartDate Parse( string s, IFormatProvider provider ) { return new SmartDate( DateTime.Parse( s, provider ) ); }

		public static int DaysInMonth( int year, int month ) { return DateTime.DaysInMonth( year, month ); }

		public string ToString( string format ) { return this.isEmpty ? string.Empty : this.value.ToString( format ); }
		public string ToString( IFormatProvider provider ) { return this.isEmpty ? string.Empty : this.value.ToString( provider ); }
		public string ToString( string format, IFormatProvider provider ) { return this.isEmpty ? string.Empty : this.value.ToString( format, provider ); }
		public string ToShortDateString() { return this.isEmpty ? string.Empty : this.value.ToShortDateString(); }
		public string ToShortTimeString() { return this.isEmpty ? string.Empty : this.value.ToShortTimeString(); }
		public string ToLongDateString() { return this.isEmpty ? string.Empty : this.value.ToLongDateString(); }
		public override string ToString() { return this.isEmpty ? string.Empty : this.value.ToString( CultureInfo.InvariantCulture ); }

		public int CompareTo( object obj )
		{
			// A DateTime argument is wrapped first. Any other argument that is not a SmartDate
			// becomes null and so compares as empty.
			SmartDate other = obj as SmartDate;
			if ( obj is DateTime )
				other = new SmartDate( (DateTime)obj );
			return Compare( this, other );
		}

		public static int Compare( SmartDate a, SmartDate b )
		{
			// Worked case: Compare(empty, 1 Jan 2020) gives ae true and be false, so -1. Two
			// empties, or null and empty, give 0.
			bool ae = (object)a == null || a.isEmpty;
			bool be = (object)b == null || b.isEmpty;
			if ( ae || be )
				return ae == be ? 0 : ( ae ? -1 : 1 );
			return a.value.CompareTo( b.value );
		}

		public override bool Equals( object obj )
		{
			// Equality with a DateTime needs a non-empty date, so an empty date never equals
			// DateTime.MinValue even though its Value returns MinValue.
			if ( obj is DateTime )
				return !this.isEmpty && this.value == (DateTime)obj;
			SmartDate other = obj as SmartDate;
			return (object)other != null && Compare( this, other ) == 0;
		}

		public override int GetHashCode()
		{
			// Empty dates hash to 0, consistent with Equals treating two empties as equal.
			return this.isEmpty ? 0 : this.value.GetHashCode();
		}

		public static bool operator ==( SmartDate a, SmartDate b )
		{
			// Null references are settled here, so null == empty is false although Compare calls
			// them equal. The ordering operators below keep Compare's view, so null <= empty is
			// true.
			if ( (object)a == null || (object)b == null )
				return (object)a == (object)b;
			return Compare( a, b ) == 0;
		}

		public static bool operator !=( SmartDate a, SmartDate b ) { return !( a == b ); }
		public static bool operator <( SmartDate a, SmartDate b ) { return Compare( a, b ) < 0; }
		public static bool operator >( SmartDate a, SmartDate b ) { return Compare( a, b ) > 0; }
		public static bool operator <=( SmartDate a, SmartDate b ) { return Compare( a, b ) <= 0; }
		public static bool operator >=( SmartDate a, SmartDate b ) { return Compare( a, b ) >= 0; }

		/// <summary>
		/// These operators also read Value, so an empty operand acts as DateTime.MinValue.
		/// </summary>
		public static SmartDate operator +( SmartDate d, TimeSpan t ) { return new SmartDate( d.Value + t ); }
		public static SmartDate operator -( SmartDate d, TimeSpan t ) { return new SmartDate( d.Value - t ); }
		public static TimeSpan operator -( SmartDate a, SmartDate b ) { return a.Value - b.Value; }

		/// <summary>
		/// The implicit conversion lets a DateTime go wherever a SmartDate is expected. Converting
		/// back is explicit, and an empty date yields MinValue.
		/// </summary>
		public static implicit operator SmartDate( DateTime value ) { return new SmartDate( value ); }
		public static explicit operator DateTime( SmartDate value ) { return value.Value; }
	}
}
