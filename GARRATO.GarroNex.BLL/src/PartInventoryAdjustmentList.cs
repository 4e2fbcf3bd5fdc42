/*
 * Loads a read-only, serializable list of part inventory adjustments for grids and reports. Each
 * row carries the adjustment's ID-backed adjustment number, its reason and its date. Every factory
 * packs its arguments into a private Criteria object and hands it to DataPortal.Fetch, which lands
 * in DataPortal_Fetch. That method builds the SELECT, runs it through DBUtil and fills InnerList.
 * Rows come either from an explicit set of IDs or from the grid filter in the criteria XML, and
 * both paths apply the XML's sort order. Once loaded, callers read rows by position or look up an
 * adjustment number by ID.
 */
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlTypes;

namespace GARRATO.GarroNex.BLL
{
    [Serializable]
    public class PartInventoryAdjustmentList : ReadOnlyCollectionBase
    {

        /// <summary>
        /// One grid row, filled only by DataPortal_Fetch in this class; the LT_ properties expose
        /// its fields read-only.
        /// </summary>
        [Serializable]
        public struct PartInventoryAdjustmentListInfo
        {

            internal GridNameValueCellItem mAdjustmentNumber;
            internal string mReasonForAdjustment;
            internal SmartDate mDateAdjusted;

            /// <summary>
            /// The button cell pairs the adjustment number column with aID, so the cell shows the
            /// number while its value is the adjustment's ID.
            /// </summary>
            [SqlColumnName("aPartInventoryAdjustment.AADJUSTMENTNUMBER", "aPartInventoryAdjustment.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.PartInventoryAdjustment)]
            public GridNameValueCellItem LT_PartInventoryAdjustment_Label_AdjustmentNumber
            {
                get { return mAdjustmentNumber; }
            }

            [Display(DisplayType.Text)]
            public string LT_PartInventoryAdjustment_Label_ReasonForAdjustment
            {
                get { return mReasonForAdjustment; }
            }

            [Display(DisplayType.DateTime)]
            public object LT_PartInventoryAdjustment_Label_DateAdjusted
            {
                // Typed object because it returns SmartDate.DBValue rather than a DateTime.
                get { return mDateAdjusted.DBValue; }
            }

            /// <summary>
            /// Two rows are equal when their adjustment number cells hold the same ID; reason and
            /// date are ignored.
            /// </summary>
            public bool Equals(PartInventoryAdjustmentListInfo obj)
            {
                return mAdjustmentNumber.Value.Equals(obj.mAdjustmentNumber.Value);
            }
        }

        public PartInventoryAdjustmentListInfo this[int Item]
        {
            get { return (PartInventoryAdjustmentListInfo)this.List[Item]; }
        }

        /// <summary>
        /// Carries fetch parameters across the DataPortal, hence Serializable. A null IDList
        /// selects the filter path, and a MaxRecords of zero or less means no row limit.
        /// </summary>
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

        //Sets up list in a constructor, do not allow external construction by others
        protected PartInventoryAdjustmentList()
        {
        }

        //allow access to the string as an indexer via the item ID as a key
        public string this[Guid ItemID]
        {
            get
            {
                // Linear scan matching on the cell's ID. It returns the shown adjustment number,
                // e.g. "1024", or "Missing: " plus the ID when no row has it.
                foreach (PartInventoryAdjustmentListInfo obj in List)
                {
                    if (obj.mAdjustmentNumber.Value == ItemID)
                        return obj.mAdjustmentNumber.Display;
                }
                return "Missing: " + ItemID.ToString();
            }
        }

        public bool Contains(PartInventoryAdjustmentListInfo obj)
        {
            foreach (PartInventoryAdjustmentListInfo existingObj in List)
            {
                if (existingObj.Equals(obj))
                    return true;
            }
            return false;
        }

        //Used for reports
        public static string ReportKey { get { return "PartInventoryAdjustmentList"; } }

        //this is the SUMMARY report, so the detailed report for this
        //object is the other report type
        public static string DetailedReportKey { get { return PartInventoryAdjustmentDetailedReportData.ReportKey; } }

        public static RootObjectTypes BaseObjectType { get { return RootObjectTypes.PartInventoryAdjustment; } }
        public string LocaleKey { get { return "UI.Go.Inventory.PartInventoryAdjustments"; } }

        //required for grid support

        public static Type ListRecordType { get { return typeof(PartInventoryAdjustmentListInfo); } }
        public static string IDField { get { return "LT_PartInventoryAdjustment_Label_AdjustmentNumber"; } }
        public static string IDFieldDetailed { get { return PartInventoryAdjustmentList.IDField; } }

        //used internally by report
        internal static PartInventoryAdjustmentList Get(string Filter, int MaxRecords, List<Guid> IDList)
        {
            return (PartInventoryAdjustmentList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }

        public static PartInventoryAdjustmentList GetList(string xmlCriteria)
        {
            return (PartInventoryAdjustmentList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }

        public static PartInventoryAdjustmentList GetListForSingleItem(Guid PartInventoryAdjustmentID)
        {

            return GetListFromIDList(new List<Guid> { PartInventoryAdjustmentID });
        }

        /// <summary>
        /// An empty ID list yields an empty collection without touching the database.
        /// </summary>
        public static PartInventoryAdjustmentList GetListFromIDList(List<Guid> IDList)
        {
            if (IDList.Count == 0)
                return new PartInventoryAdjustmentList();

            return (PartInventoryAdjustmentList)DataPortal.Fetch(new Criteria("", IDList, -1));
        }

        public static PartInventoryAdjustmentList GetEmptyList()
        {
            return new PartInventoryAdjustmentList();
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria criteria = (Criteria)Criteria;

            SafeDataReader dr = null;
            try
            {
                DBCommandWrapper dbCommand = null;

                // ~MAXRECS~ is a placeholder that is swapped below for a TOP clause or for
                // nothing.
                string sqlCommand = "SELECT ~MAXRECS~ aPartInventoryAdjustment.aID,"
                       + " aPartInventoryAdjustment.aDateAdjusted,"
                       + " aPartInventoryAdjustment.AADJUSTMENTNUMBER,"
                       + " aPartInventoryAdjustment.aReasonForAdjustment"
                       + " FROM aPartInventoryAdjustment "
                       + "";

                // MaxRecords 50 gives "SELECT TOP 50 aPartInventoryAdjustment.aID, ..."; for -1
                // the placeholder is simply removed.
                if (criteria.MaxRecords > 0)
                    sqlCommand = sqlCommand.Replace("~MAXRECS~", "TOP " + criteria.MaxRecords.ToString());
                else
                    sqlCommand = sqlCommand.Replace("~MAXRECS~", "");

                if (criteria.IDList != null)
                {
                    // Each ID is upper-cased and wrapped in braces and quotes. For two IDs the
                    // text becomes " WHERE (aPartInventoryAdjustment.aID in ('{id1}','{id2}')) "
                    // once the last comma is dropped.
                    System.Text.StringBuilder sb = new System.Text.StringBuilder();
                    sb.Append(" WHERE (aPartInventoryAdjustment.aID in (");
                    foreach (Guid id in criteria.IDList)
                    {
                        sb.Append("'");
                        sb.Append("{");
                        sb.Append(id.ToString().ToUpperInvariant());
                        sb.Append("}");
                        sb.Append("',");
                    }
                    // Drops the trailing comma left after the last ID.
                    sb.Length = sb.Length - 1;
                    sb.Append(")) ");

                    // The ID path applies no grid filter, only the sort order from the criteria
                    // XML.
                    dbCommand = DBUtil.DB.GetSqlStringCommandWrapper(
                                        sqlCommand + sb.ToString() + " " + AyaBizUtils.GetGridSortOrderColumns(criteria.CriteriaXML));
                }
                else
                {
                    // Without IDs, the grid filter built from the criteria XML follows the FROM
                    // clause, then the sort order.
                    dbCommand =
                        DBUtil.DB.GetSqlStringCommandWrapper(
                            sqlCommand + AyaBizUtils.GetGridColumnCriteria(criteria.CriteriaXML, true) + " " + AyaBizUtils.GetGridSortOrderColumns(criteria.CriteriaXML));
                }

                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(dbCommand));
                while (dr.Read())
                {
                    PartInventoryAdjustmentListInfo info;

                    info = new PartInventoryAdjustmentListInfo();

                    // The integer adjustment number becomes the display text, while aID becomes
                    // the cell value used by Equals and the Guid indexer.
                    info.mAdjustmentNumber = new GridNameValueCellItem(dr.GetGuid("aID"), dr.GetInt32("AADJUSTMENTNUMBER").ToString(), RootObjectTypes.PartInventoryAdjustment);
                    info.mReasonForAdjustment = dr.GetString("aReasonForAdjustment");
                    info.mDateAdjusted = DBUtil.ToLocal(dr.GetSmartDate("aDateAdjusted"));
                    InnerList.Add(info);
                }

            }

            finally
            {
                // Closes the reader even when a read throws; dr is still null if the command fails
                // before the reader is opened.
                if (dr != null)
                {
                    dr.Close();
                }
            }
        }

    }
}
