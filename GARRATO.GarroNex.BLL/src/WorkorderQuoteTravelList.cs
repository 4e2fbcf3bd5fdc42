//namespace: GARRATO.GarroNex.BLL

using System;
using System.Collections.Generic;
using System.Text;
using System.Data;
using CSLA;
using GARRATO.Data;
using CSLA.Data;



namespace GARRATO.GarroNex.BLL
{
    /// <summary>
	/// List of WorkorderQuote objects
	/// </summary>
	[Serializable()]
    public class WorkorderQuoteTravelList : ReadOnlyCollectionBase
    {

        #region Business Methods
        //business
        private RelativeTimeFormatter rtfm;


        /// <summary>
        /// The constructor is protected, so callers get instances only through the static factory
        /// methods or the data portal. It looks up a RelativeTimeFormatter keyed by
        /// User.CurrentUserLanguage and keeps it in rtfm for the life of the list.
        /// </summary>
        protected WorkorderQuoteTravelList() 
            {
        rtfm = RelativeTimeFormatter.GetItem(User.CurrentUserLanguage);
            }

        /// <summary>
        /// WorkorderQuoteTravel item
        /// </summary>
        /// <param name="item">The item number</param>
        /// <returns>WorkorderQuoteTravelListInfo</returns>
        public WorkorderQuoteTravelListInfo this[int Item]
        {
            // Casts the stored entry back to the info struct. Because the info type is a struct,
            // the caller gets a copy, and changing it does not alter the row held in the list. An
            // index outside the list's range throws from the underlying list.
            get { return (WorkorderQuoteTravelListInfo)List[Item]; }
        }

        /// <summary>
        /// WorkorderQuoteTravel's name (unique id) as a string, by id
        /// </summary>
        /// <param name="item">The ID</param>
        /// <returns>string</returns>
        public string this[Guid ItemID]
        {
            // Searches by workorder ID, not by travel ID. The match is against mWorkorder.Value,
            // which the fetch fills with aWorkorderID. The result is mWorkorder.Display, which
            // holds the quote number as text.
            get
            {
                // A linear scan that returns the first match. One quote can have many travel rows,
                // so several rows may share the same workorder ID, and any of them gives the same
                // quote number. If no row matches, the result is "Missing: " followed by the
                // GUID's default string form rather than null.
                foreach (WorkorderQuoteTravelListInfo item in List)
                    if (item.mWorkorder.Value == ItemID)
                        return item.mWorkorder.Display;
                return "Missing: " + ItemID.ToString();
            }
        }

        /// <summary>
        /// Uses the struct's Equals overload, which compares only mWorkorderItemTravelID. Two rows
        /// with the same travel ID count as equal even if every other field differs. The scan is
        /// linear, so its cost grows with the list size.
        /// </summary>
        public bool Contains(WorkorderQuoteTravelListInfo obj) 
            {
                foreach(WorkorderQuoteTravelListInfo item in List)
                    if(item.Equals(obj)) 
                        return true;
                return false;
            }
        #endregion
        //*end business methods

        #region Static Properties and methods
        //static
        
        /// <summary>
        /// What business object report to look for in AyaUser settings
        /// </summary>
        public static string ReportKey
            {
            // A fixed key naming this list's report entry in the user settings. Changing it would
            // separate the list from any settings already stored under the old key.
            get{return @"WorkorderQuoteTravelList" ;}
            }
        
        /// <summary>
        /// If a detailed report is available, this is the specific report name
        /// blank means it's the same as the list item / grid report
        /// </summary>
        public static string DetailedReportKey
            {
            // An empty string here means no separate detailed report. The grid report is reused.
            get{return "";}
            }
        
        /// <summary>
        /// The kind of object that this list is made up of, ie AyaType.Appointment etc
        /// </summary>
        public static RootObjectTypes BaseObjectType
            {
            // Reports the root type as WorkorderQuote, even though each row is one travel record
            // belonging to a quote.
            get{return RootObjectTypes.WorkorderQuote;}
            }


        /// <summary>
        /// The kind of list item info record this class is made up of
        /// </summary>
        public static Type ListRecordType
            {
            // Lets generic code find the row struct and read the Display and SqlColumnName
            // attributes on its properties.
            get{return typeof(WorkorderQuoteTravelListInfo);}
            }

        /// <summary>
        /// The localization key that will supply a label for the language in GarroNex
        /// </summary>
	    public string LocaleKey
	        {
	        // Unlike its neighbours, this is an instance property, so it can be read only from an
	        // existing list.
	        get{return "WorkorderItem.Label.Travels";}
	        }
        
        /// <summary>
        /// The unique identifier field in the list
        /// </summary>
        public static string IDField
	        {
	        // Names the LT_WorkorderItemTravel_Label_ID property. That is the same travel ID that
	        // Equals compares and that the ID-list fetch filters on.
	        get{return "LT_WorkorderItemTravel_Label_ID";}
	        }

        /// <summary>
        /// The unique identifier field in the list for detailed report, if specified
        /// </summary>
        public static string IDFieldDetailed
	        {
	        // Defers to WorkorderQuoteList, so both quote lists share one detailed-report ID
	        // field.
	        get{return WorkorderQuoteList.IDFieldDetailed;}
	        }
        #endregion
        //*end static


        #region FACTORY METHODS

        internal static WorkorderQuoteTravelList Get(string Filter, int MaxRecords, List<Guid> IDList)
        {
            // The filter becomes the criteria XML. If IDList is not null, the fetch takes the ID
            // branch and the filter text is not used at all.
            return (WorkorderQuoteTravelList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }        

        public static WorkorderQuoteTravelList GetList(string xmlCriteria) 
        {
        // Passing null for the ID list selects the XML-filter branch of the fetch. A max of -1
        // removes the TOP clause, so every matching row is returned.
        return (WorkorderQuoteTravelList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }


        /// <summary>
        /// Wraps the single travel ID in a one-element list and reuses the ID-list path, so it gets
        /// the same empty check and query.
        /// </summary>
        public static WorkorderQuoteTravelList GetListForSingleItem(Guid WorkorderItemTravelID)
            {
            List<Guid> tmplist = new List<Guid>();
            tmplist.Add(WorkorderItemTravelID);
            return GetListFromIDList(tmplist);
            }


        public static WorkorderQuoteTravelList GetListFromIDList(List<Guid> IDList) 
            {
                // An empty list returns an empty collection without a database call. The fetch's
                // IN clause needs at least one ID. A null list throws here, because Count is read
                // before any other check.
                if (IDList.Count == 0)
                    return new WorkorderQuoteTravelList();
            // An empty filter string and -1 mean there is no TOP limit. Only the travel IDs
            // restrict the rows.
            return (WorkorderQuoteTravelList)DataPortal.Fetch(new Criteria("", IDList, -1));
            }

        /// <summary>
        /// Calls the protected constructor directly, so no data portal or database work happens.
        /// </summary>
        public static WorkorderQuoteTravelList GetEmptyList()
            {
            //Used to come up with a default empty list so that it doesn't throw an error when
            //An empty new TD is being bound
            return new WorkorderQuoteTravelList();
            }
        #endregion


        #region DataAccess
        
        //data access interface

        [Serializable()] 
        public struct WorkorderQuoteTravelListInfo
            {
            
            /// <summary>
            /// Each internal m field is written only by DataPortal_Fetch and exposed through a
            /// read-only property. The Display attribute tells the grid how to show the property,
            /// and Hidden keeps ID columns such as this one out of view.
            /// </summary>
            internal Guid mWorkorderID;
            [Display(DisplayType.Hidden)]
            public Guid LT_Workorder_Label_ID {get{return mWorkorderID;}}
            
            /// <summary>
            /// The value is the workorder ID and the display text is the quote number. CompareAs
            /// StringToInt32 makes that text compare as a number, so quote 10 sorts after quote 9.
            /// </summary>
            internal GridNameValueCellItem mWorkorder;
            /// <summary>
            /// Each SqlColumnName pairs the column holding the shown name with the column holding
            /// the ID. Both must exist in the fetch's SELECT/JOIN set.
            /// </summary>
            [SqlColumnName("aWorkorderQuote.aQuoteNumber", "aWorkorder.aID")]
            [Display(DisplayType.Button, RootObjectType=RootObjectTypes.WorkorderQuote, CompareAs=CompareType.StringToInt32)]
            public GridNameValueCellItem LT_O_WorkorderQuote {get{return mWorkorder;}}
            
            internal GridNameValueCellItem mClient;
            [SqlColumnName("aClient.aName", "aClient.aID")]
            [Display(DisplayType.Button, RootObjectType=RootObjectTypes.Client)]
            public GridNameValueCellItem LT_O_Client {get{return mClient;}}

            internal GridNameValueCellItem mProject;
            [SqlColumnName("aProject.aName", "aProject.aID")]
            [Display(DisplayType.Button, RootObjectType=RootObjectTypes.Project)]
            public GridNameValueCellItem LT_O_Project {get{return mProject;}}

            internal GridNameValueCellItem mRegion;
            [SqlColumnName("aRegion.aName", "aRegion.aID")]
            [Display(DisplayType.Button, RootObjectType=RootObjectTypes.Region)]
            public GridNameValueCellItem LT_O_Region {get{return mRegion;}}

            internal GridNameValueCellItem mCategory;
            [SqlColumnName("aWorkorderCategory.aName", "aWorkorderCategory.aID")]
            [Display(DisplayType.Button, RootObjectType=RootObjectTypes.WorkorderCategory)]
            public GridNameValueCellItem LT_O_WorkorderCategory {get{return mCategory;}}
            
            internal string mInternalReferenceNumber;
            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_InternalReferenceNumber {get{return mInternalReferenceNumber;}}

            internal string mCustomerReferenceNumber;
            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_CustomerReferenceNumber {get{return mCustomerReferenceNumber;}}
            
            internal string mCustomerContactName;
            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_CustomerContactName {get{return mCustomerContactName;}}
            
            internal string mSummary;
            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_Summary {get{return mSummary;}}
            
            internal bool mOnsite;
            [Display(DisplayType.TrueFalse)]
            public bool LT_Workorder_Label_Onsite {get{return mOnsite;}}
            internal bool mServiceCompleted;
            [Display(DisplayType.TrueFalse)]
            public bool LT_Workorder_Label_ServiceCompleted {get{return mServiceCompleted;}}
            

            internal GridNameValueCellItem mClientGroup;
            [SqlColumnName("aClientGroup.aName", "aClientGroup.aID")]
            [Display(DisplayType.Button, RootObjectType=RootObjectTypes.ClientGroup)]
            public GridNameValueCellItem LT_O_ClientGroup {get{return mClientGroup;}}

            internal GridNameValueCellItem mDispatchZone;
            [SqlColumnName("aDispatchZone.aName", "aDispatchZone.aID")]
            [Display(DisplayType.Button, RootObjectType=RootObjectTypes.DispatchZone)]
            public GridNameValueCellItem LT_O_DispatchZone {get{return mDispatchZone;}}
            
            //*** Workorder quote
            internal WorkorderQuoteStatusTypes mQuoteStatusType;
            /// <summary>
            /// A raw enum value, cast from a small integer column during the fetch.
            /// </summary>
            [Display(DisplayType.ListQuoteStatusTypes)]
            public WorkorderQuoteStatusTypes LT_WorkorderQuote_Label_QuoteStatusType {get{return mQuoteStatusType;}}

            /// <summary>
            /// The SqlColumnName value "grid" marks a value that is not tied to a table column. The
            /// preparer name is resolved from the user pick list keyed by aPreparedByID, not joined
            /// in SQL.
            /// </summary>
            internal string mPreparedBy;
            [SqlColumnName("grid")]
            [Display(DisplayType.Text)]
            public string LT_WorkorderQuote_Label_PreparedByID {get{return mPreparedBy;}}

            /// <summary>
            /// The getter returns SmartDate.DBValue as object rather than a DateTime, so an empty
            /// date can reach the grid as a database null instead of a fake date.
            /// </summary>
            internal SmartDate mQuoteRequestDate;
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderQuote_Label_QuoteRequestDate {get{return mQuoteRequestDate.DBValue;}}

            internal SmartDate mValidUntilDate;
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderQuote_Label_ValidUntilDate {get{return mValidUntilDate.DBValue;}}

            internal SmartDate mDateSubmitted;
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderQuote_Label_DateSubmitted {get{return mDateSubmitted.DBValue;}}

            internal SmartDate mDateApproved;
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderQuote_Label_DateApproved {get{return mDateApproved.DBValue;}}

            internal string mIntroduction;
            [Display(DisplayType.Text)]
            public string LT_WorkorderQuote_Label_Introduction {get{return mIntroduction;}}

            
            //***WorkorderItem
            internal Guid mWorkorderItemID;
            [Display(DisplayType.Hidden)]
            public Guid LT_WorkorderItem_Label_ID {get{return mWorkorderItemID;}}

            internal string mWorkorderItemSummary;
            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Summary {get{return mWorkorderItemSummary;}}

            internal GridNameValueCellItem mWorkorderItemType;
            /// <summary>
            /// The ID half points at the item's own type column, aWorkorderItem.aTypeID, not at the
            /// type table's ID.
            /// </summary>
            [SqlColumnName("aWorkorderItemType.aName", "aWorkorderItem.aTypeID")]
            [Display(DisplayType.Button, RootObjectType=RootObjectTypes.WorkorderItemType)]
            public GridNameValueCellItem LT_WorkorderItem_Label_TypeID {get{return mWorkorderItemType;}}

            internal SmartDate mRequestDate;
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderItem_Label_RequestDate {get{return mRequestDate.DBValue;}}

            internal GridNameValueCellItem mPriority;
            [SqlColumnName("aPriority.aName", "aWorkorderItem.aPriorityID")]
            [Display(DisplayType.Button, RootObjectType=RootObjectTypes.Priority)]
            public GridNameValueCellItem LT_WorkorderItem_Label_PriorityID {get{return mPriority;}}

            internal GridNameValueCellItem mWorkorderItemStatus;
            /// <summary>
            /// Color=true asks the grid to tint this cell. ColorField must exactly match the name
            /// of the WorkorderItemStatusARGB property below, or the colour lookup has nothing to
            /// find.
            /// </summary>
            [SqlColumnName("aWorkorderItemStatus.aName", "aWorkorderItem.aWorkorderStatusID")]
            [Display(DisplayType.Button, RootObjectType=RootObjectTypes.WorkorderStatus, Color=true, ColorField="WorkorderItemStatusARGB")]
            public GridNameValueCellItem LT_WorkorderItem_Label_WorkorderStatusID {get{return mWorkorderItemStatus;}}
            
            /// <summary>
            /// A packed ARGB integer read from the status row's aargb column, aliased aWIARGB.
            /// </summary>
            internal int mWorkorderItemStatusARGB;
            [Display(DisplayType.Hidden)]
            public int WorkorderItemStatusARGB {get{return mWorkorderItemStatusARGB;}}

            internal GridNameValueCellItem mSerial;
            /// <summary>
            /// The display text is not the raw serial. It is built by Unit.UnitNameFormatter from
            /// model number, model name, vendor, serial and description, using the global unit-name
            /// format.
            /// </summary>
            [SqlColumnName("aUnit.aSerial", "aWorkorderItem.aUnitID")]
            [Display(DisplayType.Button, RootObjectType=RootObjectTypes.Unit)]
            public GridNameValueCellItem LT_Unit_Label_Serial {get{return mSerial;}}

            internal GridNameValueCellItem mUnitModel;
            [SqlColumnName("aUnitModel.aName", "aUnit.aUnitModelID")]
            [Display(DisplayType.Button, RootObjectType=RootObjectTypes.UnitModel)]
            public GridNameValueCellItem LT_O_UnitModel {get{return mUnitModel;}}
            

            internal GridNameValueCellItem mWorkorderItemUnitServiceType;
            [SqlColumnName("aUnitServiceType.aName", "aWorkorderItem.aWorkorderItemUnitServiceTypeID")]
            [Display(DisplayType.Button, RootObjectType=RootObjectTypes.UnitServiceType)]
            public GridNameValueCellItem LT_O_UnitServiceType {get{return mWorkorderItemUnitServiceType;}}

            internal bool mWarrantyService;
            [Display(DisplayType.TrueFalse)]
            public bool LT_WorkorderItem_Label_WarrantyService {get{return mWarrantyService;}}
            

            //***WorkorderTravel
            internal Guid mWorkorderItemTravelID;
            [Display(DisplayType.Hidden)]
            public Guid LT_WorkorderItemTravel_Label_ID {get{return mWorkorderItemTravelID;}}

            internal GridNameValueCellItem mTravelUser;
            /// <summary>
            /// Sorting and filtering use the AUSER last-name column. The displayed text, however,
            /// comes from the user pick list entry for the travel user ID.
            /// </summary>
            [SqlColumnName("AUSER.ALASTNAME", "AWORKORDERITEMTRAVEL.AUSERID")]
            [Display(DisplayType.Button, RootObjectType=RootObjectTypes.User)]
            public GridNameValueCellItem LT_WorkorderItemTravel_Label_UserID {get{return mTravelUser;}}

            internal string mTravelServiceRate;
            /// <summary>
            /// Filled from the rate pick list, not from the query. It is empty when the travel row
            /// has no rate.
            /// </summary>
            [SqlColumnName("aRate.aName")]
            [Display(DisplayType.Text)]
            public string LT_WorkorderItemTravel_Label_ServiceRateID {get{return mTravelServiceRate;}}
            
            /// <summary>
            /// Despite its name, this holds the account number of the travel rate, read straight
            /// from the joined aRate row's aRateAccount column.
            /// </summary>
            internal string mLaborServiceRateAccountNumber;
            [SqlColumnName("aRate.AACCOUNTNUMBER")]
            [Display(DisplayType.Text, RootObjectType=RootObjectTypes.Rate)]
            public string LT_Rate_Label_AccountNumber {get{return mLaborServiceRateAccountNumber;}}

            /// <summary>
            /// The per-unit charge from the rate pick list, or 0 with no rate. It feeds the net
            /// calculation.
            /// </summary>
            internal decimal mTravelRateCharge;
            [SqlColumnName("aRate.aCharge")]
            [Display(DisplayType.Currency)]
            public decimal LT_WorkorderItemTravel_Label_TravelRateCharge {get{return mTravelRateCharge;}}

            /// <summary>
            /// Holds the rate's singular unit name when the quantity is exactly 1, and the plural
            /// name otherwise.
            /// </summary>
            internal string mTravelRateUnit;
            [SqlColumnName("aRateUnitChargeDescription.aName")]
            [Display(DisplayType.Text)]
            public string LT_O_RateUnitChargeDescription {get{return mTravelRateUnit;}}

            internal string mTravelTaxRateSale;
            [SqlColumnName("aTaxCode.aName")]
            [Display(DisplayType.Text)]
            public string LT_WorkorderItemTravel_Label_TaxCodeID {get{return mTravelTaxRateSale;}}

            /// <summary>
            /// Used as a direct multiplier on the net in the fetch. A value of 0.05 adds 5% of the
            /// net as tax A.
            /// </summary>
            internal decimal mTravelTaxA;
            [SqlColumnName("grid")]
            [Display(DisplayType.Percentage)]
            public decimal LT_TaxCode_Label_TaxA {get{return mTravelTaxA;}}

            internal decimal mTravelTaxB;
            [SqlColumnName("grid")]
            [Display(DisplayType.Percentage)]
            public decimal LT_TaxCode_Label_TaxB {get{return mTravelTaxB;}}

            /// <summary>
            /// Copied from the tax code. When there is no tax code, both exemption flags default to
            /// true.
            /// </summary>
            internal bool mTravelTaxAExempt;
            [SqlColumnName("grid")]
            [Display(DisplayType.TrueFalse)]
            public bool LT_TaxCode_Label_TaxAExempt {get{return mTravelTaxAExempt;}}

            internal bool mTravelTaxBExempt;
            [SqlColumnName("grid")]
            [Display(DisplayType.TrueFalse)]
            public bool LT_TaxCode_Label_TaxBExempt {get{return mTravelTaxBExempt;}}

            /// <summary>
            /// When true, tax B is charged on the net plus tax A instead of on the net alone.
            /// </summary>
            internal bool mTravelTaxOnTax;
            [SqlColumnName("grid")]
            [Display(DisplayType.TrueFalse)]
            public bool LT_TaxCode_Label_TaxOnTax {get{return mTravelTaxOnTax;}}

            internal SmartDate mTravelStartDate;
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderItemTravel_Label_TravelStartDate{get{return mTravelStartDate.DBValue;}}

            internal SmartDate mTravelStopDate;
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderItemTravel_Label_TravelStopDate {get{return mTravelStopDate.DBValue;}}

            /// <summary>
            /// The quantity multiplied by the rate charge to give the net. Its value also chooses
            /// between the singular and plural unit name.
            /// </summary>
            internal decimal mTravelRateQuantity;
            [Display(DisplayType.DecimalNumber)]
            public decimal LT_WorkorderItemTravel_Label_TravelRateQuantity {get{return mTravelRateQuantity;}}

            /// <summary>
            /// Shown for information only. The calculated values use only the rate quantity.
            /// </summary>
            internal decimal mTravelNoChargeQuantity;
            [Display(DisplayType.DecimalNumber)]
            public decimal LT_WorkorderItemTravel_Label_NoChargeQuantity {get{return mTravelNoChargeQuantity;}}

            internal string mTravelDetails;
            [Display(DisplayType.Text)]
            public string LT_WorkorderItemTravel_Label_TravelDetails {get{return mTravelDetails;}}

            internal decimal mDistance;
            [Display(DisplayType.DecimalNumber)]
            public decimal LT_WorkorderItemTravel_Label_Distance {get{return mDistance;}}

            /// <summary>
            /// Rounded to two places. It is computed in the fetch as rate quantity times rate
            /// charge.
            /// </summary>
            internal decimal mNet;
            [SqlColumnName("grid")]
            [Display(DisplayType.Currency)]
            public decimal LT_UI_Label_NetValue {get{return mNet;}}

            /// <summary>
            /// Net times the tax A rate, rounded to two places.
            /// </summary>
            internal decimal mTaxAValue;
            [SqlColumnName("grid")]
            [Display(DisplayType.Currency)]
            public decimal LT_TaxCode_Label_TaxAValue {get{return mTaxAValue;}}

            /// <summary>
            /// Tax B on either the net or the net plus tax A, depending on mTravelTaxOnTax.
            /// </summary>
            internal decimal mTaxBValue;
            [SqlColumnName("grid")]
            [Display(DisplayType.Currency)]
            public decimal LT_TaxCode_Label_TaxBValue {get{return mTaxBValue;}}

            /// <summary>
            /// The sum of net, tax A and tax B, rounded again to two places.
            /// </summary>
            internal decimal mLineTotal;
            [SqlColumnName("grid")]
            [Display(DisplayType.Currency)]
            public decimal LT_UI_Label_LineTotal {get{return mLineTotal;}}
            

            /// <summary>
            /// An overload taking the struct type, not an override of object.Equals. Contains calls
            /// it directly, and it compares only the travel ID.
            /// </summary>
            public bool Equals(WorkorderQuoteTravelListInfo obj)
                {
                return mWorkorderItemTravelID.Equals(obj.mWorkorderItemTravelID);
                }
            }

        /// <summary>
        /// Carries the fetch parameters through the data portal, which is why it is serializable.
        /// </summary>
        [Serializable()]
        private class Criteria 
            {
            /// <summary>
            /// When not null, this list selects the ID branch of the fetch and the XML filter is
            /// not used.
            /// </summary>
            public List<Guid> IDList;
            public string CriteriaXML;
            /// <summary>
            /// A value above zero becomes a TOP clause. Zero or any negative value means no limit.
            /// </summary>
            public int MaxRecords;

            public Criteria(string _CriteriaXML, List<Guid>_IDList, int _MaxRecords)
                {
                this.CriteriaXML = _CriteriaXML;
                this.IDList = _IDList;
                this.MaxRecords = _MaxRecords;
                }
            }

        /// <summary>
        /// Loads the tax code, user and rate pick lists once, then builds one SQL query. It reads
        /// one row per travel record and resolves names, rates and taxes from those lists instead
        /// of joining them per row. It then computes net, tax and total values and adds each row to
        /// InnerList. Because the base query keeps only rows with a travel ID, a quote item with no
        /// travel entries yields nothing.
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
            {
            // Loaded once per fetch, so each row's tax code costs a dictionary-style lookup
            // instead of a query.
            TaxCodeList tclist = TaxCodeList.GetList();
            UserPickList userlist = UserPickList.GetList(false);

            // The local variable shares its type's name. Inside this method, RatePickList[...]
            // refers to this loaded instance.
            RatePickList RatePickList = RatePickList.GetList(false);


            //Info object
            WorkorderQuoteTravelListInfo info;
            
            //set in local datetime
            System.DateTime CurrentDate = DBUtil.CurrentWorkingDateTime;
            // Declared outside the try block so the finally block can close the reader even when
            // query building or reading throws.
            SafeDataReader dr = null;

            try
                {

                //CRITERIA
                Criteria crit = (Criteria)Criteria;
                // Assigned in exactly one of the two branches below, before the query runs.
                DBCommandWrapper dbCommand = null;

                //NOTE: min column names must be included explicitly, 
                //if you use aWorkorderService.* it will override your complex named fields
                //WARNING!!! DINAMIC DSTR/GRIDSTR DEFINITIONS MUST EXPLICITLY INCLUDE ANY FIELDS IN THE SPROC!!!!!!!!!!!!!!!!!!
                string sqlBase = @"SELECT ~MAXRECS~ ACLIENT.aName AS aClientName, ACLIENT.aID AS aClientID, aWorkorder.aInternalReferenceNumber, 
		aWorkorder.aCustomerReferenceNumber, 
		aProject.aName AS aProjectName, aProject.aID AS aProjectID, aRegion.aName AS aRegionName, 
		aRegion.aID AS aRegionID, aWorkorder.aOnsite, 
		aWorkorder.aClosed, aWorkorder.aServiceCompleted, 
		aWorkorder.aCustomerContactName, 
		aWorkorder.aSummary, aWorkorderCategory.aName AS aWorkorderCategoryName, aWorkorderCategory.aID AS aWorkorderCategoryID, aWorkorder.aFromPMID, 
		aWorkorder.aFromQuoteID, ACLIENT.aDispatchZoneID, 
		aDispatchZone.aName AS aDispatchZoneName, 
		ACLIENT.aClientGroupID, aClientGroup.aName AS aClientGroupName, AWORKORDERITEM.aSummary AS aWORKORDERITEMSUMMARY, AWORKORDERITEM.aTypeID, 
		aWorkorderItemType.aName AS aTypeName, AWORKORDERITEM.aRequestDate, aPriority.aName AS aPriorityName, AWORKORDERITEM.aPriorityID, 
		AWORKORDERITEM.aWorkorderStatusID AS aWorkorderItemStatusID, aWorkorderItemStatus.aName AS aWorkorderItemStatusName, aWorkorderItemStatus.aargb AS aWIARGB, AWORKORDERITEM.aUnitID, 
		aUnitModel.aName AS aUnitModelName, aUnitModel.aModelNumber, 
		aUnitModelVendor.aName AS aUnitVendorName, 
		aUnit.aSerial, AUNIT.ADESCRIPTION AS AUNITDESCRIPTION, aUnit.aUnitModelID, AWORKORDERITEM.aWorkorderItemUnitServiceTypeID, aUnitServiceType.aName AS aWIUnitServiceTypeName, 
		AWORKORDERITEM.aTechNotes, AWORKORDERITEM.aWarrantyService, 
		aWorkorderItemTravel.aUserID AS aWITUserID, aWorkorderItemTravel.aTravelStartDate, 
		aWorkorderItemTravel.aTravelStopDate, 
		aWorkorderItemTravel.aTravelRateID, aWorkorderItemTravel.aTravelDetails, 
		aWorkorderItemTravel.aTravelRateQuantity, 
		aWorkorderItemTravel.aNoChargeQuantity AS aWITNoChargeQuantity, 
		aWorkorderItemTravel.aDistance, aWorkorderItemTravel.aTaxRateSaleID AS aWITTaxRateSaleID, aRate.AACCOUNTNUMBER AS aRateAccount, AWORKORDERITEM.aID AS aWorkorderItemID, aWorkorderItemTravel.aID AS aWorkorderItemTravelID, 
		aWorkorderQuote.aQuoteNumber, aWorkorderQuote.aQuoteStatusType, 
		aWorkorderQuote.aPreparedByID, 
		aWorkorderQuote.aQuoteRequestDate, aWorkorderQuote.aIntroduction, 
		aWorkorderQuote.aValidUntilDate, 
		aWorkorderQuote.aDateSubmitted, 
		aWorkorderQuote.aDateApproved, aWorkorderQuote.aCreated, 
		aWorkorderQuote.aWorkorderID
	FROM ACLIENT 
		LEFT OUTER JOIN ADISPATCHZONE ON (ACLIENT.ADISPATCHZONEID=ADISPATCHZONE.AID) 
		LEFT OUTER JOIN ACLIENTGROUP ON (ACLIENT.ACLIENTGROUPID=ACLIENTGROUP.AID) 
		INNER JOIN AWORKORDER ON (ACLIENT.AID=AWORKORDER.ACLIENTID) 
		LEFT OUTER JOIN AREGION ON (ACLIENT.AREGIONID=AREGION.AID) 
		LEFT OUTER JOIN AWORKORDERCATEGORY ON (AWORKORDER.AWORKORDERCATEGORYID=AWORKORDERCATEGORY.AID) 
		INNER JOIN AWORKORDERQUOTE ON (AWORKORDERQUOTE.AWORKORDERID=AWORKORDER.AID) 
		LEFT OUTER JOIN aUser aQuotePreparer ON (aWorkorderQuote.aPreparedByID = aQuotePreparer.aID)
		LEFT OUTER JOIN APROJECT ON (APROJECT.AID=AWORKORDER.APROJECTID) 
		LEFT OUTER JOIN AWORKORDERITEM ON (AWORKORDER.AID=AWORKORDERITEM.AWORKORDERID) 
		LEFT OUTER JOIN AWORKORDERSTATUS aWorkorderItemStatus ON (AWORKORDERITEM.AWORKORDERSTATUSID=aWorkorderItemStatus.AID) 
		LEFT OUTER JOIN APRIORITY ON (AWORKORDERITEM.APRIORITYID=APRIORITY.AID) 
		LEFT OUTER JOIN AUNITSERVICETYPE ON (AWORKORDERITEM.AWORKORDERITEMUNITSERVICETYPEID=AUNITSERVICETYPE.AID) 
		LEFT OUTER JOIN AWORKORDERITEMTYPE ON (AWORKORDERITEM.ATYPEID=AWORKORDERITEMTYPE.AID) 
		LEFT OUTER JOIN AUNIT ON (AUNIT.AID=AWORKORDERITEM.AUNITID) 
		LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID=AUNITMODEL.AID) 
		LEFT OUTER JOIN AVENDOR aUnitModelVendor ON (AUNITMODEL.AVENDORID=aUnitModelVendor.AID) 
		LEFT OUTER JOIN AWORKORDERITEMTRAVEL ON (AWORKORDERITEM.AID=AWORKORDERITEMTRAVEL.AWORKORDERITEMID) 
		LEFT OUTER JOIN ARATE ON (ARATE.AID=AWORKORDERITEMTRAVEL.ATRAVELRATEID) 
		LEFT OUTER JOIN ATAXCODE ON (AWORKORDERITEMTRAVEL.ATAXRATESALEID=ATAXCODE.AID) 
		LEFT OUTER JOIN AUSER ON (AWORKORDERITEMTRAVEL.AUSERID=AUSER.AID) 
		LEFT OUTER JOIN ARATEUNITCHARGEDESCRIPTION ON (ARATE.ARATEUNITCHARGEDESCRIPTIONID=ARATEUNITCHARGEDESCRIPTION.AID) WHERE (aWorkorder.aWorkorderType = 3) AND (aWorkorderItemTravel.aID IS NOT NULL) ";
  
				// The base query holds a ~MAXRECS~ placeholder right after SELECT. With MaxRecords
				// 50 it reads "SELECT TOP 50 ACLIENT.aName ...". With 0 or -1 the placeholder is
				// removed and all rows are returned. The base query already ends in a WHERE
				// clause, so anything appended must begin with AND.
				if(crit.MaxRecords > 0)
					sqlBase = sqlBase.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
				else
					sqlBase =sqlBase.Replace("~MAXRECS~", "");

				// Used only by the ID branch. The filter branch takes its ORDER BY from the
				// criteria XML instead.
				string sqlSortAdd = " aWorkorder.aID ";
                    // ID-list fetches bypass the XML criteria and the region filter completely.
                    // The other branch appends the column criteria and sort order parsed from the
                    // XML, and then lets DBUtil.AddRegionFilter adjust the whole statement.
                    if (crit.IDList!=null) 
                        {
						// For two IDs the built clause is " AND (aWorkorderItemTravel.aID in
						// ('{A}','{B}')) ". Each GUID is written uppercase, wrapped in braces and
						// quotes, and followed by a comma. The trailing comma is then cut off by
						// shortening the builder by one character.
						StringBuilder builder = new StringBuilder();
						builder.Append(" AND (aWorkorderItemTravel.aID in (");
						foreach(System.Guid item in crit.IDList) 
							{
							builder.Append("'");
							builder.Append("{"+item.ToString().ToUpperInvariant()+"}");
							builder.Append("',");
							}
						//Remove the last ,
						builder.Length = builder.Length -1;
						builder.Append(")) ");
						// ID-list results come back grouped by workorder ID, so all travel rows of
						// one quote are next to each other.
						dbCommand = DBUtil.DB.GetSqlStringCommandWrapper(sqlBase + builder.ToString() + " ORDER BY " + sqlSortAdd);
                        } 
                    else
			            {
                        //
                        // Normal filtered criteria fetch, use criteria filter
                        //
                        dbCommand = DBUtil.DB.GetSqlStringCommandWrapper(
                            DBUtil.AddRegionFilter(sqlBase + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, false) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML)));
			            }

                    // CSLA's SafeDataReader turns database nulls into defaults such as Guid.Empty,
                    // empty strings and zero. The many LEFT JOINs produce such nulls, and the
                    // Guid.Empty checks below depend on that behaviour.
                    dr = new SafeDataReader(DBUtil.DB.ExecuteReader(dbCommand));
                // The single info struct is refilled on every row. C# counts a struct local as
                // assigned only when all its fields are assigned, and across loop passes it starts
                // each pass as unassigned. So every field must be set on every path before Add,
                // and a new field left unset fails to compile.
                while (dr.Read())
                    {
					//DSTR mapping to struct
                    info.mWorkorderID = dr.GetGuid("aWorkorderID");
                // The cell value is the workorder ID and its text is the quote number, which is
                // what the Guid indexer relies on when it looks up a display name.
                info.mWorkorder = new GridNameValueCellItem(dr.GetGuid("aWorkorderID"), dr.GetInt32("aQuoteNumber").ToString(), RootObjectTypes.Workorder); 
                // The status column is read as a 16-bit integer and cast directly to the enum, so
                // a stored value must match one of its members to be meaningful.
                info.mQuoteStatusType = (WorkorderQuoteStatusTypes)dr.GetInt16("aQuoteStatusType");
                // The preparer is shown by the name the user pick list gives for aPreparedByID. No
                // user join is used for it.
                info.mPreparedBy = userlist[dr.GetGuid("aPreparedByID")];
                // Every date read here passes through DBUtil.ToLocal before being stored, and this
                // quote date is the first of them.
                info.mQuoteRequestDate = DBUtil.ToLocal(dr.GetSmartDate("aQuoteRequestDate")); 
                info.mValidUntilDate = DBUtil.ToLocal(dr.GetSmartDate("aValidUntilDate")); 
                info.mDateSubmitted = DBUtil.ToLocal(dr.GetSmartDate("aDateSubmitted")); 
                info.mDateApproved = DBUtil.ToLocal(dr.GetSmartDate("aDateApproved")); 
                info.mIntroduction = dr.GetString("aIntroduction"); 
                // Each name/ID pair below comes from a LEFT JOIN. A missing client, project,
                // region or category therefore gives Guid.Empty and an empty name rather than an
                // exception.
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
                info.mWorkorderItemID = dr.GetGuid("aWorkorderItemID"); 
                info.mWorkorderItemSummary = dr.GetString("aWORKORDERITEMSUMMARY"); 
                info.mWorkorderItemType = new GridNameValueCellItem(dr.GetGuid("aTypeID"), dr.GetString("aTypeName"), RootObjectTypes.WorkorderItemType); 
                info.mRequestDate = DBUtil.ToLocal(dr.GetSmartDate("aRequestDate")); 
                info.mPriority = new GridNameValueCellItem(dr.GetGuid("aPriorityID"), dr.GetString("aPriorityName"), RootObjectTypes.Priority); 
                info.mWorkorderItemStatus = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemStatusID"), dr.GetString("aWorkorderItemStatusName"), RootObjectTypes.WorkorderStatus); 
                // Read even when the item has no status. SafeDataReader then yields 0 for it.
                info.mWorkorderItemStatusARGB = dr.GetInt32("aWIARGB"); 
                // The argument order must match the formatter's parameters: model number, model
                // name, vendor, serial, description, then the display format.
                info.mSerial = new GridNameValueCellItem(dr.GetGuid("aUnitID"), Unit.UnitNameFormatter(
							        dr.GetString("aModelNumber"),
							        dr.GetString("aUnitModelName"),
							        dr.GetString("aUnitVendorName"),
							        dr.GetString("aSerial"),
							        dr.GetString("AUNITDESCRIPTION"),
							        AyaBizUtils.GlobalSettings.DefaultUnitNameDisplayFormat), RootObjectTypes.Unit); 
                // The model cell text is the SS result built from the model name and a space, with
                // the model number appended after it.
                info.mUnitModel = new GridNameValueCellItem(dr.GetGuid("aUnitModelID"), AyaBizUtils.SS("" , dr.GetString("aUnitModelName"), " ") + dr.GetString("aModelNumber"), RootObjectTypes.UnitModel); 
                info.mWorkorderItemUnitServiceType = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemUnitServiceTypeID"), dr.GetString("aWIUnitServiceTypeName"), RootObjectTypes.UnitServiceType); 
                info.mWarrantyService = dr.GetBoolean("aWarrantyService"); 
                info.mWorkorderItemTravelID = dr.GetGuid("aWorkorderItemTravelID"); 
                // Kept in a local variable because the ID is needed twice, once as the cell value
                // and once as the pick list key.
                Guid mTravelUserID = dr.GetGuid("aWITUserID");
                info.mTravelUser = new GridNameValueCellItem(mTravelUserID, userlist[mTravelUserID], RootObjectTypes.User); 
                // Read before the rate lookup, because the unit name chosen below depends on it.
                info.mTravelRateQuantity = dr.GetDecimal("aTravelRateQuantity"); 
                Guid whichRate = dr.GetGuid("aTravelRateID");
                // Guid.Empty means the travel row had no rate, since the rate join produced a
                // null. Only a real ID is looked up in the pick list.
                if(whichRate != Guid.Empty) 
                    {
                    RatePickList.RatePickListInfo tmpRate = RatePickList[whichRate];
                            info.mTravelServiceRate = tmpRate.Name; 
                            info.mTravelRateCharge = tmpRate.Charge;
                                
                                // A quantity of exactly 1 picks UnitNameSingle. Quantities of 1.5
                                // or 0, for example, pick UnitNamePlural.
                                if(info.mTravelRateQuantity == 1)
                                    info.mTravelRateUnit = tmpRate.UnitNameSingle;
                                else
                                    info.mTravelRateUnit = tmpRate.UnitNamePlural;
                    } 
                else
                    {
                    // With no rate, the charge is 0, so the net, both taxes and the line total all
                    // come out to 0.
                    info.mTravelServiceRate = ""; 
                    info.mTravelRateCharge = 0; 
                    info.mTravelRateUnit = ""; 
                    }
                    // Read from the joined rate row rather than from the pick list, so it is set
                    // whether or not a rate ID was found.
                    info.mLaborServiceRateAccountNumber = dr.GetString("aRateAccount"); 

                    // Reuses the same Guid local for the sale tax code ID. It follows the same
                    // Guid.Empty rule as the rate.
                    whichRate = dr.GetGuid("aWITTaxRateSaleID");
                    if(whichRate != Guid.Empty) 
                        {
                        // All six tax fields are copied from the tax code list entry for this
                        // code.
                        TaxCodeList.TaxCodeListInfo tmprate;
                        tmprate = tclist[whichRate];
                                info.mTravelTaxRateSale = tmprate.Name; 
                                info.mTravelTaxA = tmprate.TaxA; 
                                info.mTravelTaxB = tmprate.TaxB; 
                                info.mTravelTaxAExempt = tmprate.TaxAExempt; 
                                info.mTravelTaxBExempt = tmprate.TaxBExempt;
                                info.mTravelTaxOnTax = tmprate.TaxOnTax;
                        } 
                    else
                        {
                        // With no tax code, both tax rates are 0 and both exemption flags are
                        // true. Tax on tax is false, so the taxes compute to 0.
                        info.mTravelTaxRateSale = ""; 
						info.mTravelTaxA = 0; 
						info.mTravelTaxB = 0; 
						info.mTravelTaxAExempt = true;
						info.mTravelTaxBExempt = true; 
						info.mTravelTaxOnTax= false;
                        }
                    // The travel start and stop times also go through DBUtil.ToLocal, the same as
                    // the other dates.
                    info.mTravelStartDate = DBUtil.ToLocal(dr.GetSmartDate("aTravelStartDate")); 
                    info.mTravelStopDate = DBUtil.ToLocal(dr.GetSmartDate("aTravelStopDate")); 
                    info.mTravelNoChargeQuantity = dr.GetDecimal("aWITNoChargeQuantity"); 
                    info.mTravelDetails = dr.GetString("aTravelDetails"); 
                    // Display-only. Distance plays no part in the calculated values.
                    info.mDistance = dr.GetDecimal("aDistance"); 


                    //CALCULATED VALUES

                    info.mNet = Math.Round(info.mTravelRateQuantity * info.mTravelRateCharge, 2, MidpointRounding.AwayFromZero);
					// All four values round to two places, with midpoints rounded away from zero.
					// Example: quantity 2.5 at charge 40 gives a net of 100.00. A tax A rate of
					// 0.05 gives 5.00. Rounding turns 0.125 into 0.13.
					info.mTaxAValue = Math.Round(info.mNet * info.mTravelTaxA, 2, MidpointRounding.AwayFromZero);
					// Continuing the example, a tax B rate of 0.07 with tax on tax gives (100 + 5)
					// × 0.07 = 7.35. Without tax on tax it gives 100 × 0.07 = 7.00.
					if(info.mTravelTaxOnTax) 
						info.mTaxBValue = Math.Round((info.mNet + info.mTaxAValue) * info.mTravelTaxB, 2, MidpointRounding.AwayFromZero);
					else
						info.mTaxBValue = Math.Round(info.mNet * info.mTravelTaxB, 2, MidpointRounding.AwayFromZero);
					// In the example the line total is 100 + 5 + 7.35 = 112.35 with tax on tax, or
					// 112.00 without it. Rounding again keeps the total at two decimal places.
					info.mLineTotal = Math.Round(info.mNet + info.mTaxBValue + info.mTaxAValue, 2, MidpointRounding.AwayFromZero);
                    
                    // Adding the struct stores a boxed copy, so refilling info on the next row
                    // does not change rows already added.
                    InnerList.Add(info);
                    } 
                }
            finally
                {
                // Runs whether the loop finished or threw, so the reader is closed on both paths.
                // It is skipped only when the failure happened before the reader was created.
                if (dr!=null)
                    dr.Close();
                }
            }
        #endregion
    }
}
