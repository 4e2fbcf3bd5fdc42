/*
 * Lists open part requests from work orders, limited to parts whose wholesaler or alternative
 * wholesaler is a given vendor. A request is open here when it has no purchase order item and its
 * work order is not closed. GetList puts the vendor ID in a Criteria and calls DataPortal.Fetch,
 * which runs DataPortal_Fetch. That method executes one parameterized query and maps each row to a
 * read-only PartWorkorderItemRequestByVendorListInfo, marking rows where the vendor is the part's
 * alternative wholesaler.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using GARRATO.Data;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class PartWorkorderItemRequestByVendorList : ReadOnlyCollectionBase
    {
        #region Constructors

        /// <summary>
        /// Constructor
        /// </summary>
        protected PartWorkorderItemRequestByVendorList() { }

        #endregion

        #region Business Methods

        /// <summary>
        /// Return a specific list item. This is the DEFAULT COLLECTION!!
        /// </summary>
        public PartWorkorderItemRequestByVendorListInfo this[int Item]
        {
            // The query has no ORDER BY, so items are in whatever order the database returns.
            get { return (PartWorkorderItemRequestByVendorListInfo)List[Item]; }
        }
        #endregion
        #region Factory Methods

        /// <summary>
        /// Factory method. Returns a PartWorkorderItemRequestByVendorList list.
        /// </summary>
        public static PartWorkorderItemRequestByVendorList GetList(Guid WholesalerID)
        {
            return (PartWorkorderItemRequestByVendorList)DataPortal.Fetch(new Criteria(WholesalerID));
        }

        public static PartWorkorderItemRequestByVendorList GetEmptyList()
        {
            // Builds an empty collection without touching the database.
            return new PartWorkorderItemRequestByVendorList();
        }
        #endregion
        #region Data Access

        /// <summary>
        /// Load a GarroNex List
        /// </summary>
        /// <param name="Criteria">The selection criteria</param>
        protected override void DataPortal_Fetch(Object Criteria)
        {
            Criteria crit = (Criteria)Criteria;

            SafeDataReader dr = null;
            // The finally block closes the reader even if a row conversion throws.
            try
            {

                // LEFT OUTER JOINs keep a request whose warehouse, manufacturer, work order or
                // requesting user row is missing. The WHERE clause still needs the work order's
                // closed flag and the part's vendor columns to match.
                GARRATO.Data.DBCommandWrapper cmd = DBUtil.DB.GetSqlStringCommandWrapper(
                      "SELECT aWorkorderService.aServiceNumber, aUser.aFirstName, "
                        + " aUser.aLastName, aUser.aInitials, "
                        + " aUser.aEmployeeNumber, AREGION.ANAME AS AREGIONNAME, aPart.aCost, aPart.aPartNumber, "
                        + " aPart.aName AS aPARTNAME, aVendor.aName AS aMANUFACTURERNAME, aWorkorderItemPartRequest.aCreated AS aDATEREQUESTED," +
                        "aWorkorderItemPartRequest.aID AS REQUESTID, aWorkorderItemPartRequest.aQuantity, "
                        + " aWorkorderItemPartRequest.aPartID AS aPARTID,aWorkorderItemPartRequest.aCreator AS REQUESTUSERID, aPartWarehouse.aName AS aWAREHOUSENAME, "
                        + " aWorkorderItemPartRequest.aPartWarehouseID AS aWAREHOUSEID, APART.AALTERNATIVEWHOLESALERID "
                        + " FROM  AWORKORDERITEMPARTREQUEST "
                        + " LEFT OUTER JOIN APARTWAREHOUSE ON "
                        + "(AWORKORDERITEMPARTREQUEST.APARTWAREHOUSEID=APARTWAREHOUSE.AID) "
                        + " LEFT OUTER JOIN APART ON "
                        + "(AWORKORDERITEMPARTREQUEST.APARTID = APART.AID) "
                        + " LEFT OUTER JOIN AVENDOR ON (APART.AMANUFACTURERID=AVENDOR.AID) "
                        + " LEFT OUTER JOIN AWORKORDERITEM ON "
                        + "(AWORKORDERITEMPARTREQUEST.AWORKORDERITEMID=AWORKORDERITEM.AID) "
                        + " LEFT OUTER JOIN AWORKORDERSERVICE ON "
                        + "(AWORKORDERITEM.AWORKORDERID=AWORKORDERSERVICE.AWORKORDERID) "
                        + " LEFT OUTER JOIN AWORKORDER ON "
                        + "(AWORKORDERITEM.AWORKORDERID=AWORKORDER.AID) "
                        + " LEFT OUTER JOIN AUSER ON "
                        + "(AWORKORDERITEMPARTREQUEST.ACREATOR=AUSER.AID) "
                        + " LEFT OUTER JOIN AREGION ON "
                        + "(AUSER.AREGIONID=AREGION.AID) "
                        + "WHERE (aWorkorderItemPartRequest.aPurchaseOrderItemID IS NULL AND AWORKORDER.ACLOSED = @FALSE) AND (aPart.aWholesalerID = @ID OR APART.AALTERNATIVEWHOLESALERID = @ID) ");

                // The same @ID parameter serves both the wholesaler test and the alternative
                // wholesaler test.
                cmd.AddInParameter("@ID", DbType.Guid, crit.WholesalerID);
                // False is passed as a typed boolean parameter, so the closed-flag test does not
                // depend on how the database writes boolean literals.
                cmd.AddInParameter("@FALSE", DbType.Boolean, false);
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));
                while (dr.Read())
                {
                    PartWorkorderItemRequestByVendorListInfo Info = new PartWorkorderItemRequestByVendorListInfo();

                    Info.mPartID = dr.GetGuid("aPARTID");
                    Info.mPartName = dr.GetString("aPARTNAME");
                    Info.mPartWarehouseID = dr.GetGuid("aWAREHOUSEID");
                    Info.mPartWarehouseName = dr.GetString("aWAREHOUSENAME");
                    // The creation time of the request is passed through DBUtil.ToLocal before it
                    // is stored.
                    Info.mDateRequested = DBUtil.ToLocal(dr.GetSmartDate("aDATEREQUESTED"));
                    Info.mManufacturer = dr.GetString("aMANUFACTURERNAME");
                    Info.mPartNumber = dr.GetString("aPartNumber");
                    Info.mQuantity = dr.GetDecimal("aQuantity");
                    Info.mServiceNumber = dr.GetInt32("aServiceNumber");
                  
                        // The requester's name is built from first name, last name, initials,
                        // employee number and region name, using the global scheduleable-user name
                        // format.
                        Info.mRequestedBy = User.NameFormatter(dr.GetString("aFirstName"),
                                                                    dr.GetString("aLastName"),
                                                                    dr.GetString("aInitials"),
                                                                    dr.GetString("aEmployeeNumber"),
                                                                    dr.GetString("AREGIONNAME"), AyaBizUtils.GlobalSettings.DefaultScheduleableUserNameDisplayFormat);
                    Info.mPartCost = dr.GetDecimal("aCost");
                    Info.mWorkorderItemPartRequestID = dr.GetGuid("REQUESTID");
                    Info.mRequestedByID = dr.GetGuid("REQUESTUSERID");
                    // True when the part's alternative wholesaler equals the requested vendor,
                    // even if the main wholesaler matches too. A row that matched only through
                    // aWholesalerID gets false.
                    Info.mIsAlternativeVendor = dr.GetGuid("AALTERNATIVEWHOLESALERID").Equals(crit.WholesalerID);
                    this.InnerList.Add(Info);
                }
                return;
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }
        #endregion

        #region inner sub class to define a single record

        [Serializable()]
        public struct PartWorkorderItemRequestByVendorListInfo
        {
            internal Guid mWorkorderItemPartRequestID;
            internal Guid mPartID;
            internal string mPartName;
            internal string mPartNumber;
            internal string mManufacturer;
            internal CSLA.SmartDate mDateRequested;
            internal int mServiceNumber;
            internal string mRequestedBy;
            internal Guid mRequestedByID;
            internal Guid mPartWarehouseID;
            internal string mPartWarehouseName;
            internal decimal mQuantity;
            internal decimal mPartCost;
            internal bool mIsAlternativeVendor;
            public Guid WorkorderItemPartRequestID
            {
                get { return mWorkorderItemPartRequestID; }
            }
            public Guid PartID
            {
                get { return mPartID; }
            }
            public string LT_O_Part
            {
                get { return mPartName; }
            }
            public string LT_Part_Label_PartNumber
            {
                get { return mPartNumber; }
            }
            [SqlColumnName("aWorkorderItemPartRequest.aCreated")]
            public object LT_Common_Label_Created
            {
                // Returns SmartDate.DBValue, so an empty date reaches the grid as a database null
                // rather than a date value.
                get { return mDateRequested.DBValue; }
            }
            public int LT_O_Workorder
            {
                get { return mServiceNumber; }
            }
            public string LT_PurchaseOrderItem_Label_PartRequestedByID
            {
                get { return mRequestedBy; }
            }
            public Guid RequestedByID
            {
                get { return mRequestedByID; }
            }
            public Guid PartWarehouseID
            {
                get { return mPartWarehouseID; }
            }
            public string LT_O_PartWarehouse
            {
                get { return mPartWarehouseName; }
            }
            /// <summary>
            /// Exposes the quantity asked for on the request.
            /// </summary>
            public decimal REQUIRED
            {
                get { return mQuantity; }
            }
            public decimal PartCost
            {
                get { return mPartCost; }
            }
            public bool IsAlternativeVendor
            {
                get { return mIsAlternativeVendor; }
            }

        }
        #endregion

        /// <summary>
        /// Inner class to handle criteria
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// Compared with both the wholesaler column and the alternative wholesaler column in
            /// the fetch.
            /// </summary>
            public Guid WholesalerID;
            public Criteria(Guid _WholesalerID)
            {
                WholesalerID = _WholesalerID;
            }
        }

    }
}
