/*
 * Keeps one resource's activities in day-sized slots, with one AppointmentsSubsetCollection per
 * day counted from the owning schedule matrix's MinDate. Slots start null and are read or filled
 * by integer day index. The date indexer turns a date into that same day offset using the shared
 * matrix's MinDate. Clear empties each slot's collection before dropping it.
 */
using Infragistics.WebUI.Shared;

namespace Infragistics.WebUI.WebSchedule
{
    internal class ResourceMatrix
    {
        public ResourceMatrix (ScheduleMatrix scheduleMatrix, string key, int size)
        {			
            this.scheduleMatrix = scheduleMatrix;
            this.resourceKey = key;
            // The array has a fixed length of one slot per day, so a size of 7 gives indexes 0 to
            // 6.
            this.list = new AppointmentsSubsetCollection[size];
        }


        public string ResourceKey 
        {
            get 
            {
                return this.resourceKey;
            }
            set 
            {
                this.resourceKey = value;
            }
        }

        public AppointmentsSubsetCollection this[int index] 
        {
            get 
            {
                // Out-of-range reads return null instead of throwing, so a -1 index from
                // DateToIndex reads as an empty day.
                if (index < 0 || index >= list.Length || index > list.GetLength(0))
                    return null;

                return this.list[index];
            }
            set 
            {
                // Out-of-range writes are silently ignored.
                if (index < 0 || index >= list.Length || index > list.GetLength(0))
                    return;

                this.list[index] = value;
            }
        }

        public AppointmentsSubsetCollection this[SmartDate date] 
        {
            get 
            {
                //the min-date will come with a time.
                //and we have to strip it out.
                date = date.AddHours(0 - date.Hour);

                //Since date specifies year, month, and day
                //we wont include the min time in this calculation.
                //We should NEVER come in with a date with a time here.
                int index = (date - this.scheduleMatrix.MinDate).Days;

                // Dates before MinDate or past the last slot yield null.
                if (index < 0 || index > list.GetLength(0)-1 )
                    return null;

                if (list[index] != null) 
                    return list[index] ;

                return null;
            }
        }

        public void Clear ()
        {
            int arrayLength = this.list.Length;

            for (int i=0; i<arrayLength; i++) 
            {
                AppointmentsSubsetCollection activities = list[i];
                if (activities != null) 
                    activities.Clear();

                list[i] = null;
            }
        }

        #region Private Vars

        AppointmentsSubsetCollection[] list;
        string resourceKey;
        ScheduleMatrix scheduleMatrix;

        #endregion // Private Vars
    }
}
