/*
 * Builds a read-only, grid-ready list with one row per part line recorded on the work order items
 * of preventive maintenance work orders. Each row also carries fields from the work order, its
 * client and the item. The static factories each wrap their arguments in a Criteria object and
 * pass it to DataPortal.Fetch, which ends in DataPortal_Fetch. That method builds one joined SQL
 * query, narrows it either by an explicit list of part record IDs or by grid filter XML, and turns
 * each result row into a WorkorderPMPartListInfo struct. Tax codes are loaded once per fetch and
 * used to compute the money columns for every row before it is added to the inner list.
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
    /// Read only list of the part records on WorkorderPreventiveMaintenance work order items
    /// </summary>
    [Serializable()]
    public class WorkorderPMPartList : ReadOnlyCollectionBase
    {
        /// <summary>
        /// Kept protected so callers get instances through the static factories; GetEmptyList and
        /// GetListFromIDList call it directly to return a list that never touches the database.
        /// </summary>
        protected WorkorderPMPartList()
        {
        }

        /// <summary>
        /// Positional access to a fetched row; the cast is needed because the underlying list
        /// stores rows as object.
        /// </summary>
        public WorkorderPMPartListInfo this[int Item]
        {
            get { return (WorkorderPMPartListInfo)List[Item]; }
        }

        /// <summary>
        /// Scans rows in order and returns the first whose work order cell matches ItemID; that
        /// cell is built in DataPortal_Fetch from aWorkorderID with the preventive maintenance
        /// number as its display text. If no row matches, it returns "Missing: " followed by the
        /// Guid text instead of throwing.
        /// </summary>
        public string this[Guid ItemID]
        {
            get
            {
                foreach (WorkorderPMPartListInfo item in List)
                    if (item.mWorkorder.Value == ItemID)
                        return item.mWorkorder.Display;
                return "Missing: " + ItemID.ToString();
            }
        }

        /// <summary>
        /// A linear scan that relies on WorkorderPMPartListInfo.Equals, so a row counts as
        /// contained when any row has the same part record ID, even if its other fields differ.
        /// </summary>
        public bool Contains(WorkorderPMPartListInfo obj)
        {
            foreach (WorkorderPMPartListInfo item in List)
                if (item.Equals(obj))
                    return true;
            return false;
        }

        /// <summary>
        /// These static descriptors let report and grid code find the record type, base object type
        /// and keys without holding an instance; LocaleKey is the only instance member among them.
        /// </summary>
        public static string ReportKey { get { return "WorkorderPMPartList"; } }
        public static string DetailedReportKey { get { return ""; } }
        public static RootObjectTypes BaseObjectType { get { return RootObjectTypes.WorkorderPreventiveMaintenance; } }
        public static Type ListRecordType { get { return typeof(WorkorderPMPartListInfo); } }
        public string LocaleKey { get { return "WorkorderItem.Label.Parts"; } }
        /// <summary>
        /// Names the hidden part record ID property on WorkorderPMPartListInfo, so a row is
        /// identified by its part line rather than by its work order or item.
        /// </summary>
        public static string IDField { get { return "LT_WorkorderItemPart_Label_ID"; } }
        /// <summary>
        /// Reuses the detailed ID field of WorkorderPMList.
        /// </summary>
        public static string IDFieldDetailed { get { return WorkorderPMList.IDFieldDetailed; } }

        /// <summary>
        /// Passes both a filter and an ID list; when IDList is non-null, DataPortal_Fetch uses only
        /// the ID path and the Filter text has no effect, while MaxRecords still applies.
        /// </summary>
        internal static WorkorderPMPartList Get(string Filter, int MaxRecords, List<Guid> IDList)
        {
            return (WorkorderPMPartList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }

        /// <summary>
        /// A null ID list makes the fetch take the grid filter path, and -1 means no TOP limit.
        /// </summary>
        public static WorkorderPMPartList GetList(string xmlCriteria)
        {
            return (WorkorderPMPartList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }

        /// <summary>
        /// Wraps the single part record ID in a one-item list, so the fetch filters on
        /// aWorkorderItemPart.aID rather than on a work order ID.
        /// </summary>
        public static WorkorderPMPartList GetListForSingleItem(Guid WorkorderItemPartID)
        {
            return GetListFromIDList(new List<Guid>() { WorkorderItemPartID });
        }

        /// <summary>
        /// Expects a non-null list.
        /// </summary>
        public static WorkorderPMPartList GetListFromIDList(List<Guid> IDList)
        {
            // An empty list returns an empty collection at once and skips the database round trip.
            if (IDList.Count == 0)
                return new WorkorderPMPartList();
            return (WorkorderPMPartList)DataPortal.Fetch(new Criteria("", IDList, -1));
        }

        /// <summary>
        /// Returns a list with no rows and no query.
        /// </summary>
        public static WorkorderPMPartList GetEmptyList()
        {
            return new WorkorderPMPartList();
        }

        /// <summary>
        /// One flat grid row. Each internal m-field is filled in DataPortal_Fetch and exposed
        /// through a read-only property whose attributes tell the grid how to show, filter and link
        /// that column.
        /// </summary>
        [Serializable()]
        public struct WorkorderPMPartListInfo
        {
            /// <summary>
            /// The same work order Guid is also stored as the value of mWorkorder; this copy backs
            /// a hidden column.
            /// </summary>
            internal Guid mWorkorderID;
            [Display(DisplayType.Hidden)]
            public Guid LT_Workorder_Label_ID { get { return mWorkorderID; } }

            /// <summary>
            /// Two-argument SqlColumnName attributes name the text column first and the ID column
            /// second, matching the name and ID columns the fetch reads into the cell. This cell
            /// shows the PM number as a string, hence CompareAs StringToInt32.
            /// </summary>
            internal GridNameValueCellItem mWorkorder;
            [SqlColumnName("aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber", "aWorkorder.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderPreventiveMaintenance, CompareAs = CompareType.StringToInt32)]
            public GridNameValueCellItem LT_O_WorkorderPreventiveMaintenance { get { return mWorkorder; } }

            internal GridNameValueCellItem mClient;
            [SqlColumnName("aClient.aName", "aClient.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Client)]
            public GridNameValueCellItem LT_O_Client { get { return mClient; } }

            internal GridNameValueCellItem mProject;
            [SqlColumnName("aProject.aName", "aProject.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Project)]
            public GridNameValueCellItem LT_O_Project { get { return mProject; } }

            internal GridNameValueCellItem mRegion;
            [SqlColumnName("aRegion.aName", "aRegion.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region)]
            public GridNameValueCellItem LT_O_Region { get { return mRegion; } }

            internal GridNameValueCellItem mCategory;
            [SqlColumnName("aWorkorderCategory.aName", "aWorkorderCategory.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderCategory)]
            public GridNameValueCellItem LT_O_WorkorderCategory { get { return mCategory; } }

            internal string mInternalReferenceNumber;
            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_InternalReferenceNumber { get { return mInternalReferenceNumber; } }

            internal string mCustomerReferenceNumber;
            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_CustomerReferenceNumber { get { return mCustomerReferenceNumber; } }

            internal string mCustomerContactName;
            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_CustomerContactName { get { return mCustomerContactName; } }

            internal string mSummary;
            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_Summary { get { return mSummary; } }

            internal bool mOnsite;
            [Display(DisplayType.TrueFalse)]
            public bool LT_Workorder_Label_Onsite { get { return mOnsite; } }

            internal bool mServiceCompleted;
            [Display(DisplayType.TrueFalse)]
            public bool LT_Workorder_Label_ServiceCompleted { get { return mServiceCompleted; } }

            internal GridNameValueCellItem mClientGroup;
            [SqlColumnName("aClientGroup.aName", "aClientGroup.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.ClientGroup)]
            public GridNameValueCellItem LT_O_ClientGroup { get { return mClientGroup; } }

            internal GridNameValueCellItem mDispatchZone;
            [SqlColumnName("aDispatchZone.aName", "aDispatchZone.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.DispatchZone)]
            public GridNameValueCellItem LT_O_DispatchZone { get { return mDispatchZone; } }

            internal GridNameValueCellItem mStatus;
            /// <summary>
            /// ColorField must match the name of the hidden property holding the status colour,
            /// here LT_WorkorderStatus_Label_ARGB; renaming either breaks the link.
            /// </summary>
            [SqlColumnName("aWorkorderStatus.aName", "aWorkorderPreventiveMaintenance.aWorkorderStatusID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderStatus, Color = true, ColorField = "LT_WorkorderStatus_Label_ARGB")]
            public GridNameValueCellItem LT_O_WorkorderStatus { get { return mStatus; } }

            /// <summary>
            /// The colour integer read from the status table's AARGB column; it is hidden from
            /// display and referenced only through ColorField.
            /// </summary>
            internal int mStatusARGB;
            [Display(DisplayType.Hidden)]
            public int LT_WorkorderStatus_Label_ARGB { get { return mStatusARGB; } }

            /// <summary>
            /// CSLA's SmartDate.DBValue returns DBNull for an empty date, so these date properties
            /// are typed object rather than DateTime.
            /// </summary>
            internal SmartDate mStopGeneratingDate;
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderPreventiveMaintenance_Label_StopGeneratingDate { get { return mStopGeneratingDate.DBValue; } }

            internal SmartDate mNextServiceDate;
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderPreventiveMaintenance_Label_NextServiceDate { get { return mNextServiceDate.DBValue; } }

            /// <summary>
            /// Read as a 16-bit integer and cast to AyaDayOfWeek, so the stored value must fit that
            /// enum.
            /// </summary>
            internal AyaDayOfWeek mDayOfTheWeek;
            [Display(DisplayType.ListAyaDayOfWeek)]
            public AyaDayOfWeek LT_WorkorderPreventiveMaintenance_Label_DayOfTheWeek { get { return mDayOfTheWeek; } }

            internal bool mActive;
            [SqlColumnName("aWorkorderPreventiveMaintenance.AACTIVE")]
            [Display(DisplayType.TrueFalse)]
            public bool LT_Common_Label_Active { get { return mActive; } }

            internal Guid mWorkorderItemID;
            [Display(DisplayType.Hidden)]
            public Guid LT_WorkorderItem_Label_ID { get { return mWorkorderItemID; } }

            internal string mWorkorderItemSummary;
            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Summary { get { return mWorkorderItemSummary; } }

            internal GridNameValueCellItem mWorkorderItemType;
            [SqlColumnName("aWorkorderItemType.aName", "aWorkorderItem.aTypeID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderItemType)]
            public GridNameValueCellItem LT_WorkorderItem_Label_TypeID { get { return mWorkorderItemType; } }

            internal SmartDate mRequestDate;
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderItem_Label_RequestDate { get { return mRequestDate.DBValue; } }

            internal GridNameValueCellItem mPriority;
            [SqlColumnName("aPriority.aName", "aWorkorderItem.aPriorityID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Priority)]
            public GridNameValueCellItem LT_WorkorderItem_Label_PriorityID { get { return mPriority; } }

            internal GridNameValueCellItem mWorkorderItemStatus;
            [SqlColumnName("aWorkorderItemStatus.aName", "aWorkorderItem.aWorkorderStatusID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderStatus, Color = true, ColorField = "WorkorderItemStatusARGB")]
            public GridNameValueCellItem LT_WorkorderItem_Label_WorkorderStatusID { get { return mWorkorderItemStatus; } }

            /// <summary>
            /// Target of the ColorField on the item status column above; the property name, not the
            /// label key, is what the attribute refers to.
            /// </summary>
            internal int mWorkorderItemStatusARGB;
            [Display(DisplayType.Hidden)]
            public int WorkorderItemStatusARGB { get { return mWorkorderItemStatusARGB; } }

            internal GridNameValueCellItem mSerial;
            [SqlColumnName("aUnit.aSerial", "aWorkorderItem.aUnitID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Unit)]
            public GridNameValueCellItem LT_Unit_Label_Serial { get { return mSerial; } }

            internal GridNameValueCellItem mUnitModel;
            [SqlColumnName("aUnitModel.aName", "aUnit.aUnitModelID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitModel)]
            public GridNameValueCellItem LT_O_UnitModel { get { return mUnitModel; } }

            internal GridNameValueCellItem mWorkorderItemUnitServiceType;
            [SqlColumnName("aUnitServiceType.aName", "aWorkorderItem.aWorkorderItemUnitServiceTypeID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitServiceType)]
            public GridNameValueCellItem LT_O_UnitServiceType { get { return mWorkorderItemUnitServiceType; } }

            internal bool mWarrantyService;
            [Display(DisplayType.TrueFalse)]
            public bool LT_WorkorderItem_Label_WarrantyService { get { return mWarrantyService; } }

            internal string mTechNotes;
            [SqlColumnName("grid")]
            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_TechNotes { get { return mTechNotes; } }

            /// <summary>
            /// Each row's identity key, read from aWorkorderItemPart.aID; it backs IDField and
            /// Equals.
            /// </summary>
            internal Guid mWorkorderItemPartID;
            [Display(DisplayType.Hidden)]
            public Guid LT_WorkorderItemPart_Label_ID { get { return mWorkorderItemPartID; } }

            internal GridNameValueCellItem mPart;
            [SqlColumnName("aPart.aPartNumber", "aWorkorderItemPart.aPartID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Part)]
            public GridNameValueCellItem LT_WorkorderItemPart_Label_PartID { get { return mPart; } }

            internal GridNameValueCellItem mPartWarehouse;
            [SqlColumnName("aPartWarehouse.aName", "aWorkorderItemPart.aPartWarehouseID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.PartWarehouse)]
            public GridNameValueCellItem LT_WorkorderItemPart_Label_PartWarehouseID { get { return mPartWarehouse; } }

            internal string mTaxPartSale;
            [Display(DisplayType.Text)]
            public string LT_WorkorderItemPart_Label_TaxPartSaleID { get { return mTaxPartSale; } }

            /// <summary>
            /// The tax rate and flag columns come from the TaxCodeList entry chosen in the fetch,
            /// not from a column of the query.
            /// </summary>
            internal decimal mPartTaxA;
            [SqlColumnName("grid")]
            [Display(DisplayType.Percentage)]
            public decimal LT_TaxCode_Label_TaxA { get { return mPartTaxA; } }

            internal decimal mPartTaxB;
            [SqlColumnName("grid")]
            [Display(DisplayType.Percentage)]
            public decimal LT_TaxCode_Label_TaxB { get { return mPartTaxB; } }

            internal bool mPartTaxAExempt;
            [SqlColumnName("grid")]
            [Display(DisplayType.TrueFalse)]
            public bool LT_TaxCode_Label_TaxAExempt { get { return mPartTaxAExempt; } }

            internal bool mPartTaxBExempt;
            [SqlColumnName("grid")]
            [Display(DisplayType.TrueFalse)]
            public bool LT_TaxCode_Label_TaxBExempt { get { return mPartTaxBExempt; } }

            internal bool mPartTaxOnTax;
            [SqlColumnName("grid")]
            [Display(DisplayType.TrueFalse)]
            public bool LT_TaxCode_Label_TaxOnTax { get { return mPartTaxOnTax; } }

            internal string mPartCategory;
            [SqlColumnName("aPartCategory.aName")]
            [Display(DisplayType.Text)]
            public string LT_O_PartCategory { get { return mPartCategory; } }

            internal string mPartAssembly;
            [SqlColumnName("aPartAssembly.aName")]
            [Display(DisplayType.Text)]
            public string LT_O_PartAssembly { get { return mPartAssembly; } }

            internal string mDescription;
            [Display(DisplayType.Text)]
            public string LT_WorkorderItemPart_Label_Description { get { return mDescription; } }

            internal decimal mQuantity;
            [Display(DisplayType.DecimalNumber)]
            public decimal LT_WorkorderItemPart_Label_Quantity { get { return mQuantity; } }

            internal decimal mCost;
            [Display(DisplayType.Currency)]
            public decimal LT_WorkorderItemPart_Label_Cost { get { return mCost; } }

            internal decimal mPrice;
            [Display(DisplayType.Currency)]
            public decimal LT_WorkorderItemPart_Label_Price { get { return mPrice; } }

            internal decimal mDiscount;
            [Display(DisplayType.Percentage)]
            public decimal LT_WorkorderItemPart_Label_Discount { get { return mDiscount; } }

            /// <summary>
            /// Net, both tax values and line total are computed per row in DataPortal_Fetch from
            /// quantity, price, discount and the tax code; none is read from the database.
            /// </summary>
            internal decimal mNet;
            [SqlColumnName("grid")]
            [Display(DisplayType.Currency)]
            public decimal LT_UI_Label_NetValue { get { return mNet; } }

            internal decimal mTaxAValue;
            [SqlColumnName("grid")]
            [Display(DisplayType.Currency)]
            public decimal LT_TaxCode_Label_TaxAValue { get { return mTaxAValue; } }

            internal decimal mTaxBValue;
            [SqlColumnName("grid")]
            [Display(DisplayType.Currency)]
            public decimal LT_TaxCode_Label_TaxBValue { get { return mTaxBValue; } }

            internal decimal mLineTotal;
            [SqlColumnName("grid")]
            [Display(DisplayType.Currency)]
            public decimal LT_UI_Label_LineTotal { get { return mLineTotal; } }


            /// <summary>
            /// Compares only the part record ID, so two rows with different work order or item data
            /// but the same part line are equal; Contains depends on this.
            /// </summary>
            public bool Equals(WorkorderPMPartListInfo obj)
            {
                return mWorkorderItemPartID.Equals(obj.mWorkorderItemPartID);
            }
        }

        /// <summary>
        /// Carries the fetch arguments through the data portal, which is why it is serializable.
        /// Exactly one of CriteriaXML or IDList drives the WHERE clause.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// Null selects the grid filter path; non-null selects an IN list on part record IDs.
            /// </summary>
            public List<Guid> IDList;
            public string CriteriaXML;
            /// <summary>
            /// Values above zero become a TOP clause; zero or -1 means no limit.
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
        /// Runs through the CSLA data portal: it builds the query, chooses the filter path, then
        /// maps each reader row to a struct, computing the tax and total columns along the way.
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            // Loaded once before the read loop so each row looks up its tax code in memory rather
            // than querying per row.
            TaxCodeList taxcodes = TaxCodeList.GetList();
            UserPickList userlist = UserPickList.GetList(false);
            Criteria crit = (Criteria)Criteria;

            // The ~MAXRECS~ token is a placeholder replaced below. INNER JOIN to the preventive
            // maintenance table keeps only work orders that have such a record, and the chain of
            // LEFT OUTER JOINs keeps rows whose optional lookups are missing. The IS NOT NULL test
            // on aWorkorderItemPart.aID drops items without parts, so each row is one part line.
            string q = "SELECT ~MAXRECS~ " +
                "aWorkorder.aID AS aWorkorderID, aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber, ACLIENT.aName AS aClientName, ACLIENT.aID AS aClientID, " +
                "aProject.aName AS aProjectName, aProject.aID AS aProjectID, aRegion.aName AS aRegionName, aRegion.aID AS aRegionID, aWorkorderCategory.aName AS " +
                "aWorkorderCategoryName, aWorkorderCategory.aID AS aWorkorderCategoryID, aWorkorder.aInternalReferenceNumber, aWorkorder.aCustomerReferenceNumber, " +
                "aWorkorder.aCustomerContactName, aWorkorder.aSummary, aWorkorder.aOnsite, aWorkorder.aServiceCompleted, ACLIENT.aClientGroupID, aClientGroup.aName AS " +
                "aClientGroupName, ACLIENT.aDispatchZoneID, aDispatchZone.aName AS aDispatchZoneName, aWorkorderStatus.aName AS aWorkorderStatusName, " +
                "aWorkorderStatus.aID AS aWorkorderStatusID, aWorkorderStatus.AARGB, aWorkorderPreventiveMaintenance.aStopGeneratingDate, " +
                "aWorkorderPreventiveMaintenance.aNextServiceDate, aWorkorderPreventiveMaintenance.aDayOfTheWeek, aWorkorderPreventiveMaintenance.AACTIVE AS aPMActive, " +
                "AWORKORDERITEM.aID AS aWorkorderItemID, AWORKORDERITEM.aSummary AS aWORKORDERITEMSUMMARY, AWORKORDERITEM.aTypeID, aWorkorderItemType.aName AS " +
                "aTypeName, AWORKORDERITEM.aRequestDate, AWORKORDERITEM.aPriorityID, aPriority.aName AS aPriorityName, AWORKORDERITEM.aWorkorderStatusID AS " +
                "aWorkorderItemStatusID, aWorkorderItemStatus.aName AS aWorkorderItemStatusName, aWorkorderItemStatus.AARGB AS aWIARGB, AWORKORDERITEM.aUnitID, " +
                "aUnit.aSerial, AUNIT.ADESCRIPTION AS AUNITDESCRIPTION, aUnit.aUnitModelID, aUnitModel.aName AS aUnitModelName, aUnitModel.aModelNumber, " +
                "aUnitModelVendor.aName AS aUnitVendorName, AWORKORDERITEM.aWorkorderItemUnitServiceTypeID, aUnitServiceType.aName AS aWIUnitServiceTypeName, " +
                "AWORKORDERITEM.aWarrantyService, AWORKORDERITEM.aTechNotes, aWorkorderItemPart.aID AS aWorkorderItemDetailID, aWorkorderItemPart.aPartID, aPart.aName " +
                "AS aPartName, aPart.aPartNumber, aPart.aUPC, aPartManufacturers.aName AS aPartManufacturerName, aPartCategory.aName AS aPartCategoryName, " +
                "aPartAssembly.aName AS aPartAssemblyName, aWorkorderItemPart.aPartWarehouseID, aPartWarehouse.aName AS aPartWarehouseName, " +
                "aWorkorderItemPart.aTaxPartSaleID, aWorkorderItemPart.aDescription AS aWOIPartDescription, aWorkorderItemPart.aQuantity, aWorkorderItemPart.aCost, " +
                "aWorkorderItemPart.aPrice, aWorkorderItemPart.aDiscount " +
                "FROM AWORKORDER " +
                "LEFT OUTER JOIN ACLIENT ON (AWORKORDER.ACLIENTID=ACLIENT.AID) " +
                "LEFT OUTER JOIN AREGION ON (ACLIENT.AREGIONID=AREGION.AID) " +
                "LEFT OUTER JOIN ADISPATCHZONE ON (ACLIENT.ADISPATCHZONEID=ADISPATCHZONE.AID) " +
                "LEFT OUTER JOIN ACLIENTGROUP ON (ACLIENT.ACLIENTGROUPID=ACLIENTGROUP.AID) " +
                "LEFT OUTER JOIN AWORKORDERCATEGORY ON (AWORKORDER.AWORKORDERCATEGORYID=AWORKORDERCATEGORY.AID) " +
                "LEFT OUTER JOIN APROJECT ON (AWORKORDER.APROJECTID=APROJECT.AID) " +
                "INNER JOIN AWORKORDERPREVENTIVEMAINTENANCE ON (AWORKORDERPREVENTIVEMAINTENANCE.AWORKORDERID=AWORKORDER.AID) " +
                "LEFT OUTER JOIN AWORKORDERSTATUS ON (AWORKORDERPREVENTIVEMAINTENANCE.AWORKORDERSTATUSID=AWORKORDERSTATUS.AID) " +
                "LEFT OUTER JOIN AWORKORDERITEM ON (AWORKORDER.AID=AWORKORDERITEM.AWORKORDERID) " +
                "LEFT OUTER JOIN AWORKORDERSTATUS aWorkorderItemStatus ON (AWORKORDERITEM.AWORKORDERSTATUSID=aWorkorderItemStatus.AID) " +
                "LEFT OUTER JOIN APRIORITY ON (AWORKORDERITEM.APRIORITYID=APRIORITY.AID) " +
                "LEFT OUTER JOIN AUNITSERVICETYPE ON (AWORKORDERITEM.AWORKORDERITEMUNITSERVICETYPEID=AUNITSERVICETYPE.AID) " +
                "LEFT OUTER JOIN AWORKORDERITEMTYPE ON (AWORKORDERITEM.ATYPEID=AWORKORDERITEMTYPE.AID) " +
                "LEFT OUTER JOIN AUNIT ON (AUNIT.AID=AWORKORDERITEM.AUNITID) " +
                "LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID=AUNITMODEL.AID) " +
                "LEFT OUTER JOIN AVENDOR aUnitModelVendor ON (AUNITMODEL.AVENDORID=aUnitModelVendor.AID) " +
                "LEFT OUTER JOIN AWORKORDERITEMPART ON (AWORKORDERITEM.AID=AWORKORDERITEMPART.AWORKORDERITEMID) " +
                "LEFT OUTER JOIN APART ON (AWORKORDERITEMPART.APARTID=APART.AID) " +
                "LEFT OUTER JOIN APARTWAREHOUSE ON (AWORKORDERITEMPART.APARTWAREHOUSEID=APARTWAREHOUSE.AID) " +
                "LEFT OUTER JOIN APARTCATEGORY ON (APART.APARTCATEGORYID=APARTCATEGORY.AID) " +
                "LEFT OUTER JOIN APARTASSEMBLY ON (APART.APARTASSEMBLYID=APARTASSEMBLY.AID) " +
                "LEFT OUTER JOIN AVENDOR aPartManufacturers ON (APART.AMANUFACTURERID=aPartManufacturers.AID) " +
                "WHERE (aWorkorder.aWorkorderType = 2) AND (aWorkorderItemPart.aID IS NOT NULL) ";

            // Example: MaxRecords 50 turns the start into "SELECT TOP 50 aWorkorder.aID ..."; -1
            // simply removes the token.
            if (crit.MaxRecords > 0)
                q = q.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
            else
                q = q.Replace("~MAXRECS~", "");

            DBCommandWrapper cm;
            // The ID path orders by work order ID and applies neither the region filter nor any
            // grid criteria or sort; the other path relies on the criteria XML for both.
            if (crit.IDList != null)
            {
                StringBuilder sbIN = new StringBuilder();
                sbIN.Append(" AND (aWorkorderItemPart.aID in (");
                foreach (Guid gItem in crit.IDList)
                {
                    // Each Guid is written in braces and upper case inside quotes, so two IDs give
                    // " AND (aWorkorderItemPart.aID in ('{A…}','{B…}')) ".
                    sbIN.Append("'{");
                    sbIN.Append(gItem.ToString().ToUpperInvariant());
                    sbIN.Append("}',");
                }
                // Removes the comma left after the last quoted ID before the closing brackets are
                // appended.
                sbIN.Length = sbIN.Length - 1;
                sbIN.Append(")) ");
                cm = DBUtil.DB.GetSqlStringCommandWrapper(q + sbIN.ToString() + " ORDER BY aWorkorder.aID ");
            }
            else
            {
                // The grid criteria are appended to the existing WHERE clause, then the sort
                // columns follow, and DBUtil.AddRegionFilter is applied to the finished statement.
                cm = DBUtil.DB.GetSqlStringCommandWrapper(DBUtil.AddRegionFilter(q + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, false) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML)));
            }

            // CSLA's SafeDataReader returns defaults such as Guid.Empty, empty strings, zero and
            // false for nulls, which the many LEFT OUTER JOINs produce when a lookup row is
            // absent.
            using (SafeDataReader dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cm)))
            {
                while (dr.Read())
                {
                    WorkorderPMPartListInfo info = new WorkorderPMPartListInfo();
                    info.mWorkorderID = dr.GetGuid("aWorkorderID");
                    // The display text is the preventive maintenance number turned into a string;
                    // the indexer by Guid returns this text.
                    info.mWorkorder = new GridNameValueCellItem(dr.GetGuid("aWorkorderID"), dr.GetInt32("aPreventiveMaintenanceNumber").ToString(), RootObjectTypes.Workorder);
                    info.mClient = new GridNameValueCellItem(dr.GetGuid("aClientID"), dr.GetString("aClientName"), RootObjectTypes.Client);
                    info.mProject = new GridNameValueCellItem(dr.GetGuid("aProjectID"), dr.GetString("aProjectName"), RootObjectTypes.Project);
                    info.mRegion = new GridNameValueCellItem(dr.GetGuid("aRegionID"), dr.GetString("aRegionName"), RootObjectTypes.Region);
                    info.mCategory = new GridNameValueCellItem(dr.GetGuid("aWorkorderCategoryID"), dr.GetString("aWorkorderCategoryName"), RootObjectTypes.WorkorderCategory);
                    info.mInternalReferenceNumber = dr.GetString("aInternalReferenceNumber");
                    info.mCustomerReferenceNumber = dr.GetString("aCustomerReferenceNumber");
                    info.mCustomerContactName = dr.GetString("aCustomerContactName");
                    info.mSummary = dr.GetString("aSummary");
                    info.mOnsite = dr.GetBoolean("aOnsite");
                    info.mServiceCompleted = dr.GetBoolean("aServiceCompleted");
                    info.mClientGroup = new GridNameValueCellItem(dr.GetGuid("aClientGroupID"), dr.GetString("aClientGroupName"), RootObjectTypes.ClientGroup);
                    info.mDispatchZone = new GridNameValueCellItem(dr.GetGuid("aDispatchZoneID"), dr.GetString("aDispatchZoneName"), RootObjectTypes.DispatchZone);
                    info.mStatus = new GridNameValueCellItem(dr.GetGuid("aWorkorderStatusID"), dr.GetString("aWorkorderStatusName"), RootObjectTypes.WorkorderStatus);
                    info.mStatusARGB = dr.GetInt32("AARGB");
                    // Request, next service and stop dates all pass through DBUtil.ToLocal before
                    // being stored.
                    info.mStopGeneratingDate = DBUtil.ToLocal(dr.GetSmartDate("aStopGeneratingDate"));
                    info.mNextServiceDate = DBUtil.ToLocal(dr.GetSmartDate("aNextServiceDate"));
                    info.mDayOfTheWeek = (AyaDayOfWeek)dr.GetInt16("aDayOfTheWeek");
                    info.mActive = dr.GetBoolean("aPMActive");
                    info.mWorkorderItemID = dr.GetGuid("aWorkorderItemID");
                    info.mWorkorderItemSummary = dr.GetString("aWORKORDERITEMSUMMARY");
                    info.mWorkorderItemType = new GridNameValueCellItem(dr.GetGuid("aTypeID"), dr.GetString("aTypeName"), RootObjectTypes.WorkorderItemType);
                    info.mRequestDate = DBUtil.ToLocal(dr.GetSmartDate("aRequestDate"));
                    info.mPriority = new GridNameValueCellItem(dr.GetGuid("aPriorityID"), dr.GetString("aPriorityName"), RootObjectTypes.Priority);
                    info.mWorkorderItemStatus = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemStatusID"), dr.GetString("aWorkorderItemStatusName"), RootObjectTypes.WorkorderStatus);
                    info.mWorkorderItemStatusARGB = dr.GetInt32("aWIARGB");
                    // The unit cell shows text built by Unit.UnitNameFormatter from model number,
                    // model name, vendor, serial and description, in the order set by the global
                    // default unit name format, while its value stays the unit ID.
                    info.mSerial = new GridNameValueCellItem(dr.GetGuid("aUnitID"), Unit.UnitNameFormatter(dr.GetString("aModelNumber"), dr.GetString("aUnitModelName"), dr.GetString("aUnitVendorName"), dr.GetString("aSerial"), dr.GetString("AUNITDESCRIPTION"), AyaBizUtils.GlobalSettings.DefaultUnitNameDisplayFormat), RootObjectTypes.Unit);
                    // Combines the model name, passed through AyaBizUtils.SS with a trailing
                    // space, with the model number.
                    info.mUnitModel = new GridNameValueCellItem(dr.GetGuid("aUnitModelID"), AyaBizUtils.SS("", dr.GetString("aUnitModelName"), " ") + dr.GetString("aModelNumber"), RootObjectTypes.UnitModel);
                    info.mWorkorderItemUnitServiceType = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemUnitServiceTypeID"), dr.GetString("aWIUnitServiceTypeName"), RootObjectTypes.UnitServiceType);
                    info.mWarrantyService = dr.GetBoolean("aWarrantyService");
                    info.mTechNotes = dr.GetString("aTechNotes");
                    info.mWorkorderItemPartID = dr.GetGuid("aWorkorderItemDetailID");
                    // Like the unit cell, the part cell's text comes from a formatter driven by
                    // the global default part display format, while its ID stays aPartID.
                    info.mPart = new GridNameValueCellItem(dr.GetGuid("aPartID"), Part.PartDisplayFormatter(dr.GetString("aPartName"), dr.GetString("aPartNumber"), dr.GetString("aUPC"), dr.GetString("aPartManufacturerName"), dr.GetString("aPartCategoryName"), dr.GetString("aPartAssemblyName"), AyaBizUtils.GlobalSettings.DefaultPartDisplayFormat), RootObjectTypes.Part);
                    info.mPartWarehouse = new GridNameValueCellItem(dr.GetGuid("aPartWarehouseID"), dr.GetString("aPartWarehouseName"), RootObjectTypes.PartWarehouse);
                    // A null tax ID becomes Guid.Empty through SafeDataReader, which selects the
                    // no-tax branch below.
                    Guid taxID = dr.GetGuid("aTaxPartSaleID");
                    if (taxID != Guid.Empty)
                    {
                        // Copies the name, both rates and the three flags from the tax code into
                        // the row, so those columns reflect the tax list loaded at the start of
                        // this fetch.
                        TaxCodeList.TaxCodeListInfo tax = taxcodes[taxID];
                        info.mTaxPartSale = tax.Name;
                        info.mPartTaxA = tax.TaxA;
                        info.mPartTaxB = tax.TaxB;
                        info.mPartTaxAExempt = tax.TaxAExempt;
                        info.mPartTaxBExempt = tax.TaxBExempt;
                        info.mPartTaxOnTax = tax.TaxOnTax;
                    }
                    else
                    {
                        // With no tax code the row shows a blank name, zero rates, both exemptions
                        // set and no tax on tax, so both tax values compute to zero below.
                        info.mTaxPartSale = "";
                        info.mPartTaxA = 0;
                        info.mPartTaxB = 0;
                        info.mPartTaxAExempt = true;
                        info.mPartTaxBExempt = true;
                        info.mPartTaxOnTax = false;
                    }
                    info.mPartCategory = dr.GetString("aPartCategoryName");
                    info.mPartAssembly = dr.GetString("aPartAssemblyName");
                    info.mDescription = dr.GetString("aWOIPartDescription");
                    info.mQuantity = dr.GetDecimal("aQuantity");
                    info.mCost = dr.GetDecimal("aCost");
                    info.mPrice = dr.GetDecimal("aPrice");
                    info.mDiscount = dr.GetDecimal("aDiscount");
                    // Net is rounded to cents at each step, away from zero. Example: quantity 3 at
                    // price 12.50 gives 37.50.
                    info.mNet = Decimal.Round(info.mQuantity * info.mPrice, 2, MidpointRounding.AwayFromZero);
                    // Discount is taken as a fraction of net. Continuing the example, 0.10 gives
                    // 3.75, leaving a net of 33.75.
                    info.mNet -= Decimal.Round(info.mNet * info.mDiscount, 2, MidpointRounding.AwayFromZero);
                    // Example: a rate of 0.05 on 33.75 is 1.6875, which rounds to 1.69.
                    info.mTaxAValue = Decimal.Round(info.mNet * info.mPartTaxA, 2, MidpointRounding.AwayFromZero);
                    // With tax on tax, B is charged on net plus tax A. At a rate of 0.07, (33.75 +
                    // 1.69) × 0.07 = 2.4808, which rounds to 2.48; without it, 33.75 × 0.07 =
                    // 2.3625, which rounds to 2.36.
                    if (info.mPartTaxOnTax)
                        info.mTaxBValue = Decimal.Round((info.mNet + info.mTaxAValue) * info.mPartTaxB, 2, MidpointRounding.AwayFromZero);
                    else
                        info.mTaxBValue = Decimal.Round(info.mNet * info.mPartTaxB, 2, MidpointRounding.AwayFromZero);
                    // Sums the already rounded parts, so the example gives 33.75 + 1.69 + 2.48 =
                    // 37.92.
                    info.mLineTotal = Decimal.Round(info.mNet + info.mTaxBValue + info.mTaxAValue, 2, MidpointRounding.AwayFromZero);
                    // Rows go straight into the inner list in reader order; Contains and Equals do
                    // not stop duplicate part IDs from being added.
                    InnerList.Add(info);
                }
            }
        }
    }
}
