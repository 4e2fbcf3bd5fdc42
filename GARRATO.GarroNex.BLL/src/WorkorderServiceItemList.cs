/*
 * Loads a read-only list of grid rows, each pairing a workorder (those whose aWorkorderType is 1)
 * with one of its items, using a single SQL query that joins the workorder, service record,
 * client, contract, unit and outside-service data. The static factories wrap a nested Criteria
 * object and hand it to CSLA's data portal. The portal creates the list through the protected
 * constructor, which builds the relative-time formatter, and then runs DataPortal_Fetch. Fetch
 * filters either by an ID list or by grid criteria XML and fills one WorkorderServiceItemListInfo
 * struct per record. Rows are then read by position or looked up by workorder ID.
 */
using System;
using System.Collections.Generic;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Report Data class
    /// </summary>
    [Serializable()]
    public class WorkorderServiceItemList : CSLA.ReadOnlyCollectionBase
    {
        /// <summary>
        /// Formatter for the current user's language, created once per list in the constructor and
        /// shared by every row that Fetch builds. Lists made with new rather than through the data
        /// portal still get one, because they use the same constructor.
        /// </summary>
        private RelativeTimeFormatter rtfm;
        #region Specific Class Implementation

        /// <summary>
        /// One grid row. Its internal fields are written only by DataPortal_Fetch, and the
        /// read-only properties expose them. The IDField and ColorField strings refer to property
        /// names, not field names, so renaming a property means updating those strings too. Because
        /// this is a struct, the int indexer hands out copies.
        /// </summary>
        [Serializable()]
        public struct WorkorderServiceItemListInfo
        {
            /// <summary>
            /// Raw workorder key. Fetch builds mWorkorder from the same aWorkorderID column, so
            /// this and that cell's key always agree.
            /// </summary>
            internal Guid mWorkorderID;
            internal GridNameValueCellItem mWorkorder;
            internal GridNameValueCellItem mFromQuoteID;
            internal GridNameValueCellItem mFromPMID;
            internal GridNameValueCellItem mClient;
            internal GridNameValueCellItem mProject;
            internal GridNameValueCellItem mRegion;
            internal GridNameValueCellItem mStatus;
            /// <summary>
            /// Workorder-status colour, read as an int from the AARGB column. The status button
            /// cell reaches it through its ColorField string.
            /// </summary>
            internal int mStatusARGB;
            internal GridNameValueCellItem mCategory;
            internal string mInternalReferenceNumber;
            internal string mCustomerReferenceNumber;
            internal string mCustomerContactName;
            internal string mSummary;
            /// <summary>
            /// Stored after DBUtil.ToLocal. It is the source for both the ServiceDate property and
            /// the relative-time text in mServiceDateRelative.
            /// </summary>
            internal CSLA.SmartDate mServiceDate;
            internal string mInvoiceNumber;
            internal bool mOnsite;
            internal bool mServiceCompleted;
            internal bool mClosed;
            internal GridNameValueCellItem mClientGroup;
            internal GridNameValueCellItem mDispatchZone;
            internal CSLA.SmartDate mCloseByDate;
            /// <summary>
            /// Computed in C# from mServiceDate rather than read from a column. Its text therefore
            /// depends on the single moment captured at the start of Fetch.
            /// </summary>
            internal GridRelativeTimeCellItem mServiceDateRelative;
            internal GridNameValueCellItem mHeadOffice;
            internal GridNameValueCellItem mContract;
            internal CSLA.SmartDate mContractExpires;
            /// <summary>
            /// Key of the item row, and the only value Equals and Contains compare. For a workorder
            /// with no items, the LEFT OUTER JOIN yields NULL here and SafeDataReader turns it into
            /// Guid.Empty, so all such rows compare equal.
            /// </summary>
            internal Guid mWorkorderItemID;
            internal string mWorkorderItemSummary;
            internal GridNameValueCellItem mWorkorderItemType;
            internal CSLA.SmartDate mRequestDate;
            internal GridNameValueCellItem mPriority;
            internal GridNameValueCellItem mWorkorderItemStatus;
            internal GridNameValueCellItem mSerial;
            internal GridNameValueCellItem mUnitModel;
            internal GridNameValueCellItem mWorkorderItemUnitServiceType;
            internal GridNameValueCellItem mVendorSentTo;
            internal GridNameValueCellItem mVendorSentVia;
            internal string mSenderUser;
            internal string mRMANumber;
            internal string mTrackingNumber;
            internal decimal mRepairCost;
            internal decimal mRepairPrice;
            internal decimal mShippingCost;
            internal decimal mShippingPrice;
            internal CSLA.SmartDate mDateSent;
            internal CSLA.SmartDate mDateETA;
            internal CSLA.SmartDate mDateReturned;
            internal bool mWarrantyService;
            internal int mWorkorderItemStatusARGB;
            /// <summary>
            /// Meter value from the unit meter reading joined on the item; a missing reading is
            /// read as 0.
            /// </summary>
            internal long mMeter;

            /// <summary>
            /// Hidden column that carries the workorder ID next to the visible workorder button.
            /// </summary>
            [Display(DisplayType.Hidden)]
            public Guid LT_Workorder_Label_ID { get { return mWorkorderID; } }

            /// <summary>
            /// Each SqlColumnName pair in this struct names a text column and a key column that
            /// match what Fetch uses for that cell's display text and Guid. Here the display is the
            /// service number and the key is the workorder ID. Keep each pair in step with the
            /// SELECT list if a column or alias changes.
            /// </summary>
            [SqlColumnName("aWorkorderService.aServiceNumber", "aWorkorder.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Workorder, CompareAs = CompareType.StringToInt32)]
            public GridNameValueCellItem LT_O_Workorder { get { return mWorkorder; } }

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
            /// ColorField must equal the name of the hidden int property below. The colour is
            /// reached through that string, not through a compile-time reference, so a rename
            /// breaks it silently.
            /// </summary>
            [SqlColumnName("aWorkorderStatus.aName", "aWorkorderService.aWorkorderStatusID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderStatus, Color = true, ColorField = "LT_WorkorderStatus_Label_ARGB")]
            public GridNameValueCellItem LT_O_WorkorderStatus { get { return mStatus; } }

            /// <summary>
            /// Hidden carrier for the status colour, filled from the AARGB column in Fetch.
            /// </summary>
            [Display(DisplayType.Hidden)]
            public int LT_WorkorderStatus_Label_ARGB { get { return mStatusARGB; } }

            [SqlColumnName("aWorkorderCategory.aName", "aWorkorderCategory.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderCategory)]
            public GridNameValueCellItem LT_O_WorkorderCategory { get { return mCategory; } }

            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_InternalReferenceNumber { get { return mInternalReferenceNumber; } }

            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_CustomerReferenceNumber { get { return mCustomerReferenceNumber; } }

            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_CustomerContactName { get { return mCustomerContactName; } }

            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_Summary { get { return mSummary; } }

            /// <summary>
            /// Marked "grid" instead of a table column because the value is computed per row in
            /// Fetch. The SenderUserID column further down is marked the same way and is also
            /// computed, from a user-list lookup.
            /// </summary>
            [SqlColumnName("grid")]
            [Display(DisplayType.Text)]
            public GridRelativeTimeCellItem LT_WorkorderService_Label_ServiceDateRelative { get { return mServiceDateRelative; } }

            /// <summary>
            /// SmartDate.DBValue yields DBNull.Value for an empty date and the DateTime otherwise.
            /// That is why this and the other date properties are typed object: a blank date shows
            /// as an empty cell instead of a minimum date.
            /// </summary>
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderService_Label_ServiceDate { get { return mServiceDate.DBValue; } }

            [Display(DisplayType.Text)]
            public string LT_WorkorderService_Label_InvoiceNumber { get { return mInvoiceNumber; } }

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
            public object LT_WorkorderService_Label_CloseByDate { get { return mCloseByDate.DBValue; } }

            [SqlColumnName("aContract.aName", "aClient.aContractID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Contract, ShowInLite = false)]
            public GridNameValueCellItem LT_O_Contract { get { return mContract; } }

            [SqlColumnName("aClient.aContractExpires")]
            [Display(DisplayType.DateTime, ShowInLite = false)]
            public object LT_Client_Label_ContractExpires { get { return mContractExpires.DBValue; } }

            /// <summary>
            /// Hidden item key. IDField names this property, so the two must stay identical.
            /// </summary>
            [Display(DisplayType.Hidden)]
            public Guid LT_WorkorderItem_Label_ID { get { return mWorkorderItemID; } }

            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Summary { get { return mWorkorderItemSummary; } }

            /// <summary>
            /// The type name comes from the AWORKORDERITEMTYPE join; an item without a type shows
            /// an empty name and Guid.Empty.
            /// </summary>
            [SqlColumnName("aWorkorderItemType.aName", "aWorkorderItem.aTypeID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderItemType)]
            public GridNameValueCellItem LT_WorkorderItem_Label_TypeID { get { return mWorkorderItemType; } }

            [Display(DisplayType.DateTime)]
            public object LT_WorkorderItem_Label_RequestDate { get { return mRequestDate.DBValue; } }

            [SqlColumnName("aPriority.aName", "aWorkorderItem.aPriorityID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Priority)]
            public GridNameValueCellItem LT_WorkorderItem_Label_PriorityID { get { return mPriority; } }

            /// <summary>
            /// Item status reuses the workorder-status table under the alias aWorkorderItemStatus,
            /// so its root type is WorkorderStatus. Its colour comes from the aWIARGB column
            /// through the WorkorderItemStatusARGB property.
            /// </summary>
            [SqlColumnName("aWorkorderItemStatus.aName", "aWorkorderItem.aWorkorderStatusID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderStatus, Color = true, ColorField = "WorkorderItemStatusARGB")]
            public GridNameValueCellItem LT_WorkorderItem_Label_WorkorderStatusID { get { return mWorkorderItemStatus; } }

            [Display(DisplayType.Hidden)]
            public int WorkorderItemStatusARGB { get { return mWorkorderItemStatusARGB; } }

            /// <summary>
            /// The display text is composed in Fetch by Unit.UnitNameFormatter, while the key is
            /// the item's unit ID.
            /// </summary>
            [SqlColumnName("aUnit.aSerial", "aWorkorderItem.aUnitID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Unit)]
            public GridNameValueCellItem LT_Unit_Label_Serial { get { return mSerial; } }

            [SqlColumnName("aUnitModel.aName", "aUnit.aUnitModelID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitModel)]
            public GridNameValueCellItem LT_O_UnitModel { get { return mUnitModel; } }

            [SqlColumnName("aUnitServiceType.aName", "aWorkorderItem.aWorkorderItemUnitServiceTypeID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitServiceType, ShowInLite = false)]
            public GridNameValueCellItem LT_O_UnitServiceType { get { return mWorkorderItemUnitServiceType; } }

            /// <summary>
            /// Both vendor columns read the same vendor table, joined twice under the aliases
            /// aVendorSentToTable and aVendorSentViaTable. The first SqlColumnName value uses the
            /// alias, not the table name.
            /// </summary>
            [SqlColumnName("aVendorSentToTable.aName", "aWorkorderItemOutsideService.aVendorSentToID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor, ShowInLite = false)]
            public GridNameValueCellItem LT_WorkorderItemOutsideService_Label_VendorSentToID { get { return mVendorSentTo; } }

            [SqlColumnName("aVendorSentViaTable.aName", "aWorkorderItemOutsideService.aVendorSentViaID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor, ShowInLite = false)]
            public GridNameValueCellItem LT_WorkorderItemOutsideService_Label_VendorSentViaID { get { return mVendorSentVia; } }

            /// <summary>
            /// Filled from the user pick list in Fetch, not from a joined table, so no table column
            /// can back it.
            /// </summary>
            [SqlColumnName("grid")]
            [Display(DisplayType.Text, ShowInLite = false)]
            public string LT_WorkorderItemOutsideService_Label_SenderUserID { get { return mSenderUser; } }

            [Display(DisplayType.Text, ShowInLite = false)]
            public string LT_WorkorderItemOutsideService_Label_RMANumber { get { return mRMANumber; } }

            [Display(DisplayType.Text, ShowInLite = false)]
            public string LT_WorkorderItemOutsideService_Label_TrackingNumber { get { return mTrackingNumber; } }

            /// <summary>
            /// Outside-service amounts are read with GetDecimal. Items without an outside-service
            /// row get NULLs, which read as 0, so they show zero amounts here.
            /// </summary>
            [Display(DisplayType.Currency, ShowInLite = false)]
            public decimal LT_WorkorderItemOutsideService_Label_RepairCost { get { return mRepairCost; } }

            [Display(DisplayType.Currency, ShowInLite = false)]
            public decimal LT_WorkorderItemOutsideService_Label_RepairPrice { get { return mRepairPrice; } }

            [Display(DisplayType.Currency, ShowInLite = false)]
            public decimal LT_WorkorderItemOutsideService_Label_ShippingCost { get { return mShippingCost; } }

            [Display(DisplayType.Currency, ShowInLite = false)]
            public decimal LT_WorkorderItemOutsideService_Label_ShippingPrice { get { return mShippingPrice; } }

            /// <summary>
            /// Outside-service dates follow the same DBValue rule: an item with no outside service
            /// shows empty cells rather than a date.
            /// </summary>
            [Display(DisplayType.DateTime, ShowInLite = false)]
            public object LT_WorkorderItemOutsideService_Label_DateSent { get { return mDateSent.DBValue; } }

            [Display(DisplayType.DateTime, ShowInLite = false)]
            public object LT_WorkorderItemOutsideService_Label_DateETA { get { return mDateETA.DBValue; } }

            [Display(DisplayType.DateTime, ShowInLite = false)]
            public object LT_WorkorderItemOutsideService_Label_DateReturned { get { return mDateReturned.DBValue; } }

            /// <summary>
            /// A NULL from an itemless workorder reads as false.
            /// </summary>
            [Display(DisplayType.TrueFalse, ShowInLite = false)]
            public bool LT_WorkorderItem_Label_WarrantyService { get { return mWarrantyService; } }

            //meter
            [Display(DisplayType.WholeNumber, ShowInLite = false)]
            public long LT_UnitMeterReading_Label_Meter { get { return mMeter; } }

            /// <summary>
            /// Does this instance equal the one contained in the object argument?
            /// </summary>
            /// <param name="obj"></param>
            /// <returns></returns>
            public bool Equals(WorkorderServiceItemListInfo obj)
            {
                // Compares only the workorder item IDs and ignores every other field. This is an
                // overload taking the struct type, so Contains, which passes a
                // WorkorderServiceItemListInfo, binds to it rather than to object.Equals.
                return mWorkorderItemID.Equals(obj.mWorkorderItemID);
            }



        }

        /// <summary>
        /// Returns a copy of the row at that position, so changes to the copy do not reach the
        /// list. An out-of-range position throws from the underlying list.
        /// </summary>
        public WorkorderServiceItemListInfo this[int Item]
        {
            get
            {
                return (WorkorderServiceItemListInfo)List[Item];
            }
        }
        //must have one that doesn't return a locale string if generic code is ever to have one generic way to call it
        public string this[Guid ItemID]
        {
            get
            {
                // Linear scan matching the workorder's ID, not the item ID. Every item row of a
                // workorder carries the same workorder cell, so the first match supplies the same
                // service number any later match would.
                foreach (WorkorderServiceItemListInfo d in this.List)
                {
                    if (d.mWorkorder.Value == ItemID)
                    {
                        return d.mWorkorder.Display;
                    }
                }
                // When nothing matches, the text is "Missing: " followed by the Guid in its
                // default format, so callers always get a string rather than null.
                return "Missing: " + ItemID.ToString();
            }
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public bool Contains(WorkorderServiceItemListInfo obj)
        {
            // Linear scan using the item-ID Equals above; an empty list returns false.
            foreach (WorkorderServiceItemListInfo d in this.List)
            {
                if (d.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }

        #endregion

        #region Hard Class Requirements

        /// <summary>
        /// The data portal and the static factories both create lists through this constructor, so
        /// the formatter exists before DataPortal_Fetch runs. The user language is read once, at
        /// construction time.
        /// </summary>
        protected WorkorderServiceItemList() { rtfm = RelativeTimeFormatter.GetItem(User.CurrentUserLanguage);}

        /// <summary>
        /// These static keys and types describe the list to code that handles report lists
        /// generically; nothing inside this class reads them.
        /// </summary>
        public static string ReportKey { get { return "WorkorderServiceItemList"; } }
        /// <summary>
        /// Delegates to the workorder service detailed report data, so the detailed view for this
        /// list is that report.
        /// </summary>
        public static string DetailedReportKey { get { return WorkorderServiceDetailedReportData.ReportKey; } }

        public static RootObjectTypes BaseObjectType { get { return RootObjectTypes.WorkorderService; } }
        /// <summary>
        /// Exposes the row struct type, whose public properties carry the SqlColumnName and Display
        /// attributes.
        /// </summary>
        public static Type ListRecordType { get { return typeof(WorkorderServiceItemListInfo); } }

        /// <summary>
        /// 
        /// </summary>
        public string LocaleKey
        {
            // Unlike the static keys this is an instance property, and it returns a fixed locale
            // key.
            get
            {
                return "WorkorderItem.Label.List";
            }
        }

        /// <summary>
        /// Must exactly match the name of the hidden item-ID property on the row struct.
        /// </summary>
        public static string IDField { get { return "LT_WorkorderItem_Label_ID"; } }
        /// <summary>
        /// Delegates to the workorder service list, so both lists share the same detailed ID field
        /// name.
        /// </summary>
        public static string IDFieldDetailed { get { return WorkorderServiceList.IDFieldDetailed; } }

        /// <summary>
        /// Criteria passed through the data portal. CSLA's data portal decides which business
        /// object to create from the class a criteria type is nested in, so this class must stay
        /// nested here. It is Serializable because the portal may carry it across a process
        /// boundary.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// When this is non-null, Fetch filters by these item IDs and ignores CriteriaXML
            /// entirely.
            /// </summary>
            public System.Collections.Generic.List<System.Guid> IDList;
            public string CriteriaXML;
            /// <summary>
            /// A value above zero becomes a TOP clause; zero or below means no row limit.
            /// </summary>
            public int MaxRecords;
            public Criteria(string _CriteriaXML, System.Collections.Generic.List<System.Guid> _IDList, int _MaxRecords)
            {
                CriteriaXML = _CriteriaXML;
                IDList = _IDList;
                MaxRecords = _MaxRecords;
            }
        }
        #endregion

        #region Fetch

        /// <summary>
        /// Internal entry point taking all three criteria values. A non-null IDList takes
        /// precedence over Filter inside Fetch.
        /// </summary>
        internal static WorkorderServiceItemList Get(string Filter, int MaxRecords, System.Collections.Generic.List<Guid> IDList)
        {
            return (WorkorderServiceItemList)CSLA.DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }

        /// <summary>
        /// Fetch driven by grid criteria XML. The -1 passed here means no row limit.
        /// </summary>
        public static WorkorderServiceItemList GetList(string xmlCriteria)
        {
            return (WorkorderServiceItemList)CSLA.DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }

        /// <summary>
        /// Same as above with a row cap; for example, 100 produces SELECT TOP 100.
        /// </summary>
        public static WorkorderServiceItemList GetList(string xmlCriteria, int MaxRecords)
        {
            return (WorkorderServiceItemList)CSLA.DataPortal.Fetch(new Criteria(xmlCriteria, null, MaxRecords));
        }

        /// <summary>
        /// Wraps the single item ID in a one-element list, so this always takes the ID-list path.
        /// </summary>
        public static WorkorderServiceItemList GetListForSingleItem(Guid WorkorderItemID)
        {
            return GetListFromIDList(new List<Guid>() { WorkorderItemID });
        }

        /// <summary>
        /// The list must be non-null, because Count is read before anything else.
        /// </summary>
        public static WorkorderServiceItemList GetListFromIDList(System.Collections.Generic.List<Guid> IDList)
        {
            //Trap no search parameters and skip fetch which would return all items
            if (IDList.Count == 0)
                return new WorkorderServiceItemList();
            // A non-empty list reaches Fetch with empty criteria XML and no row cap.
            return (WorkorderServiceItemList)CSLA.DataPortal.Fetch(new Criteria("", IDList, -1));
        }


        /// <summary>
        /// Builds an empty list directly, without a database round trip.
        /// </summary>
        public static WorkorderServiceItemList GetEmptyList()
        {
            return new WorkorderServiceItemList();
        }



        /// <summary>
        /// Runs inside the data portal. It loads the user pick list once, builds the SQL text,
        /// executes it and fills InnerList record by record. The reader is closed in the finally
        /// block even if mapping a record throws.
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            //get users list
            UserPickList ul = UserPickList.GetList(false);


            // The parameter shadows the nested Criteria type name. The cast succeeds because every
            // factory here passes a Criteria instance.
            Criteria cr = (Criteria)Criteria;
            //get "NOW" datetime for relative time values - getutcdate is slow so do it once for entire list
            DateTime now = DBUtil.CurrentWorkingDateTime;
            // Declared outside the try so the finally block can close it. It stays null if
            // building or executing the command throws.
            CSLA.Data.SafeDataReader dr = null;
            try
            {
                // Assigned on exactly one of the two branches below before execution.
                Data.DBCommandWrapper dbSelect = null;

                // get our data sql
                string strSelect = @"SELECT ~MAXRECS~ aWorkorderService.aServiceNumber AS aWorkorderNumber, 
                                    aContract.aName AS aContractName, ACLIENT.aContractExpires, ACLIENT.aContractID, 
                                    aClient.aName AS aClientName, aClient.aID AS aClientID, aClient.aHeadOfficeID, 
                                    aHeadOffice.aName as aHeadOfficeName, aWorkorder.aInternalReferenceNumber, 
                                    aWorkorder.aCustomerReferenceNumber, 
                                    aProject.aName AS aProjectName, aProject.aID AS aProjectID, aRegion.aName AS aRegionName, 
                                    aRegion.aID AS aRegionID, aWorkorderStatus.aName AS aWorkorderStatusName, 
                                    aWorkorderStatus.aID AS aWorkorderStatusID, aWorkorderStatus.AARGB, 
                                    aWorkorderService.aServiceDate, 
                                    aWorkorderService.aInvoiceNumber, aWorkorder.aOnsite, 
                                    aWorkorder.aClosed, aWorkorder.aServiceCompleted, 
                                    aWorkorder.aCustomerContactName, 

                                    aWorkorder.aSummary, aWorkorderCategory.aName AS aWorkorderCategoryName, 
                                    aWorkorderCategory.aID AS aWorkorderCategoryID, aWorkorder.aFromPMID, 
                                    aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber, 
                                    aWorkorder.aFromQuoteID, 
                                    aWorkorderQuote.aQuoteNumber, 
                                    aWorkorderService.aCloseByDate, aClient.aDispatchZoneID, 
                                    aDispatchZone.aName AS aDispatchZoneName, 
                                    aClient.aClientGroupID, aClientGroup.aName AS aClientGroupName, 

                                    aWorkorderItem.aSummary AS aWORKORDERITEMSUMMARY, aWorkorderItem.aTypeID, 
                                    aWorkorderItemType.aName AS aTypeName, aWorkorderItem.aRequestDate, 
                                    aPriority.aName AS aPriorityName, aWorkorderItem.aPriorityID, 
                                    aWorkorderItem.aWorkorderStatusID AS aWorkorderItemStatusID, 
                                    aWorkorderItemStatus.aName AS aWorkorderItemStatusName, 
                                    aWorkorderItemStatus.aargb AS aWIARGB, 
                                    aWorkorderItem.aUnitID, 
                                    aUnitModel.aName AS aUnitModelName, aUnitModel.aModelNumber, 
                                    aUnitModelVendor.aName AS aUnitVendorName, aUnit.aSerial, AUNIT.ADESCRIPTION AS AUNITDESCRIPTION, 
                                    aUnit.aUnitModelID, aWorkorderItem.aWorkorderItemUnitServiceTypeID, 
                                    aUnitServiceType.aName AS aWIUnitServiceTypeName, 
                                    aWorkorderItemOutsideService.aVendorSentToID, 
                                    aVendorSentToTable.aName AS aVendorSentToName, 
                                    aWorkorderItemOutsideService.aVendorSentViaID, 
                                    aVendorSentViaTable.aName AS aVendorSentViaName, 
                                    aWorkorderItemOutsideService.aRMANumber, 
                                    aWorkorderItemOutsideService.aTrackingNumber, 
                                    aWorkorderItemOutsideService.aRepairCost, 
                                    aWorkorderItemOutsideService.aRepairPrice, 
                                    aWorkorderItemOutsideService.aShippingCost, 
                                    aWorkorderItemOutsideService.aShippingPrice, 
                                    aWorkorderItemOutsideService.aDateSent, 
                                    aWorkorderItemOutsideService.aDateETA, 
                                    aWorkorderItemOutsideService.aDateReturned, 
                                    aWorkorderItemOutsideService.aSenderUserID, 
                                    aWorkorderItem.aTechNotes, aWorkorderItem.aWarrantyService, 

                                    aWorkorder.aID AS aWorkorderID, aWorkorderItem.aID AS aWorkorderItemID, 
                                    
                                    AUNITMETERREADING.AMETER 
                                    

                                        FROM 
                                    AWORKORDER 
                                    LEFT OUTER JOIN AWORKORDERITEM ON (AWORKORDER.AID=AWORKORDERITEM.AWORKORDERID) 
                                    LEFT OUTER JOIN AWORKORDERITEMOUTSIDESERVICE ON (aWorkorderItem.AID=AWORKORDERITEMOUTSIDESERVICE.AWORKORDERITEMID) 
                                    LEFT OUTER JOIN AWORKORDERSTATUS aWorkorderItemStatus ON (aWorkorderItem.AWORKORDERSTATUSID=aWorkorderItemStatus.AID) 
                                    LEFT OUTER JOIN AVENDOR aVendorSentToTable ON (AWORKORDERITEMOUTSIDESERVICE.AVENDORSENTTOID=aVendorSentToTable.AID) 
                                    LEFT OUTER JOIN AVENDOR aVendorSentViaTable ON (AWORKORDERITEMOUTSIDESERVICE.AVENDORSENTVIAID=aVendorSentViaTable.AID) 
                                    LEFT OUTER JOIN APRIORITY ON (aWorkorderItem.APRIORITYID=APRIORITY.AID) 
                                    LEFT OUTER JOIN AUNITSERVICETYPE ON (aWorkorderItem.AWORKORDERITEMUNITSERVICETYPEID=AUNITSERVICETYPE.AID) 
                                    LEFT OUTER JOIN AWORKORDERITEMTYPE ON (aWorkorderItem.ATYPEID=AWORKORDERITEMTYPE.AID) 
                                    LEFT OUTER JOIN AUNIT ON (AUNIT.AID=aWorkorderItem.AUNITID) 
                                    LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID=AUNITMODEL.AID) 
                                    LEFT OUTER JOIN AVENDOR aUnitModelVendor ON (AUNITMODEL.AVENDORID=aUnitModelVendor.AID) 
                                    LEFT OUTER JOIN AWORKORDERQUOTE ON (AWORKORDER.AFROMQUOTEID=AWORKORDERQUOTE.AID) 
                                    LEFT OUTER JOIN AWORKORDERPREVENTIVEMAINTENANCE ON (AWORKORDER.AFROMPMID=AWORKORDERPREVENTIVEMAINTENANCE.AID) 
                                    LEFT OUTER JOIN AWORKORDERCATEGORY ON (AWORKORDER.AWORKORDERCATEGORYID=AWORKORDERCATEGORY.AID) 
                                    LEFT OUTER JOIN APROJECT ON (AWORKORDER.APROJECTID=APROJECT.AID) 
                                    LEFT OUTER JOIN AWORKORDERSERVICE ON (AWORKORDER.AID=AWORKORDERSERVICE.AWORKORDERID) 
                                    LEFT OUTER JOIN AWORKORDERSTATUS ON (AWORKORDERSERVICE.AWORKORDERSTATUSID=AWORKORDERSTATUS.AID) 
                                    LEFT OUTER JOIN ACLIENT ON (AWORKORDER.ACLIENTID=aClient.AID) 
                                    LEFT OUTER JOIN AREGION ON (ACLIENT.AREGIONID=AREGION.AID) 
                                    LEFT OUTER JOIN ADISPATCHZONE ON (aClient.ADISPATCHZONEID=ADISPATCHZONE.AID) 
                                    LEFT OUTER JOIN ACLIENTGROUP ON (aClient.ACLIENTGROUPID=ACLIENTGROUP.AID) 
                                    LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID=AHEADOFFICE.AID) 
                                    LEFT OUTER JOIN AUNITMETERREADING ON (AWORKORDERITEM.AID = AUNITMETERREADING.AWORKORDERITEMID) 
                                    LEFT OUTER JOIN aContract ON ACLIENT.aContractID = aContract.aID WHERE (aWorkorder.aWorkorderType = 1) ";



                //Add any db specific fixes here
                if (cr.MaxRecords > 0)
                {
                    // Fills the ~MAXRECS~ placeholder after SELECT. For example, MaxRecords 25
                    // gives "SELECT TOP 25 aWorkorderService.aServiceNumber ...". Both branches
                    // replace the placeholder, otherwise it would reach the database as literal
                    // text.
                    strSelect = strSelect.Replace("~MAXRECS~", "TOP " + cr.MaxRecords.ToString());
                }
                else
                {
                    // A MaxRecords of -1 or 0 simply removes the placeholder, leaving an unlimited
                    // SELECT.
                    strSelect = strSelect.Replace("~MAXRECS~", "");
                }

                // Used only on the ID-list path. The criteria path takes its sort text from
                // GetGridSortOrderColumns instead.
                string strOrderBy = " aWorkorder.aID";


                // The base query already ends with a WHERE clause, so the ID filter below is
                // joined with AND.
                if (cr.IDList != null)
                {
                    //called when searching item
                    System.Text.StringBuilder sb = new System.Text.StringBuilder();
                    // Filters on the item key, so one ID brings back the rows for that item only,
                    // not the other items of its workorder.
                    sb.Append(" AND (aWorkorderItem.aID in (");
                    // Each Guid is written upper-case, inside braces and single quotes. With two
                    // IDs the text so far is " AND (aWorkorderItem.aID in
                    // ('{AB12...}','{CD34...}',".
                    foreach (Guid g in cr.IDList)
                    {
                        sb.Append("'");
                        sb.Append("{");
                        sb.Append(g.ToString().ToUpperInvariant());
                        sb.Append("}");
                        sb.Append("',");
                    }
                    // Dropping the last character removes the trailing comma, giving
                    // "...'{CD34...}')) " once the brackets are appended. This needs at least one
                    // ID, which is why GetListFromIDList returns early for an empty list.
                    sb.Length--;
                    sb.Append(")) ");

                    // The ID-list path orders by workorder ID and does not pass through
                    // DBUtil.AddRegionFilter, unlike the criteria path below.
                    dbSelect = DBUtil.DB.GetSqlStringCommandWrapper(strSelect + sb.ToString() + " ORDER BY " + strOrderBy);
                }
                else
                {
                    //if not empty add region filter
                    dbSelect = DBUtil.DB.GetSqlStringCommandWrapper(
                        DBUtil.AddRegionFilter(strSelect
                        + AyaBizUtils.GetGridColumnCriteria(cr.CriteriaXML, false)
                        + " "
                        + AyaBizUtils.GetGridSortOrderColumns(cr.CriteriaXML)));

                }

                // SafeDataReader returns defaults for NULL columns: empty string, Guid.Empty, 0,
                // false or an empty SmartDate. That lets the LEFT OUTER JOIN rows, with their
                // missing parents or items, be read below without null checks.
                dr = new CSLA.Data.SafeDataReader(DBUtil.DB.ExecuteReader(dbSelect));

                // One struct per record. A workorder with several items yields several rows that
                // repeat the same workorder-level values.
                while (dr.Read())
                {
                    // A fresh struct starts with every field at its default until assigned below.
                    WorkorderServiceItemListInfo r = new WorkorderServiceItemListInfo();

                    //Always selected
                    r.mWorkorderID = dr.GetGuid("aWorkorderID");
                    // The service number is displayed even when it reads as 0; only the quote and
                    // PM numbers blank out zeros.
                    r.mWorkorder = new GridNameValueCellItem(dr.GetGuid("aWorkorderID"), dr.GetInt32("aWorkorderNumber").ToString(), RootObjectTypes.Workorder);
                    // A workorder not created from a quote has NULL here, which reads as 0, and
                    // the conditional shows an empty string instead of "0". A quote number of 42
                    // displays "42". The PM number on the next line follows the same rule.
                    r.mFromQuoteID = new GridNameValueCellItem(dr.GetGuid("aFromQuoteID"), dr.GetInt32("aQuoteNumber") == 0 ? "" : dr.GetInt32("aQuoteNumber").ToString(), RootObjectTypes.WorkorderQuote);
                    r.mFromPMID = new GridNameValueCellItem(dr.GetGuid("aFromPMID"), dr.GetInt32("aPreventiveMaintenanceNumber") == 0 ? "" : dr.GetInt32("aPreventiveMaintenanceNumber").ToString(), RootObjectTypes.WorkorderPreventiveMaintenance);
                    // Contract data comes from the client, so every item row of a workorder shows
                    // the client's contract and its expiry.
                    r.mContract = new GridNameValueCellItem(dr.GetGuid("aContractID"), dr.GetString("aContractName"), RootObjectTypes.Contract);
                    r.mContractExpires = BLL.DBUtil.ToLocal(dr.GetSmartDate("aContractExpires"));
                    r.mClient = new GridNameValueCellItem(dr.GetGuid("aClientID"), dr.GetString("aClientName"), RootObjectTypes.Client);
                    r.mHeadOffice = new GridNameValueCellItem(dr.GetGuid("aHeadOfficeID"), dr.GetString("aHeadOfficeName"), RootObjectTypes.HeadOffice);
                    r.mProject = new GridNameValueCellItem(dr.GetGuid("aProjectID"), dr.GetString("aProjectName"), RootObjectTypes.Project);
                    r.mRegion = new GridNameValueCellItem(dr.GetGuid("aRegionID"), dr.GetString("aRegionName"), RootObjectTypes.Region);
                    r.mStatus = new GridNameValueCellItem(dr.GetGuid("aWorkorderStatusID"), dr.GetString("aWorkorderStatusName"), RootObjectTypes.WorkorderStatus);
                    r.mCategory = new GridNameValueCellItem(dr.GetGuid("aWorkorderCategoryID"), dr.GetString("aWorkorderCategoryName"), RootObjectTypes.WorkorderCategory);
                    // Read from the workorder-status join; with no status joined, the value reads
                    // as 0.
                    r.mStatusARGB = dr.GetInt32("AARGB");
                    r.mInternalReferenceNumber = dr.GetString("aInternalReferenceNumber");
                    r.mCustomerReferenceNumber = dr.GetString("aCustomerReferenceNumber");
                    r.mCustomerContactName = dr.GetString("aCustomerContactName");
                    r.mSummary = dr.GetString("aSummary");
                    // Each date goes through DBUtil.ToLocal before it is stored. The relative text
                    // below is computed from this converted value against the single now captured
                    // above.
                    r.mServiceDate = BLL.DBUtil.ToLocal(dr.GetSmartDate("aServiceDate"));

                    //relative time field ignores null values
                    r.mServiceDateRelative = new GridRelativeTimeCellItem(rtfm.Format(now, r.mServiceDate));

                    r.mInvoiceNumber = dr.GetString("aInvoiceNumber");
                    r.mOnsite = dr.GetBoolean("aOnsite");
                    r.mClosed = dr.GetBoolean("aClosed");
                    r.mServiceCompleted = dr.GetBoolean("aServiceCompleted");
                    r.mDispatchZone = new GridNameValueCellItem(dr.GetGuid("aDispatchZoneID"), dr.GetString("aDispatchZoneName"), RootObjectTypes.DispatchZone);
                    r.mClientGroup = new GridNameValueCellItem(dr.GetGuid("aClientGroupID"), dr.GetString("aClientGroupName"), RootObjectTypes.ClientGroup);
                    r.mCloseByDate = BLL.DBUtil.ToLocal(dr.GetSmartDate("aCloseByDate"));
                    // NULL for workorders without items, read as Guid.Empty. Equals keys on this
                    // value.
                    r.mWorkorderItemID = dr.GetGuid("aWorkorderItemID");
                    r.mWorkorderItemSummary = dr.GetString("aWORKORDERITEMSUMMARY");
                    r.mWorkorderItemType = new GridNameValueCellItem(dr.GetGuid("aTypeID"), dr.GetString("aTypeName"), RootObjectTypes.WorkorderItemType);
                    r.mRequestDate = BLL.DBUtil.ToLocal(dr.GetSmartDate("aRequestDate"));
                    r.mPriority = new GridNameValueCellItem(dr.GetGuid("aPriorityID"), dr.GetString("aPriorityName"), RootObjectTypes.Priority);
                    r.mWorkorderItemStatus = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemStatusID"), dr.GetString("aWorkorderItemStatusName"), RootObjectTypes.WorkorderStatus);
                    // Item-status colour, kept separate from the workorder-status colour so each
                    // status button gets its own colour.
                    r.mWorkorderItemStatusARGB = dr.GetInt32("aWIARGB");
                    // The unit text is composed by Unit.UnitNameFormatter from model number, model
                    // name, vendor name, serial and description, using the global default format.
                    // Changing that setting changes this column without touching the query.
                    r.mSerial = new GridNameValueCellItem(dr.GetGuid("aUnitID"), Unit.UnitNameFormatter(dr.GetString("aModelNumber"), dr.GetString("aUnitModelName"), dr.GetString("aUnitVendorName"), dr.GetString("aSerial"), dr.GetString("AUNITDESCRIPTION"), AyaBizUtils.GlobalSettings.DefaultUnitNameDisplayFormat), RootObjectTypes.Unit);
                    // The model display is AyaBizUtils.SS applied to the model name, followed
                    // directly by the model number.
                    r.mUnitModel = new GridNameValueCellItem(dr.GetGuid("aUnitModelID"), AyaBizUtils.SS("", dr.GetString("aUnitModelName"), " ") + dr.GetString("aModelNumber"), RootObjectTypes.UnitModel);
                    r.mWorkorderItemUnitServiceType = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemUnitServiceTypeID"), dr.GetString("aWIUnitServiceTypeName"), RootObjectTypes.UnitServiceType);
                    r.mVendorSentTo = new GridNameValueCellItem(dr.GetGuid("aVendorSentToID"), dr.GetString("aVendorSentToName"), RootObjectTypes.Vendor);
                    r.mVendorSentVia = new GridNameValueCellItem(dr.GetGuid("aVendorSentViaID"), dr.GetString("aVendorSentViaName"), RootObjectTypes.Vendor);
                    //sender user name is looked up from the user list by ID
                    r.mSenderUser = ul[dr.GetGuid("aSenderUserID")];
                    // RMA and tracking numbers read as empty strings for items with no
                    // outside-service row.
                    r.mRMANumber = dr.GetString("aRMANumber");
                    r.mTrackingNumber = dr.GetString("aTrackingNumber");
                    r.mRepairCost = dr.GetDecimal("aRepairCost");
                    r.mRepairPrice = dr.GetDecimal("aRepairPrice");
                    r.mShippingCost = dr.GetDecimal("aShippingCost");
                    r.mShippingPrice = dr.GetDecimal("aShippingPrice");
                    r.mDateSent = BLL.DBUtil.ToLocal(dr.GetSmartDate("aDateSent"));
                    r.mDateETA = BLL.DBUtil.ToLocal(dr.GetSmartDate("aDateETA"));
                    r.mDateReturned = BLL.DBUtil.ToLocal(dr.GetSmartDate("aDateReturned"));
                    r.mWarrantyService = dr.GetBoolean("aWarrantyService");
                    // Read by the name aMeter from the AMETER column selected above; a missing
                    // reading becomes 0.
                    r.mMeter = dr.GetInt64("aMeter");

                    // Rows are appended in reader order, so the list follows the query's ORDER BY.
                    this.InnerList.Add(r);
                }
            }
            finally
            {
                // Closing here releases the reader whether the loop completed or threw partway
                // through the records.
                if (dr != null)
                    dr.Close();
            }

        }

        #endregion
    }
}
