/*
 * Builds a read-only, grid-ready list of workorder part requests. Each row joins the request with
 * its part, the part's manufacturer and wholesaler, the warehouse, any purchase order and its
 * vendor, and the workorder. The factory methods wrap their arguments in a Criteria object and
 * hand it to DataPortal.Fetch, which calls DataPortal_Fetch to build one SQL statement and turn
 * each returned row into a WorkorderItemPartRequestListInfo record. Rows are selected either by an
 * explicit list of request IDs or by grid criteria XML with an optional row cap. The static key
 * and type properties describe the list to the reporting and grid layers.
 */
using System;
using System.Collections.Generic;
using System.Text;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// readonly list of WorkorderItemPartRequests used for reports, grids, calendar
    /// </summary>
    [Serializable()]
    public class WorkorderItemPartRequestList : ReadOnlyCollectionBase
    {
        /// <summary>
        /// Formatter for the current user's language, obtained once when the list is constructed.
        /// </summary>
        private RelativeTimeFormatter rtfm;
        #region Business Properties and Methods

        /// <summary>
        /// One grid row. Its fields are filled only by DataPortal_Fetch, and the public properties
        /// expose them read-only under locale-key names with display hints.
        /// </summary>
        [Serializable()]
        public struct WorkorderItemPartRequestListInfo
        {
            internal GridNameValueCellItem mPartNumber;
            internal GridNameValueCellItem mPartName;
            internal string mPartManufacturerPartNumber;
            internal GridNameValueCellItem mPartManufacturer;

            internal string mPartWholesalerPartNumber;
            internal GridNameValueCellItem mPartWholesaler;
            /// <summary>
            /// Cell that carries the part request's ID, with the workorder service number as its
            /// text. Both Equals and IDField rely on this cell.
            /// </summary>
            internal GridNameValueCellItem mWorkorderItemPartRequest;
            internal SmartDate mPartRequestedDate;

            internal GridNameValueCellItem mPartWarehouse;
            internal GridNameValueCellItem mPOWholesaler;
            /// <summary>
            /// Purchase order cell. Its text is empty when the PO number read is 0, which is what a
            /// request with no purchase order yields through the outer join.
            /// </summary>
            internal GridNameValueCellItem mPO;
            internal SmartDate mPOOrderedDate;
            internal SmartDate mPOExpectedReceiveDate;
            internal decimal mQuantity;

            internal bool mClosed;



            [Display(DisplayType.DecimalNumber)]
            public decimal LT_WorkorderItemPartRequest_Label_Quantity
            {
                get { return mQuantity; }
            }

            [SqlColumnName("aPart.aPartNumber", "aWorkorderItemPartRequest.aPartID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Part)]
            public GridNameValueCellItem LT_Part_Label_PartNumber
            {
                get { return mPartNumber; }
            }

            [SqlColumnName("aPart.aName", "aWorkorderItemPartRequest.aPartID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Part)]
            public GridNameValueCellItem LT_Part_Label_Name
            {
                get { return mPartName; }
            }
            [Display(DisplayType.Text)]
            public string LT_Part_Label_ManufacturerNumber
            {
                get { return mPartManufacturerPartNumber; }
            }
            [SqlColumnName("aMANUFACTURER.aName", "aPart.aManufacturerID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor)]
            public GridNameValueCellItem LT_Part_Label_ManufacturerID
            {
                get { return mPartManufacturer; }
            }
            [Display(DisplayType.Text)]
            public string LT_Part_Label_WholesalerNumber
            {
                get { return mPartWholesalerPartNumber; }
            }
            [SqlColumnName("aWHOLESALER.aName", "aPart.aWholesalerID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor)]
            public GridNameValueCellItem LT_Vendor_Label_VendorType_Wholesaler
            {
                get { return mPartWholesaler; }
            }
            [SqlColumnName("aWorkorderService.aServiceNumber", "aWorkorderItemPartRequest.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderItemPartRequest)]
            public GridNameValueCellItem LT_O_Workorder
            {
                get { return mWorkorderItemPartRequest; }
            }
            [SqlColumnName("aWorkorderItemPartRequest.aCreated")]
            [Display(DisplayType.DateTime)]
            public object LT_Common_Label_Created
            {
                // Returns the SmartDate's DBValue rather than the SmartDate itself, so an empty
                // date reaches the grid as DBNull instead of a placeholder date.
                get { return mPartRequestedDate.DBValue; }
            }


            [SqlColumnName("aPartWarehouse.aName", "aWorkorderItemPartRequest.aPartWarehouseID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.PartWarehouse)]
            public GridNameValueCellItem LT_O_PartWarehouse
            {
                get { return mPartWarehouse; }
            }
            [SqlColumnName("aPOVENDOR.aName", "aPurchaseOrder.aVendorID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor)]
            public GridNameValueCellItem LT_PurchaseOrderItem_Label_UI_OrderedFrom
            {
                get { return mPOWholesaler; }
            }
            [SqlColumnName("aPurchaseOrder.aPONumber", "aPurchaseOrder.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.PurchaseOrder)]
            public GridNameValueCellItem LT_PurchaseOrder_Label_PONumber
            {
                get { return mPO; }
            }
            [Display(DisplayType.DateTime)]
            public object LT_PurchaseOrder_Label_OrderedDate
            {
                get { return mPOOrderedDate.DBValue; }
            }
            [Display(DisplayType.DateTime)]
            public object LT_PurchaseOrder_Label_ExpectedReceiveDate
            {
                get { return mPOExpectedReceiveDate.DBValue; }
            }



            [Display(DisplayType.TrueFalse)]
            public bool LT_Workorder_Label_Closed
            {
                get { return mClosed; }
            }

            /// <summary>
            /// Compares only the Value of the part-request cell, so two rows for the same request
            /// are equal even when other columns differ. Contains depends on this.
            /// </summary>
            public bool Equals(WorkorderItemPartRequestListInfo obj)
            {
                return mWorkorderItemPartRequest.Value.Equals(obj.mWorkorderItemPartRequest.Value);
            }
        }

        /// <summary>
        /// Unboxes the stored struct, so the caller gets a copy; changing it does not change the
        /// entry held in the list.
        /// </summary>
        public WorkorderItemPartRequestListInfo this[int Item]
        {
            get { return (WorkorderItemPartRequestListInfo)List[Item]; }
        }
        /// <summary>
        /// Protected so outside code goes through the static factories, while the data portal can
        /// still create instances for fetches.
        /// </summary>
        protected WorkorderItemPartRequestList()
        {
            rtfm = RelativeTimeFormatter.GetItem(User.CurrentUserLanguage);
        }

        /// <summary>
        /// Linear scan using the struct's Equals, so a match means a row for the same part request,
        /// for example one fetched again later.
        /// </summary>
        public bool Contains(WorkorderItemPartRequestListInfo obj)
        {
            foreach (WorkorderItemPartRequestListInfo fitem in List)
            {
                if (fitem.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }


        #endregion
        #region From IAyaBase

        public static string ReportKey
        {
            get { return "WorkorderItemPartRequestList"; }
        }
        /// <summary>
        /// Empty, because this list defines no detailed report key.
        /// </summary>
        public static string DetailedReportKey
        {
            get { return ""; }
        }

        /// <summary>
        /// Base object type (so that derived forms can return the proper type)
        /// needed for audit recording and other things
        /// </summary>
        public static RootObjectTypes BaseObjectType
        {
            get { return RootObjectTypes.WorkorderItemPartRequest; }
        }
        public string LocaleKey
        {
            get { return "WorkorderItemPartRequest.Label.List"; }
        }
        /// <summary>
        /// Exposes the row struct's type, whose public properties and their attributes describe the
        /// list's columns.
        /// </summary>
        public static Type ListRecordType
        {
            get { return typeof(WorkorderItemPartRequestListInfo); }
        }

        /// <summary>
        /// The default IDField used when in regular or standard forms (two column abbreviated)
        /// </summary>
        public static string IDField
        {
            // Names the property whose cell carries the part request ID, so that column serves as
            // the record's ID.
            get { return "LT_O_Workorder"; }
        }
        /// <summary>
        /// The default IDField used when in regular detailed form (3 columns)
        /// </summary>
        public static string IDFieldDetailed
        {
            get { return IDField; }
        }


        #endregion
        #region Factory Methods


        /// <summary>
        /// Carries the selection to the data portal. A non-null IDList selects exactly those
        /// requests. Otherwise CriteriaXML supplies the filter and sort, and a MaxRecords value
        /// above 0 caps the row count.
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
        /// <summary>
        /// Can pass both a filter and a cap. When IDList is not null, the cap and the filter's
        /// column criteria are ignored and only the sort order from the XML is used.
        /// </summary>
        internal static WorkorderItemPartRequestList Get(string Filter, int MaxRecords, List<Guid> IDList)
        {
            return (WorkorderItemPartRequestList)DataPortal.Fetch(
                new Criteria(Filter, IDList, MaxRecords));
        }


        /// <summary>
        /// Unlimited fetch by grid criteria: -1 makes the ~MAXRECS~ placeholder vanish instead of
        /// becoming a TOP clause.
        /// </summary>
        public static WorkorderItemPartRequestList GetList(string xmlCriteria)
        {
            return
            (WorkorderItemPartRequestList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }

        /// <summary>
        /// Wraps one ID in a list, so a single request loads through the same ID-list query.
        /// </summary>
        public static WorkorderItemPartRequestList GetListForSingleItem(Guid WorkorderItemPartRequestID)
        {
            List<Guid> IDList = new List<Guid>();
            IDList.Add(WorkorderItemPartRequestID);
            return GetListFromIDList(IDList);
        }

        /// <summary>
        /// Return a list of the requested part requests by ID
        /// </summary>
        /// <param name="IDList"></param>
        /// <returns></returns>
        public static WorkorderItemPartRequestList GetListFromIDList(List<Guid> IDList)
        {
            // An empty ID list returns an empty collection without any database call.
            if (IDList.Count == 0)
            {
                return new WorkorderItemPartRequestList();
            }
            return (WorkorderItemPartRequestList)DataPortal.Fetch(
                new Criteria("", IDList, -1));
        }
        /// <summary>
        /// Returns an empty list with no fetch, for callers that need a collection to bind to.
        /// </summary>
        public static WorkorderItemPartRequestList GetEmptyList()
        {
            return new WorkorderItemPartRequestList();
        }

        #endregion
        #region Server side code

        /// <summary>
        /// Builds the SQL from crit, reads every row into a record added to InnerList, and closes
        /// the reader in finally even if a read throws.
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;

            SafeDataReader dr = null;
            try
            {
                // ~MAXRECS~ sits right after SELECT so a TOP clause can be inserted there, and
                // every path below replaces it. Every join is LEFT OUTER, so a request without a
                // warehouse, purchase order or part details still yields a row with those columns
                // empty.
                string sql =
                "SELECT ~MAXRECS~ " +
                "aWorkorderItemPartRequest.aPartID, aWorkorderItemPartRequest.aQuantity, aPart.aName AS aPARTNAME, aPart.aPartNumber AS aPARTNUMBER, aPart.aManufacturerNumber, aPart.aWholesalerNumber,  " +
                "aPart.aManufacturerID AS aPARTMANUFACTURERID, aMANUFACTURER.aName AS aPARTMANUFACTURERNAME, aPart.aWholesalerID AS aPARTWHOLESALERID, " +
                 "aWHOLESALER.aName AS aPARTWHOLESALERNAME,  aWorkorderItemPartRequest.aID AS aPARTREQUESTID,  aWorkorder.aClosed,  aWorkorderService.aServiceNumber AS aWORKORDERNUMBER,  aWorkorderItemPartRequest.aCreated AS aCreatedDate, aWorkorderItemPartRequest.aPartWarehouseID, " +
                 " aPartWarehouse.aName AS aPARTWAREHOUSENAME, aPurchaseOrder.aVendorID AS aPURCHASEORDERVENDORID, aPOVENDOR.aName AS aPURCHASEORDERVENDORNAME, " +
                 " aPurchaseOrder.aID AS aPURCHASEORDERID,  aPurchaseOrder.aPONumber, aPurchaseOrder.aOrderedDate, " +
                 " aPurchaseOrder.aExpectedReceiveDate " +
                "FROM AWORKORDERITEMPARTREQUEST  " +
                " LEFT OUTER JOIN APARTWAREHOUSE ON (AWORKORDERITEMPARTREQUEST.APARTWAREHOUSEID=APARTWAREHOUSE.AID) " +
                " LEFT OUTER JOIN APURCHASEORDERITEM ON (AWORKORDERITEMPARTREQUEST.APURCHASEORDERITEMID=APURCHASEORDERITEM.AID) " +
                " LEFT OUTER JOIN AWORKORDERITEM ON (AWORKORDERITEMPARTREQUEST.AWORKORDERITEMID=AWORKORDERITEM.AID) " +
                " LEFT OUTER JOIN APART ON (AWORKORDERITEMPARTREQUEST.APARTID=APART.AID) " +
                " LEFT OUTER JOIN APURCHASEORDER ON (APURCHASEORDERITEM.APURCHASEORDERID=APURCHASEORDER.AID) " +
                " LEFT OUTER JOIN AVENDOR aPOVENDOR ON (APURCHASEORDER.AVENDORID=aPOVENDOR.AID) " +
                " LEFT OUTER JOIN AVENDOR aWHOLESALER ON (APART.AWHOLESALERID=aWHOLESALER.AID) " +
                " LEFT OUTER JOIN AVENDOR aMANUFACTURER ON (APART.AMANUFACTURERID=aMANUFACTURER.AID) " +
                " LEFT OUTER JOIN AWORKORDERSERVICE ON (AWORKORDERITEM.AWORKORDERID=AWORKORDERSERVICE.AWORKORDERID) " +
                " LEFT OUTER JOIN AWORKORDER ON (AWORKORDERITEM.AWORKORDERID=AWORKORDER.AID) ";


                // ID-list path. For example, two IDs give WHERE (aWorkorderItemPartRequest.aID in
                // ('{A}','{B}')), with each GUID upper-cased inside braces and quotes. Shortening
                // the builder by one character drops the trailing comma.
                if (crit.IDList != null)
                {
                    StringBuilder where = new StringBuilder();
                    where.Append(" WHERE (aWorkorderItemPartRequest.aID in (");
                    foreach (Guid g in crit.IDList)
                    {
                        where.Append("'");
                        where.Append("{");
                        where.Append(g.ToString().ToUpperInvariant());
                        where.Append("}");
                        where.Append("',");
                    }
                    where.Length = where.Length - 1;	//Lose the last comma
                    where.Append(")) ");
                    // No row cap applies when selecting by ID, and only the sort columns from
                    // CriteriaXML are appended after the ID filter.
                    sql = sql.Replace("~MAXRECS~", "");
                    sql = sql + where.ToString() + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML);
                }
                else
                {
                    // Criteria path: the column filter and sort come from the XML. For example,
                    // MaxRecords 50 turns the placeholder into TOP 50, while 0 or -1 simply
                    // removes it.
                    sql = sql + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, true) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML);
                    if (crit.MaxRecords > 0)
                    {
                        sql = sql.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
                    }
                    else
                    {
                        sql = sql.Replace("~MAXRECS~", "");
                    }
                }
                dr = GARRATO.GarroNex.BLL.DBUtil.GetReaderFromSQLString(sql);

                // One record per row. The part name and part number cells share aPartID, so both
                // buttons open the same part.
                while (dr.Read())
                {
                    WorkorderItemPartRequestListInfo wpr = new WorkorderItemPartRequestListInfo();
                    wpr.mPartManufacturer = new GridNameValueCellItem(dr.GetGuid("aPARTMANUFACTURERID"), dr.GetString("aPARTMANUFACTURERNAME"), RootObjectTypes.Vendor);
                    wpr.mPartManufacturerPartNumber = dr.GetString("aManufacturerNumber");
                    wpr.mPartName = new GridNameValueCellItem(dr.GetGuid("aPartID"), dr.GetString("aPARTNAME"), RootObjectTypes.Part);
                    wpr.mPartNumber = new GridNameValueCellItem(dr.GetGuid("aPartID"), dr.GetString("aPARTNUMBER"), RootObjectTypes.Part);
                    wpr.mPartRequestedDate = DBUtil.ToLocal(dr.GetSmartDate("aCreatedDate"));

                    wpr.mPartWarehouse = new GridNameValueCellItem(dr.GetGuid("aPartWarehouseID"), dr.GetString("aPARTWAREHOUSENAME"), RootObjectTypes.PartWarehouse);
                    wpr.mPartWholesaler = new GridNameValueCellItem(dr.GetGuid("aPARTWHOLESALERID"), dr.GetString("aPARTWHOLESALERNAME"), RootObjectTypes.Vendor);
                    wpr.mPartWholesalerPartNumber = dr.GetString("aWholesalerNumber");
                    // A PO number of 0 becomes empty text, so requests not on a purchase order
                    // show a blank PO cell instead of "0".
                    wpr.mPO = new GridNameValueCellItem(dr.GetGuid("aPURCHASEORDERID"), (dr.GetInt32("aPONumber") == 0) ? "" : dr.GetInt32("aPONumber").ToString(), RootObjectTypes.PurchaseOrder);
                    wpr.mPOExpectedReceiveDate = DBUtil.ToLocal(dr.GetSmartDate("aExpectedReceiveDate"));
                    wpr.mPOOrderedDate = DBUtil.ToLocal(dr.GetSmartDate("aOrderedDate"));
                    wpr.mPOWholesaler = new GridNameValueCellItem(dr.GetGuid("aPURCHASEORDERVENDORID"), dr.GetString("aPURCHASEORDERVENDORNAME"), RootObjectTypes.Vendor);

                    // The cell's ID is the part request, not the workorder, while its text is the
                    // workorder service number. The button therefore opens the request, as its
                    // RootObjectType says.
                    wpr.mWorkorderItemPartRequest = new GridNameValueCellItem(dr.GetGuid("aPARTREQUESTID"), dr.GetInt32("aWORKORDERNUMBER").ToString(), RootObjectTypes.WorkorderItemPartRequest);

                    wpr.mQuantity = dr.GetDecimal("aQuantity");
                    wpr.mClosed = dr.GetBoolean("aClosed");
                    InnerList.Add(wpr);
                }
            }
            finally
            {
                if (dr != null)
                {
                    // Closing here releases the reader whether the loop finished or threw part way
                    // through.
                    dr.Close();
                }
            }
        }
        #endregion
    }
}
