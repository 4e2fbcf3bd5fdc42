// Stand-in for CSLA.SmartDate (1.x-style CSLA), written from its callers: a date that may be empty,
// an empty date counting as the smallest (or, if so made, the largest) date; reads and writes
// database values (DBNull when empty) and text.
using System;

namespace CSLA
{
    [Serializable()]
    public struct SmartDate : IComparable
    {
        private DateTime mDate;
        private bool mEmptyIsMax;
        private string mFormat;

        public SmartDate(bool emptyIsMin)
        {
            mEmptyIsMax = !emptyIsMin;
            mFormat = null;
            mDate = emptyIsMin ? DateTime.MinValue : DateTime.MaxValue;
        }

        public SmartDate(DateTime value) : this(value, true) { }

        public SmartDate(DateTime value, bool emptyIsMin)
        {
            mEmptyIsMax = !emptyIsMin;
            mFormat = null;
            mDate = value;
        }

        public SmartDate(string value) : this(value, true) { }

        public SmartDate(string value, bool emptyIsMin)
        {
            mEmptyIsMax = !emptyIsMin;
            mFormat = null;
            mDate = DateTime.MinValue;
            Text = value;
        }

        private DateTime EmptyDate { get { return mEmptyIsMax ? DateTime.MaxValue : DateTime.MinValue; } }

        public bool EmptyIsMin { get { return !mEmptyIsMax; } }

        public bool IsEmpty { get { return mDate == EmptyDate; } }

        public DateTime Date
        {
            get { return mDate; }
            set { mDate = value; }
        }

        /// <summary>The format used for Text and ToString(); "g" when not set.</summary>
        public string FormatString
        {
            get { return mFormat ?? "g"; }
            set { mFormat = value; }
        }

        public string Text
        {
            get { return IsEmpty ? "" : mDate.ToString(FormatString); }
            set { mDate = StringToDate(value, EmptyIsMin); }
        }

        /// <summary>The value to write to the database: DBNull when empty.</summary>
        public object DBValue
        {
            get { return IsEmpty ? (object)DBNull.Value : mDate; }
            set
            {
                if (value == null || value is DBNull) mDate = EmptyDate;
                else if (value is SmartDate) mDate = ((SmartDate)value).IsEmpty ? EmptyDate : ((SmartDate)value).Date;
                else if (value is string) Text = (string)value;
                else mDate = Convert.ToDateTime(value);
            }
        }

        public override string ToString() { return Text; }

        public string ToString(string format)
        {
            return IsEmpty ? "" : mDate.ToString(format);
        }

        public SmartDate Add(TimeSpan value)
        {
            return IsEmpty ? this : new SmartDate(mDate.Add(value), EmptyIsMin);
        }

        public SmartDate Subtract(TimeSpan value)
        {
            return IsEmpty ? this : new SmartDate(mDate.Subtract(value), EmptyIsMin);
        }

        public int CompareTo(SmartDate value)
        {
            if (IsEmpty && value.IsEmpty) return 0;
            return mDate.CompareTo(value.mDate);
        }

        public int CompareTo(object value)
        {
            if (value is SmartDate) return CompareTo((SmartDate)value);
            if (value is DateTime) return mDate.CompareTo((DateTime)value);
            throw new ArgumentException("Value is not a SmartDate");
        }

        public override bool Equals(object obj)
        {
            if (obj is SmartDate)
            {
                SmartDate other = (SmartDate)obj;
                if (IsEmpty || other.IsEmpty) return IsEmpty && other.IsEmpty;
                return mDate.Equals(other.mDate);
            }
            if (obj is DateTime) return mDate.Equals((DateTime)obj);
            return false;
        }

        public override int GetHashCode() { return IsEmpty ? 0 : mDate.GetHashCode(); }

        public static bool operator ==(SmartDate a, SmartDate b) { return a.Equals(b); }
        public static bool operator !=(SmartDate a, SmartDate b) { return !a.Equals(b); }
        public static bool operator <(SmartDate a, SmartDate b) { return a.CompareTo(b) < 0; }
        public static bool operator >(SmartDate a, SmartDate b) { return a.CompareTo(b) > 0; }
        public static bool operator <=(SmartDate a, SmartDate b) { return a.CompareTo(b) <= 0; }
        public static bool operator >=(SmartDate a, SmartDate b) { return a.CompareTo(b) >= 0; }

        #region Static helpers

        /// <summary>Text to date: empty text gives the empty date; "." / "t" today, "+" tomorrow, "-" yesterday.</summary>
        public static DateTime StringToDate(string value, bool emptyIsMin)
        {
            if (string.IsNullOrEmpty(value) || value.Trim().Length == 0) return emptyIsMin ? DateTime.MinValue : DateTime.MaxValue;
            string v = value.Trim().ToLower();
            if (v == "." || v == "t") return DateTime.Today;
            if (v == "+") return DateTime.Today.AddDays(1);
            if (v == "-") return DateTime.Today.AddDays(-1);
            DateTime d;
            if (DateTime.TryParse(value, out d)) return d;
            throw new ArgumentException("String value can not be converted to a date");
        }

        public static DateTime StringToDate(string value)
        {
            return StringToDate(value, true);
        }

        public static string DateToString(DateTime value, string format, bool emptyIsMin)
        {
            if ((emptyIsMin && value == DateTime.MinValue) || (!emptyIsMin && value == DateTime.MaxValue)) return "";
            return value.ToString(format);
        }

        public static string DateToString(DateTime value, string format)
        {
            return DateToString(value, format, true);
        }

        #endregion
    }
}
