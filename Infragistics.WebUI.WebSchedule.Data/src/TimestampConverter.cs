using System;

namespace Infragistics.WebUI.Data
{
	/// <summary>
	/// Turns a row-version value read from a data source into the activity's Timestamp: a binary
	/// row version (8 bytes, most significant first), a date (its ticks) or a number.
	/// (Written from its caller WebScheduleGenericDataProvider.)
	/// </summary>
	public class TimestampConverter
	{
		public long ExtractTimestamp( object value )
		{
			if ( value == null || value is DBNull )
				return 0L;
			byte[] bytes = value as byte[];
			if ( bytes != null )
			{
				long result = 0;
				for ( int i = 0; i < bytes.Length && i < 8; i++ )
					result = ( result << 8 ) | bytes[i];
				return result;
			}
			if ( value is DateTime )
				return ( (DateTime)value ).Ticks;
			return Convert.ToInt64( value, System.Globalization.CultureInfo.InvariantCulture );
		}
	}
}
