/*
 * Exposes a fixed build time, stored as a tick count, and the name of the script that stamped it.
 */
using System;

namespace GarroNexMBI
{
    public static class Timestamp
    {
        public static DateTime BuildAt
        {
            get { return new DateTime(638053346653973417L); }
        }

        public static string TimeStampedBy
        {
            get { return "Update_AN_BuildTimestamp_Files.bat"; }
        }
    }
}
