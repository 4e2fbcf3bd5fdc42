/*
 * Exposes fixed build metadata: a build time made from a constant tick count, and a constant
 * string naming who stamped the build.
 */
using System;

namespace GarroNex.PlugIn.QBOI
{
	public static class Timestamp
	{
		public static DateTime BuildAt
		{
			get
			{
				// The kind is Unspecified, so the value carries no time zone. Callers should not
				// treat it as UTC or as local time.
				return new DateTime(638053345356990897L, DateTimeKind.Unspecified);
			}
		}

		public static string TimeStampedBy
		{
			get
			{
				return new string(new char[]
				{
					'B',
					'u',
					'i',
					'l',
					'd',
					'U',
					's',
					'e',
					'r',
					' ',
					'B',
					'U',
					'I',
					'L',
					'D',
					'-',
					'H',
					'O',
					'S',
					'T',
					'\\',
					'b',
					'u',
					'i',
					'l',
					'd',
					'e',
					'r'
				});
			}
		} 
    }
}
