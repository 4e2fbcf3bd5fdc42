/*
 * Exposes fixed build values: a DateTime from a constant tick count, and a label.
 */
using System;


namespace GarroNex.PlugIn.QBI
{
	public static class Timestamp
	{
		public static DateTime BuildAt { get { return new DateTime(638053345369961638); } }
		public static string TimeStampedBy { get { return "PPK"; } }
	}
}
