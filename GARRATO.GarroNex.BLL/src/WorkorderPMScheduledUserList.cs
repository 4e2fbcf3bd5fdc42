/*
 * Loads a read-only flat list for grid display, with one row for each user scheduled on an item of
 * a work order that has a preventive maintenance record. The static factories wrap either grid
 * criteria XML or a list of scheduled-user IDs in a private Criteria object and pass it to
 * DataPortal.Fetch, which ends in DataPortal_Fetch. That method builds one SQL query, reads each
 * row into a WorkorderPMScheduledUserListInfo struct and adds it to the inner list. User and rate
 * names come from pick lists loaded once per fetch. Start dates also get relative text from the
 * formatter the constructor creates for the current user's language. The indexers and Contains
 * only read the list once it is filled.
 */
using System;
using System.Collections.Generic;
using System.Data;
using CSLA;
using System.Data.SqlClient;
using GARRATO.Data;
using CSLA.Data;
using System.Text;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// The list of users scheduled on preventive maintenance work order items
    /// </summary>
    [Serializable()]
    public class WorkorderPMScheduledUserList : CSLA.ReadOnlyCollectionBase
    {

        /// <summary>
        /// The formatter is chosen once per list instance from the current user's language.
        /// DataPortal_Fetch uses it to turn each row's start date into relative text measured
        /// against a single reference time.
        /// </summary>
        private RelativeTimeFormatter _rtfm;

        /// <summary>
        /// Protected, so outside callers go through the static factories. GetEmptyList and the
        /// empty-ID guard in GetListFromIDList call it directly to get a list with no rows that
        /// still has its formatter set.
        /// </summary>
        protected WorkorderPMScheduledUserList()
        {
            _rtfm = RelativeTimeFormatter.GetItem(User.CurrentUserLanguage);
        }


        /// <summary>
        /// Strong typing to the collection item
        /// </summary>
        /// <param name="Item"></param>
        /// <returns></returns>
        public WorkorderPMScheduledUserListInfo this[int Item]
        {
            // The cast unboxes the stored struct, so the caller gets a copy and changes made to it
            // never reach the list.
            get { return (WorkorderPMScheduledUserListInfo)List[Item]; }
        }

        /// <summary>
        /// ToString of a guid you get the description, of the items in the list, ugly but necessary thanks to the nature of this list
        /// this should not be used for actual data operations, just for display of flat list items
        /// </summary>
        /// <param name="ItemID"></param>
        /// <returns></returns>
        public string this[Guid ItemID]
        {
            get
            {
                // A linear scan that matches on the work order ID, not the scheduled-user ID. When
                // several scheduled users share one work order, the first matching row's display
                // text is returned, and DataPortal_Fetch sets that text to the preventive
                // maintenance number.
                foreach (WorkorderPMScheduledUserListInfo r in List)
                {
                    if (r.mWorkorder.Value == ItemID)
                        return r.mWorkorder.Display;
                }
                // When no row has that work order, this returns readable text instead of throwing:
                // the prefix followed by the GUID's standard string form.
                return "Missing: " + ItemID.ToString();
            }
        }

        /// <summary>
        /// Tests membership by linear scan through the struct's Equals overload, which compares
        /// only the scheduled-user row ID. Two rows with the same ID count as equal even when their
        /// other fields differ.
        /// </summary>
        public bool Contains(WorkorderPMScheduledUserList.WorkorderPMScheduledUserListInfo obj)
        {
            foreach (WorkorderPMScheduledUserList.WorkorderPMScheduledUserListInfo l in List)
            {
                if (l.Equals(obj))
                    return true;
            }
            return false;
        }

        /// <summary>
        /// The static keys and labels let callers describe this list type without fetching an
        /// instance.
        /// </summary>
        public static string ReportKey
        {
            get
            {
                return "WorkorderPMScheduledUserList";
            }
        }

        public static string DetailedReportKey
        {
            get
            {
                return "";
            }
        }

        /// <summary>
        /// Names preventive maintenance work orders as the root object type behind the rows, the
        /// same type the work order column's Display attribute points its button at.
        /// </summary>
        public static RootObjectTypes BaseObjectType
        {
            get
            {
                return RootObjectTypes.WorkorderPreventiveMaintenance;
            }
        }

        /// <summary>
        /// Return the underlying record type for use in criteria
        /// </summary>
        /// <returns></returns>
        public static Type ListRecordType
        {
            get
            {
                return typeof(WorkorderPMScheduledUserListInfo);
            }
        }

        public String LocaleKey
        {
            get
            {
                return "WorkorderItem.Label.ScheduledUsers";
            }
        }


        /// <summary>
        /// Label of ID field for display of IDs in dialogs
        /// </summary>
        public static string IDField
        {
            get
            {
                // This text is the name of the hidden scheduled-user ID property on the row
                // struct, so dialogs that show IDs use the column that identifies each row.
                return "LT_WorkorderItemScheduledUser_Label_ID";
            }
        }

        /// <summary>
        /// Label of ID field for detailed for dvercomp
        /// </summary>
        public static string IDFieldDetailed
        {
            get
            {
                // Reuses the value from WorkorderPMList, so both lists present the same detailed
                // ID label.
                return WorkorderPMList.IDFieldDetailed;
            }
        }



        /////////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Fetch a complete list corresponding to the filter and id list passed
        /// Internal only, parent must be declared as friend
        /// </summary>
        internal static WorkorderPMScheduledUserList Get(string Filter, int MaxRecords, List<Guid> IDList)
        {
            // When IDList is non-null, DataPortal_Fetch takes the ID path and never adds the
            // Filter text to the query. MaxRecords still sets the TOP limit on that path.
            return (WorkorderPMScheduledUserList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }
        /////////////////////////////////////////////////////////////////////////
        public static WorkorderPMScheduledUserList GetList(String xmlCriteria)
        {
            // A null ID list makes DataPortal_Fetch build its WHERE additions and sort order from
            // this XML and apply the region filter. The value -1 means no TOP limit.
            return (WorkorderPMScheduledUserList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }

        //get a single one for misc fast needs of form editing etc
        public static WorkorderPMScheduledUserList GetListForSingleItem(Guid WorkorderItemScheduledUserID)
        {
            // Wraps the single ID in a list, so the request goes through the same ID-list fetch
            // and its empty-list guard.
            return GetListFromIDList(new List<Guid>() { WorkorderItemScheduledUserID });
        }

        /// <summary>
        /// Return a list of the items in the lis of IDs
        /// </summary>
        /// <param name="IDList"></param>
        /// <returns></returns>
        public static WorkorderPMScheduledUserList GetListFromIDList(List<Guid> IDList)
        {
            // A non-null empty list would reach the ID path in DataPortal_Fetch with nothing to
            // put in the IN clause. Returning a new list here skips the database call entirely.
            if (IDList.Count == 0)
            {
                //no IDS trap it here because otherwise the where clause would return EVERYTHING
                //Don't like this but anything else is more work
                return new WorkorderPMScheduledUserList();
            }
            // Empty criteria XML with a non-null list selects the ID path. The value -1 leaves the
            // row count unlimited, so every listed ID that also passes the base WHERE comes back,
            // ordered by work order ID.
            return (WorkorderPMScheduledUserList)DataPortal.Fetch(new Criteria("", IDList, -1));
        }

        /// <summary>
        /// No fetch happens, so the result has zero rows but still has a formatter from the
        /// constructor.
        /// </summary>
        public static WorkorderPMScheduledUserList GetEmptyList()
        {
            //the nature of this list is special so this is necessary to get an empty one
            return new WorkorderPMScheduledUserList();
        }



        /////////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Criteria object for deferred loading of list. In order to facilitate potentially 
        /// large lists of criteria passed in we use xml
        /// Since we don't need anything other than could be expressed as tabular data such as grab bag IDs to save space
        /// we make it xml instead of object to make serialization easier/less space consuming so not even using CSLA
        /// serialization.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// Read only when IDList is null; it supplies both the extra grid filter conditions and
            /// the sort order.
            /// </summary>
            public string CriteriaXML;
            /// <summary>
            /// A value above zero becomes a TOP n clause; zero or a negative value such as -1
            /// removes the limit.
            /// </summary>
            public int MaxRecords;
            /// <summary>
            /// Null selects the criteria-XML path. Any non-null list, even an empty one, selects
            /// the ID path.
            /// </summary>
            public List<Guid> IDList;

            public Criteria(String _CriteriaXML, List<Guid> _IDList, int _MaxRecords)
            {
                this.CriteriaXML = _CriteriaXML;
                this.IDList = _IDList;
                this.MaxRecords = _MaxRecords;
            }
        }
        /////////////////////////////////////////////////////////////////////////

        //flat object info here, must be all public readonly, this is also the flat object inside the list

        [Serializable()]
        public struct WorkorderPMScheduledUserListInfo
        {

            //display members: MUST be same names as in the GridColumns but with an "m" prefix
            //The indicates that this value will not be sent back up to the server as part of an update operation

            internal Guid mWorkorderID;

            /////////////////////////////////////////////////////////////////////////////
            [Display(DisplayType.Hidden)]
            public Guid LT_Workorder_Label_ID { get { return mWorkorderID; } }

            internal GridNameValueCellItem mWorkorder;
            /// <summary>
            /// The two SqlColumnName arguments on the button columns follow the pattern of a
            /// display column first and an ID column second. The shown text here is the preventive
            /// maintenance number, turned into a string in DataPortal_Fetch, and CompareAs marks it
            /// to be compared as an Int32.
            /// </summary>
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

            internal String mInternalReferenceNumber;
            [Display(DisplayType.Text)]
            public String LT_Workorder_Label_InternalReferenceNumber { get { return mInternalReferenceNumber; } }

            internal String mCustomerReferenceNumber;
            [Display(DisplayType.Text)]
            public String LT_Workorder_Label_CustomerReferenceNumber { get { return mCustomerReferenceNumber; } }

            internal String mCustomerContactName;
            [Display(DisplayType.Text)]
            public String LT_Workorder_Label_CustomerContactName { get { return mCustomerContactName; } }



            internal String mSummary;
            [Display(DisplayType.Text)]
            public String LT_Workorder_Label_Summary { get { return mSummary; } }

            internal Boolean mOnsite;
            [Display(DisplayType.TrueFalse)]
            public Boolean LT_Workorder_Label_Onsite { get { return mOnsite; } }

            internal Boolean mServiceCompleted;
            [Display(DisplayType.TrueFalse)]
            public Boolean LT_Workorder_Label_ServiceCompleted { get { return mServiceCompleted; } }

            internal GridNameValueCellItem mClientGroup;
            [SqlColumnName("aClientGroup.aName", "aClientGroup.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.ClientGroup)]
            public GridNameValueCellItem LT_O_ClientGroup { get { return mClientGroup; } }

            internal GridNameValueCellItem mDispatchZone;
            [SqlColumnName("aDispatchZone.aName", "aDispatchZone.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.DispatchZone)]
            public GridNameValueCellItem LT_O_DispatchZone { get { return mDispatchZone; } }

            ////////////////////////////////////

            internal SmartDate mStopGeneratingDate;
            /// <summary>
            /// The SmartDate-backed properties return DBValue typed as Object, so in CSLA an empty
            /// date reaches the grid as a database null instead of a DateTime value.
            /// </summary>
            [Display(DisplayType.DateTime)]
            public Object LT_WorkorderPreventiveMaintenance_Label_StopGeneratingDate { get { return mStopGeneratingDate.DBValue; } }

            internal SmartDate mNextServiceDate;
            [Display(DisplayType.DateTime)]
            public Object LT_WorkorderPreventiveMaintenance_Label_NextServiceDate { get { return mNextServiceDate.DBValue; } }

            internal SmartDate mCreatedDate;
            [SqlColumnName("aWorkorderPreventiveMaintenance.aCreated")]
            [Display(DisplayType.DateTime)]
            public Object LT_Common_Label_Created { get { return mCreatedDate.DBValue; } }

            internal AyaDayOfWeek mDayOfTheWeek;
            /// <summary>
            /// DataPortal_Fetch casts the stored Int16 straight to AyaDayOfWeek. C# performs no
            /// range check on that cast, so any number read becomes an enum value.
            /// </summary>
            [Display(DisplayType.ListAyaDayOfWeek)]
            public AyaDayOfWeek LT_WorkorderPreventiveMaintenance_Label_DayOfTheWeek { get { return mDayOfTheWeek; } }

            internal Boolean mActive;
            /// <summary>
            /// A single-argument SqlColumnName names only the column to filter or sort on. Here it
            /// points at the preventive maintenance table's Active column rather than any other
            /// table's.
            /// </summary>
            [SqlColumnName("aWorkorderPreventiveMaintenance.AACTIVE")]
            [Display(DisplayType.TrueFalse)]
            public Boolean LT_Common_Label_Active { get { return mActive; } }

            internal int mGenerateSpan;
            [Display(DisplayType.WholeNumber)]
            public int LT_WorkorderPreventiveMaintenance_Label_GenerateSpan { get { return mGenerateSpan; } }

            internal int mThresholdSpan;
            [Display(DisplayType.WholeNumber)]
            public int LT_WorkorderPreventiveMaintenance_Label_ThresholdSpan { get { return mThresholdSpan; } }

            internal AyaUnitsOfTime mGenerateSpanUnit;
            [Display(DisplayType.ListAyaUnitsOfTime)]
            public AyaUnitsOfTime LT_WorkorderPreventiveMaintenance_Label_GenerateSpanUnit { get { return mGenerateSpanUnit; } }

            internal AyaUnitsOfTime mThresholdSpanUnit;
            [Display(DisplayType.ListAyaUnitsOfTime)]
            public AyaUnitsOfTime LT_WorkorderPreventiveMaintenance_Label_ThresholdSpanUnit { get { return mThresholdSpanUnit; } }



            /////////////////////////////////////////////////////////////////////////////
            //WORKORDERITEM INFO:

            internal Guid mWorkorderItemID;
            [Display(DisplayType.Hidden)]
            public Guid LT_WorkorderItem_Label_ID { get { return mWorkorderItemID; } }
            internal String mWorkorderItemSummary;
            [Display(DisplayType.Text)]
            public String LT_WorkorderItem_Label_Summary { get { return mWorkorderItemSummary; } }

            internal GridNameValueCellItem mWorkorderItemType;
            /// <summary>
            /// The shown text is the item type's name, while the ID column is the type ID stored on
            /// the work order item itself.
            /// </summary>
            [SqlColumnName("aWorkorderItemType.aName", "aWorkorderItem.aTypeID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderItemType)]
            public GridNameValueCellItem LT_WorkorderItem_Label_TypeID { get { return mWorkorderItemType; } }

            internal SmartDate mRequestDate;
            [Display(DisplayType.DateTime)]
            public Object LT_WorkorderItem_Label_RequestDate { get { return mRequestDate.DBValue; } }

            internal GridNameValueCellItem mPriority;
            [SqlColumnName("aPriority.aName", "aWorkorderItem.aPriorityID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Priority)]
            public GridNameValueCellItem LT_WorkorderItem_Label_PriorityID { get { return mPriority; } }

            internal GridNameValueCellItem mWorkorderItemStatus;
            [SqlColumnName("aWorkorderItemStatus.aName", "aWorkorderItem.aWorkorderStatusID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderStatus)]
            public GridNameValueCellItem LT_WorkorderItem_Label_WorkorderStatusID { get { return mWorkorderItemStatus; } }

            internal GridNameValueCellItem mSerial;
            /// <summary>
            /// The filter column is the raw serial, but the displayed text is built by
            /// Unit.UnitNameFormatter from the model number, model name, vendor, serial and
            /// description.
            /// </summary>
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

            internal Boolean mWarrantyService;
            [Display(DisplayType.TrueFalse)]
            public Boolean LT_WorkorderItem_Label_WarrantyService { get { return mWarrantyService; } }

            /////////////////////////////////////////////////////////////////////////////
            //USER scheduled on it:

            internal Guid mWorkorderItemScheduledUserID;
            /// <summary>
            /// This ID is the row's identity. Equals compares only this field, and the ID-list
            /// factories match rows on it through the IN clause.
            /// </summary>
            [Display(DisplayType.Hidden)]
            public Guid LT_WorkorderItemScheduledUser_Label_ID { get { return mWorkorderItemScheduledUserID; } }
            internal Decimal mEstimatedQuantity;
            [Display(DisplayType.DecimalNumber)]
            public Decimal LT_WorkorderItemScheduledUser_Label_EstimatedQuantity { get { return mEstimatedQuantity; } }

            //scheduled user
            internal GridNameValueCellItem mUserID;
            /// <summary>
            /// The SQL column named here is the joined user's last name, while DataPortal_Fetch
            /// takes the displayed text from the user pick list by ID.
            /// </summary>
            [SqlColumnName("aUser_1.aLastName", "aWorkorderItemScheduledUser.aUserID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.User)]
            public GridNameValueCellItem LT_WorkorderItemScheduledUser_Label_UserID { get { return mUserID; } }
            //scheduled start date

            internal GridRelativeTimeCellItem mStartDateRelative;
            /// <summary>
            /// Filtering and sorting use the raw start date column, while the shown value is the
            /// relative text formatted during the fetch.
            /// </summary>
            [SqlColumnName("aWorkorderItemScheduledUser.aStartDate")]
            [Display(DisplayType.Text)]
            public GridRelativeTimeCellItem LT_WorkorderItemScheduledUser_Label_StartDateRelative { get { return mStartDateRelative; } }

            internal SmartDate mStartDate;
            [Display(DisplayType.DateTime)]
            public Object LT_WorkorderItemScheduledUser_Label_StartDate { get { return mStartDate.DBValue; } }

            internal SmartDate mStopDate;
            [Display(DisplayType.DateTime)]
            public Object LT_WorkorderItemScheduledUser_Label_StopDate { get { return mStopDate.DBValue; } }


            internal GridNameValueCellItem mServiceRateID;
            /// <summary>
            /// The displayed rate name comes from the rate pick list. Rows whose rate ID reads as
            /// Guid.Empty get an empty name instead of a lookup.
            /// </summary>
            [SqlColumnName("aRate.aName", "aWorkorderItemScheduledUser.aServiceRateID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Rate)]
            public GridNameValueCellItem LT_WorkorderItemScheduledUser_Label_ServiceRateID { get { return mServiceRateID; } }

            //rates account number for labor service rate
            internal String mLaborServiceRateAccountNumber;
            /// <summary>
            /// Read directly from the rate row joined through the scheduled user's service rate ID,
            /// independent of the pick-list lookup used for the rate name.
            /// </summary>
            [SqlColumnName("aRate.AACCOUNTNUMBER")]
            [Display(DisplayType.Text, RootObjectType = RootObjectTypes.Rate)]
            public String LT_Rate_Label_AccountNumber { get { return mLaborServiceRateAccountNumber; } }



            ///////

            public bool Equals(WorkorderPMScheduledUserListInfo obj)
            {

                //determine key fields within the structure as to whether an object is eqal to this one
                //this will be used if we human handle matching items, not usually used so I rarely take the time

                if (mWorkorderItemScheduledUserID == obj.mWorkorderItemScheduledUserID)
                    return true;

                return false;


            }


            /////end list item

        }
        /////////////////////////////////////////////////////////////////////////

        /// <summary>
        /// Called by CSLA, this is the method that is actually called by
        /// the runtime when the object is to populate its values from the
        /// database. This process is initiated by the static Get method.
        /// </summary>
        /// <param name="Criteria">
        /// An object that is cast to type Criteria. Contains values matching the search criteria for the list/s being requested.
        /// </param>
        protected override void DataPortal_Fetch(object Criteria)
        {
            // Both pick lists are loaded once per fetch, before the query runs, so each row's user
            // and rate names come from an in-memory lookup by ID rather than from an extra query
            // per row.
            UserPickList upl = UserPickList.GetList(false);
            RatePickList rpl = RatePickList.GetList(false);

            // The object is the Criteria built by one of the static factories; any other type
            // makes this cast throw.
            Criteria crit = (Criteria)Criteria;

            // Captured once, so every row's relative start text is measured from the same instant.
            // For example, two rows with equal start dates get identical text even if reading the
            // rows takes a while.
            DateTime tn = DBUtil.CurrentWorkingDateTime;

            SafeDataReader dr = null;
            try
            {
                DBCommandWrapper dbCommand;
                // The query starts from work orders and inner joins the preventive maintenance
                // table, so only work orders with such a record remain. Items and scheduled users
                // are left joined, and the WHERE then drops rows without a scheduled user, leaving
                // one row per scheduled user per item for work orders of type 2. The ~MAXRECS~
                // token is replaced just below.
                String qFields = "SELECT ~MAXRECS~ " +
    "ACLIENT.aName AS aClientName, " +
    "ACLIENT.aID AS aClientID, " +
     "aWorkorder.aInternalReferenceNumber, " +
    "aWorkorder.aCustomerReferenceNumber, " +
    "aProject.aName AS aProjectName, " +
    "aProject.aID AS aProjectID, " +
    "aRegion.aName AS aRegionName, " +
    "aRegion.aID AS aRegionID, " +
    "aWorkorder.aOnsite, " +
    "aWorkorder.aClosed, " +
    "aWorkorder.aServiceCompleted, " +
    "aWorkorder.aCustomerContactName, " +
    "aWorkorder.aSummary, " +
    "aWorkorderCategory.aName AS aWorkorderCategoryName, " +
    "aWorkorderCategory.aID AS aWorkorderCategoryID, " +
    "aWorkorder.aFromPMID, " +
    "aWorkorder.aFromQuoteID, " +
    "ACLIENT.aDispatchZoneID, " +
    "aDispatchZone.aName AS aDispatchZoneName, " +
    "ACLIENT.aClientGroupID, " +
    "aClientGroup.aName AS aClientGroupName, " +
    "AWORKORDERITEM.aSummary AS aWORKORDERITEMSUMMARY, " +
    "AWORKORDERITEM.aTypeID, " +
    "aWorkorderItemType.aName AS aTypeName, " +
    "AWORKORDERITEM.aRequestDate, " +
    "aPriority.aName AS aPriorityName, " +
    "AWORKORDERITEM.aPriorityID, " +
    "AWORKORDERITEM.aWorkorderStatusID AS aWorkorderItemStatusID, " +
    "aWorkorderItemStatus.aName AS aWorkorderItemStatusName, " +
    "AWORKORDERITEM.aUnitID, " +
    "aUnitModel.aName AS aUnitModelName, " +
    "aUnitModel.aModelNumber, " +
    "aUnitModelVendor.aName AS aUnitVendorName, " +
    "aUnit.aSerial, " +
    "AUNIT.ADESCRIPTION AS AUNITDESCRIPTION, " +
    "aUnit.aUnitModelID, " +
    "AWORKORDERITEM.aWorkorderItemUnitServiceTypeID, " +
    "aUnitServiceType.aName AS aWIUnitServiceTypeName, " +
    "AWORKORDERITEM.aTechNotes, " +
    "AWORKORDERITEM.aWarrantyService, " +
    "aWorkorderItemScheduledUser.aEstimatedQuantity, " +
    "aWorkorderItemScheduledUser.aUserID AS aScheduledUserID, " +
    "aWorkorderItemScheduledUser.aStartDate, " +
    "aWorkorderItemScheduledUser.aStopDate, " +
    "aWorkorderItemScheduledUser.aServiceRateID AS aScheduledUserRateID, " +
    "AWORKORDERITEM.aID AS aWorkorderItemID, " +
    "aWorkorderItemScheduledUser.aID AS aWorkorderItemScheduledUserID, " +

    "aWorkorderPreventiveMaintenance.aCreated, " +
    "aWorkorderPreventiveMaintenance.aStopGeneratingDate, " +
    "aWorkorderPreventiveMaintenance.aDayOfTheWeek, " +
    "aWorkorderPreventiveMaintenance.AACTIVE, " +
    "aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber, " +
    "aWorkorderPreventiveMaintenance.aNextServiceDate, " +
    "aWorkorderPreventiveMaintenance.aGenerateSpan, " +
    "aWorkorderPreventiveMaintenance.aGenerateSpanUnit, " +
    "aWorkorderPreventiveMaintenance.aThresholdSpan, " +
    "aWorkorderPreventiveMaintenance.aThresholdSpanUnit, " +
    "aWorkorderStatus.aName AS aWorkorderStatusName, " +
    "aWorkorderStatus.AARGB, " +
    "aRate.AACCOUNTNUMBER AS aRateAccount, " +
    "aWorkorderPreventiveMaintenance.aWorkorderID " +



    "FROM  AWORKORDER " +
        "LEFT OUTER JOIN AWORKORDERITEM ON (AWORKORDER.AID=AWORKORDERITEM.AWORKORDERID) " +
        "LEFT OUTER JOIN AWORKORDERITEMOUTSIDESERVICE ON (AWORKORDERITEM.AID=AWORKORDERITEMOUTSIDESERVICE.AWORKORDERITEMID) " +

        "LEFT OUTER JOIN AWORKORDERSTATUS aWorkorderItemStatus ON (AWORKORDERITEM.AWORKORDERSTATUSID=aWorkorderItemStatus.AID) " +
        "LEFT OUTER JOIN AVENDOR aVendorSentToTable ON (AWORKORDERITEMOUTSIDESERVICE.AVENDORSENTTOID=aVendorSentToTable.AID) " +
        "LEFT OUTER JOIN AVENDOR aVendorSentViaTable ON (AWORKORDERITEMOUTSIDESERVICE.AVENDORSENTVIAID=aVendorSentViaTable.AID) " +
        "LEFT OUTER JOIN APRIORITY ON (AWORKORDERITEM.APRIORITYID=APRIORITY.AID) " +
        "LEFT OUTER JOIN AUNITSERVICETYPE ON (AWORKORDERITEM.AWORKORDERITEMUNITSERVICETYPEID=AUNITSERVICETYPE.AID) " +
        "LEFT OUTER JOIN AWORKORDERITEMTYPE ON (AWORKORDERITEM.ATYPEID=AWORKORDERITEMTYPE.AID) " +
        "LEFT OUTER JOIN AUNIT ON (AUNIT.AID=AWORKORDERITEM.AUNITID) " +
        "LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID=AUNITMODEL.AID) " +
        "LEFT OUTER JOIN AVENDOR aUnitModelVendor ON (AUNITMODEL.AVENDORID=aUnitModelVendor.AID) " +
        "LEFT OUTER JOIN AWORKORDERCATEGORY ON (AWORKORDER.AWORKORDERCATEGORYID=AWORKORDERCATEGORY.AID) " +
        "LEFT OUTER JOIN APROJECT ON (AWORKORDER.APROJECTID=APROJECT.AID) " +
        "INNER JOIN aWorkorderPreventiveMaintenance ON (aWorkorderPreventiveMaintenance.AWORKORDERID=AWORKORDER.AID) " +
        "LEFT OUTER JOIN aWorkorderStatus ON (aWorkorderStatus.aID = aWorkorderPreventiveMaintenance.aWorkorderStatusID) " +
        "LEFT OUTER JOIN ACLIENT ON (AWORKORDER.ACLIENTID=ACLIENT.AID) " +
        "LEFT OUTER JOIN AREGION ON (ACLIENT.AREGIONID=AREGION.AID) " +
        "LEFT OUTER JOIN ADISPATCHZONE ON (ACLIENT.ADISPATCHZONEID=ADISPATCHZONE.AID) " +
        "LEFT OUTER JOIN ACLIENTGROUP ON (ACLIENT.ACLIENTGROUPID=ACLIENTGROUP.AID) " +
        "LEFT OUTER JOIN AWORKORDERITEMSCHEDULEDUSER ON (AWORKORDERITEM.AID=AWORKORDERITEMSCHEDULEDUSER.AWORKORDERITEMID) " +
        "LEFT OUTER JOIN ARATE ON (AWORKORDERITEMSCHEDULEDUSER.ASERVICERATEID=ARATE.AID) " +
        "LEFT OUTER JOIN AUSER aUser_1 ON (AWORKORDERITEMSCHEDULEDUSER.AUSERID=aUser_1.AID) " +

        "WHERE (aWorkorder.aWorkorderType = 2) AND (aWorkorderItemScheduledUser.aID IS NOT NULL) ";


                if (crit.MaxRecords > 0)
                {
                    // For example, MaxRecords 50 yields "SELECT TOP 50 ACLIENT.aName ...", while
                    // the -1 passed by the public factories removes the token entirely.
                    qFields = qFields.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
                }
                else
                {
                    qFields = qFields.Replace("~MAXRECS~", "");
                }


                // Used only on the ID path; the criteria path takes its sort order from the XML
                // instead.
                String orderBy = " aWorkorder.aID ";



                // A non-null list limits the query to those scheduled-user IDs, ordered by work
                // order ID. Neither the criteria XML nor the region filter is added on this path.
                if (crit.IDList != null)
                {
                    //Do IDList search with the building block SQL
                    System.Text.StringBuilder qb = new System.Text.StringBuilder();
                    // Appended after the base WHERE with AND, so the IDs narrow rows that already
                    // passed the work order type and scheduled-user conditions.
                    qb.Append(" AND (aWorkorderItemScheduledUser.aID in (");

                    foreach (Guid g in crit.IDList)
                    {
                        qb.Append("'");
                        qb.Append("{");
                        // Each ID becomes a quoted, brace-wrapped uppercase literal followed by a
                        // comma. Two IDs, for example, produce " AND
                        // (aWorkorderItemScheduledUser.aID in ('{first-id}','{second-id}')) " once
                        // the trailing comma is trimmed and the closing parentheses are appended.
                        qb.Append(g.ToString().ToUpperInvariant());
                        qb.Append("}");
                        qb.Append("',");
                    }
                    //remove last comma
                    qb.Length = qb.Length - 1;
                    // Closes both the IN list and the AND group; this must follow the comma trim
                    // so the last literal is not followed by a comma.
                    qb.Append(")) ");

                    //Create Db command from the base query, the id list and the order by
                    //which is always the same thing in this case
                    dbCommand = DBUtil.DB.GetSqlStringCommandWrapper(qFields + qb.ToString() + " ORDER BY " + orderBy);
                }
                else
                {
                    //Do criteria search with the building block SQL

                    //no idlist so add criteria xml
                    dbCommand = DBUtil.DB.GetSqlStringCommandWrapper(DBUtil.AddRegionFilter(qFields + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, false) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML)));

                }

                // Most joins are left joins, so many columns can be null. CSLA's SafeDataReader
                // returns empty strings, Guid.Empty, zero or false for nulls, which is why a
                // missing rate reaches the loop as Guid.Empty. The getters below read by the
                // column aliases defined in the SELECT.
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(dbCommand));


                // Each pass builds one struct from the current row and appends it, so the list
                // order is the query's order.
                while (dr.Read())
                {
                    //This is where db records are pushed into list structure

                    WorkorderPMScheduledUserListInfo info = new WorkorderPMScheduledUserListInfo();


                    //WO
                    info.mWorkorderID = dr.GetGuid("aWorkorderID");
                    // The work order cell carries the work order ID but shows the preventive
                    // maintenance number as text. The Guid indexer returns this text when looking
                    // up by work order ID.
                    info.mWorkorder = new GridNameValueCellItem(dr.GetGuid("aWorkorderID"), dr.GetInt32("aPreventiveMaintenanceNumber").ToString(), RootObjectTypes.Workorder);





                    // Dates are converted with DBUtil.ToLocal before storage, so both the
                    // displayed dates and the relative start text use local time.
                    info.mStopGeneratingDate = DBUtil.ToLocal(dr.GetSmartDate("aStopGeneratingDate"));
                    info.mNextServiceDate = DBUtil.ToLocal(dr.GetSmartDate("aNextServiceDate"));

                    info.mCreatedDate = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                    // The small integer columns are cast straight to their enum types.
                    info.mDayOfTheWeek = (AyaDayOfWeek)dr.GetInt16("aDayOfTheWeek");
                    info.mActive = dr.GetBoolean("AACTIVE");
                    info.mGenerateSpan = dr.GetInt32("aGenerateSpan");
                    info.mThresholdSpan = dr.GetInt32("aThresholdSpan");
                    info.mGenerateSpanUnit = (AyaUnitsOfTime)dr.GetInt16("aGenerateSpanUnit");
                    info.mThresholdSpanUnit = (AyaUnitsOfTime)dr.GetInt16("aThresholdSpanUnit");

                    // Each name/ID cell pairs the joined ID with its name. When a left join finds
                    // nothing, the cell holds whatever SafeDataReader returns for the null
                    // columns.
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
                    info.mDispatchZone = new GridNameValueCellItem(dr.GetGuid("aDispatchZoneID"), dr.GetString("aDispatchZoneName"), RootObjectTypes.DispatchZone);
                    info.mClientGroup = new GridNameValueCellItem(dr.GetGuid("aClientGroupID"), dr.GetString("aClientGroupName"), RootObjectTypes.ClientGroup);

                    //Workorder item

                    info.mWorkorderItemID = dr.GetGuid("aWorkorderItemID");
                    info.mWorkorderItemSummary = dr.GetString("aWORKORDERITEMSUMMARY");

                    info.mWorkorderItemType = new GridNameValueCellItem(dr.GetGuid("aTypeID"), dr.GetString("aTypeName"), RootObjectTypes.WorkorderItemType);
                    info.mRequestDate = DBUtil.ToLocal(dr.GetSmartDate("aRequestDate"));

                    info.mPriority = new GridNameValueCellItem(dr.GetGuid("aPriorityID"), dr.GetString("aPriorityName"), RootObjectTypes.Priority);
                    info.mWorkorderItemStatus = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemStatusID"), dr.GetString("aWorkorderItemStatusName"), RootObjectTypes.WorkorderStatus);

                    // The unit's display text is built from five unit, model and vendor fields
                    // using the global default unit name format, so changing that setting changes
                    // this column.
                    info.mSerial = new GridNameValueCellItem(dr.GetGuid("aUnitID"), Unit.UnitNameFormatter(dr.GetString("aModelNumber"), dr.GetString("aUnitModelName"), dr.GetString("aUnitVendorName"), dr.GetString("aSerial"), dr.GetString("AUNITDESCRIPTION"), AyaBizUtils.GlobalSettings.DefaultUnitNameDisplayFormat), RootObjectTypes.Unit);
                    info.mUnitModel = new GridNameValueCellItem(dr.GetGuid("aUnitModelID"), AyaBizUtils.SS("", dr.GetString("aUnitModelName"), " ") + dr.GetString("aModelNumber"), RootObjectTypes.UnitModel);

                    info.mWorkorderItemUnitServiceType = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemUnitServiceTypeID"), dr.GetString("aWIUnitServiceTypeName"), RootObjectTypes.UnitServiceType);
                    info.mWarrantyService = dr.GetBoolean("aWarrantyService");

                    //Scheduled user
                    info.mWorkorderItemScheduledUserID = dr.GetGuid("aWorkorderItemScheduledUserID");
                    info.mEstimatedQuantity = dr.GetDecimal("aEstimatedQuantity");
                    // The shown user name comes from the pick list loaded at the start of the
                    // fetch rather than from the joined user row.
                    Guid scheduledUserID = dr.GetGuid("aScheduledUserID");
                    info.mUserID = new GridNameValueCellItem(scheduledUserID, upl[scheduledUserID], RootObjectTypes.User);


                    info.mStartDate = DBUtil.ToLocal(dr.GetSmartDate("aStartDate"));
                    // Must follow the assignment of mStartDate, because it reads the already
                    // localized start date. It also uses the constructor's formatter and the
                    // single reference time captured before the query.
                    info.mStartDateRelative = new GridRelativeTimeCellItem(_rtfm.Format(tn, info.mStartDate));

                    info.mStopDate = DBUtil.ToLocal(dr.GetSmartDate("aStopDate"));



                    Guid rateid = dr.GetGuid("aScheduledUserRateID");
                    // Guid.Empty, which the reader yields when the scheduled user has no rate,
                    // skips the pick-list lookup and stores an empty name. Any other ID is looked
                    // up in the rate pick list loaded at the start.
                    if (rateid != Guid.Empty)
                    {
                        RatePickList.RatePickListInfo ri = rpl[rateid];
                        info.mServiceRateID = new GridNameValueCellItem(rateid, ri.Name, RootObjectTypes.Rate);
                    }
                    else
                    {
                        info.mServiceRateID = new GridNameValueCellItem(rateid, "", RootObjectTypes.Rate);
                    }

                    // Read from the joined rate row whichever branch ran above.
                    info.mLaborServiceRateAccountNumber = dr.GetString("aRateAccount");

                    //Add new list item to collection list
                    this.InnerList.Add(info);

                }
            }
            finally
            {
                // Closing in finally releases the reader even when a cast or lookup inside the
                // loop throws. The null check covers failures that happen before the reader is
                // created.
                if (dr != null)
                    dr.Close();
            }
        }






    }
}
