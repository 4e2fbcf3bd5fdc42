/*
 * Loads a read-only, detailed purchase order list for grids and reports, with one row for each
 * purchase order item joined to its purchase order, part, vendors, warehouse, requestor, tax code
 * and linked work order. The factory methods wrap a filter, an ID list and a record limit in a
 * Criteria object and hand it to DataPortal.Fetch, which runs DataPortal_Fetch. That method builds
 * the SQL text, reads each row into a PurchaseOrderListDetailedInfo and computes tax and totals in
 * memory from the tax code list. Static keys and the record type tell the shared grid and report
 * code how to label, filter and open the columns.
 */
using GARRATO.GarroNex.BLL;
using GARRATO.Profile;
using GARRATO.Data;
using System;
using System.Data.Common;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using CSLA;
using CSLA.Data;
using DevExpress.XtraReports.UI;
using System.ComponentModel;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// LIst PurchaseOrder
    /// </summary>
    [Serializable()]
    public class PurchaseOrderListDetailed : ReadOnlyCollectionBase
    {
        #region Structures
        /// <summary>
        /// One grid row, holding one purchase order item together with its order's header fields;
        /// the internal fields are set only by DataPortal_Fetch, and the public getters expose them
        /// read-only under label-key names.
        /// </summary>
        [Serializable()]
        public struct PurchaseOrderListDetailedInfo
        {
            /// <summary>
            /// SqlColumnName gives the display column and the ID column for filtering and sorting,
            /// and the Button display type with RootObjectType lets the cell open that purchase
            /// order.
            /// </summary>
            [SqlColumnName("aPurchaseOrder.aPONumber", "aPurchaseOrder.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.PurchaseOrder)]
            public GridNameValueCellItem LT_PurchaseOrder_Label_PONumber { get { return mPONumber; } }
            /// <summary>
            /// Holds the order's ID as Value and its PO number, as text, as Display; Equals and
            /// both indexers compare on this field.
            /// </summary>
            internal GridNameValueCellItem mPONumber;

            [SqlColumnName("aVendor.aName", "aVendor.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor)]
            public GridNameValueCellItem LT_O_Vendor { get { return mVendor; } }
            internal GridNameValueCellItem mVendor;

            [SqlColumnName("aProject.aName", "aProject.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Project)]
            public GridNameValueCellItem LT_O_Project { get { return mProject; } }
            internal GridNameValueCellItem mProject;

            [SqlColumnName("aClient.aName", "aClient.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Client)]
            public GridNameValueCellItem LT_PurchaseOrder_Label_DropShipToClientID { get { return mClient; } }
            internal GridNameValueCellItem mClient;

            /// <summary>
            /// Reference number comes straight from APURCHASEORDER.AREFERENCENUMBER and carries no
            /// SqlColumnName mapping.
            /// </summary>
            [Display(DisplayType.Text)]
            public string LT_PurchaseOrder_Label_ReferenceNumber { get { return mReferenceNumber; } }
            internal string mReferenceNumber;

            /// <summary>
            /// Stored as the enum cast from the 16-bit ASTATUS column, so any new status value must
            /// exist in PurchaseOrderStatus.
            /// </summary>
            [Display(DisplayType.ListPurchaseOrderStatus)]
            public PurchaseOrderStatus LT_PurchaseOrder_Label_Status { get { return mStatus; } }
            internal PurchaseOrderStatus mStatus;


            /// <summary>
            /// Returns SmartDate.DBValue, which gives DBNull rather than a sentinel date when the
            /// date is empty, which is why the property type is object.
            /// </summary>
            [Display(DisplayType.DateTime)]
            public object LT_PurchaseOrder_Label_OrderedDate { get { return mOrderedDate.DBValue; } }
            internal SmartDate mOrderedDate;

            [Display(DisplayType.DateTime)]
            public object LT_PurchaseOrder_Label_ExpectedReceiveDate { get { return mExpectedReceiveDate.DBValue; } }
            internal SmartDate mExpectedReceiveDate;

            /// <summary>
            /// Created and Modified are plain DateTime values, set from the ACREATEDDATE and
            /// AMODIFIEDDATE aliases after passing through DBUtil.ToLocal.
            /// </summary>
            [SqlColumnName("aPurchaseOrder.aCreated")]
            [Display(DisplayType.DateTime)]
            public DateTime LT_Common_Label_Created { get { return mCreated; } }
            internal DateTime mCreated;

            [SqlColumnName("aPurchaseOrder.aModified")]
            [Display(DisplayType.DateTime)]
            public DateTime LT_Common_Label_Modified { get { return mModified; } }
            internal DateTime mModified;

            [Display(DisplayType.Text)]
            public string LT_Part_Label_Custom1 { get { return mCustom1; } }
            internal string mCustom1;

            [Display(DisplayType.Text)]
            public string LT_Part_Label_Custom2 { get { return mCustom2; } }
            internal string mCustom2;

            [Display(DisplayType.Text)]
            public string LT_Part_Label_Custom3 { get { return mCustom3; } }
            internal string mCustom3;

            [Display(DisplayType.Text)]
            public string LT_Part_Label_Custom4 { get { return mCustom4; } }
            internal string mCustom4;

            [Display(DisplayType.Text)]
            public string LT_Part_Label_Custom5 { get { return mCustom5; } }
            internal string mCustom5;

            [Display(DisplayType.Text)]
            public string LT_Part_Label_Custom6 { get { return mCustom6; } }
            internal string mCustom6;

            [Display(DisplayType.Text)]
            public string LT_Part_Label_Custom7 { get { return mCustom7; } }
            internal string mCustom7;

            [Display(DisplayType.Text)]
            public string LT_Part_Label_Custom8 { get { return mCustom8; } }
            internal string mCustom8;

            [Display(DisplayType.Text)]
            public string LT_Part_Label_Custom9 { get { return mCustom9; } }
            internal string mCustom9;

            [Display(DisplayType.Text)]
            public string LT_Part_Label_Custom0 { get { return mCustom0; } }
            internal string mCustom0;

            /// <summary>
            /// Part name, part number and UPC all take APARTID as their value, so each of these
            /// three cells opens the same part.
            /// </summary>
            [SqlColumnName("aPart.aName", "aPart.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Part)]
            public GridNameValueCellItem LT_O_Part { get { return mName; } }
            internal GridNameValueCellItem mName;

            [SqlColumnName("aPart.aPartNumber", "aPart.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Part)]
            public GridNameValueCellItem LT_Part_Label_PartNumber { get { return mPartNumber; } }
            internal GridNameValueCellItem mPartNumber;

            [SqlColumnName("aPartCategory.aName", "aPartCategory.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.PartCategory)]
            public GridNameValueCellItem LT_O_PartCategory { get { return mPartCategory; } }
            internal GridNameValueCellItem mPartCategory;

            /// <summary>
            /// Manufacturer, wholesaler and alternative wholesaler are three joins of the AVENDOR
            /// table under different aliases, which is why all three open a Vendor.
            /// </summary>
            [SqlColumnName("aManufacturers.aName", "aManufacturers.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor)]
            public GridNameValueCellItem LT_Part_Label_ManufacturerID { get { return mManufacturer; } }
            internal GridNameValueCellItem mManufacturer;

            [SqlColumnName("aWholesalers.aName", "aWholesalers.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor)]
            public GridNameValueCellItem LT_Part_Label_WholesalerID { get { return mWholesaler; } }
            internal GridNameValueCellItem mWholesaler;

            [SqlColumnName("AALTERNATIVEWHOLESALERS.aName", "AALTERNATIVEWHOLESALERS.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor)]
            public GridNameValueCellItem LT_Part_Label_AlternativeWholesalerID { get { return mAlternativeWholesaler; } }
            internal GridNameValueCellItem mAlternativeWholesaler;

            [SqlColumnName("aUnitOfMeasure.aName", "aUnitOfMeasure.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitOfMeasure)]
            public GridNameValueCellItem LT_O_UnitOfMeasure { get { return mUnitOfMeasure; } }
            internal GridNameValueCellItem mUnitOfMeasure;

            [SqlColumnName("aPartAssembly.aName", "aPartAssembly.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.PartAssembly)]
            public GridNameValueCellItem LT_O_PartAssembly { get { return mPartAssembly; } }
            internal GridNameValueCellItem mPartAssembly;


            [SqlColumnName("aPart.aUPC", "aPart.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Part)]
            public GridNameValueCellItem LT_Part_Label_UPC { get { return mUPC; } }
            internal GridNameValueCellItem mUPC;

            [Display(DisplayType.Text)]
            public string LT_Part_Label_ManufacturerNumber { get { return mManufacturerNumber; } }
            internal string mManufacturerNumber;

            [Display(DisplayType.Text)]
            public string LT_Part_Label_WholesalerNumber { get { return mWholesalerNumber; } }
            internal string mWholesalerNumber;

            [Display(DisplayType.Text)]
            public string LT_Part_Label_AlternativeWholesalerNumber { get { return mAlternativeWholesalerNumber; } }
            internal string mAlternativeWholesalerNumber;

            [Display(DisplayType.TrueFalse)]
            public bool LT_Part_Label_TrackSerialNumber { get { return mTrackSerialNumber; } }
            internal bool mTrackSerialNumber;

            [Display(DisplayType.TrueFalse)]
            public bool LT_Part_Label_Active { get { return mActive; } }

            internal bool mActive;

            /// <summary>
            /// The ID side maps to APURCHASEORDERITEM.aPartWarehouseID instead of the warehouse
            /// table's own ID column.
            /// </summary>
            [SqlColumnName("aPartWarehouse.aName", "APURCHASEORDERITEM.aPartWarehouseID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.PartWarehouse)]
            public GridNameValueCellItem LT_O_PartWarehouse { get { return mPartWarehouseID; } }
            internal GridNameValueCellItem mPartWarehouseID;

            [Display(DisplayType.DecimalNumber)]
            public decimal LT_PurchaseOrderItem_Label_QuantityOrdered { get { return mQuantityOrdered; } }
            internal decimal mQuantityOrdered;

            [Display(DisplayType.DecimalNumber)]
            public decimal LT_PurchaseOrderItem_Label_QuantityReceived { get { return mQuantityReceived; } }
            internal decimal mQuantityReceived;

            [SqlColumnName("aRequestorUser.aInitials")]
            [Display(DisplayType.Text)]
            public string LT_PurchaseOrderItem_Label_PartRequestedByID { get { return mRequestorInitials; } }
            internal string mRequestorInitials;

            /// <summary>
            /// Work order number is reached through the item's part request, the work order item
            /// and the work order service; with no such link the reader gives zero.
            /// </summary>
            [Display(DisplayType.WholeNumber)]
            [SqlColumnName("AWORKORDERSERVICE.ASERVICENUMBER")]
            public int LT_PurchaseOrderItem_Label_WorkorderNumber { get { return mWorkorderNumber; } }
            internal int mWorkorderNumber;

            [SqlColumnName("aTaxCode.aName", "aTaxCode.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.TaxCode)]
            public GridNameValueCellItem LT_O_TaxCode { get { return mTaxCodeID; } }
            internal GridNameValueCellItem mTaxCodeID;

            /// <summary>
            /// TaxA, TaxB, line total and net total are not selected by the query; DataPortal_Fetch
            /// computes them per row, and they stay zero when the item has no tax code.
            /// </summary>
            [Display(DisplayType.Currency)]
            [SqlColumnName("grid")]
            public decimal LT_TaxCode_Label_TaxA { get { return mTaxA; } }
            internal decimal mTaxA;

            [Display(DisplayType.Currency)]
            [SqlColumnName("grid")]
            public decimal LT_TaxCode_Label_TaxB { get { return mTaxB; } }
            internal decimal mTaxB;

            [Display(DisplayType.Currency)]
            [SqlColumnName("grid")]
            public decimal LT_PurchaseOrderItem_Label_LineTotal { get { return mLineTotal; } }
            internal decimal mLineTotal;

            [Display(DisplayType.Currency)]
            [SqlColumnName("grid")]
            public decimal LT_PurchaseOrderItem_Label_NetTotal { get { return mNetTotal; } }
            internal decimal mNetTotal;

            [Display(DisplayType.Currency)]
            public decimal LT_PurchaseOrderItem_Label_PurchaseOrderCost { get { return mPurchaseOrderCost; } }
            internal decimal mPurchaseOrderCost;

            /// <summary>
            /// Two rows are equal when they share a purchase order ID, so items of the same order
            /// count as equal.
            /// </summary>
            public bool Equals(PurchaseOrderListDetailedInfo obj)
            {
                return (mPONumber.Value.Equals(obj.mPONumber.Value));
            }
        }
        #endregion

        #region Indexers
        /// <summary>
        /// Positional access into the loaded rows; the cast holds because DataPortal_Fetch adds
        /// only PurchaseOrderListDetailedInfo values.
        /// </summary>
        public PurchaseOrderListDetailedInfo this[int Item]
        {
            get { return (PurchaseOrderListDetailedInfo)List[Item]; }
        }

        /// <summary>
        /// Default indexer
        /// </summary>
        public string this[Guid ItemID]
        {
            // Scans rows in order and returns the PO number text of the first row for that order,
            // or a "Missing: " message holding the ID when no row matches.
            get
            {
                foreach (PurchaseOrderListDetailedInfo Info in List)
                    if (Info.mPONumber.Value == ItemID) return Info.mPONumber.Display;
                return "Missing: " + ItemID.ToString();
            }
        }

        /// <summary>
        /// Linear scan using the struct's Equals, so it returns true if any item row of the same
        /// purchase order is present.
        /// </summary>
        public bool Contains(PurchaseOrderListDetailedInfo obj)
        {
            foreach (PurchaseOrderListDetailedInfo ls in List)
                if (ls.Equals(obj)) return true;
            return false;
        }
        #endregion


        /// <summary>
        /// ReportKey, BaseObjectType and LocaleKey identify this list to the report, object-type
        /// and localisation lookups elsewhere.
        /// </summary>
        public static string ReportKey { get { return "PurchaseOrderListDetailed"; } }
        public static string DetailedReportKey { get { return ""; } }
        public static RootObjectTypes BaseObjectType { get { return RootObjectTypes.PurchaseOrder; } }
        public string LocaleKey { get { return "UI.Go.Inventory.PurchaseOrdersDetailed"; } }

        /// <summary>
        /// Record type to allow DB field to b related to a corresponding ToString
        /// </summary>
        public static Type ListRecordType { get { return typeof(PurchaseOrderListDetailedInfo); } }

        /// <summary>
        /// column that is used for display and can be returned as part of IDNameList if requested
        /// </summary>
        public static string IDField { get { return "LT_PurchaseOrder_Label_PONumber"; } }
        /// <summary>
        /// The detailed list reuses the same ID column, the PO number cell.
        /// </summary>
        public static string IDFieldDetailed { get { return IDField; } }


        #region Factory methods

        /// <summary>
        /// Marks this as a Select method for System.ComponentModel data-source tooling; Filter goes
        /// in as the criteria XML and MaxRecords as the TOP limit.
        /// </summary>
        [System.ComponentModel.DataObjectMethodAttribute(System.ComponentModel.DataObjectMethodType.Select, false)]
        internal static PurchaseOrderListDetailed Get(string Filter, System.Int32 MaxRecords, List<Guid> IDList)
        {
            return (PurchaseOrderListDetailed)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }
        /// <summary>
        /// Passes a null ID list and -1, so the query has no TOP clause and its WHERE clause comes
        /// from the criteria XML.
        /// </summary>
        public static PurchaseOrderListDetailed GetListByCriteria(string xmlCriteria)
        {
            return (PurchaseOrderListDetailed)CSLA.DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }
        /// <summary>
        /// Wraps the single ID in a one-element list so it takes the ID-list path of the fetch.
        /// </summary>
        public static PurchaseOrderListDetailed GetListForSingleItem(Guid PurchaseOrderID)
        {
            return GetListFromIDList(new List<Guid> { PurchaseOrderID });
        }
        /// <summary>
        /// Passes an empty criteria string and -1, so the rows are chosen only by the ID list, with
        /// no record limit.
        /// </summary>
        public static PurchaseOrderListDetailed GetListFromIDList(List<Guid> IDList)
        {
            // An empty ID list returns an empty collection at once without touching the database.
            if (IDList.Count == 0) return new PurchaseOrderListDetailed();

            return (PurchaseOrderListDetailed)CSLA.DataPortal.Fetch(new Criteria("", IDList, -1));
        }
        /// <summary>
        /// Gives callers an empty list without a query, since the constructor is protected.
        /// </summary>
        public static PurchaseOrderListDetailed GetEmptyList()
        {
            return new PurchaseOrderListDetailed();
        }
        #endregion Factory methods

        #region Constructor
        /// <summary>
        /// Protected so that callers outside subclasses must go through the factory methods, which
        /// route loading through the data portal.
        /// </summary>
        protected PurchaseOrderListDetailed() { /* require use of factory methods */ }

        #endregion

        #region Data Access

        /// <summary>
        /// Marked Serializable so it can pass through the data portal along with the fetch request.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public List<Guid> IDList;
            public string CriteriaXML;
            public int MaxRecords;
            /// <summary>
            /// The three fields are read only by DataPortal_Fetch: a non-null IDList selects ID
            /// filtering, and MaxRecords above zero adds a TOP limit.
            /// </summary>
            public Criteria(string _CriteriaXML, List<Guid> _IDList, int _MaxRecords)
            {
                CriteriaXML = _CriteriaXML;
                IDList = _IDList;
                MaxRecords = _MaxRecords;
            }
        }

        /// <summary>
        /// Load a PurchaseOrder list from the database using supplied Criteria
        /// </summary>
        /// <param name="Criteria">Critera filter</param>
        protected override void DataPortal_Fetch(object Criteria)
        {
            // The parameter name shadows the nested Criteria type, but the cast still resolves to
            // that type.
            var crit = (Criteria)Criteria;
            // Declared outside the try block so the finally block can close the reader even when
            // building the command or reading rows throws.
            SafeDataReader dr = null;
            try
            {
                //Build SQL fetch command
                //this is filled in with the critera
                DBCommandWrapper dbCommandWrapper;
                // The text yields one row per purchase order item: the INNER JOINs to APART and
                // APARTWAREHOUSE leave out orders with no items and items lacking either match,
                // while the other tables are LEFT OUTER JOINs and may come back null. The
                // ~MAXRECS~ token is replaced before the filter and sort text are appended.
                string selectPart1 =
    @"SELECT  ~MAXRECS~ 
   APURCHASEORDER.AID,
   APURCHASEORDER.APONUMBER,
   APURCHASEORDER.ASTATUS,
   ACLIENT.AID AS ACLIENTID,
   ACLIENT.ANAME AS ACLIENTNAME,
   APURCHASEORDER.AREFERENCENUMBER,
   AVENDOR.AID AS AVENDORID,
   AVENDOR.ANAME AS AVENDORNAME,
   APROJECT.AID AS APROJECTID,
   APROJECT.ANAME AS APROJECTNAME,
   APURCHASEORDER.AORDEREDDATE,
   APURCHASEORDER.AEXPECTEDRECEIVEDATE,
   APURCHASEORDER.ACREATED AS ACREATEDDATE,
   APURCHASEORDER.AMODIFIED AS AMODIFIEDDATE,
  aPurchaseOrder.aCustom1,
  aPurchaseOrder.aCustom2,
aPurchaseOrder.aCustom3,
  aPurchaseOrder.aCustom4,
  aPurchaseOrder.aCustom5,
aPurchaseOrder.aCustom6,
  aPurchaseOrder.aCustom7,
aPurchaseOrder.aCustom8,
  aPurchaseOrder.aCustom9,
  aPurchaseOrder.aCustom0,
   APART.AID AS APARTID,
   APART.ANAME AS APARTNAME,
   APART.APARTNUMBER,
   APARTCATEGORY.ANAME AS APARTCATEGORYNAME,
   APARTCATEGORY.AID AS APARTCATEGORYID,
   AMANUFACTURERS.ANAME AS AMANUFACTURERNAME,
   AMANUFACTURERS.AID AS AMANUFACTURERID,
   AWHOLESALERS.ANAME AS AWHOLESALERNAME,
   AWHOLESALERS.AID AS AWHOLESALERID,
   APART.AMANUFACTURERNUMBER,
   APART.AWHOLESALERNUMBER,
   AALTERNATIVEWHOLESALERS.ANAME AS AALTERNATIVEWHOLESALERNAME,
   AALTERNATIVEWHOLESALERS.AID AS AALTERNATIVEWHOLESALERID,
   APART.AALTERNATIVEWHOLESALERNUMBER,
   APART.ARETAIL,
   AUNITOFMEASURE.ANAME AS AUNITOFMEASURENAME,
   AUNITOFMEASURE.AID AS AUNITOFMEASUREID,
   APARTASSEMBLY.ANAME AS APARTASSEMBLYNAME,
   APARTASSEMBLY.AID AS APARTASSEMBLYID,
   APART.AUPC,
   APART.ATRACKSERIALNUMBER,
   APART.AACTIVE AS APARTACTIVE,
   APURCHASEORDERITEM.AQUANTITYORDERED,
   APURCHASEORDERITEM.AQUANTITYRECEIVED,
   APARTWAREHOUSE.ANAME AS APARTWAREHOUSENAME,
   APARTWAREHOUSE.AID AS APARTWAREHOUSEID,
  AWORKORDERSERVICE.ASERVICENUMBER,
  AREQUESTORUSER.AINITIALS AS AREQUESTORINITIALS,
   APURCHASEORDERITEM.APURCHASEORDERCOST,
  ATAXCODE.AID AS ATAXCODEID,
   ATAXCODE.ANAME AS ATAXCODENAME
FROM   APURCHASEORDER   
 
   LEFT OUTER JOIN AVENDOR ON (APURCHASEORDER.AVENDORID = AVENDOR.AID) 
   LEFT OUTER JOIN APROJECT ON (APURCHASEORDER.APROJECTID = APROJECT.AID) 
   LEFT OUTER JOIN APURCHASEORDERITEM ON (APURCHASEORDER.AID = APURCHASEORDERITEM.APURCHASEORDERID) 
   LEFT OUTER JOIN ACLIENT ON (APURCHASEORDER.ADROPSHIPTOCLIENTID = ACLIENT.AID) 
   INNER JOIN APART ON (APURCHASEORDERITEM.APARTID = APART.AID) 
   LEFT OUTER JOIN APARTASSEMBLY ON (APART.APARTASSEMBLYID = APARTASSEMBLY.AID) 
   LEFT OUTER JOIN AVENDOR AMANUFACTURERS ON (APART.AMANUFACTURERID = AMANUFACTURERS.AID) 
   LEFT OUTER JOIN AVENDOR AWHOLESALERS ON (APART.AWHOLESALERID = AWHOLESALERS.AID) 
   LEFT OUTER JOIN AVENDOR AALTERNATIVEWHOLESALERS ON (APART.AALTERNATIVEWHOLESALERID = AALTERNATIVEWHOLESALERS.AID) 
   LEFT OUTER JOIN AUNITOFMEASURE ON (APART.AUNITOFMEASUREID = AUNITOFMEASURE.AID) 
   LEFT OUTER JOIN APARTCATEGORY ON (APART.APARTCATEGORYID = APARTCATEGORY.AID) 
   INNER JOIN APARTWAREHOUSE ON (APURCHASEORDERITEM.APARTWAREHOUSEID = APARTWAREHOUSE.AID) 
   LEFT OUTER JOIN AUSER AREQUESTORUSER ON (APURCHASEORDERITEM.APARTREQUESTEDBYID = AREQUESTORUSER.AID) 
   LEFT OUTER JOIN ATAXCODE ON (APURCHASEORDERITEM.APURCHASETAXCODEID = ATAXCODE.AID) 
   LEFT OUTER JOIN AWORKORDERITEMPARTREQUEST ON (APURCHASEORDERITEM.AWORKORDERITEMPARTREQUESTID = AWORKORDERITEMPARTREQUEST.AID) 
   LEFT OUTER JOIN AWORKORDERITEM ON (AWORKORDERITEMPARTREQUEST.AWORKORDERITEMID = AWORKORDERITEM.AID) 
   LEFT OUTER JOIN AWORKORDERSERVICE ON (AWORKORDERITEM.AWORKORDERID = AWORKORDERSERVICE.AWORKORDERID) ";


                // With MaxRecords of 50, the head becomes "SELECT TOP 50"; zero or the -1 used by
                // the public factories removes the token and leaves no limit.
                if (crit.MaxRecords > 0)
                {
                    selectPart1 = selectPart1.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
                }
                else
                {
                    selectPart1 = selectPart1.Replace("~MAXRECS~", "");
                }

                // A non-null ID list replaces the grid filter entirely, but the sort order is
                // still taken from the criteria XML.
                if (crit.IDList != null)
                {
                    StringBuilder sql = new StringBuilder();
                    //filter by list of id's generated by a filter on the client for multiselect
                    sql.Append(" WHERE (aPurchaseOrder.aID in (");
                    // Each ID is written as an upper-case, brace-wrapped quoted literal followed
                    // by a comma, for example '{…}', one per ID.
                    foreach (Guid g in crit.IDList)
                    {
                        sql.Append("'");
                        sql.Append("{");
                        sql.Append(g.ToString().ToUpperInvariant());
                        sql.Append("}");
                        sql.Append("',");
                    }
                    // Drops the trailing comma after the last ID before the closing parentheses
                    // are added.
                    sql.Length = sql.Length - 1;
                    sql.Append(")) ");

                    // The ID list path appends the built WHERE clause and then the sort columns
                    // from the criteria XML.
                    dbCommandWrapper = DBUtil.DB.GetSqlStringCommandWrapper(selectPart1 + sql.ToString() + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML));
                }
                else
                {
                    // Without an ID list, both the WHERE clause and the sort order come from the
                    // grid criteria XML through AyaBizUtils.
                    dbCommandWrapper = DBUtil.DB.GetSqlStringCommandWrapper(selectPart1 + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, true) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML));
                }
                //Get the tax codes for computing tax on the fly
                TaxCodeList tcl = TaxCodeList.GetList();

                // The tax code list is fetched once before the loop, so every row looks up its
                // rates in the same list in memory, and the SafeDataReader wrapper is there so
                // that null columns from the outer joins read as default values.
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(dbCommandWrapper));
                // Each row read becomes one new struct added to the list; nothing is merged or
                // deduplicated by purchase order.
                while (dr.Read())
                {
                    PurchaseOrderListDetailedInfo NewPurchaseOrderListDetailedInfo;

                    // A fresh struct starts with all numeric fields at zero, which is what the tax
                    // and total fields keep when the tax block below is skipped.
                    NewPurchaseOrderListDetailedInfo = new PurchaseOrderListDetailedInfo();

                    // The reader names here differ in case from the SELECT aliases, so the lookup
                    // by name must ignore case; the PO number is read as an integer and stored as
                    // text.
                    NewPurchaseOrderListDetailedInfo.mPONumber = new GridNameValueCellItem(dr.GetGuid("aID"), dr.GetInt32("aPONumber").ToString(), RootObjectTypes.PurchaseOrder);
                    NewPurchaseOrderListDetailedInfo.mClient = new GridNameValueCellItem(dr.GetGuid("aClientID"), dr.GetString("aClientName"), RootObjectTypes.Client);
                    NewPurchaseOrderListDetailedInfo.mVendor = new GridNameValueCellItem(dr.GetGuid("aVendorID"), dr.GetString("aVendorName"), RootObjectTypes.Vendor);
                    NewPurchaseOrderListDetailedInfo.mProject = new GridNameValueCellItem(dr.GetGuid("aProjectID"), dr.GetString("aProjectName"), RootObjectTypes.Project);
                    NewPurchaseOrderListDetailedInfo.mReferenceNumber = dr.GetString("aReferenceNumber");
                    // Dates pass through DBUtil.ToLocal before storing; a null ordered or expected
                    // date stays an empty SmartDate.
                    NewPurchaseOrderListDetailedInfo.mOrderedDate = DBUtil.ToLocal(dr.GetSmartDate("aOrderedDate"));
                    NewPurchaseOrderListDetailedInfo.mExpectedReceiveDate = DBUtil.ToLocal(dr.GetSmartDate("aExpectedReceiveDate"));
                    NewPurchaseOrderListDetailedInfo.mCreated = DBUtil.ToLocal(dr.GetDateTime("aCreatedDate"));
                    NewPurchaseOrderListDetailedInfo.mModified = DBUtil.ToLocal(dr.GetDateTime("aModifiedDate"));
                    // A 16-bit read matching the ASTATUS column, cast to PurchaseOrderStatus.
                    NewPurchaseOrderListDetailedInfo.mStatus = (PurchaseOrderStatus)dr.GetInt16("aStatus");
                    NewPurchaseOrderListDetailedInfo.mCustom0 = dr.GetString("aCustom0");
                    NewPurchaseOrderListDetailedInfo.mCustom1 = dr.GetString("aCustom1");
                    NewPurchaseOrderListDetailedInfo.mCustom2 = dr.GetString("aCustom2");
                    NewPurchaseOrderListDetailedInfo.mCustom3 = dr.GetString("aCustom3");
                    NewPurchaseOrderListDetailedInfo.mCustom4 = dr.GetString("aCustom4");
                    NewPurchaseOrderListDetailedInfo.mCustom5 = dr.GetString("aCustom5");
                    NewPurchaseOrderListDetailedInfo.mCustom6 = dr.GetString("aCustom6");
                    NewPurchaseOrderListDetailedInfo.mCustom7 = dr.GetString("aCustom7");
                    NewPurchaseOrderListDetailedInfo.mCustom8 = dr.GetString("aCustom8");
                    NewPurchaseOrderListDetailedInfo.mCustom9 = dr.GetString("aCustom9");
                    // These part cells share APARTID as their value, so each cell opens the same
                    // part but shows different text.
                    NewPurchaseOrderListDetailedInfo.mName = new GridNameValueCellItem(dr.GetGuid("APARTID"), dr.GetString("APARTNAME"), RootObjectTypes.Part);
                    NewPurchaseOrderListDetailedInfo.mPartNumber = new GridNameValueCellItem(dr.GetGuid("APARTID"), dr.GetString("aPartNumber"), RootObjectTypes.Part);
                    NewPurchaseOrderListDetailedInfo.mPartCategory = new GridNameValueCellItem(dr.GetGuid("aPartCategoryID"), dr.GetString("aPartCategoryName"), RootObjectTypes.PartCategory);
                    NewPurchaseOrderListDetailedInfo.mManufacturer = new GridNameValueCellItem(dr.GetGuid("aManufacturerID"), dr.GetString("aManufacturerName"), RootObjectTypes.Vendor);
                    NewPurchaseOrderListDetailedInfo.mWholesaler = new GridNameValueCellItem(dr.GetGuid("aWholesalerID"), dr.GetString("aWholesalerName"), RootObjectTypes.Vendor);
                    NewPurchaseOrderListDetailedInfo.mAlternativeWholesaler = new GridNameValueCellItem(dr.GetGuid("AALTERNATIVEWHOLESALERID"), dr.GetString("AALTERNATIVEWHOLESALERNAME"), RootObjectTypes.Vendor);
                    NewPurchaseOrderListDetailedInfo.mUnitOfMeasure = new GridNameValueCellItem(dr.GetGuid("aUnitOfMeasureID"), dr.GetString("aUnitOfMeasureName"), RootObjectTypes.UnitOfMeasure);
                    NewPurchaseOrderListDetailedInfo.mPartAssembly = new GridNameValueCellItem(dr.GetGuid("aPartAssemblyID"), dr.GetString("aPartAssemblyName"), RootObjectTypes.PartAssembly);
                    NewPurchaseOrderListDetailedInfo.mUPC = new GridNameValueCellItem(dr.GetGuid("APARTID"), dr.GetString("aUPC"), RootObjectTypes.Part);
                    NewPurchaseOrderListDetailedInfo.mManufacturerNumber = dr.GetString("aManufacturerNumber");
                    NewPurchaseOrderListDetailedInfo.mWholesalerNumber = dr.GetString("aWholeSalerNumber");
                    NewPurchaseOrderListDetailedInfo.mAlternativeWholesalerNumber = dr.GetString("AALTERNATIVEWHOLESALERNUMBER");
                    NewPurchaseOrderListDetailedInfo.mTrackSerialNumber = dr.GetBoolean("aTrackSerialNumber");
                    NewPurchaseOrderListDetailedInfo.mActive = dr.GetBoolean("APARTACTIVE");
                    // A warehouse is always present here because of the INNER JOIN, unlike the
                    // outer-joined vendors, category and assembly, which read as Guid.Empty and
                    // empty text when missing.
                    NewPurchaseOrderListDetailedInfo.mPartWarehouseID = new GridNameValueCellItem(dr.GetGuid("aPartWarehouseID"), dr.GetString("aPartWarehouseName"), RootObjectTypes.PartWarehouse);
                    NewPurchaseOrderListDetailedInfo.mQuantityOrdered = dr.GetDecimal("aQuantityOrdered");
                    NewPurchaseOrderListDetailedInfo.mQuantityReceived = dr.GetDecimal("aQuantityReceived");
                    NewPurchaseOrderListDetailedInfo.mPurchaseOrderCost = dr.GetDecimal("APURCHASEORDERCOST");
                    NewPurchaseOrderListDetailedInfo.mRequestorInitials = dr.GetString("aRequestorInitials");
                    // Reads zero when the item has no linked work order, since the outer-joined
                    // column is null.
                    NewPurchaseOrderListDetailedInfo.mWorkorderNumber = dr.GetInt32("ASERVICENUMBER");
                    // With no tax code the ID reads as Guid.Empty, which the next check uses to
                    // skip the tax calculation.
                    NewPurchaseOrderListDetailedInfo.mTaxCodeID = new GridNameValueCellItem(dr.GetGuid("aTaxCodeID"), dr.GetString("ATAXCODENAME"), RootObjectTypes.TaxCode);

                    //Determine tax figures
                    if (((Guid)NewPurchaseOrderListDetailedInfo.mTaxCodeID.Value) != Guid.Empty)
                    {
                        // Looks up this row's tax code by ID in the list loaded before the loop.
                        TaxCodeList.TaxCodeListInfo tcli = tcl[(Guid)NewPurchaseOrderListDetailedInfo.mTaxCodeID.Value];
                        // Net total is quantity ordered times unit cost, not quantity received;
                        // for 3 ordered at 10.00 it is 30.00.
                        decimal netTotal = NewPurchaseOrderListDetailedInfo.mQuantityOrdered * NewPurchaseOrderListDetailedInfo.mPurchaseOrderCost;
                        decimal taxa = 0;
                        decimal taxb = 0;

                        // Rates are used as plain multipliers, so a TaxA of 0.05 on 30.00 gives
                        // 1.50; an exempt tax stays at zero.
                        if (!tcli.TaxAExempt)
                        {
                            taxa = tcli.TaxA * netTotal;
                        }
                        if (!tcli.TaxBExempt)
                        {
                            // With TaxOnTax, TaxB applies to the net total plus TaxA: at 0.07 that
                            // is (30.00 + 1.50) × 0.07 = 2.205, otherwise 30.00 × 0.07 = 2.10.
                            if (!tcli.TaxOnTax)
                                taxb = tcli.TaxB * netTotal;
                            else
                                taxb = (netTotal + taxa) * tcli.TaxB;
                        }
                        // Amounts are stored unrounded, so any rounding is left to the grid's
                        // currency display.
                        NewPurchaseOrderListDetailedInfo.mTaxA = taxa;
                        NewPurchaseOrderListDetailedInfo.mTaxB = taxb;

                        NewPurchaseOrderListDetailedInfo.mNetTotal = netTotal;
                        // Line total is net plus both taxes; in the TaxOnTax example, 30.00 + 1.50
                        // + 2.205 = 33.705.
                        NewPurchaseOrderListDetailedInfo.mLineTotal = netTotal + taxa + taxb;

                    }

                    // Rows are added through InnerList, since ReadOnlyCollectionBase exposes no
                    // public add; rows keep the order the query returned them.
                    InnerList.Add(NewPurchaseOrderListDetailedInfo);
                }
            }
            finally
            {
                //close the reader            
                if (dr != null) dr.Close();
            }
        }

        #endregion
    }
}
