/*
 * Builds a read-only list of purchase order summaries from one SQL query that joins purchase
 * orders to their client, vendor, project and creator and modifier users. The factory methods wrap
 * a filter, an optional ID list and a row cap in a Criteria object and pass it to
 * DataPortal.Fetch, which calls DataPortal_Fetch to assemble the SQL, run it and turn each row
 * into a PurchaseOrderListInfo struct. Each struct exposes its fields through LT_-named getters
 * whose attributes give the SQL column and display type. Static members supply the report keys,
 * record type and ID field name.
 */
using System;
using System.Data;
using System.Text;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Collections.Generic;
namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class PurchaseOrderList : ReadOnlyCollectionBase
    {
        /// <summary>
        /// One row of the list; being a struct, it is copied whenever it is read out of the list.
        /// </summary>
        [Serializable]
        public struct PurchaseOrderListInfo
        {
            #region fields
            /// <summary>
            /// Holds the purchase order's ID as its value and the PO number text as its display;
            /// Equals and the Guid indexer both rely on that pair.
            /// </summary>
            internal GridNameValueCellItem mPONumber;
            internal GridNameValueCellItem mClient;
            internal GridNameValueCellItem mVendor;
            internal GridNameValueCellItem mProject;
            internal String mReferenceNumber;
            internal SmartDate mOrderedDate;
            internal SmartDate mExpectedReceiveDate;
            internal DateTime mCreated;
            internal DateTime mModified;
            internal String mCreatorInitials;
            internal String mModifierInitials;
            internal PurchaseOrderStatus mStatus;
            internal String mCustom1;
            internal String mCustom2;
            internal String mCustom3;
            internal String mCustom4;
            internal String mCustom5;
            internal String mCustom6;
            internal String mCustom7;
            internal String mCustom8;
            internal String mCustom9;
            internal String mCustom0;

            #endregion

            #region properties and methods

            /// <summary>
            /// The two column names pair the displayed PO number with the row's ID.
            /// </summary>
            [SqlColumnName("aPurchaseOrder.aPONumber", "aPurchaseOrder.aID")]
            [Display(DisplayType.Button, RootObjectType=RootObjectTypes.PurchaseOrder)]
            public GridNameValueCellItem LT_PurchaseOrder_Label_PONumber
            {
                get { return mPONumber; }
            }

            [SqlColumnName("aVendor.aName", "aVendor.aID")]
            [Display(DisplayType.Button, RootObjectType=RootObjectTypes.Vendor)]
            public GridNameValueCellItem LT_O_Vendor
            {
                get { return mVendor; }
            }
 
            [SqlColumnName("aProject.aName", "aProject.aID")]
            [Display(DisplayType.Button, RootObjectType=RootObjectTypes.Project)]
            public GridNameValueCellItem LT_O_Project
            {
                get { return mProject; }
            }

           
            /// <summary>
            /// Shown under the drop-ship client label and filled from the aDropShipToClientID join.
            /// </summary>
            [SqlColumnName("aClient.aName", "aClient.aID")]
            [Display(DisplayType.Button, RootObjectType=RootObjectTypes.Client)]
            public GridNameValueCellItem LT_PurchaseOrder_Label_DropShipToClientID
            {
                get { return mClient; }
            }

            [Display(DisplayType.Text)]
            public string LT_PurchaseOrder_Label_ReferenceNumber
            {
                get { return mReferenceNumber; }
            }
           
            [Display(DisplayType.ListPurchaseOrderStatus)]
            public PurchaseOrderStatus LT_PurchaseOrder_Label_Status
            {
                get { return mStatus; }
            }
            /// <summary>
            /// Returns SmartDate.DBValue, so an empty date comes out as a database null rather than
            /// a DateTime.
            /// </summary>
            [Display(DisplayType.DateTime)]
            public object LT_PurchaseOrder_Label_OrderedDate
            {
                get { return mOrderedDate.DBValue; }
            }
            [Display(DisplayType.DateTime)]
            public object LT_PurchaseOrder_Label_ExpectedReceiveDate
            {
                get { return mExpectedReceiveDate.DBValue; }
            }


            [SqlColumnName("aPurchaseOrder.aCreated")]
            [Display(DisplayType.DateTime)]
            public DateTime LT_Common_Label_Created
            {
                get { return mCreated; }
            }
            [SqlColumnName("aPurchaseOrder.aModified")]
            [Display(DisplayType.DateTime)]
            public DateTime LT_Common_Label_Modified
            {
                get { return mModified; }
            }
            [SqlColumnName("aCreatorUser.aInitials")]
            [Display(DisplayType.Text)]
            public String LT_Common_Label_Creator
            {
                get { return mCreatorInitials; }
            }
            [SqlColumnName("aModifierUser.aInitials")]
            [Display(DisplayType.Text)]
            public String LT_Common_Label_Modifier
            {
                get { return mModifierInitials; }
            }

            /// <summary>
            /// The custom values come from the purchase order's aCustom columns though their labels
            /// use the Part_ prefix.
            /// </summary>
            [Display(DisplayType.Text)]
            public String LT_Part_Label_Custom1
            {
                get { return mCustom1; }
            }

            [Display(DisplayType.Text)]
            public String LT_Part_Label_Custom2
            {
                get { return mCustom2; }
            }
            [Display(DisplayType.Text)]
            public String LT_Part_Label_Custom3
            {
                get { return mCustom3; }
            }
            [Display(DisplayType.Text)]
            public String LT_Part_Label_Custom4
            {
                get { return mCustom4; }
            }

            [Display(DisplayType.Text)]
            public String LT_Part_Label_Custom5
            {
                get { return mCustom5; }
            }
            [Display(DisplayType.Text)]
            public String LT_Part_Label_Custom6
            {
                get { return mCustom6; }
            }
            [Display(DisplayType.Text)]
            public String LT_Part_Label_Custom7
            {
                get { return mCustom7; }
            }
            [Display(DisplayType.Text)]
            public String LT_Part_Label_Custom8
            {
                get { return mCustom8; }
            }
            [Display(DisplayType.Text)]
            public String LT_Part_Label_Custom9
            {
                get { return mCustom9; }
            }
            [Display(DisplayType.Text)]
            public String LT_Part_Label_Custom0
            {
                get { return mCustom0; }
            }

            
            /// <summary>
            /// Two rows are equal when the IDs held in their PO number cells match; all other
            /// fields are ignored.
            /// </summary>
            public bool Equals(PurchaseOrderListInfo obj)
            {
                return mPONumber.Value.Equals(obj.mPONumber.Value);
            }
            #endregion


        }
        /// <summary>
        /// Carries the filter XML, optional ID list and row cap to DataPortal_Fetch; it is
        /// Serializable because DataPortal.Fetch receives it as the criteria object.
        /// </summary>
        [Serializable]
        private class Criteria
        {
            /// <summary>
            /// Non-null means the query is limited to these purchase orders and the XML filter is
            /// not applied.
            /// </summary>
            public List<Guid> IDList;
            public string CriteriaXML;
            /// <summary>
            /// Row cap; zero or less means no TOP clause.
            /// </summary>
            public int MaxRecords;
            public Criteria(string _CriteriaXML, List<Guid> _IDList, int _MaxRecords)
            {
                CriteriaXML = _CriteriaXML;
                IDList = _IDList;
                MaxRecords = _MaxRecords;
            }
        }


        /// <summary>
        /// Returns a copy of the struct at that position, so changes to it don't reach the list.
        /// </summary>
        public PurchaseOrderListInfo this[int Item]
        {
            get
            {
                return (PurchaseOrderListInfo)List[Item];
            }
        }

        /// <summary>
        /// Looks up a row by purchase order ID and returns its PO number text, or "Missing: " plus
        /// the ID when none matches, so callers always get a string.
        /// </summary>
        public string this[Guid ItemID] 
        {
            get
            {
                foreach (PurchaseOrderListInfo item in List)
                    if (item.mPONumber.Value == ItemID)
                        return item.mPONumber.Display;
                return "Missing: " + ItemID.ToString();
            }
        }

        //************************************************************
        public bool Contains(PurchaseOrderListInfo obj)
        {
            // Uses the struct's Equals, so matching is by purchase order ID only.
            foreach (PurchaseOrderListInfo item in List)
              if (item.Equals(obj))
                 return true;
           return false;
        }

        public static string ReportKey { get { return "PurchaseOrderList"; } }
        public static string DetailedReportKey
        {
            // Returns the key defined on PurchaseOrderDetailedReportData.
            get { return PurchaseOrderDetailedReportData.ReportKey; }
        }




        #region Designer support

        public static RootObjectTypes BaseObjectType { get { return RootObjectTypes.PurchaseOrder; } }
        public string LocaleKey { get { return "UI.Go.Inventory.PurchaseOrders"; } }
        public static Type ListRecordType { get { return typeof(PurchaseOrderListInfo); } }
        /// <summary>
        /// Names the PO number property, whose cell value is the purchase order ID.
        /// </summary>
        public static string IDField { get { return "LT_PurchaseOrder_Label_PONumber"; } }
        public static string IDFieldDetailed
        {
            get { return IDField; }
        }


        #endregion



        #region Factory Methods

        /// <summary>
        /// Produces an empty list; GetEmptyList and the empty ID list case use it without querying.
        /// </summary>
        protected PurchaseOrderList() { /* require use of factory methods */ }

        internal static PurchaseOrderList Get
                    (string Filter, int MaxRecords, List<Guid> IDList)
        {

            // Lets code in this assembly combine a filter, a row cap and an optional ID list in
            // one call.
            return (PurchaseOrderList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }

        public static PurchaseOrderList GetListByCriteria(string xmlCriteria)
        {
            // Passes -1 as the row cap and no ID list, so the query has no TOP clause and is
            // filtered only by the XML.
            return (PurchaseOrderList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }

        public static PurchaseOrderList GetListForSingleItem(Guid PurchaseOrderID)
        {
            return GetListFromIDList(new List<Guid> { PurchaseOrderID });
        }
        public static PurchaseOrderList GetListFromIDList(List<Guid> IDList)
        {
            // An empty ID list returns an empty list at once without touching the database.
            if (IDList.Count == 0)
                return new PurchaseOrderList();
            // The filter string is empty because the ID list takes its place in the WHERE clause.
            return (PurchaseOrderList)DataPortal.Fetch(new Criteria("", IDList, -1));
        }

        public static PurchaseOrderList GetEmptyList()
        {
            return new PurchaseOrderList();
        }


        #endregion

        #region Data Access

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;

            DBCommandWrapper cm = null;
            // ~MAXRECS~ marks where a TOP clause goes; the LEFT OUTER JOINs keep purchase orders
            // that have no client, vendor, project or matching user.
            string q = "SELECT ~MAXRECS~ aPurchaseOrder.aID, aPurchaseOrder.aPONumber, aPurchaseOrder.aStatus, aClient.aID AS aClientID, aClient.aName AS aClientName, " +
                " aPurchaseOrder.aReferenceNumber, aVendor.aID AS aVendorID, aVendor.aName AS aVendorName, aProject.aID AS aProjectID, aProject.aName AS aProjectName, " +
                " aPurchaseOrder.aOrderedDate, aPurchaseOrder.aExpectedReceiveDate, aPurchaseOrder.aCreated AS aCreatedDate, aPurchaseOrder.aModified AS aModifiedDate, aCreatorUser.aInitials AS aCreatorInitials, " +
                " aModifierUser.aInitials AS aModifierInitials,  aPurchaseOrder.aCustom1,  aPurchaseOrder.aCustom2, aPurchaseOrder.aCustom3, " +
                " aPurchaseOrder.aCustom4,  aPurchaseOrder.aCustom5, aPurchaseOrder.aCustom6,  aPurchaseOrder.aCustom7, aPurchaseOrder.aCustom8, " +
                " aPurchaseOrder.aCustom9,  aPurchaseOrder.aCustom0 FROM aPurchaseOrder LEFT OUTER JOIN aUser aModifierUser ON aPurchaseOrder.aModifier = aModifierUser.aID " +
                " LEFT OUTER JOIN aUser aCreatorUser ON aPurchaseOrder.aCreator = aCreatorUser.aID LEFT OUTER JOIN aClient ON aPurchaseOrder.aDropShipToClientID = aClient.aID " +
                " LEFT OUTER JOIN aVendor ON aPurchaseOrder.aVendorID = aVendor.aID LEFT OUTER JOIN aProject ON aPurchaseOrder.aProjectID = aProject.aID ";

            // Example: MaxRecords 50 yields SELECT TOP 50 ...; 0 or -1 removes the marker and
            // every matching row is returned.
            if (crit.MaxRecords > 0)
                q = q.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
            else
                q = q.Replace("~MAXRECS~", "");

            if (crit.IDList != null)
            {
                //restrict to the requested purchase orders
                StringBuilder sbIN = new StringBuilder();
                // Each ID is appended as a quoted, braced, upper-case GUID followed by a comma.
                sbIN.Append(" WHERE (aPurchaseOrder.aID in (");
                foreach (Guid gItem in crit.IDList)
                {
                    sbIN.Append("'");
                    sbIN.Append("{");
                    sbIN.Append(gItem.ToString().ToUpperInvariant());
                    sbIN.Append("}");
                    sbIN.Append("',");
                }
                // Drops the comma after the last ID, so for two IDs the clause ends in
                // ('{X}','{Y}')) before the sort order is added.
                sbIN.Length = sbIN.Length - 1;
                sbIN.Append(")) ");
                // With an ID list only the sort order from the criteria XML is applied.
                cm = DBUtil.DB.GetSqlStringCommandWrapper(q + sbIN.ToString() + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML));
            }
            else
                cm = DBUtil.DB.GetSqlStringCommandWrapper(q + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, true) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML));

            //get the main list object
            using (SafeDataReader dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cm)))
            {
                // SafeDataReader supplies defaults for null columns, so unmatched joins give
                // Guid.Empty IDs and empty names rather than errors.
                while (dr.Read())
                {
                    PurchaseOrderListInfo obj = new PurchaseOrderListInfo();

                    // aPONumber is read as an integer and shown as its text, e.g. 1042 becomes
                    // "1042", with the purchase order ID as the cell value.
                    obj.mPONumber=new GridNameValueCellItem(dr.GetGuid("aID") ,dr.GetInt32("aPONumber").ToString(), RootObjectTypes.PurchaseOrder);
                    obj.mClient = new GridNameValueCellItem(dr.GetGuid("aClientID"), dr.GetString("aClientName"), RootObjectTypes.Client);
                    obj.mVendor = new GridNameValueCellItem(dr.GetGuid("aVendorID"), dr.GetString("aVendorName"), RootObjectTypes.Vendor);
                    obj.mProject = new GridNameValueCellItem(dr.GetGuid("aProjectID"), dr.GetString("aProjectName"), RootObjectTypes.Project);

                    obj.mReferenceNumber = dr.GetString("aReferenceNumber");
                    // Stored order dates are converted to local time, as the created and modified
                    // times are below.
                    obj.mOrderedDate = DBUtil.ToLocal(dr.GetSmartDate("aOrderedDate"));
                    obj.mExpectedReceiveDate = DBUtil.ToLocal(dr.GetSmartDate("aExpectedReceiveDate"));

                    // Created and modified are plain DateTime values here, unlike the SmartDate
                    // order dates.
                    obj.mCreated = DBUtil.ToLocal(dr.GetDateTime("aCreatedDate"));
                    obj.mModified = DBUtil.ToLocal(dr.GetDateTime("aModifiedDate"));

                    obj.mCreatorInitials = dr.GetString("aCreatorInitials");
                    obj.mModifierInitials = dr.GetString("aModifierInitials");

                    // aStatus is read as a 16-bit integer and cast straight to
                    // PurchaseOrderStatus.
                    obj.mStatus = (PurchaseOrderStatus)dr.GetInt16("aStatus");


                    // Every custom column named in the SELECT is copied into the row.
                    obj.mCustom0 = dr.GetString("aCustom0");
                    obj.mCustom1 = dr.GetString("aCustom1");
                    obj.mCustom2 = dr.GetString("aCustom2");
                    obj.mCustom3 = dr.GetString("aCustom3");
                    obj.mCustom4 = dr.GetString("aCustom4");
                    obj.mCustom5 = dr.GetString("aCustom5");
                    obj.mCustom6 = dr.GetString("aCustom6");
                    obj.mCustom7 = dr.GetString("aCustom7");
                    obj.mCustom8 = dr.GetString("aCustom8");
                    obj.mCustom9 = dr.GetString("aCustom9");


                    // Rows go into InnerList in the order the query returns them.
                    InnerList.Add(obj);
                }
            }
        }

        #endregion

    }
}
