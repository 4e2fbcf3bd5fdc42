/*
 * Loads a read-only grid list of stored reports through the CSLA data portal. Both factory methods
 * pack their arguments into a Criteria object. DataPortal_Fetch then queries aReport, either for
 * an explicit set of IDs or by grid filter criteria with an optional row limit, and turns each row
 * into a ReportListInfo. Creator and modifier names are resolved from a user pick list loaded once
 * per fetch. The static properties are fixed values describing the list, and IDField names
 * ReportListInfo's report column property.
 */
using System;
using System.Collections.Generic;
using System.Text;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Read-only grid list of the stored reports
    /// </summary>
    [Serializable()]
    public class ReportList : ReadOnlyCollectionBase
    {
        public ReportListInfo this[int Item]
        {
            get { return (ReportListInfo)List[Item]; }
        }

        protected ReportList()
        {
        }

        /// <summary>
        /// Passing an ID list makes the fetch select exactly those reports and ignore the filter
        /// and the limit; only the sort order is taken from the criteria XML.
        /// </summary>
        internal static ReportList Get(string Filter, int MaxRecords, List<Guid> IDList)
        {
            return (ReportList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }

        public static ReportList GetList(string xmlCriteria)
        {
            // No ID list and a limit of -1, so the grid filter applies and every matching row is
            // returned.
            return (ReportList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }

        public static string ReportKey { get { return "ReportList"; } }
        public static string DetailedReportKey { get { return ""; } }
        public static RootObjectTypes BaseObjectType { get { return RootObjectTypes.Report; } }
        public string LocaleKey { get { return "O.Report"; } }
        public static Type ListRecordType { get { return typeof(ReportListInfo); } }
        public static string IDField { get { return "LT_O_Report"; } }
        public static string IDFieldDetailed { get { return IDField; } }

        /// <summary>
        /// One grid row. Each property carries its display type and the aReport column it maps to,
        /// and the fields are internal so only code in this assembly, such as the fetch below,
        /// fills them.
        /// </summary>
        [Serializable()]
        public struct ReportListInfo
        {
            internal GridNameValueCellItem mReport;
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Report)]
            [SqlColumnName("aReport.aName", "aReport.aID")]
            public GridNameValueCellItem LT_O_Report { get { return mReport; } }

            internal string mReportKey;
            [Display(DisplayType.Text)]
            [SqlColumnName("aReport.aReportKey")]
            public string LT_Report_Label_ReportKey { get { return mReportKey; } }

            internal bool mActive;
            [Display(DisplayType.TrueFalse)]
            [SqlColumnName("aReport.AACTIVE")]
            public bool LT_Common_Label_Active { get { return mActive; } }

            internal CSLA.SmartDate mCreated;
            /// <summary>
            /// Dates are exposed as the SmartDate's DBValue, so an empty date reaches the grid as
            /// DBNull rather than as a date.
            /// </summary>
            [Display(DisplayType.DateTime)]
            [SqlColumnName("aReport.aCreated")]
            public object LT_Common_Label_Created { get { return mCreated.DBValue; } }

            internal CSLA.SmartDate mModified;
            [Display(DisplayType.DateTime)]
            [SqlColumnName("aReport.aModified")]
            public object LT_Common_Label_Modified { get { return mModified.DBValue; } }

            internal GridNameValueCellItem mCreator;
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.User)]
            [SqlColumnName("aReport.aCreator", "aReport.aCreator")]
            public GridNameValueCellItem LT_Common_Label_Creator { get { return mCreator; } }

            internal GridNameValueCellItem mModifier;
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.User)]
            [SqlColumnName("aReport.aModifier", "aReport.aModifier")]
            public GridNameValueCellItem LT_Common_Label_Modifier { get { return mModifier; } }

            /// <summary>
            /// Two rows are equal when their report cells hold the same Value; the key, active
            /// flag, dates and users are ignored.
            /// </summary>
            public bool Equals(ReportListInfo obj)
            {
                return this.mReport.Value.Equals(obj.mReport.Value);
            }
        }

        [Serializable()]
        private class Criteria
        {
            public List<Guid> IDList;
            public string CriteriaXML;
            public int MaxRecords;
            public Criteria(string _CriteriaXML, List<Guid> _IDList, int _MaxRecords)
            {
                CriteriaXML = _CriteriaXML;
                IDList = _IDList;
                MaxRecords = _MaxRecords;
            }
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            // The user pick list is loaded before the query, so each row's creator and modifier
            // IDs can be turned into names through its indexer without another query per row.
            UserPickList users = UserPickList.GetList(false);
            Criteria crit = (Criteria)Criteria;
            const string fields = "aID, aCreated, aModified, aCreator, aModifier, AACTIVE, aName, aReportKey";
            SafeDataReader dr = null;
            try
            {
                if (crit.IDList != null)
                {
                    StringBuilder whereFilter = new StringBuilder();
                    whereFilter.Append(" WHERE aReport.aID in (");
                    // Each ID is written as an upper-case, braced, quoted literal followed by a
                    // comma, e.g. two IDs give in ('{AB..}','{CD..}') once the list is closed.
                    foreach (Guid g in crit.IDList)
                    {
                        whereFilter.Append("'{");
                        whereFilter.Append(g.ToString().ToUpperInvariant());
                        whereFilter.Append("}',");
                    }
                    // Drops the comma left after the last ID before the list is closed.
                    whereFilter.Length--;
                    whereFilter.Append(") ");
                    dr = DBUtil.GetReaderFromSQLString("SELECT " + fields + " FROM aReport " + whereFilter.ToString() + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML));
                }
                else
                {
                    string q = "SELECT ~MAXRECS~ " + fields + " FROM aReport " + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, true) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML);
                    // The ~MAXRECS~ placeholder becomes TOP n when a positive limit is given, e.g.
                    // 50 gives SELECT TOP 50 aID, ..., and is removed otherwise, so 0 or -1 means
                    // no limit.
                    q = q.Replace("~MAXRECS~", crit.MaxRecords > 0 ? "TOP " + crit.MaxRecords.ToString() : "");
                    dr = DBUtil.GetReaderFromSQLString(q);
                }

                while (dr.Read())
                {
                    ReportListInfo info = new ReportListInfo();
                    info.mReport = new GridNameValueCellItem(dr.GetGuid("aID"), dr.GetString("aName"), RootObjectTypes.Report);
                    info.mReportKey = dr.GetString("aReportKey");
                    info.mActive = dr.GetBoolean("AACTIVE");
                    // Stored timestamps pass through DBUtil.ToLocal before they are kept.
                    info.mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                    info.mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                    info.mCreator = new GridNameValueCellItem(dr.GetGuid("aCreator"), users[dr.GetGuid("aCreator")], RootObjectTypes.User);
                    info.mModifier = new GridNameValueCellItem(dr.GetGuid("aModifier"), users[dr.GetGuid("aModifier")], RootObjectTypes.User);
                    InnerList.Add(info);
                }
            }
            finally
            {
                // The reader is closed here whether the query and row reads succeeded or threw.
                if (dr != null)
                    dr.Close();
            }
        }
    }
}
