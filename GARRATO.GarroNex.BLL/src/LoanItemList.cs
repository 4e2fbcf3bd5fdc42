/*
 * Loads a read-only, grid-ready list of loan items, each with its current loan dates, client,
 * service number, region, custom text and rental rates. The factory methods wrap their inputs in a
 * Criteria object and hand it to DataPortal.Fetch, which runs DataPortal_Fetch. That method builds
 * one of two SQL statements: an ID-list query, or a filtered query driven by the grid criteria XML
 * with an optional TOP limit and a region filter. Each result row becomes a LoanItemListInfo
 * struct, whose attributed properties tell the grid how to show and sort each column.
 */
using System;
using CSLA;
using CSLA.Data;
using System.Collections;
using GARRATO.Data;
using System.Data;
using System.Data.SqlClient;
using System.Text;

namespace GARRATO.GarroNex.BLL
{
/// <summary>
/// Summary description for LoanItemList.
/// </summary>
    [Serializable()]
    public class LoanItemList : ReadOnlyCollectionBase
    {
        /// <summary>
        /// Static descriptors that can be read without an instance; IDField and IDFieldDetailed
        /// both name the row property that carries the loan item's name and ID.
        /// </summary>
        public static string ReportKey { get { return "LoanItemList"; } }
        public static string DetailedReportKey { get { return ""; } }
        public static RootObjectTypes BaseObjectType { get { return RootObjectTypes.LoanItem; } }
        public string LocaleKey { get { return "LoanItem.Label.List"; } }

        /// <summary>
        /// Exposes the row struct type, whose attributed properties describe the list's columns.
        /// </summary>
        public static Type ListRecordType { get { return typeof(LoanItemListInfo); } }
        public static string IDField { get { return "LT_LoanItem_Label_Name"; } }
        public static string IDFieldDetailed { get { return "LT_LoanItem_Label_Name"; } }


        #region List and struct

        /// <summary>
        /// Positional indexer that casts the stored struct back out of the CSLA inner list; an
        /// index outside the list throws.
        /// </summary>
        public LoanItemListInfo this[int Item] { get { return (LoanItemListInfo)List[Item]; } }

        /// <summary>
        /// Scans every row and matches the GUID against mName.Value, which holds the loan item ID.
        /// It never throws for an absent ID; it returns "Missing: " followed by the GUID text
        /// instead.
        /// </summary>
        public string this[System.Guid ItemID]
        {
            get
            {
                foreach (LoanItemListInfo e in this.List)
                    if (e.mName.Value == ItemID)
                        return e.mName.Display;
                return "Missing: " + ItemID.ToString();
            }
        }

        /// <summary>
        /// Linear scan using the struct's Equals, which compares only loan item IDs, so a row with
        /// the same ID but different column values still counts as contained.
        /// </summary>
        public bool Contains(LoanItemListInfo obj)
        {
            foreach (LoanItemListInfo e in this.List)
                if (e.Equals(obj))
                    return true;
            return false;
        }

        /// <summary>
        /// Protected so instances come only from the factory methods or from DataPortal, which
        /// fills them through DataPortal_Fetch.
        /// </summary>
        protected LoanItemList() { }

        [Serializable()]
        public struct LoanItemListInfo
        {
            internal bool mActive;
            internal GridNameValueCellItem mName;
            internal GridNameValueCellItem mSerial;

            internal GridNameValueCellItem mClient;
            internal GridNameValueCellItem mCurrentWorkorderItemLoan;
            /// <summary>
            /// Both dates have already been converted to local time by DBUtil.ToLocal when the row
            /// was read.
            /// </summary>
            internal SmartDate mDueDate;
            internal SmartDate mOutDate;
            internal GridNameValueCellItem mRegion;
            internal string mCustom1;
            internal string mCustom2;
            internal string mCustom3;
            internal string mCustom4;
            internal string mCustom5;
            internal string mCustom6;
            internal string mCustom7;
            internal string mCustom8;
            internal string mCustom9;
            internal string mCustom0;
            internal decimal mRateHour;
            internal decimal mRateHalfDay;
            internal decimal mRateDay;
            internal decimal mRateWeek;
            internal decimal mRateMonth;
            internal decimal mRateYear;


            /// <summary>
            /// SqlColumnName pairs the displayed column with the ID column that backs it, and the
            /// Display attribute renders the cell as a button tied to a client object.
            /// </summary>
            [SqlColumnName("aClient.aName", "aClient.aID"),
            Display(DisplayType.Button, RootObjectType = RootObjectTypes.Client)]
            public GridNameValueCellItem LT_O_Client { get { return mClient; } }

            /// <summary>
            /// Shows the service number; the value behind it is the loan item's current workorder
            /// item loan ID.
            /// </summary>
            [SqlColumnName("aWorkorderService.aServiceNumber", "aLoanItem.aCurrentWorkorderItemLoan"),
            Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderService)]
            public GridNameValueCellItem LT_O_WorkorderItemLoan { get { return mCurrentWorkorderItemLoan; } }


            /// <summary>
            /// Returns the SmartDate's DBValue as object rather than a DateTime, so an empty date
            /// comes out as a database-style null instead of a date value.
            /// </summary>
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderItemLoan_Label_OutDate { get { return mOutDate.DBValue; } }

            [Display(DisplayType.DateTime)]
            public object LT_WorkorderItemLoan_Label_DueDate { get { return mDueDate.DBValue; } }

            /// <summary>
            /// Has no SqlColumnName attribute, unlike the name, serial, client and region columns.
            /// </summary>
            [Display(DisplayType.TrueFalse)]
            public bool LT_LoanItem_Label_Active { get { return mActive; } }



            /// <summary>
            /// The name cell's value is the loan item ID; the Guid indexer and Equals both rely on
            /// it.
            /// </summary>
            [SqlColumnName("aLoanItem.aName", "aLoanItem.aID"),
            Display(DisplayType.Button, RootObjectType = RootObjectTypes.LoanItem)]
            public GridNameValueCellItem LT_LoanItem_Label_Name { get { return mName; } }


            /// <summary>
            /// Backed by the same loan item ID as the name column, so both buttons lead to the same
            /// item.
            /// </summary>
            [SqlColumnName("aLoanItem.aSerial", "aLoanItem.aID"),
            Display(DisplayType.Button, RootObjectType = RootObjectTypes.LoanItem)]
            public GridNameValueCellItem LT_LoanItem_Label_Serial { get { return mSerial; } }

           





            [SqlColumnName("aRegion.aName", "aRegion.aID"),
            Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region)]
            public GridNameValueCellItem LT_O_Region { get { return mRegion; } }

            [Display(DisplayType.Text), SqlColumnName("grid")] //We need a special placeholder value for sorting or it won't make the link between field and db column
            public string LT_Unit_Label_Custom1 { get { return mCustom1; } }

            [Display(DisplayType.Text), SqlColumnName("grid")] //We need a special placeholder value for sorting or it won't make the link between field and db column
            public string LT_Unit_Label_Custom2 { get { return mCustom2; } }

            [Display(DisplayType.Text), SqlColumnName("grid")] //We need a special placeholder value for sorting or it won't make the link between field and db column
            public string LT_Unit_Label_Custom3 { get { return mCustom3; } }

            [Display(DisplayType.Text), SqlColumnName("grid")] //We need a special placeholder value for sorting or it won't make the link between field and db column
            public string LT_Unit_Label_Custom4 { get { return mCustom4; } }

            [Display(DisplayType.Text), SqlColumnName("grid")] //We need a special placeholder value for sorting or it won't make the link between field and db column
            public string LT_Unit_Label_Custom5 { get { return mCustom5; } }

            [Display(DisplayType.Text), SqlColumnName("grid")] //We need a special placeholder value for sorting or it won't make the link between field and db column
            public string LT_Unit_Label_Custom6 { get { return mCustom6; } }

            [Display(DisplayType.Text), SqlColumnName("grid")] //We need a special placeholder value for sorting or it won't make the link between field and db column
            public string LT_Unit_Label_Custom7 { get { return mCustom7; } }

            [Display(DisplayType.Text), SqlColumnName("grid")] //We need a special placeholder value for sorting or it won't make the link between field and db column
            public string LT_Unit_Label_Custom8 { get { return mCustom8; } }

            [Display(DisplayType.Text), SqlColumnName("grid")] //We need a special placeholder value for sorting or it won't make the link between field and db column
            public string LT_Unit_Label_Custom9 { get { return mCustom9; } }

            [Display(DisplayType.Text), SqlColumnName("grid")] //We need a special placeholder value for sorting or it won't make the link between field and db column
            public string LT_Unit_Label_Custom0 { get { return mCustom0; } }

            /// <summary>
            /// The six rate columns are displayed as currency and carry no SqlColumnName attribute.
            /// </summary>
            [Display(DisplayType.Currency)]
            public decimal LT_LoanItem_Label_RateHour { get { return mRateHour; } }
            [Display(DisplayType.Currency)]
            public decimal LT_LoanItem_Label_RateHalfDay { get { return mRateHalfDay; } }
            [Display(DisplayType.Currency)]
            public decimal LT_LoanItem_Label_RateDay { get { return mRateDay; } }
            [Display(DisplayType.Currency)]
            public decimal LT_LoanItem_Label_RateWeek { get { return mRateWeek; } }
            [Display(DisplayType.Currency)]
            public decimal LT_LoanItem_Label_RateMonth { get { return mRateMonth; } }
            [Display(DisplayType.Currency)]
            public decimal LT_LoanItem_Label_RateYear { get { return mRateYear; } }

            /// <summary>
            /// Equality rests only on the loan item ID. This is an overload, not an override of
            /// Object.Equals, so comparisons made through object use default struct equality.
            /// </summary>
            public bool Equals(LoanItemListInfo obj)
            {
                return mName.Value.Equals(obj.mName.Value);
            }

        }

        #endregion

        #region Critiera
        /// <summary>
        /// Selects the fetch mode: a non-null IDList picks the ID query and ignores MaxRecords;
        /// otherwise CriteriaXML and MaxRecords drive the filtered query.
        /// </summary>
        [Serializable()]
        class Criteria
        {
            public System.Collections.Generic.List<System.Guid> IDList;
            public string CriteriaXML;
            public int MaxRecords;
            public Criteria(string _CriteriaXML, System.Collections.Generic.List<Guid> _IDList, int _MaxRecords)
            {
                CriteriaXML = _CriteriaXML;
                IDList = _IDList;
                MaxRecords = _MaxRecords;
            }
        }
        #endregion

        #region Factory Methods
        /// <summary>
        /// Passes all three inputs through; if IDList is not null, the ID query runs and both
        /// Filter and MaxRecords apply only as the sort order and are otherwise unused.
        /// </summary>
        internal static LoanItemList Get(string Filter, int MaxRecords, System.Collections.Generic.List<Guid> IDList)
        {
            return (LoanItemList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }

        public static LoanItemList GetList(string xmlCriteria)
        {
            // A null IDList selects the filtered query, and -1 means no TOP clause is added.
            return (LoanItemList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }

        public static LoanItemList GetListForSingleItem(System.Guid LoanItemID)
        {
            // Wraps the single ID in a one-element list so it follows the ID-list path.
            return LoanItemList.GetListFromIDList(new System.Collections.Generic.List<Guid>(new Guid[] { LoanItemID }));
        }
        public static LoanItemList GetListFromIDList(System.Collections.Generic.List<Guid> IDList)
        {
            // An empty list must stop here. The fetch would otherwise trim the opening bracket
            // instead of a comma and produce "in ))", which is not valid SQL.
            if (IDList.Count == 0) { return new LoanItemList(); }
            // Empty criteria XML and -1 records; on the ID path, only the sort order is taken from
            // the XML.
            return (LoanItemList)DataPortal.Fetch(new Criteria("", IDList, -1));
        }

        public static LoanItemList GetEmptyList()
        {
            return new LoanItemList();
        }

        #endregion

        #region Data Access

        /// <summary>
        /// Loads all LoanItems.
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            // The parameter shadows the nested Criteria class name; the cast succeeds only for the
            // Criteria built by this class's factory methods.
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                string strSELECT = "";
                // The ID query and the filtered query share their column list and joins but differ
                // in limiting, filtering and region handling.
                if (crit.IDList != null)
                {
                    System.Text.StringBuilder sbWHERE = new System.Text.StringBuilder();
                    // Builds the IN list with each GUID quoted, braced and upper-cased; two IDs X
                    // and Y give " WHERE (aLoanItem.aID in ('{X}','{Y}')) ".
                    sbWHERE.Append(" WHERE (aLoanItem.aID in (");
                    foreach (Guid g in crit.IDList)
                    {
                        sbWHERE.Append("'");
                        sbWHERE.Append("{");
                        sbWHERE.Append(g.ToString().ToUpperInvariant()); //new ADO is picky now apparently and fails unless UC
                        sbWHERE.Append("}");
                        sbWHERE.Append("',");
                    }
                    // Removes the comma left after the last quoted GUID before the closing
                    // brackets are added.
                    sbWHERE.Length = sbWHERE.Length - 1;
                    sbWHERE.Append(")) ");

                    // All joins are left outer, so loan items with no current loan still appear,
                    // and their workorder, client and service columns come back null.
                    strSELECT = "SELECT aLoanItem.aID AS ALOANITEMID, " +
                        "aLoanItem.aName AS ALOANITEMNAME,  " +
                        "aLoanItem.AACTIVE,  " +
                        "aLoanItem.aSerial,  " +
                        "aWorkorderItemLoan.aOutDate,  " +
                        "aLoanItem.aCurrentWorkorderItemLoan,   " +
                        "aWorkorderItemLoan.aDueDate,  " +
                        "aClient.aID AS ACLIENTID,  " +
                        "aClient.aName AS ACLIENTNAME,  " +
                        "aWorkorderService.aServiceNumber,   " +
                        "aLoanItem.aRegionID, " +
                        "aRegion.aName AS aRegionName,  " +
                        "aLoanItem.aCustom1,   " +
                        "aLoanItem.aCustom2, " +
                        "aLoanItem.aCustom3,   " +
                        "aLoanItem.aCustom4,   " +
                        "aLoanItem.aCustom5, " +
                        "aLoanItem.aCustom6,  " +
                        "aLoanItem.aCustom7, " +
                        "aLoanItem.aCustom8,  " +
                        "aLoanItem.aCustom9,  " +
                        "aLoanItem.aCustom0, " +
                        " aLoanItem.aRateHour,aLoanItem.aRateHalfDay,aLoanItem.aRateDay,aLoanItem.aRateWeek,aLoanItem.aRateMonth,aLoanItem.aRateYear FROM  ALOANITEM " +
                        " LEFT OUTER JOIN AWORKORDERITEMLOAN ON (ALOANITEM.ACURRENTWORKORDERITEMLOAN=AWORKORDERITEMLOAN.AID) " +
                        " LEFT OUTER JOIN AWORKORDERITEM ON (AWORKORDERITEMLOAN.AWORKORDERITEMID=AWORKORDERITEM.AID) " +
                        " LEFT OUTER JOIN AWORKORDER ON (AWORKORDERITEM.AWORKORDERID=AWORKORDER.AID) " +
                        " LEFT OUTER JOIN AWORKORDERSERVICE ON (AWORKORDER.AID=AWORKORDERSERVICE.AWORKORDERID) " +
                        " LEFT OUTER JOIN ACLIENT ON (AWORKORDER.ACLIENTID=ACLIENT.AID) " +
                        " LEFT OUTER JOIN aRegion ON ALOANITEM.aRegionID = aRegion.aID ";



                    // The ID path appends only the sort order from the criteria XML; it adds no
                    // grid column filter and no region filter.
                    dr = DBUtil.GetReaderFromSQLString(strSELECT + sbWHERE.ToString() + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML));

                }
                else
                {
                    // ~MAXRECS~ is a token that is replaced below. The grid column criteria from
                    // the XML are appended after the joins, followed by the sort order.
                    strSELECT = "SELECT ~MAXRECS~ " +
                            "aLoanItem.aID AS ALOANITEMID, " +
                            "aLoanItem.aName AS ALOANITEMNAME,  " +
                            "aLoanItem.AACTIVE,  " +
                            "aLoanItem.aSerial,  " +
                            "aWorkorderItemLoan.aOutDate,  " +
                            "aLoanItem.aCurrentWorkorderItemLoan,   " +
                            "aWorkorderItemLoan.aDueDate,  " +
                            "aClient.aID AS ACLIENTID,  " +
                            "aClient.aName AS ACLIENTNAME,  " +
                            "aWorkorderService.aServiceNumber,   " +
                            "aLoanItem.aRegionID, " +
                            "aRegion.aName AS aRegionName,  " +
                            "aLoanItem.aCustom1,   " +
                            "aLoanItem.aCustom2, " +
                            "aLoanItem.aCustom3,   " +
                            "aLoanItem.aCustom4,   " +
                            "aLoanItem.aCustom5, " +
                            "aLoanItem.aCustom6,  " +
                            "aLoanItem.aCustom7, " +
                            "aLoanItem.aCustom8,  " +
                            "aLoanItem.aCustom9,  " +
                            "aLoanItem.aCustom0, " +
                             " aLoanItem.aRateHour,aLoanItem.aRateHalfDay,aLoanItem.aRateDay,aLoanItem.aRateWeek,aLoanItem.aRateMonth,aLoanItem.aRateYear FROM  ALOANITEM " +
                            " LEFT OUTER JOIN AWORKORDERITEMLOAN ON (ALOANITEM.ACURRENTWORKORDERITEMLOAN=AWORKORDERITEMLOAN.AID) " +
                            " LEFT OUTER JOIN AWORKORDERITEM ON (AWORKORDERITEMLOAN.AWORKORDERITEMID=AWORKORDERITEM.AID) " +
                            " LEFT OUTER JOIN AWORKORDER ON (AWORKORDERITEM.AWORKORDERID=AWORKORDER.AID) " +
                            " LEFT OUTER JOIN AWORKORDERSERVICE ON (AWORKORDER.AID=AWORKORDERSERVICE.AWORKORDERID) " +
                            " LEFT OUTER JOIN ACLIENT ON (AWORKORDER.ACLIENTID=ACLIENT.AID) " +
                            " LEFT OUTER JOIN aRegion ON ALOANITEM.aRegionID = aRegion.aID " +
                        AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, true) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML);

                    // limit records if requested
                    if (crit.MaxRecords > 0)
                    {
                        // With MaxRecords 50 the statement starts "SELECT TOP 50 aLoanItem.aID
                        // ...".
                        strSELECT = strSELECT.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
                    }
                    else
                    {
                        // Zero or negative, such as the -1 sent by GetList, removes the token, so
                        // every matching row is returned.
                        strSELECT = strSELECT.Replace("~MAXRECS~", "");
                    }
                    // The region filter is applied on the aLoanItem table only on this path, after
                    // the TOP and WHERE text is already in place.
                    dr = DBUtil.GetReaderFromSQLString(DBUtil.AddRegionFilter(strSELECT, "aLoanItem", ""));
                }

                // The column names read here must match the aliases in both SELECT statements,
                // such as ALOANITEMID, ACLIENTNAME and aRegionName.
                while (dr.Read())
                {
                    LoanItemListInfo e = new LoanItemListInfo();
                    e.mActive = dr.GetBoolean("AACTIVE");
                    // Client, date and service columns may be null from the outer joins;
                    // SafeDataReader returns empty values for them instead of throwing.
                    e.mClient = new GridNameValueCellItem(dr.GetGuid("ACLIENTID"), dr.GetString("ACLIENTNAME"), RootObjectTypes.Client);
                    e.mDueDate = DBUtil.ToLocal(dr.GetSmartDate("aDueDate"));
                    e.mOutDate = DBUtil.ToLocal(dr.GetSmartDate("aOutDate"));
                    e.mName = new GridNameValueCellItem(dr.GetGuid("ALOANITEMID"), dr.GetString("ALOANITEMNAME"), RootObjectTypes.LoanItem);
                    e.mSerial = new GridNameValueCellItem(dr.GetGuid("ALOANITEMID"), dr.GetString("aSerial"), RootObjectTypes.LoanItem);
                    e.mRegion = new GridNameValueCellItem(dr.GetGuid("aRegionID"), dr.GetString("aRegionName"), RootObjectTypes.Region);
                    // A service number of 0, which is also what a null column reads as, is shown
                    // as a blank cell rather than "0".
                    e.mCurrentWorkorderItemLoan = new GridNameValueCellItem(dr.GetGuid("aCurrentWorkorderItemLoan"), dr.GetInt32("aServiceNumber") == 0 ? "" : dr.GetInt32("aServiceNumber").ToString(), RootObjectTypes.WorkorderItemLoan);
                    // All ten custom text fields are read from columns of the same name; the grid
                    // properties expose them as LT_Unit_Label_Custom0 to 9.
                    e.mCustom0 = dr.GetString("aCustom0");
                    e.mCustom1 = dr.GetString("aCustom1");
                    e.mCustom2 = dr.GetString("aCustom2");
                    e.mCustom3 = dr.GetString("aCustom3");
                    e.mCustom4 = dr.GetString("aCustom4");
                    e.mCustom5 = dr.GetString("aCustom5");
                    e.mCustom6 = dr.GetString("aCustom6");
                    e.mCustom7 = dr.GetString("aCustom7");
                    e.mCustom8 = dr.GetString("aCustom8");
                    e.mCustom9 = dr.GetString("aCustom9");
                    e.mRateHour = dr.GetDecimal("aRateHour");
                    e.mRateHalfDay = dr.GetDecimal("aRateHalfDay");
                    e.mRateDay = dr.GetDecimal("aRateDay");
                    e.mRateWeek = dr.GetDecimal("aRateWeek");
                    e.mRateMonth = dr.GetDecimal("aRateMonth");
                    e.mRateYear = dr.GetDecimal("aRateYear");

                    // Rows are added to InnerList directly because the collection is read-only to
                    // callers.
                    base.InnerList.Add(e);
                }
            }
            finally
            {
                // The reader is closed even if building a row throws.
                if (dr != null)
                    dr.Close();
            }
        }

        #endregion
    }
}
