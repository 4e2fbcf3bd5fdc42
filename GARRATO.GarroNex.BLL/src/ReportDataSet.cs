using System;
using System.Data;
using System.Runtime.Serialization;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// The data set a report is run against: the report's data tables plus
    /// what the designer and the report engine need to show them
    /// </summary>
    [Serializable()]
    public class ReportDataSet : DataSet
    {
        private string mShowOnlyStartingWith = "";
        private string mDisplayName = "";
        [NonSerialized()]
        private LocalizedTextTable mLocaleTextTable;

        public ReportDataSet()
        {
        }

        protected ReportDataSet(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        /// <summary>
        /// Only the tables whose names start with this text are offered to the report designer
        /// </summary>
        public string ShowOnlyStartingWith
        {
            get { return mShowOnlyStartingWith; }
            set { mShowOnlyStartingWith = value ?? ""; }
        }

        /// <summary>
        /// The name the data source is shown under
        /// </summary>
        public string DisplayName
        {
            get { return mDisplayName; }
            set { mDisplayName = value ?? ""; }
        }

        /// <summary>
        /// The localized text the report's "LT:" captions are taken from
        /// </summary>
        public LocalizedTextTable LocaleTextTable
        {
            get { return mLocaleTextTable; }
            set { mLocaleTextTable = value; }
        }
    }
}
