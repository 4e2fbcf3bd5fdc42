/*
 * Loads one flat row per scheduled-user record on workorders with aWorkorderType 1 into a
 * read-only, serializable collection of WorkorderServiceScheduledUserListInfo structs, with the
 * workorder, service, item, outside-service and scheduled-user values side by side. The static
 * factories wrap either XML grid criteria or an ID list, plus a row cap, in a Criteria object and
 * pass it to the CSLA DataPortal, which calls DataPortal_Fetch. That method builds one SQL SELECT
 * over a chain of left joins, then adds either an ID filter or the grid criteria, sort order and
 * region filter. It maps each reader row into a struct, using user and rate pick lists loaded
 * beforehand for names. Relative-time text is computed against one server time captured per fetch,
 * with the formatter the constructor picked for the current user's language.
 */
using System;
using System.Data;
using System.Drawing;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using CSLA;
using GARRATO.Data;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Read-only list whose entries are boxed WorkorderServiceScheduledUserListInfo values. Entries
    /// are only added by DataPortal_Fetch, and callers read them through the two indexers and
    /// Contains.
    /// </summary>
    [Serializable()]
    public class WorkorderServiceScheduledUserList : CSLA.ReadOnlyCollectionBase
    { 
#region LOCAL_VARIABLE
        /// <summary>
        /// Relative-time formatter for the current user's language, set in the constructor.
        /// DataPortal_Fetch uses it to build the service-date and start-date relative cells.
        /// </summary>
        private RelativeTimeFormatter rtfm;
 
        #endregion
#region Structure

        /// <summary>
        /// One grid row. The internal fields are filled directly by DataPortal_Fetch, and the
        /// public properties only return them, so the struct has no behaviour beyond that and
        /// Equals. Because theInfo is declared without initialisation in DataPortal_Fetch and then
        /// added to the list, C# definite assignment requires every field here to be set there. Any
        /// new field needs a matching assignment in the fetch loop or the fetch will not compile.
        /// </summary>
        [Serializable]
        public struct WorkorderServiceScheduledUserListInfo
        {
            /// <summary>
            /// Same workorder ID that mWorkorder carries as its value. It is kept separately so the
            /// hidden LT_Workorder_Label_ID column can expose it as a plain Guid.
            /// </summary>
            internal Guid mWorkorderID;
            internal GridNameValueCellItem mWorkorder;
            internal GridNameValueCellItem mFromQuoteID;
            internal GridNameValueCellItem mFromPMID;
            internal GridNameValueCellItem mClient;
            internal GridNameValueCellItem mProject;
            internal GridNameValueCellItem mRegion;
            internal GridNameValueCellItem mStatus;
            internal Int32 mStatusARGB;            
            internal GridNameValueCellItem mCategory;            
            internal String mInternalReferenceNumber;
            internal String mCustomerReferenceNumber;
            internal String mCustomerContactName;
            internal String mSummary;
            internal SmartDate mServiceDate;
            internal String mInvoiceNumber;
            internal bool mOnsite;
            internal bool mServiceCompleted;
            internal bool mClosed;
            internal GridNameValueCellItem mClientGroup;
            internal GridNameValueCellItem mDispatchZone;
            internal SmartDate mCloseByDate;
            
            /// <summary>
            /// Text built once at fetch time from mServiceDate against that fetch's ServerNow. It
            /// does not change afterwards, so it describes the time of loading, not of display.
            /// </summary>
            internal GridRelativeTimeCellItem mServiceDateRelative;
            internal GridNameValueCellItem mHeadOffice;
            
            internal GridNameValueCellItem mContract;
            internal SmartDate mContractExpires;
           

            /// <summary>
            /// Hidden columns such as this one carry IDs and colours that other columns or callers
            /// need but that are not shown as text.
            /// </summary>
            [Display(DisplayType.Hidden)]
            public Guid LT_Workorder_Label_ID { get { return mWorkorderID; } }        

            /// <summary>
            /// In the two-argument SqlColumnName attributes, the first name is the table column
            /// that supplies the shown text in the fetch SELECT, and the second is the ID column.
            /// Here aWorkorderService.aServiceNumber is selected as aWorkorderNumber and
            /// aWorkorder.aID as aWorkorderID. CompareAs StringToInt32 matches the number text
            /// being built from an Int32 in the fetch.
            /// </summary>
            [SqlColumnName("aWorkorderService.aServiceNumber","aWorkorder.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Workorder, CompareAs = CompareType.StringToInt32)]
            public GridNameValueCellItem LT_O_Workorder { get { return mWorkorder; } }
                       

            /// <summary>
            /// The text is empty when the workorder has no source quote. The fetch maps a quote
            /// number of 0 to an empty string, and the LT_Workorder_Label_FromPMID column below
            /// does the same with its number.
            /// </summary>
            [SqlColumnName("aWorkorderQuote.aQuoteNumber", "aWorkorder.aFromQuoteID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderQuote, CompareAs = CompareType.StringToInt32)]
            public GridNameValueCellItem LT_Workorder_Label_FromQuoteID { get { return mFromQuoteID; } }
          

            [SqlColumnName("aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber", "aWorkorder.aFromPMID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderPreventiveMaintenance, CompareAs = CompareType.StringToInt32)]
            public GridNameValueCellItem LT_Workorder_Label_FromPMID { get { return mFromPMID; } }
           
            [SqlColumnName("aClient.aName", "aClient.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Client)]
            public GridNameValueCellItem LT_O_Client { get { return mClient; } }


            [SqlColumnName("aHeadOffice.aName", "aClient.aHeadOfficeID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.HeadOffice)]
            public GridNameValueCellItem LT_O_HeadOffice { get { return mHeadOffice; } }

            [SqlColumnName("aProject.aName", "aProject.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Project)]
            public GridNameValueCellItem LT_O_Project { get { return mProject; } }
           

            [SqlColumnName("aRegion.aName", "aRegion.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region)]
            public GridNameValueCellItem LT_O_Region { get { return mRegion; } }
          

            /// <summary>
            /// ColorField names the hidden LT_WorkorderStatus_Label_ARGB property that holds this
            /// status's colour. If either property is renamed, that string has to follow.
            /// </summary>
            [SqlColumnName("aWorkorderStatus.aName", "aWorkorderService.aWorkorderStatusID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderStatus, Color = true, ColorField = "LT_WorkorderStatus_Label_ARGB")]
            public GridNameValueCellItem LT_O_WorkorderStatus { get { return mStatus; } }

            /// <summary>
            /// Colour of the service status, read from the AARGB column of the status joined
            /// through aWorkorderService.aWorkorderStatusID.
            /// </summary>
            [Display(DisplayType.Hidden)]
            public Int32 LT_WorkorderStatus_Label_ARGB { get { return mStatusARGB; } }
            

            [SqlColumnName("aWorkorderCategory.aName", "aWorkorderCategory.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderCategory)]
            public GridNameValueCellItem LT_O_WorkorderCategory { get { return mCategory; } }
            

            [Display(DisplayType.Text)]
            public String LT_Workorder_Label_InternalReferenceNumber { get { return mInternalReferenceNumber; } }
          

            [Display(DisplayType.Text)]
            public String LT_Workorder_Label_CustomerReferenceNumber { get { return mCustomerReferenceNumber; } }            

            [Display(DisplayType.Text)]
            public String LT_Workorder_Label_CustomerContactName { get { return mCustomerContactName; } }
            

            [Display(DisplayType.Text)]
            public String LT_Workorder_Label_Summary { get { return mSummary; } }
            

            [SqlColumnName("grid")]
            [Display(DisplayType.Text)]
            public GridRelativeTimeCellItem LT_WorkorderService_Label_ServiceDateRelative { get { return mServiceDateRelative; } }

            /// <summary>
            /// Dates are returned through SmartDate.DBValue, which CSLA gives as DBNull for an
            /// empty date and as the date otherwise. That is why these properties are typed Object
            /// and not DateTime.
            /// </summary>
            [Display(DisplayType.DateTime)]
            public Object LT_WorkorderService_Label_ServiceDate { get { return mServiceDate.DBValue; } }
        

            [Display(DisplayType.Text)]
            public String LT_WorkorderService_Label_InvoiceNumber { get { return mInvoiceNumber; } }
          

            [Display(DisplayType.TrueFalse)]
            public bool LT_Workorder_Label_Onsite { get { return mOnsite; } }
          

            [Display(DisplayType.TrueFalse)]
            public bool LT_Workorder_Label_ServiceCompleted { get { return mServiceCompleted; } }
            

            [Display(DisplayType.TrueFalse)]
            public bool LT_Workorder_Label_Closed { get { return mClosed; } }
            
            
            [SqlColumnName("aClientGroup.aName", "aClientGroup.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.ClientGroup)]
            public GridNameValueCellItem LT_O_ClientGroup { get { return mClientGroup; } }
            

            [SqlColumnName("aDispatchZone.aName", "aDispatchZone.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.DispatchZone)]
            public GridNameValueCellItem LT_O_DispatchZone { get { return mDispatchZone; } }

            [Display(DisplayType.DateTime, ShowInLite = false)]
            public Object LT_WorkorderService_Label_CloseByDate { get { return mCloseByDate.DBValue; } }
            
        
            [SqlColumnName("aContract.aName", "aClient.aContractID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Contract, ShowInLite = false)]
            public GridNameValueCellItem LT_O_Contract { get { return mContract; } }
            

             [SqlColumnName("aClient.aContractExpires")]
             [Display(DisplayType.DateTime, ShowInLite = false)]
             public Object LT_Client_Label_ContractExpires { get { return mContractExpires.DBValue; } }

            
            /// <summary>
            /// Item-level columns start here. A workorder with several items or several scheduled
            /// users produces several rows that repeat the same workorder values.
            /// </summary>
            [Display(DisplayType.Hidden)]
            public Guid LT_WorkorderItem_Label_ID { get { return mWorkorderItemID; } }
            
            [Display(DisplayType.Text)]
            public String LT_WorkorderItem_Label_Summary { get { return mWorkorderItemSummary; } }
            

            [SqlColumnName("aWorkorderItemType.aName", "aWorkorderItem.aTypeID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderItemType)]
            public GridNameValueCellItem LT_WorkorderItem_Label_TypeID { get { return mWorkorderItemType; } }
            

            [Display(DisplayType.DateTime)]
            public Object LT_WorkorderItem_Label_RequestDate { get { return mRequestDate.DBValue; } }
            

            [SqlColumnName("aPriority.aName", "aWorkorderItem.aPriorityID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Priority)]
            public GridNameValueCellItem LT_WorkorderItem_Label_PriorityID { get { return mPriority; } }
   

            [SqlColumnName("aWorkorderItemStatus.aName", "aWorkorderItem.aWorkorderStatusID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderStatus, Color = true, ColorField = "WorkorderItemStatusARGB")]
            public GridNameValueCellItem LT_WorkorderItem_Label_WorkorderStatusID { get { return mWorkorderItemStatus; } }

            /// <summary>
            /// Colour of the item's own status, read as aWIARGB from a second join to
            /// AWORKORDERSTATUS aliased aWorkorderItemStatus. The ColorField of
            /// LT_WorkorderItem_Label_WorkorderStatusID points at this property.
            /// </summary>
            [Display(DisplayType.Hidden)]
            public int WorkorderItemStatusARGB { get { return mWorkorderItemStatusARGB; } }
            

            [SqlColumnName("aUnit.aSerial", "aWorkorderItem.aUnitID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Unit)]
            public GridNameValueCellItem LT_Unit_Label_Serial { get { return mSerial; } }
           
            
            [SqlColumnName("aUnitModel.aName", "aUnit.aUnitModelID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitModel)]
            public GridNameValueCellItem LT_O_UnitModel { get { return mUnitModel; } }


            [SqlColumnName("aUnitServiceType.aName", "aWorkorderItem.aWorkorderItemUnitServiceTypeID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitServiceType)]
            public GridNameValueCellItem LT_O_UnitServiceType { get { return mWorkorderItemUnitServiceType; } }
            
            [SqlColumnName("aVendorSentToTable.aName", "aWorkorderItemOutsideService.aVendorSentToID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor, ShowInLite = false)]
            public GridNameValueCellItem LT_WorkorderItemOutsideService_Label_VendorSentToID { get { return mVendorSentTo; } }
            
            [SqlColumnName("aVendorSentViaTable.aName", "aWorkorderItemOutsideService.aVendorSentViaID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor, ShowInLite = false)]
            public GridNameValueCellItem LT_WorkorderItemOutsideService_Label_VendorSentViaID { get { return mVendorSentVia; } }
            

            [SqlColumnName("grid")]
            [Display(DisplayType.Text, ShowInLite = false)]
            public String LT_WorkorderItemOutsideService_Label_SenderUserID { get { return mSenderUser; } }



            [Display(DisplayType.Text, ShowInLite = false)]
            public String LT_WorkorderItemOutsideService_Label_RMANumber { get { return mRMANumber; } }
            

            [Display(DisplayType.Text, ShowInLite = false)]
            public String LT_WorkorderItemOutsideService_Label_TrackingNumber { get { return mTrackingNumber; } }
            

            [Display(DisplayType.Currency, ShowInLite = false)]
            public Decimal LT_WorkorderItemOutsideService_Label_RepairCost { get { return mRepairCost; } }
           

            [Display(DisplayType.Currency, ShowInLite = false)]
            public Decimal LT_WorkorderItemOutsideService_Label_RepairPrice { get { return mRepairPrice; } }
            

            [Display(DisplayType.Currency, ShowInLite = false)]
            public Decimal LT_WorkorderItemOutsideService_Label_ShippingCost { get { return mShippingCost; } }
           

            [Display(DisplayType.Currency, ShowInLite = false)]
            public Decimal LT_WorkorderItemOutsideService_Label_ShippingPrice { get { return mShippingPrice; } }
            

           
            [Display(DisplayType.DateTime, ShowInLite = false)]
            public Object LT_WorkorderItemOutsideService_Label_DateSent { get { return mDateSent.DBValue; } }
            

            [Display(DisplayType.DateTime, ShowInLite = false)]
            public Object LT_WorkorderItemOutsideService_Label_DateETA { get { return mDateETA.DBValue; } }
           

            [Display(DisplayType.DateTime, ShowInLite = false)]
            public Object LT_WorkorderItemOutsideService_Label_DateReturned { get { return mDateReturned.DBValue; } }
            

            [Display(DisplayType.TrueFalse, ShowInLite = false)]
            public bool LT_WorkorderItem_Label_WarrantyService { get { return mWarrantyService; } }
            
            [SqlColumnName("grid")]
            [Display(DisplayType.Text)]
            public String LT_WorkorderItem_Label_TechNotes { get { return mTechNotes; } }
            

            /// <summary>
            /// Key of the row, the scheduled-user record's ID. IDField names this property, Equals
            /// compares it, and the Guid indexer searches on it.
            /// </summary>
            [Display(DisplayType.Hidden)]
            public Guid LT_WorkorderItemScheduledUser_Label_ID { get { return mWorkorderItemScheduledUserID; } }
            

            [Display(DisplayType.DecimalNumber)]
            public Decimal LT_WorkorderItemScheduledUser_Label_EstimatedQuantity { get { return mEstimatedQuantity; } }
            

            /// <summary>
            /// The SqlColumnName points at aUser.aLastName from the AUSER join. The displayed text,
            /// however, is taken from the user pick list in the fetch, because the SELECT does not
            /// read any aUser column.
            /// </summary>
            [SqlColumnName("aUser.aLastName", "aWorkorderItemScheduledUser.aUserID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.User)]
            public GridNameValueCellItem LT_WorkorderItemScheduledUser_Label_UserID { get { return mUserID; } }
            

            /// <summary>
            /// The column is declared against the raw aStartDate, while the value is relative text
            /// computed from mStartDate at fetch time.
            /// </summary>
            [SqlColumnName("aWorkorderItemScheduledUser.aStartDate")]
            [Display(DisplayType.Text)]
            public GridRelativeTimeCellItem LT_WorkorderItemScheduledUser_Label_StartDateRelative { get { return mStartDateRelative; } }
            
            [Display(DisplayType.DateTime)]
            public Object LT_WorkorderItemScheduledUser_Label_StartDate { get { return mStartDate.DBValue; } }
            

            [Display(DisplayType.DateTime)]
            public Object LT_WorkorderItemScheduledUser_Label_StopDate { get { return mStopDate.DBValue; } }
            

            [SqlColumnName("aRate.aName", "aWorkorderItemScheduledUser.aServiceRateID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Rate)]
            public GridNameValueCellItem LT_WorkorderItemScheduledUser_Label_ServiceRateID { get { return mServiceRateID; } }
            

            /// <summary>
            /// Account number of the scheduled user's service rate, read as aRateAccount through
            /// the ARATE join on aServiceRateID.
            /// </summary>
            [SqlColumnName("aRate.AACCOUNTNUMBER")]
            [Display(DisplayType.Text, RootObjectType = RootObjectTypes.Rate)]
            public String LT_Rate_Label_AccountNumber { get { return mLaborServiceRateAccountNumber; } }
            

            //ITEM ONLY FROM HERE DOWN
            internal GridNameValueCellItem mSerial;

            internal GridNameValueCellItem mUnitModel;
            internal GridNameValueCellItem mWorkorderItemUnitServiceType;

            //OutsideServiceTabFields
            internal GridNameValueCellItem mVendorSentTo;
            internal GridNameValueCellItem mVendorSentVia;
           

            internal String mSenderUser;
            
            internal String mRMANumber;
            internal String mTrackingNumber;
            internal Decimal mRepairCost;
            internal Decimal mRepairPrice;
            internal Decimal mShippingCost;
            internal Decimal mShippingPrice;
            internal CSLA.SmartDate mDateSent;
            internal CSLA.SmartDate mDateETA;
            internal CSLA.SmartDate mDateReturned;
            //End outside service tab fields

            internal String mTechNotes;

           internal String mWorkorderItemSummary;

            internal GridNameValueCellItem mWorkorderItemType;
            internal CSLA.SmartDate mRequestDate;
            internal GridNameValueCellItem mPriority;
            internal GridNameValueCellItem mWorkorderItemStatus;
            internal bool mWarrantyService;


            internal int mWorkorderItemStatusARGB;


            internal Guid mWorkorderItemID;

            //WIU fields
            

              internal Guid mWorkorderItemScheduledUserID;
            
            internal Decimal mEstimatedQuantity;
            internal GridNameValueCellItem mUserID;
            internal GridRelativeTimeCellItem mStartDateRelative;
            internal CSLA.SmartDate mStartDate;
            internal CSLA.SmartDate mStopDate;
            internal GridNameValueCellItem mServiceRateID;
            internal String mLaborServiceRateAccountNumber;

            /// <summary>
            /// Two rows are equal when their scheduled-user IDs match, whatever their other values.
            /// Rows whose scheduled-user ID is Guid.Empty all compare equal.
            /// </summary>
            public bool Equals(WorkorderServiceScheduledUserListInfo obj)
            {
                return (this.mWorkorderItemScheduledUserID.Equals(obj.mWorkorderItemScheduledUserID));
            }
        
        }
      
        #endregion
#region Constructor
        /// <summary>
        /// Protected, so instances come from the static factories or from the data portal. The
        /// formatter is fetched here, at construction, so an empty list returned without a fetch
        /// still has one.
        /// </summary>
        protected WorkorderServiceScheduledUserList()
        {
            //constructor
            rtfm = RelativeTimeFormatter.GetItem(User.CurrentUserLanguage);
        }

#endregion
#region Properties

        /// <summary>
        /// Positional access. Because the entry is a struct, the caller receives a copy, and
        /// changing it does not change the list. An out-of-range index throws from the underlying
        /// list.
        /// </summary>
        public WorkorderServiceScheduledUserListInfo this[int Item]
        {
            get { return (WorkorderServiceScheduledUserListInfo)List[Item]; }
        }
        /// <summary>
        /// Scans the list in order and returns the work-item summary of the first row whose
        /// scheduled-user ID matches. When nothing matches it returns "Missing: " followed by the
        /// Guid text instead of throwing or returning null.
        /// </summary>
        public string this[Guid ItemID]
        {
            get
            {
                foreach (WorkorderServiceScheduledUserListInfo item in List)
                        if (item.mWorkorderItemScheduledUserID == ItemID) return item.mWorkorderItemSummary;
                return "Missing: " + ItemID.ToString();

            }
        }
        /// <summary>
        /// Linear search that relies on the struct's Equals, so any row with the same
        /// scheduled-user ID counts as contained.
        /// </summary>
        public bool Contains(WorkorderServiceScheduledUserListInfo obj)
        {
            foreach (WorkorderServiceScheduledUserListInfo item in List)
                if (item.Equals(obj))
                    return true;
            return false;
        }
        /// <summary>
        /// Static metadata for the reporting and grid code. DetailedReportKey is empty, and the
        /// detailed ID field is borrowed from WorkorderServiceList.
        /// </summary>
        public static  String ReportKey { get { return "WorkorderServiceScheduledUserList"; } }
        public static  String DetailedReportKey { get { return ""; } }
        public static RootObjectTypes BaseObjectType { get { return RootObjectTypes.WorkorderService; } }
        public static Type ListRecordType { get { return typeof(WorkorderServiceScheduledUserListInfo); } }
        
        public string LocaleKey { get { return "WorkorderItemScheduledUser.Label.List"; } }
        /// <summary>
        /// Must equal the name of the hidden scheduled-user ID property in the struct, since it
        /// refers to that column by name.
        /// </summary>
        public static  string IDField { get { return "LT_WorkorderItemScheduledUser_Label_ID"; } }
        public static string IDFieldDetailed { get { return WorkorderServiceList.IDFieldDetailed; } }
        #endregion
        
#region Find
        #region Get
        /// <summary>
        /// Passes both the filter text and the ID list. When IDList is not null, DataPortal_Fetch
        /// ignores Filter entirely, while MaxRecords still limits the row count.
        /// </summary>
        internal static WorkorderServiceScheduledUserList Get(string Filter, Int32 MaxRecords, List<Guid> IDList)
        {
            return (WorkorderServiceScheduledUserList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }
        #endregion
        #region GetList
        /// <summary>
        /// Fetches by grid criteria only. The null ID list selects the XML path in
        /// DataPortal_Fetch, and -1 means no TOP clause.
        /// </summary>
        public static WorkorderServiceScheduledUserList GetList(string xmlCriteria)
        {
            return (WorkorderServiceScheduledUserList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));//No criteria
        }
        #endregion
        #region GetListForSingleItem
        /// <summary>
        /// Wraps the single ID in a one-element list, so the result holds that record's rows, or is
        /// empty if the record no longer qualifies.
        /// </summary>
        public static WorkorderServiceScheduledUserList GetListForSingleItem(Guid WorkorderItemScheduledUserID)
        {
            List<Guid> L = new List<Guid>();
            L.Add(WorkorderItemScheduledUserID);
            return GetListFromIDList(L);
        }
        #endregion
        #region GetListForIDList
        /// <summary>
        /// An empty list short-circuits to a new empty collection without touching the database.
        /// Otherwise the IDs are sent with an empty filter and no row cap.
        /// </summary>
        public static WorkorderServiceScheduledUserList GetListFromIDList(List<Guid> IDList)
        {
            if (IDList.Count == 0)
                return new WorkorderServiceScheduledUserList();
            else
                return (WorkorderServiceScheduledUserList)DataPortal.Fetch(new Criteria("", IDList, -1));
        }
        #endregion
        #region GetEmptyList
        public static WorkorderServiceScheduledUserList GetEmptyList()
        {
            return new WorkorderServiceScheduledUserList();
        }
        #endregion 

#endregion

#region Criteria
        /// <summary>
        /// Data sent through the DataPortal to DataPortal_Fetch. A non-null IDList switches the
        /// fetch to ID mode, and a MaxRecords value of 0 or less means no cap.
        /// </summary>
        [Serializable()]	
        private class Criteria 
        {
            /// <summary>
            /// When set, rows are selected by aWorkorderItemScheduledUser.aID from this list, and
            /// CriteriaXML is not used.
            /// </summary>
            public List<Guid> IDList;
            public String CriteriaXML;
            public Int32 MaxRecords;
            public Criteria(string _CriteriaXML, List<Guid> _IDList, Int32 _MaxRecords)
            {
                 CriteriaXML = _CriteriaXML;
                IDList = _IDList;
                MaxRecords = _MaxRecords;
            }
        }
		#endregion

#region DAL
        #region Common
     
        #endregion
#region Fetch
                /// <summary>
                /// Builds and runs the query for the given Criteria and appends one struct per
                /// reader row to InnerList. The user and rate pick lists are loaded first, so names
                /// can be resolved per row from memory instead of through extra joins.
                /// </summary>
                protected override void DataPortal_Fetch(object Criteria)
                {
                    string ltt;
                    ltt = LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemTask.Label.CompletionType.Complete");
                    ltt = LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemTask.Label.CompletionType.Incomplete");
                    ltt = LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemTask.Label.CompletionType.NotApplicable");
                    TaxCodeList.GetList();
                    UserPickList ul = UserPickList.GetList(false);
                    RatePickList rl = RatePickList.GetList(false);
                    // The parameter is the Criteria instance built by one of the factories; this
                    // cast requires that type.
                    Criteria crit = (Criteria)Criteria;
                    // Captured once, so every relative-time cell in this fetch is measured from
                    // the same moment.
                    DateTime ServerNow = DBUtil.CurrentWorkingDateTime;
                    SafeDataReader dr = null;
                    try
                    {
                        DBCommandWrapper cmd = null;
                        // Every join is a LEFT OUTER JOIN, so missing related records yield NULL
                        // columns instead of dropping the row. The WHERE clause then keeps only
                        // rows that have a scheduled-user record, on workorders with
                        // aWorkorderType 1. The ~MAXRECS~ placeholder is replaced just below.
                        string sqlCommand =
							"SELECT ~MAXRECS~ aWorkorderService.aServiceNumber AS aWorkorderNumber, " +
							"aContract.aName AS aContractName, ACLIENT.aContractExpires, ACLIENT.aContractID, " +
							"ACLIENT.aName AS aClientName, ACLIENT.aID AS aClientID, aClient.aHeadOfficeID, aHeadOffice.aName as aHeadOfficeName, aWorkorder.aInternalReferenceNumber, " +
							"aWorkorder.aCustomerReferenceNumber, " +
							"aProject.aName AS aProjectName, aProject.aID AS aProjectID, aRegion.aName AS aRegionName, " +
							"aRegion.aID AS aRegionID, aWorkorderStatus.aName AS aWorkorderStatusName, aWorkorderStatus.aID AS aWorkorderStatusID, aWorkorderStatus.AARGB, " +
							"aWorkorderService.aServiceDate, " +
							"aWorkorderService.aInvoiceNumber, aWorkorder.aOnsite, " +
							"aWorkorder.aClosed, aWorkorder.aServiceCompleted, " +
							"aWorkorder.aCustomerContactName, " +
							"aWorkorder.aSummary, aWorkorderCategory.aName AS aWorkorderCategoryName, aWorkorderCategory.aID AS aWorkorderCategoryID, aWorkorder.aFromPMID, " +
                            "aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber, " +
							"aWorkorder.aFromQuoteID, " +
							"aWorkorderQuote.aQuoteNumber, " +
							"aWorkorderService.aCloseByDate, ACLIENT.aDispatchZoneID, " +
							"aDispatchZone.aName AS aDispatchZoneName, " +
							"ACLIENT.aClientGroupID, aClientGroup.aName AS aClientGroupName, AWORKORDERITEM.aSummary AS aWORKORDERITEMSUMMARY, AWORKORDERITEM.aTypeID, " +
							"aWorkorderItemType.aName AS aTypeName, AWORKORDERITEM.aRequestDate, aPriority.aName AS aPriorityName, AWORKORDERITEM.aPriorityID, " +
							"AWORKORDERITEM.aWorkorderStatusID AS aWorkorderItemStatusID, aWorkorderItemStatus.aName AS aWorkorderItemStatusName, aWorkorderItemStatus.aargb AS aWIARGB, " +
							"AWORKORDERITEM.aUnitID, " +
							"aUnitModel.aName AS aUnitModelName, aUnitModel.aModelNumber, " +
							"aUnitModelVendor.aName AS aUnitVendorName, aUnit.aSerial, " +
							"AUNIT.ADESCRIPTION AS AUNITDESCRIPTION, aUnit.aUnitModelID, AWORKORDERITEM.aWorkorderItemUnitServiceTypeID, " +
							"aUnitServiceType.aName AS aWIUnitServiceTypeName, aWorkorderItemOutsideService.aVendorSentToID, aVendorSentToTable.aName AS aVendorSentToName, aWorkorderItemOutsideService.aVendorSentViaID, " +
							"aVendorSentViaTable.aName AS aVendorSentViaName, aWorkorderItemOutsideService.aRMANumber, " +
							"aWorkorderItemOutsideService.aTrackingNumber, " +
							"aWorkorderItemOutsideService.aRepairCost, " +
							"aWorkorderItemOutsideService.aRepairPrice, " +
							"aWorkorderItemOutsideService.aShippingCost, " +
							"aWorkorderItemOutsideService.aShippingPrice, " +
							"aWorkorderItemOutsideService.aDateSent, " +
							"aWorkorderItemOutsideService.aDateETA, " +
							"aWorkorderItemOutsideService.aDateReturned, " +
							"aWorkorderItemOutsideService.aSenderUserID, " +
							"AWORKORDERITEM.aTechNotes, AWORKORDERITEM.aWarrantyService, " +
							"aWorkorderItemScheduledUser.aEstimatedQuantity, " +
							"aWorkorderItemScheduledUser.aUserID AS aScheduledUserID, aWorkorderItemScheduledUser.aStartDate, " +
							"aWorkorderItemScheduledUser.aStopDate, " +
							"aWorkorderItemScheduledUser.aServiceRateID AS aScheduledUserRateID, aRate.AACCOUNTNUMBER AS aRateAccount, " +
							"aWorkorder.aID AS aWorkorderID, AWORKORDERITEM.aID AS aWorkorderItemID, aWorkorderItemScheduledUser.aID AS aWorkorderItemScheduledUserID FROM " +
							"AWORKORDER " +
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
							"LEFT OUTER JOIN AWORKORDERQUOTE ON (AWORKORDER.AFROMQUOTEID=AWORKORDERQUOTE.AID) " +
							"LEFT OUTER JOIN AWORKORDERPREVENTIVEMAINTENANCE ON (AWORKORDER.AFROMPMID=AWORKORDERPREVENTIVEMAINTENANCE.AID) " +
							"LEFT OUTER JOIN AWORKORDERCATEGORY ON (AWORKORDER.AWORKORDERCATEGORYID=AWORKORDERCATEGORY.AID) " +
							"LEFT OUTER JOIN APROJECT ON (AWORKORDER.APROJECTID=APROJECT.AID) " +


							"LEFT OUTER JOIN AWORKORDERSERVICE ON (AWORKORDER.AID=AWORKORDERSERVICE.AWORKORDERID) " +
							"LEFT OUTER JOIN AWORKORDERSTATUS ON (AWORKORDERSERVICE.AWORKORDERSTATUSID=AWORKORDERSTATUS.AID) " +
                            
							"LEFT OUTER JOIN ACLIENT ON (AWORKORDER.ACLIENTID=ACLIENT.AID) " +
							"LEFT OUTER JOIN AREGION ON (ACLIENT.AREGIONID=AREGION.AID) " +
							"LEFT OUTER JOIN ADISPATCHZONE ON (ACLIENT.ADISPATCHZONEID=ADISPATCHZONE.AID) " +
							"LEFT OUTER JOIN ACLIENTGROUP ON (ACLIENT.ACLIENTGROUPID=ACLIENTGROUP.AID) " +
							"LEFT OUTER JOIN AWORKORDERITEMSCHEDULEDUSER ON (AWORKORDERITEM.AID=AWORKORDERITEMSCHEDULEDUSER.AWORKORDERITEMID) " +
							"LEFT OUTER JOIN ARATE ON (AWORKORDERITEMSCHEDULEDUSER.ASERVICERATEID=ARATE.AID) " +
							"LEFT OUTER JOIN AUSER ON (AWORKORDERITEMSCHEDULEDUSER.AUSERID=AUSER.AID) " +
                            "LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID=AHEADOFFICE.AID) " +
                            "LEFT OUTER JOIN aContract ON ACLIENT.aContractID = aContract.aID " +


							"WHERE (aWorkorder.aWorkorderType = 1) AND " +
							"(aWorkorderItemScheduledUser.aID Is Not Null) ";
						// For example, a MaxRecords value of 50 turns the start into "SELECT TOP
						// 50 aWorkorderService.aServiceNumber ...", while 0 or -1 just removes the
						// placeholder.
						if (crit.MaxRecords > 0)
							sqlCommand = sqlCommand.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
						else
							sqlCommand = sqlCommand.Replace("~MAXRECS~", "");
                        // Sort order used only on the ID-list path. The XML path takes its order
                        // from the grid criteria instead.
                        String sorting = " aWorkorder.aID, aWorkorderItemScheduledUser.aID";
                        // In ID mode, neither the grid column criteria nor DBUtil.AddRegionFilter
                        // are applied. Only the base WHERE clause, the ID filter and this fixed
                        // sort are used.
                        if (crit.IDList != null)
                        {//special criteria:  If idlist was passed along without any criteria then IGNORE all other criteria and use this id list to create the list
                            System.Text.StringBuilder sb = new System.Text.StringBuilder();
                            sb.Append(" AND (aWorkorderItemScheduledUser.aID in (");
                            foreach (Guid g in crit.IDList)
                            {
                                sb.Append("'");
                                sb.Append("{");
                                sb.Append(g.ToString().ToUpperInvariant());
                                sb.Append("}");
                                sb.Append("',");
                            }
                            // Drops the comma after the last quoted ID. With two IDs the clause
                            // becomes " AND (aWorkorderItemScheduledUser.aID in ('{ID1}','{ID2}'))
                            // ", each Guid upper-cased and wrapped in braces.
                            sb.Length -= 1;
                            sb.Append(")) ");
                            cmd = DBUtil.DB.GetSqlStringCommandWrapper((sqlCommand + sb.ToString()) + " ORDER BY " + sorting);
                        }
                        else
                        {
                            // XML mode: the grid's column criteria are appended to the base WHERE
                            // clause, the grid's sort columns after that, and the whole statement
                            // then passes through DBUtil.AddRegionFilter before it is wrapped as a
                            // command.
                            cmd = DBUtil.DB.GetSqlStringCommandWrapper(DBUtil.AddRegionFilter(sqlCommand  +  AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, false) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML)));
                        }
						// Rows are added in the order the reader returns them, which is the ORDER
						// BY chosen above.
						using (dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd)))
						{
							while (dr.Read())
							{
                                // Left unassigned on purpose: every field is set below before the
                                // boxed copy is added, and the compiler checks this.
                                WorkorderServiceScheduledUserListInfo theInfo;
								// The reader is a CSLA SafeDataReader, which returns defaults such
								// as Guid.Empty, 0, an empty string or false for NULL columns.
								// Rows with unmatched left joins therefore still map without
								// exceptions.
								theInfo.mWorkorderID = dr.GetGuid("aWorkorderID");
								theInfo.mWorkorder = new GridNameValueCellItem(dr.GetGuid("aWorkorderID"), dr.GetInt32("aWorkorderNumber").ToString(), RootObjectTypes.Workorder);
                                // A workorder not created from a quote has a NULL quote number,
                                // read as 0, so the cell text is empty while the value stays
                                // aFromQuoteID. The PM number on the next line follows the same
                                // rule.
                                theInfo.mFromQuoteID = new GridNameValueCellItem(dr.GetGuid("aFromQuoteID"), dr.GetInt32("aQuoteNumber") == 0 ? "" : dr.GetInt32("aQuoteNumber").ToString(), RootObjectTypes.WorkorderQuote);
								theInfo.mFromPMID = new GridNameValueCellItem(dr.GetGuid("aFromPMID"), dr.GetInt32("aPreventiveMaintenanceNumber") == 0 ? "" : dr.GetInt32("aPreventiveMaintenanceNumber").ToString(), RootObjectTypes.WorkorderPreventiveMaintenance);
								theInfo.mContract = new GridNameValueCellItem(dr.GetGuid("aContractID"), dr.GetString("aContractName"), RootObjectTypes.Contract);
                                // Every SmartDate read here passes through DBUtil.ToLocal before
                                // it is stored.
                                theInfo.mContractExpires = DBUtil.ToLocal(dr.GetSmartDate("aContractExpires"));
								theInfo.mClient = new GridNameValueCellItem(dr.GetGuid("aClientID"), dr.GetString("aClientName"), RootObjectTypes.Client);
								theInfo.mHeadOffice = new GridNameValueCellItem(dr.GetGuid("aHeadOfficeID"), dr.GetString("aHeadOfficeName"), RootObjectTypes.HeadOffice);
								theInfo.mProject = new GridNameValueCellItem(dr.GetGuid("aProjectID"), dr.GetString("aProjectName"), RootObjectTypes.Project);
								theInfo.mRegion = new GridNameValueCellItem(dr.GetGuid("aRegionID"), dr.GetString("aRegionName"), RootObjectTypes.Region);
                                theInfo.mStatus = new GridNameValueCellItem(dr.GetGuid("aWorkorderStatusID"), dr.GetString("aWorkorderStatusName"), RootObjectTypes.WorkorderStatus);
                                theInfo.mCategory = new GridNameValueCellItem(dr.GetGuid("aWorkorderCategoryID"), dr.GetString("aWorkorderCategoryName"), RootObjectTypes.WorkorderCategory);
                                theInfo.mStatusARGB = dr.GetInt32("AARGB");
								
                                theInfo.mInternalReferenceNumber = dr.GetString("aInternalReferenceNumber");
								theInfo.mCustomerReferenceNumber = dr.GetString("aCustomerReferenceNumber");
                                theInfo.mCustomerContactName = dr.GetString("aCustomerContactName");
								theInfo.mSummary = dr.GetString("aSummary");
                                // The service date is converted first, so the relative text on the
                                // next line is computed from the converted value.
                                theInfo.mServiceDate = DBUtil.ToLocal(dr.GetSmartDate("aServiceDate"));
                                // Uses the shared ServerNow and the language-specific formatter
                                // from the constructor. The same pattern builds the start-date
                                // relative cell further down.
                                theInfo.mServiceDateRelative =  new GridRelativeTimeCellItem(rtfm.Format(ServerNow, theInfo.mServiceDate));
								theInfo.mInvoiceNumber = dr.GetString("aInvoiceNumber");
								theInfo.mOnsite = dr.GetBoolean("aOnsite");
								theInfo.mClosed = dr.GetBoolean("aClosed");
								theInfo.mServiceCompleted = dr.GetBoolean("aServiceCompleted");
								theInfo.mDispatchZone = new GridNameValueCellItem(dr.GetGuid("aDispatchZoneID"), dr.GetString("aDispatchZoneName"), RootObjectTypes.DispatchZone);
								theInfo.mClientGroup = new GridNameValueCellItem(dr.GetGuid("aClientGroupID"), dr.GetString("aClientGroupName"), RootObjectTypes.ClientGroup);
								theInfo.mCloseByDate = DBUtil.ToLocal(dr.GetSmartDate("aCloseByDate"));

                                //ITEM ONLY
								theInfo.mWorkorderItemID = dr.GetGuid("aWorkorderItemID");
								// The item summary read here is also the value returned by the
								// Guid indexer for this row.
								theInfo.mWorkorderItemSummary = dr.GetString("aWORKORDERITEMSUMMARY");
                                theInfo.mWorkorderItemType = new GridNameValueCellItem(dr.GetGuid("aTypeID"), dr.GetString("aTypeName"), RootObjectTypes.WorkorderItemType);
								theInfo.mRequestDate = DBUtil.ToLocal(dr.GetSmartDate("aRequestDate"));
                                theInfo.mPriority = new GridNameValueCellItem(dr.GetGuid("aPriorityID"), dr.GetString("aPriorityName"), RootObjectTypes.Priority);
                                theInfo.mWorkorderItemStatus = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemStatusID"), dr.GetString("aWorkorderItemStatusName"), RootObjectTypes.WorkorderStatus);
                                theInfo.mWorkorderItemStatusARGB = dr.GetInt32("aWIARGB");
								// Unit text is composed by Unit.UnitNameFormatter from model
								// number, model name, vendor name, serial and description, using
								// the global default unit name display format. The ID stays
								// aUnitID.
								theInfo.mSerial = new GridNameValueCellItem(dr.GetGuid("aUnitID"), Unit.UnitNameFormatter(dr.GetString("aModelNumber"), dr.GetString("aUnitModelName"), dr.GetString("aUnitVendorName"), dr.GetString("aSerial"), dr.GetString("AUNITDESCRIPTION"), AyaBizUtils.GlobalSettings.DefaultUnitNameDisplayFormat), RootObjectTypes.Unit);
                                // Text is the model name passed through AyaBizUtils.SS with the
                                // given prefix and suffix, followed by the model number.
                                theInfo.mUnitModel = new GridNameValueCellItem(dr.GetGuid("aUnitModelID"), AyaBizUtils.SS("", dr.GetString("aUnitModelName"), " ") + dr.GetString("aModelNumber"), RootObjectTypes.UnitModel);
                                theInfo.mWorkorderItemUnitServiceType = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemUnitServiceTypeID"), dr.GetString("aWIUnitServiceTypeName"), RootObjectTypes.UnitServiceType);

                                theInfo.mVendorSentTo = new GridNameValueCellItem(dr.GetGuid("aVendorSentToID"), dr.GetString("aVendorSentToName"), RootObjectTypes.Vendor);
                                theInfo.mVendorSentVia = new GridNameValueCellItem(dr.GetGuid("aVendorSentViaID"), dr.GetString("aVendorSentViaName"), RootObjectTypes.Vendor);
                                // The sender's name is looked up in the user pick list by
                                // aSenderUserID rather than read from a joined table.
                                theInfo.mSenderUser = ul[dr.GetGuid("aSenderUserID")];
								theInfo.mRMANumber = dr.GetString("aRMANumber");
								theInfo.mTrackingNumber = dr.GetString("aTrackingNumber");
								theInfo.mRepairCost = dr.GetDecimal("aRepairCost");
								theInfo.mRepairPrice = dr.GetDecimal("aRepairPrice");
								theInfo.mShippingCost = dr.GetDecimal("aShippingCost");
								theInfo.mShippingPrice = dr.GetDecimal("aShippingPrice");
								theInfo.mDateSent = DBUtil.ToLocal(dr.GetSmartDate("aDateSent"));
								theInfo.mDateETA = DBUtil.ToLocal(dr.GetSmartDate("aDateETA"));
								theInfo.mDateReturned = DBUtil.ToLocal(dr.GetSmartDate("aDateReturned"));
                                theInfo.mWarrantyService = dr.GetBoolean("aWarrantyService");
								theInfo.mTechNotes = dr.GetString("aTechNotes");

                                //WIU FIELDS
                                theInfo.mWorkorderItemScheduledUserID = dr.GetGuid("aWorkorderItemScheduledUserID");
                                
								theInfo.mEstimatedQuantity = dr.GetDecimal("aEstimatedQuantity");
								Guid _UserID = dr.GetGuid("aScheduledUserID");
                                // The scheduled user's display text comes from the same pick list
                                // lookup, keyed by aScheduledUserID, paired with that ID.
                                theInfo.mUserID = new GridNameValueCellItem(_UserID, ul[_UserID], RootObjectTypes.User);
                                theInfo.mStartDate = DBUtil.ToLocal(dr.GetSmartDate("aStartDate"));
                                theInfo.mStartDateRelative = new GridRelativeTimeCellItem(rtfm.Format(ServerNow, theInfo.mStartDate));
								theInfo.mStopDate = DBUtil.ToLocal(dr.GetSmartDate("aStopDate"));
								// A NULL rate ID arrives as Guid.Empty and gets an empty name
								// without a pick-list lookup. Only a non-empty ID is looked up in
								// the rate list loaded at the start.
								Guid _RateID = dr.GetGuid("aScheduledUserRateID");
								if (_RateID != Guid.Empty)
								{
                                    RatePickList.RatePickListInfo _rate = rl[_RateID];
                                    theInfo.mServiceRateID = new GridNameValueCellItem(_RateID, _rate.Name, RootObjectTypes.Rate);
								}
								else
									theInfo.mServiceRateID = new GridNameValueCellItem(_RateID, "", RootObjectTypes.Rate);

								// Read from the joined ARATE row, independent of the pick-list
								// lookup above.
								theInfo.mLaborServiceRateAccountNumber = dr.GetString("aRateAccount");
								// The struct is boxed into the list here, so any later change to
								// theInfo would not reach the stored entry.
								this.InnerList.Add(theInfo);

							}
						}
                    }
                    finally
                    {
                        // The reader is only assigned once the command exists. If building or
                        // running the command throws first, dr is still null and there is nothing
                        // to close.
                        if (dr != null)
                            dr.Close();
                    }
                }
		#endregion
#endregion



	
    }


}
