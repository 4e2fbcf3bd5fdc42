using System;
using CSLA;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Formats a date as its distance from a reference time in the units of the
    /// user's language ("Within the hour", "3 Hours", "-2 Days" for two days ago)
    /// </summary>
    [Serializable()]
    public class RelativeTimeFormatter
    {
        private string mWithinTheHour;
        private string mHours;
        private string mDays;
        private string mMonths;
        private string mYears;

        private RelativeTimeFormatter() { }

        /// <summary>
        /// Get a formatter with the unit names of the language given
        /// </summary>
        public static RelativeTimeFormatter GetItem(string Language)
        {
            RelativeTimeFormatter f = new RelativeTimeFormatter();
            f.mWithinTheHour = LocalizedTextTable.GetLocalizedTextDirect("UI.Label.TimeSpan.WithinTheHour", Language);
            f.mHours = LocalizedTextTable.GetLocalizedTextDirect("UI.Label.TimeSpan.Hours", Language);
            f.mDays = LocalizedTextTable.GetLocalizedTextDirect("UI.Label.TimeSpan.Days", Language);
            f.mMonths = LocalizedTextTable.GetLocalizedTextDirect("UI.Label.TimeSpan.Months", Language);
            f.mYears = LocalizedTextTable.GetLocalizedTextDirect("UI.Label.TimeSpan.Years", Language);
            return f;
        }

        public string Format(DateTime Now, SmartDate Date)
        {
            if (Date.IsEmpty) return "";
            return Format(Now, Date.Date);
        }

        public string Format(DateTime Now, DateTime Date)
        {
            TimeSpan span = Date - Now;
            string sign = span.Ticks < 0 ? "-" : "";
            TimeSpan a = span.Duration();
            if (a.TotalHours < 1)
                return mWithinTheHour;
            if (a.TotalDays < 1)
                return sign + ((int)a.TotalHours).ToString() + " " + mHours;
            if (a.TotalDays < 31)
                return sign + ((int)a.TotalDays).ToString() + " " + mDays;
            if (a.TotalDays < 365)
                return sign + ((int)(a.TotalDays / 30.4375)).ToString() + " " + mMonths;
            return sign + ((int)(a.TotalDays / 365.25)).ToString() + " " + mYears;
        }
    }
}
