/*
 * Fetches the reports whose report key matches a summary key or a detailed key, sorted by name, as
 * a read-only list of ID, name, active flag and summary marker. GetList packs the keys into a
 * Criteria and turns null keys into empty text. DataPortal_Fetch then runs one parameterized query
 * and fills the list. The Guid indexer looks up a name by ID within the loaded rows.
 */
using System;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Pick list of the stored reports for a summary (list) report key and a detailed report key
    /// </summary>
    [Serializable()]
    public class ReportPickList : ReadOnlyCollectionBase
    {
        [Serializable()]
        public struct ReportPickListInfo
        {
            internal Guid mID;
            internal string mName;
            internal bool mActive;
            internal bool mIsSummary;

            public Guid ID { get { return mID; } }
            public string Name { get { return mName; } }
            public bool Active { get { return mActive; } }
            /// <summary>
            /// True for a report of the summary (list) key, false for a detailed one
            /// </summary>
            public bool IsSummary { get { return mIsSummary; } }

            public bool Equals(ReportPickListInfo obj)
            {
                return this.ID.Equals(obj.ID);
            }
        }

        [Serializable()]
        private class Criteria
        {
            public string SummaryKey;
            public string DetailedKey;
            public bool IncludeSummary;
            public Criteria(string _SummaryKey, string _DetailedKey, bool _IncludeSummary)
            {
                SummaryKey = _SummaryKey;
                DetailedKey = _DetailedKey;
                IncludeSummary = _IncludeSummary;
            }
        }

        protected ReportPickList()
        {
        }

        public ReportPickListInfo this[int Item] { get { return (ReportPickListInfo)List[Item]; } }

        /// <summary>
        /// Linear search over the loaded rows; an ID not in the list yields an empty name rather
        /// than an exception.
        /// </summary>
        public string this[Guid ItemID]
        {
            get
            {
                foreach (ReportPickListInfo i in List)
                    if (i.mID == ItemID) return i.mName;
                return "";
            }
        }

        /// <summary>
        /// The reports of the detailed key, and with IncludeSummary also those of the summary key
        /// </summary>
        public static ReportPickList GetList(string SummaryReportKey, string DetailedReportKey, bool IncludeSummary)
        {
            return (ReportPickList)DataPortal.Fetch(new Criteria(SummaryReportKey ?? "", DetailedReportKey ?? "", IncludeSummary));
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            GARRATO.Data.DBCommandWrapper cmd = DBUtil.DB.GetSqlStringCommandWrapper(
                "SELECT aID, aName, AACTIVE, aReportKey FROM aReport WHERE (aReportKey = @SummaryKey) OR (aReportKey = @DetailedKey) ORDER BY aName");
            // Without IncludeSummary both parameters carry the detailed key, so the OR matches
            // only detailed reports and the summary key never reaches the query.
            cmd.AddInParameter("@SummaryKey", System.Data.DbType.String, crit.IncludeSummary ? crit.SummaryKey : crit.DetailedKey);
            cmd.AddInParameter("@DetailedKey", System.Data.DbType.String, crit.DetailedKey);
            using (SafeDataReader dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd)))
            {
                while (dr.Read())
                {
                    ReportPickListInfo i = new ReportPickListInfo();
                    i.mID = dr.GetGuid("aID");
                    i.mName = dr.GetString("aName");
                    i.mActive = dr.GetBoolean("AACTIVE");
                    // A row counts as summary only when a summary key was given and its aReportKey
                    // equals it; with an empty summary key no row is marked.
                    i.mIsSummary = crit.SummaryKey != "" && dr.GetString("aReportKey") == crit.SummaryKey;
                    InnerList.Add(i);
                }
            }
        }
    }
}
