using System;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// The times a notification delivery method may deliver: any time, or per day of week
    /// (indexed by DayOfWeek) active all day or between a start and end time.
    /// Stored serialized with its NotifyDeliverySetting.
    /// </summary>
    [Serializable()]
    public class EventWindowSet
    {
        /// <summary>
        /// One day's delivery window
        /// </summary>
        [Serializable()]
        public class EventWindow
        {
            public bool Active = true;
            public bool AnyTimeOfDay = true;
            public DateTime StartTime = DateTime.Today.AddHours(8);
            public DateTime EndTime = DateTime.Today.AddHours(17);

            internal bool IsValid
            {
                get { return !Active || AnyTimeOfDay || StartTime.TimeOfDay < EndTime.TimeOfDay; }
            }

            internal bool Contains(DateTime dt)
            {
                if (!Active) return false;
                if (AnyTimeOfDay) return true;
                return dt.TimeOfDay >= StartTime.TimeOfDay && dt.TimeOfDay <= EndTime.TimeOfDay;
            }
        }

        private bool mAnyTime = true;
        private EventWindow[] mEvents;

        [NonSerialized()]
        private bool mIsDirty;

        public EventWindowSet()
        {
            mEvents = new EventWindow[7];
            for (int i = 0; i < 7; i++)
                mEvents[i] = new EventWindow();
        }

        /// <summary>
        /// Deliver at any time regardless of the day windows
        /// </summary>
        public bool AnyTime
        {
            get { return mAnyTime; }
            set
            {
                if (mAnyTime != value)
                {
                    mAnyTime = value;
                    mIsDirty = true;
                }
            }
        }

        /// <summary>
        /// The day windows indexed by (int)DayOfWeek
        /// </summary>
        public EventWindow[] Events
        {
            get { return mEvents; }
        }

        public void SetEvent(int DayOfWeek, bool AnyTimeOfDay, bool Active, DateTime StartTime, DateTime EndTime)
        {
            EventWindow e = mEvents[DayOfWeek];
            if (e.AnyTimeOfDay != AnyTimeOfDay || e.Active != Active || e.StartTime != StartTime || e.EndTime != EndTime)
            {
                e.AnyTimeOfDay = AnyTimeOfDay;
                e.Active = Active;
                e.StartTime = StartTime;
                e.EndTime = EndTime;
                mIsDirty = true;
            }
        }

        /// <summary>
        /// True if a delivery at the date and time given falls in the window
        /// </summary>
        public bool InEventWindow(DateTime dt)
        {
            if (mAnyTime) return true;
            return mEvents[(int)dt.DayOfWeek].Contains(dt);
        }

        public bool IsValid
        {
            get
            {
                if (mAnyTime) return true;
                foreach (EventWindow e in mEvents)
                    if (!e.IsValid) return false;
                return true;
            }
        }

        public bool IsDirty
        {
            get { return mIsDirty; }
        }
    }
}
