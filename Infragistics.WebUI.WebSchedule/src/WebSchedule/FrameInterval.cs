/*
 * Holds a date range that can only widen once built: the plain and UTC setters both go through
 * comparisons that keep the earlier start and the later end. Reset is the only way to replace both
 * bounds outright. When a WebScheduleInfo is supplied, the UTC properties convert between UTC and
 * its time zone; without one they pass values through unchanged.
 */
namespace Infragistics.WebUI.WebSchedule
{
    public class FrameInterval : Infragistics.WebUI.Shared.WebObjectBase
    {
        private Infragistics.WebUI.Shared.SmartDate startDate;
        private Infragistics.WebUI.Shared.SmartDate endDate;

        private WebScheduleInfo scheduleInfo = null;

        public FrameInterval(WebScheduleInfo scheduleInfo, Infragistics.WebUI.Shared.SmartDate startDate, Infragistics.WebUI.Shared.SmartDate endDate)
        {
            // Reset orders the two dates, so arguments given in either order yield startDate <=
            // endDate.
            Reset(startDate, endDate);
            this.scheduleInfo = scheduleInfo;
        }

        public Infragistics.WebUI.Shared.SmartDate EndDate
        {
            set
            {
                // Example: with an end of 10:00, setting 9:30 is silently ignored and 11:00
                // replaces it, so pulling the end earlier needs Reset.
                if (value > this.endDate) // only set if the value extends this interval
                    this.endDate = value;
            }
            get
            {
                return this.endDate;
            }
        }
        public Infragistics.WebUI.Shared.SmartDate StartDate
        {
            set
            {
                // Mirrors EndDate: an earlier value moves the start back, and an equal or later
                // one is dropped without notice.
                if (value < this.startDate)
                    this.startDate = value;
            }
            get
            {
                return this.startDate;
            }
        }

        #region TZ

        /// <summary>
        /// Gets/sets the start date per UTC
        /// </summary>
        public Infragistics.WebUI.Shared.SmartDate StartDateUTC
        {
            get
            {
                if (this.scheduleInfo != null)
                {
                    // The stored fields are in the schedule's time zone, and this converts them on
                    // every read.
                    return scheduleInfo.ConvertTimeZoneTimeToUtc(this.startDate);
                }
                return this.startDate;
            }
            set
            {
                if (this.scheduleInfo != null)
                {
                    // The converted value passes through StartDate, so a UTC value at or after the
                    // current start is also ignored.
                    this.StartDate = this.scheduleInfo.ConvertUtcToTimeZoneTime(value);
                }
                else
                {
                    this.StartDate = value;
                }
            }
        }
        
        /// <summary>
        /// Gets/sets the end date per UTC
        /// </summary>
        public Infragistics.WebUI.Shared.SmartDate EndDateUTC
        {
            get
            {
                if (this.scheduleInfo != null)
                {
                    return this.scheduleInfo.ConvertTimeZoneTimeToUtc(this.endDate);
                }
                return this.endDate;
            }
            set
            {
                if (this.scheduleInfo != null)
                {
                    this.EndDate = this.scheduleInfo.ConvertUtcToTimeZoneTime(value);
                }
                else
                {
                    this.EndDate = value;
                }
            }
        }

        #endregion //TZ

        /// <summary>
        /// Resets the start and end dates
        /// </summary>
        /// <param name="startDate">the new start date value</param>
        /// <param name="endDate">the new end date value</param>
        internal void Reset(Infragistics.WebUI.Shared.SmartDate startDate, Infragistics.WebUI.Shared.SmartDate endDate)
        {
            // Equal dates fall to the else branch, which stores the same value in both fields.
            // Example: Reset(10:00, 9:00) stores start 9:00 and end 10:00.
            if (startDate < endDate)
            {
                this.startDate = startDate;
                this.endDate = endDate;
            }
            else
            {
                this.endDate = startDate;
                this.startDate = endDate;
            }
        }
    }
}
