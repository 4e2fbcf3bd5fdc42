/*
 * Exposes fixed build metadata: a DateTime made from a constant tick count and a constant label,
 * both returned unchanged on each read.
 */
using System;

namespace GarroNex.PlugIn.PTI
{
    /// <summary>
    /// Timestamp values for compiled assembly
    /// </summary>
    public static class Timestamp
    {
        public static DateTime BuildAt
        {
            get
            {
                return new DateTime(638053345271826025L);
            }
        }

        public static string TimeStampedBy
        {
            get
            {
                return "Backup-10-10-2015";
            }
        }
    }
}
