/*
 * Loads a read-only list of workorder travel entries, one entry per travel row, with every value a
 * grid needs already resolved. Each factory method wraps its arguments in a Criteria object and
 * hands it to DataPortal.Fetch, which runs DataPortal_Fetch. That method builds one large SQL
 * query and runs it either for a given set of travel IDs or for grid filter XML. It then turns
 * each row into a WorkorderServiceTravelListInfo, filling rate, user and tax details from lookup
 * lists loaded once per fetch and working out net, tax and line totals in code. The constructor
 * sets up the relative-time formatter that the fetch uses for every row, so a list must be built
 * through the constructor before it is filled.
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
    /// WorkorderServiceTravelList (read only list).
    /// </summary>
    [Serializable()]
    public class WorkorderServiceTravelList : ReadOnlyCollectionBase

    {

        /// <summary>
        /// Built in the constructor for the current user's language. DataPortal_Fetch uses it to
        /// fill each row's mServiceDateRelative, so it must be set before any row is read.
        /// </summary>
        private RelativeTimeFormatter rtfm;

        #region Structure

        /// <summary>
        /// One grid row for one travel record, together with the workorder, item, unit and
        /// outside-service data of its parent records. The internal fields are written only by
        /// DataPortal_Fetch. The public properties are read-only views whose SqlColumnName and
        /// Display attributes describe each column. Two rows count as equal when their travel IDs
        /// match.
        /// </summary>
        [Serializable()]
        public struct WorkorderServiceTravelListInfo
        {
                /// <summary>
                /// Holds the same workorder ID as mWorkorder.Value and is exposed as a hidden
                /// column for the grid.
                /// </summary>
                internal Guid mWorkorderID;

                /// <summary>
                /// Pairs the workorder ID with its number as text. The Guid indexer of the list
                /// matches against this value.
                /// </summary>
                internal GridNameValueCellItem mWorkorder;

                /// <summary>
                /// Its display text is left empty when the joined quote number reads as zero, which
                /// is also the case when the workorder was not made from a quote.
                /// </summary>
                internal GridNameValueCellItem mFromQuoteID;

                internal GridNameValueCellItem mFromPMID;

                internal GridNameValueCellItem mClient;

                internal GridNameValueCellItem mProject;

                internal GridNameValueCellItem mRegion;

                internal GridNameValueCellItem mStatus;

                /// <summary>
                /// Colour of the workorder status as stored in the status table's AARGB column.
                /// LT_O_WorkorderStatus refers to it through ColorField.
                /// </summary>
                internal int mStatusARGB;

                internal GridNameValueCellItem mCategory;

                internal string mInternalReferenceNumber;

                internal string mCustomerReferenceNumber;

                internal string mCustomerContactName;

                internal string mSummary;

                internal SmartDate mServiceDate;

                internal string mInvoiceNumber;

                internal bool mOnsite;

                internal bool mServiceCompleted;

                internal bool mClosed;

                internal GridNameValueCellItem mClientGroup;

                internal GridNameValueCellItem mDispatchZone;

                internal SmartDate mCloseByDate;

                /// <summary>
                /// Relative description of mServiceDate. It is measured against one time taken at
                /// the start of the fetch, so every row in one list shares the same reference
                /// point.
                /// </summary>
                internal GridRelativeTimeCellItem mServiceDateRelative;

                internal GridNameValueCellItem mHeadOffice;

                internal GridNameValueCellItem mContract;

                internal SmartDate mContractExpires;

                internal Guid mWorkorderItemID;

                internal string mWorkorderItemSummary;

                internal GridNameValueCellItem mWorkorderItemType;

                internal SmartDate mRequestDate;

                internal GridNameValueCellItem mPriority;

                internal GridNameValueCellItem mWorkorderItemStatus;

                /// <summary>
                /// The display text is not the raw serial. It is the unit name built by
                /// Unit.UnitNameFormatter from model, vendor, serial and description in the global
                /// display format.
                /// </summary>
                internal GridNameValueCellItem mSerial;

                internal GridNameValueCellItem mUnitModel;

                internal GridNameValueCellItem mWorkorderItemUnitServiceType;

                internal GridNameValueCellItem mVendorSentTo;

                internal GridNameValueCellItem mVendorSentVia;

                /// <summary>
                /// User name found in the user pick list by sender user ID. It is stored as text
                /// only, without the ID.
                /// </summary>
                internal string mSenderUser;

                internal string mRMANumber;

                internal string mTrackingNumber;

                internal decimal mRepairCost;

                internal decimal mRepairPrice;

                internal decimal mShippingCost;

                internal decimal mShippingPrice;

                internal SmartDate mDateSent;

                internal SmartDate mDateETA;

                internal SmartDate mDateReturned;

                internal string mTechNotes;

                internal bool mWarrantyService;

                /// <summary>
                /// Colour of the item's status. The item status property points to it by the name
                /// WorkorderItemStatusARGB.
                /// </summary>
                internal int mWorkorderItemStatusARGB;

                internal Guid mWorkorderItemTravelID;

                internal GridNameValueCellItem mTravelUser;

                /// <summary>
                /// Name of the travel rate, taken from the rate pick list and not from the query.
                /// It is empty when the travel row has no rate.
                /// </summary>
                internal string mTravelServiceRate;

                /// <summary>
                /// Charge per unit taken from the rate pick list. It is zero when there is no rate,
                /// which makes mNet zero.
                /// </summary>
                internal decimal mTravelRateCharge;

                /// <summary>
                /// Unit text of the rate. It is singular only when the rate quantity is exactly 1;
                /// otherwise it is plural.
                /// </summary>
                internal string mTravelRateUnit;

                /// <summary>
                /// Name of the travel's tax code from the tax code list. It is empty when there is
                /// none.
                /// </summary>
                internal string mTravelTaxRateSale;

                /// <summary>
                /// Tax A factor from the tax code list. The totals multiply the net amount by it
                /// directly.
                /// </summary>
                internal decimal mTravelTaxA;

                internal decimal mTravelTaxB;

                /// <summary>
                /// Set to true, together with mTravelTaxBExempt, when the travel row has no tax
                /// code.
                /// </summary>
                internal bool mTravelTaxAExempt;

                internal bool mTravelTaxBExempt;

                /// <summary>
                /// When true, tax B is worked out on net plus tax A instead of on net alone.
                /// </summary>
                internal bool mTravelTaxOnTax;

                internal SmartDate mTravelStartDate;

                internal SmartDate mTravelStopDate;

                internal decimal mTravelRateQuantity;

                internal decimal mTravelNoChargeQuantity;

                internal string mTravelDetails;

                internal decimal mDistance;

                /// <summary>
                /// Account number of the travel rate, read from the joined rate row (aRateAccount
                /// in the query).
                /// </summary>
                internal string mLaborServiceRateAccountNumber;

                internal SmartDate mServiceBankDate;

                /// <summary>
                /// The totals below are not read from the database. They are computed per row at
                /// the end of DataPortal_Fetch, each rounded to two places with midpoint away from
                /// zero.
                /// </summary>
                internal decimal mNet;

                internal decimal mTaxAValue;

                internal decimal mTaxBValue;

                internal decimal mLineTotal;

                /// <summary>
                /// The workorder ID is hidden in the grid but kept, so that row actions can reach
                /// the owning workorder.
                /// </summary>
                [Display(DisplayType.Hidden)]
                public Guid LT_Workorder_Label_ID { get { return this.mWorkorderID; } }

                /// <summary>
                /// Button column for the workorder. The two SqlColumnName arguments name the
                /// display column and the ID column. CompareAs StringToInt32 matches the number
                /// text that DataPortal_Fetch stores as the display value.
                /// </summary>
                [SqlColumnName("aWorkorderService.aServiceNumber", "aWorkorder.aID")]
                [Display(DisplayType.Button, RootObjectType=RootObjectTypes.Workorder, CompareAs=CompareType.StringToInt32)]
                public GridNameValueCellItem LT_O_Workorder { get { return this.mWorkorder; } }

                /// <summary>
                /// The quote button shows an empty label when the workorder has no source quote,
                /// because the fetch maps quote number 0 to "".
                /// </summary>
                [SqlColumnName("aWorkorderQuote.aQuoteNumber", "aWorkorder.aFromQuoteID")]
                [Display(DisplayType.Button, RootObjectType=RootObjectTypes.WorkorderQuote, CompareAs=CompareType.StringToInt32)]
                public GridNameValueCellItem LT_Workorder_Label_FromQuoteID { get { return this.mFromQuoteID; } }

                [SqlColumnName("aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber", "aWorkorder.aFromPMID")]
                [Display(DisplayType.Button, RootObjectType=RootObjectTypes.WorkorderPreventiveMaintenance, CompareAs=CompareType.StringToInt32)]
                public GridNameValueCellItem LT_Workorder_Label_FromPMID { get { return this.mFromPMID; } }

                [SqlColumnName("aClient.aName", "aClient.aID")]
                [Display(DisplayType.Button, RootObjectType=RootObjectTypes.Client)]
                public GridNameValueCellItem LT_O_Client { get { return this.mClient; } }

                [SqlColumnName("aHeadOffice.aName", "aClient.aHeadOfficeID")]
                [Display(DisplayType.Button, RootObjectType=RootObjectTypes.HeadOffice)]
                public GridNameValueCellItem LT_O_HeadOffice { get { return this.mHeadOffice; } }

                [SqlColumnName("aProject.aName", "aProject.aID")]
                [Display(DisplayType.Button, RootObjectType=RootObjectTypes.Project)]
                public GridNameValueCellItem LT_O_Project { get { return this.mProject; } }

                [SqlColumnName("aRegion.aName", "aRegion.aID")]
                [Display(DisplayType.Button, RootObjectType=RootObjectTypes.Region)]
                public GridNameValueCellItem LT_O_Region { get { return this.mRegion; } }

                /// <summary>
                /// ColorField must spell the property name LT_WorkorderStatus_Label_ARGB exactly.
                /// Renaming either side breaks the link silently, because it is only a string.
                /// </summary>
                [SqlColumnName("aWorkorderStatus.aName", "aWorkorderService.aWorkorderStatusID")]
                [Display(DisplayType.Button, RootObjectType=RootObjectTypes.WorkorderStatus, Color=true, ColorField="LT_WorkorderStatus_Label_ARGB")]
                public GridNameValueCellItem LT_O_WorkorderStatus { get { return this.mStatus; } }

                /// <summary>
                /// Hidden integer colour, read through the ColorField link of the status column and
                /// not shown as a column itself.
                /// </summary>
                [Display(DisplayType.Hidden)]
                public int LT_WorkorderStatus_Label_ARGB { get { return this.mStatusARGB; } }

                [SqlColumnName("aWorkorderCategory.aName", "aWorkorderCategory.aID")]
                [Display(DisplayType.Button, RootObjectType=RootObjectTypes.WorkorderCategory)]
                public GridNameValueCellItem LT_O_WorkorderCategory { get { return this.mCategory; } }

                [Display(DisplayType.Text)]
                public string LT_Workorder_Label_InternalReferenceNumber { get { return this.mInternalReferenceNumber; } }

                [Display(DisplayType.Text)]
                public string LT_Workorder_Label_CustomerReferenceNumber { get { return this.mCustomerReferenceNumber; } }

                [Display(DisplayType.Text)]
                public string LT_Workorder_Label_CustomerContactName { get { return this.mCustomerContactName; } }

                [Display(DisplayType.Text)]
                public string LT_Workorder_Label_Summary { get { return this.mSummary; } }

                /// <summary>
                /// Holds text made in code by rtfm from the service date and the fetch time, not a
                /// value read from a column.
                /// </summary>
                [SqlColumnName("grid")]
                [Display(DisplayType.Text)]
                public GridRelativeTimeCellItem LT_WorkorderService_Label_ServiceDateRelative { get { return this.mServiceDateRelative; } }

                /// <summary>
                /// Returns the SmartDate's DBValue, so an empty date reaches the grid as a database
                /// null rather than as a placeholder date. The other DateTime properties follow the
                /// same rule.
                /// </summary>
                [Display(DisplayType.DateTime)]
                public object LT_WorkorderService_Label_ServiceDate { get { return this.mServiceDate.DBValue; } }

                [Display(DisplayType.Text)]
                public string LT_WorkorderService_Label_InvoiceNumber { get { return this.mInvoiceNumber; } }

                [Display(DisplayType.TrueFalse)]
                public bool LT_Workorder_Label_Onsite { get { return this.mOnsite; } }

                [Display(DisplayType.TrueFalse)]
                public bool LT_Workorder_Label_ServiceCompleted { get { return this.mServiceCompleted; } }

                [Display(DisplayType.TrueFalse)]
                public bool LT_Workorder_Label_Closed { get { return this.mClosed; } }

                [SqlColumnName("aClientGroup.aName", "aClientGroup.aID")]
                [Display(DisplayType.Button, RootObjectType=RootObjectTypes.ClientGroup)]
                public GridNameValueCellItem LT_O_ClientGroup { get { return this.mClientGroup; } }

                [SqlColumnName("aDispatchZone.aName", "aDispatchZone.aID")]
                [Display(DisplayType.Button, RootObjectType=RootObjectTypes.DispatchZone)]
                public GridNameValueCellItem LT_O_DispatchZone { get { return this.mDispatchZone; } }

                [Display(DisplayType.DateTime)]
                public object LT_WorkorderService_Label_CloseByDate { get { return this.mCloseByDate.DBValue; } }

                /// <summary>
                /// ShowInLite=false on this and the next column hides contract data in the Lite
                /// display mode that the Display attribute supports.
                /// </summary>
                [SqlColumnName("aContract.aName", "aClient.aContractID")]
                [Display(DisplayType.Button, RootObjectType=RootObjectTypes.Contract, ShowInLite=false)]
                public GridNameValueCellItem LT_O_Contract { get { return this.mContract; } }

                [SqlColumnName("aClient.aContractExpires")]
                [Display(DisplayType.DateTime, ShowInLite=false)]
                public object LT_Client_Label_ContractExpires { get { return this.mContractExpires.DBValue; } }

                /// <summary>
                /// Hidden ID of the workorder item that owns the travel record.
                /// </summary>
                [Display(DisplayType.Hidden)]
                public Guid LT_WorkorderItem_Label_ID { get { return this.mWorkorderItemID; } }

                [Display(DisplayType.Text)]
                public string LT_WorkorderItem_Label_Summary { get { return this.mWorkorderItemSummary; } }

                [SqlColumnName("aWorkorderItemType.aName", "aWorkorderItem.aTypeID")]
                [Display(DisplayType.Button, RootObjectType=RootObjectTypes.WorkorderItemType)]
                public GridNameValueCellItem LT_WorkorderItem_Label_TypeID { get { return this.mWorkorderItemType; } }

                [Display(DisplayType.DateTime)]
                public object LT_WorkorderItem_Label_RequestDate { get { return this.mRequestDate.DBValue; } }

                [SqlColumnName("aPriority.aName", "aWorkorderItem.aPriorityID")]
                [Display(DisplayType.Button, RootObjectType=RootObjectTypes.Priority)]
                public GridNameValueCellItem LT_WorkorderItem_Label_PriorityID { get { return this.mPriority; } }

                /// <summary>
                /// This ColorField names WorkorderItemStatusARGB, which has no LT_ prefix. The
                /// string must keep matching that property name.
                /// </summary>
                [SqlColumnName("aWorkorderItemStatus.aName", "aWorkorderItem.aWorkorderStatusID")]
                [Display(DisplayType.Button, RootObjectType=RootObjectTypes.WorkorderStatus, Color=true, ColorField="WorkorderItemStatusARGB")]
                public GridNameValueCellItem LT_WorkorderItem_Label_WorkorderStatusID { get { return this.mWorkorderItemStatus; } }

                [Display(DisplayType.Hidden)]
                public int WorkorderItemStatusARGB { get { return this.mWorkorderItemStatusARGB; } }

                /// <summary>
                /// The button keeps the unit ID as its value while showing the formatted unit name
                /// built in the fetch.
                /// </summary>
                [SqlColumnName("aUnit.aSerial", "aWorkorderItem.aUnitID")]
                [Display(DisplayType.Button, RootObjectType=RootObjectTypes.Unit)]
                public GridNameValueCellItem LT_Unit_Label_Serial { get { return this.mSerial; } }

                /// <summary>
                /// The display text is the model name followed by the model number, joined through
                /// AyaBizUtils.SS in the fetch.
                /// </summary>
                [SqlColumnName("aUnitModel.aName", "aUnit.aUnitModelID")]
                [Display(DisplayType.Button, RootObjectType=RootObjectTypes.UnitModel)]
                public GridNameValueCellItem LT_O_UnitModel { get { return this.mUnitModel; } }

                [SqlColumnName("aUnitServiceType.aName", "aWorkorderItem.aWorkorderItemUnitServiceTypeID")]
                [Display(DisplayType.Button, RootObjectType=RootObjectTypes.UnitServiceType)]
                public GridNameValueCellItem LT_O_UnitServiceType { get { return this.mWorkorderItemUnitServiceType; } }

                /// <summary>
                /// Both vendor buttons use the Vendor root type. They differ only in which
                /// outside-service vendor ID they carry, sent-to or sent-via.
                /// </summary>
                [SqlColumnName("aVendorSentToTable.aName", "aWorkorderItemOutsideService.aVendorSentToID")]
                [Display(DisplayType.Button, RootObjectType=RootObjectTypes.Vendor)]
                public GridNameValueCellItem LT_WorkorderItemOutsideService_Label_VendorSentToID { get { return this.mVendorSentTo; } }

                [SqlColumnName("aVendorSentViaTable.aName", "aWorkorderItemOutsideService.aVendorSentViaID")]
                [Display(DisplayType.Button, RootObjectType=RootObjectTypes.Vendor)]
                public GridNameValueCellItem LT_WorkorderItemOutsideService_Label_VendorSentViaID { get { return this.mVendorSentVia; } }

                /// <summary>
                /// The sender is plain text with no button, because the fetch keeps only the name
                /// resolved from the user pick list.
                /// </summary>
                [SqlColumnName("grid")]
                [Display(DisplayType.Text)]
                public string LT_WorkorderItemOutsideService_Label_SenderUserID { get { return this.mSenderUser; } }

                [Display(DisplayType.Text)]
                public string LT_WorkorderItemOutsideService_Label_RMANumber { get { return this.mRMANumber; } }

                [Display(DisplayType.Text)]
                public string LT_WorkorderItemOutsideService_Label_TrackingNumber { get { return this.mTrackingNumber; } }

                [Display(DisplayType.Currency)]
                public decimal LT_WorkorderItemOutsideService_Label_RepairCost { get { return this.mRepairCost; } }

                [Display(DisplayType.Currency)]
                public decimal LT_WorkorderItemOutsideService_Label_RepairPrice { get { return this.mRepairPrice; } }

                [Display(DisplayType.Currency)]
                public decimal LT_WorkorderItemOutsideService_Label_ShippingCost { get { return this.mShippingCost; } }

                [Display(DisplayType.Currency)]
                public decimal LT_WorkorderItemOutsideService_Label_ShippingPrice { get { return this.mShippingPrice; } }

                [Display(DisplayType.DateTime)]
                public object LT_WorkorderItemOutsideService_Label_DateSent { get { return this.mDateSent.DBValue; } }

                [Display(DisplayType.DateTime)]
                public object LT_WorkorderItemOutsideService_Label_DateETA { get { return this.mDateETA.DBValue; } }

                [Display(DisplayType.DateTime)]
                public object LT_WorkorderItemOutsideService_Label_DateReturned { get { return this.mDateReturned.DBValue; } }

                [Display(DisplayType.TrueFalse)]
                public bool LT_WorkorderItem_Label_WarrantyService { get { return this.mWarrantyService; } }

                [SqlColumnName("grid")]
                [Display(DisplayType.Text)]
                public string LT_WorkorderItem_Label_TechNotes { get { return this.mTechNotes; } }

                /// <summary>
                /// This hidden ID is the key of the list. IDField returns this property's name, and
                /// row equality compares the same value.
                /// </summary>
                [Display(DisplayType.Hidden)]
                public Guid LT_WorkorderItemTravel_Label_ID { get { return this.mWorkorderItemTravelID; } }

                /// <summary>
                /// The column names are upper case here. The display text comes from the user pick
                /// list keyed by the travel user ID, not from the last-name column itself.
                /// </summary>
                [SqlColumnName("AUSER.ALASTNAME", "AWORKORDERITEMTRAVEL.AUSERID")]
                [Display(DisplayType.Button, RootObjectType=RootObjectTypes.User)]
                public GridNameValueCellItem LT_WorkorderItemTravel_Label_UserID { get { return this.mTravelUser; } }

                /// <summary>
                /// Shown as text although it names a rate. The value comes from the rate pick list
                /// entry for the travel rate ID.
                /// </summary>
                [SqlColumnName("aRate.aName")]
                [Display(DisplayType.Text)]
                public string LT_WorkorderItemTravel_Label_ServiceRateID { get { return this.mTravelServiceRate; } }

                /// <summary>
                /// Carries the Rate root type while being a Text column. The value is the account
                /// number of the travel rate joined in the query.
                /// </summary>
                [SqlColumnName("aRate.AACCOUNTNUMBER")]
                [Display(DisplayType.Text, RootObjectType=RootObjectTypes.Rate)]
                public string LT_Rate_Label_AccountNumber { get { return this.mLaborServiceRateAccountNumber; } }

                /// <summary>
                /// Charge per unit from the rate pick list. It is zero when the travel row has no
                /// rate.
                /// </summary>
                [SqlColumnName("aRate.aCharge")]
                [Display(DisplayType.Currency)]
                public decimal LT_WorkorderItemTravel_Label_TravelRateCharge { get { return this.mTravelRateCharge; } }

                /// <summary>
                /// Singular or plural unit text of the rate, chosen by whether the rate quantity
                /// equals 1.
                /// </summary>
                [SqlColumnName("aRateUnitChargeDescription.aName")]
                [Display(DisplayType.Text)]
                public string LT_O_RateUnitChargeDescription { get { return this.mTravelRateUnit; } }

                /// <summary>
                /// The name of the tax code chosen for the travel row, or empty when none is set.
                /// </summary>
                [SqlColumnName("aTaxCode.aName")]
                [Display(DisplayType.Text)]
                public string LT_WorkorderItemTravel_Label_TaxCodeID { get { return this.mTravelTaxRateSale; } }

                /// <summary>
                /// Tax A factor from the tax code list, shown as a percentage. It is also the
                /// multiplier behind LT_TaxCode_Label_TaxAValue.
                /// </summary>
                [SqlColumnName("grid")]
                [Display(DisplayType.Percentage)]
                public decimal LT_TaxCode_Label_TaxA { get { return this.mTravelTaxA; } }

                [SqlColumnName("grid")]
                [Display(DisplayType.Percentage)]
                public decimal LT_TaxCode_Label_TaxB { get { return this.mTravelTaxB; } }

                /// <summary>
                /// Both exempt flags are true when no tax code is set. The tax sums in the fetch do
                /// not read these flags.
                /// </summary>
                [SqlColumnName("grid")]
                [Display(DisplayType.TrueFalse)]
                public bool LT_TaxCode_Label_TaxAExempt { get { return this.mTravelTaxAExempt; } }

                [SqlColumnName("grid")]
                [Display(DisplayType.TrueFalse)]
                public bool LT_TaxCode_Label_TaxBExempt { get { return this.mTravelTaxBExempt; } }

                /// <summary>
                /// Selects which base tax B is applied to in the fetch: net plus tax A when true,
                /// net alone when false.
                /// </summary>
                [SqlColumnName("grid")]
                [Display(DisplayType.TrueFalse)]
                public bool LT_TaxCode_Label_TaxOnTax { get { return this.mTravelTaxOnTax; } }

                [Display(DisplayType.DateTime)]
                public object LT_WorkorderItemTravel_Label_TravelStartDate { get { return this.mTravelStartDate.DBValue; } }

                [Display(DisplayType.DateTime)]
                public object LT_WorkorderItemTravel_Label_TravelStopDate { get { return this.mTravelStopDate.DBValue; } }

                /// <summary>
                /// Billed quantity. It is multiplied by the rate charge to give the net value.
                /// </summary>
                [Display(DisplayType.DecimalNumber)]
                public decimal LT_WorkorderItemTravel_Label_TravelRateQuantity { get { return this.mTravelRateQuantity; } }

                /// <summary>
                /// Shown for reference only. The net value does not subtract it.
                /// </summary>
                [Display(DisplayType.DecimalNumber)]
                public decimal LT_WorkorderItemTravel_Label_NoChargeQuantity { get { return this.mTravelNoChargeQuantity; } }

                [Display(DisplayType.Text)]
                public string LT_WorkorderItemTravel_Label_TravelDetails { get { return this.mTravelDetails; } }

                [Display(DisplayType.DecimalNumber)]
                public decimal LT_WorkorderItemTravel_Label_Distance { get { return this.mDistance; } }

                /// <summary>
                /// Effective date of the service bank record that the travel row links to. It is
                /// empty when there is none.
                /// </summary>
                [Display(DisplayType.DateTime)]
                public object LT_ServiceBank_Label_EffectiveDate { get { return this.mServiceBankDate.DBValue; } }

                /// <summary>
                /// Net value equals rate quantity times rate charge, rounded to two places. For
                /// example, 2.5 times 40.00 gives 100.00.
                /// </summary>
                [SqlColumnName("grid")]
                [Display(DisplayType.Currency)]
                public decimal LT_UI_Label_NetValue { get { return this.mNet; } }

                /// <summary>
                /// Tax A value equals net times the tax A factor, rounded. For example, 100.00
                /// times 0.05 gives 5.00.
                /// </summary>
                [SqlColumnName("grid")]
                [Display(DisplayType.Currency)]
                public decimal LT_TaxCode_Label_TaxAValue { get { return this.mTaxAValue; } }

                /// <summary>
                /// Tax B value equals net times the tax B factor, or net plus tax A times it when
                /// tax on tax is set. For example, with a factor of 0.07 that gives 7.00 or 7.35.
                /// </summary>
                [SqlColumnName("grid")]
                [Display(DisplayType.Currency)]
                public decimal LT_TaxCode_Label_TaxBValue { get { return this.mTaxBValue; } }

                /// <summary>
                /// Line total is the rounded sum of net, tax A and tax B. For example, 100.00 +
                /// 5.00 + 7.35 gives 112.35.
                /// </summary>
                [SqlColumnName("grid")]
                [Display(DisplayType.Currency)]
                public decimal LT_UI_Label_LineTotal { get { return this.mLineTotal; } }

            /// <summary>
            /// Compare the ID as the object check.
            /// </summary>
            /// <param name="obj">The object to be compared with the current object.</param>
            /// <returns>True if objects are equal.</returns>
            public bool Equals(WorkorderServiceTravelListInfo obj)
            {
                // Only the travel ID is compared, so two rows with the same travel ID are equal
                // even if other fields differ. This overload is what Contains uses.
                return this.mWorkorderItemTravelID.Equals(obj.mWorkorderItemTravelID);
            }
        }
        #endregion
        #region Business Methods

        /// <summary>
        /// Looks up by workorder ID, not by travel ID. Several rows can share one workorder, so the
        /// first match in list order gives the answer.
        /// </summary>
        public string this[System.Guid ItemID]
        {
            get
            {
                // Linear scan over the rows in fetch order.
                foreach (WorkorderServiceTravelListInfo Item in this.List)
                {
                    // Returns the workorder number text of the first row whose workorder ID
                    // matches.
                    if (Item.mWorkorder.Value == ItemID) return Item.mWorkorder.Display;
                }
                    // An unknown ID does not throw; it gives the text "Missing: " followed by the
                    // ID.
                    return "Missing: " + ItemID.ToString();
            }
        }

        #endregion

        #region Contains

        public bool Contains(WorkorderServiceTravelListInfo obj)
        {
            // Linear scan. Each check uses the struct's Equals overload, so only travel IDs are
            // compared.
            foreach (WorkorderServiceTravelListInfo Item in this.List)
            {
                if (Item.Equals(obj))
                    return true;
            }
            // Reached when no row has the same travel ID, which includes the case of an empty
            // list.
            return false;
        }
        #endregion

        #region Properties, Constructors

        /// <summary>
        /// Don't instantiate an empty list overtly
        /// </summary>
        protected WorkorderServiceTravelList() { rtfm = RelativeTimeFormatter.GetItem(User.CurrentUserLanguage); }

        /// <summary>
        /// Positional access that casts the stored object back to the row struct. An index outside
        /// the list throws from the underlying collection.
        /// </summary>
        public WorkorderServiceTravelListInfo this[int Item] { get { return ((WorkorderServiceTravelListInfo)List[Item]); } }

        #region ListType specifics
        /// <summary>
        /// Key under which reports for this list are registered.
        /// </summary>
        public static string ReportKey { get { return "WorkorderServiceTravelList"; } }
        public static string DetailedReportKey { get { return ""; } }
        /// <summary>
        /// The list is rooted on workorder service objects even though each row is a travel record.
        /// </summary>
        public static RootObjectTypes BaseObjectType { get { return RootObjectTypes.WorkorderService; } }

        /// <summary>
        /// Gives callers the row type, so they can read the SqlColumnName and Display attributes on
        /// its properties.
        /// </summary>
        public static Type ListRecordType { get { return typeof(WorkorderServiceTravelListInfo); } }


        public string LocaleKey { get { return "WorkorderItemTravel.Label.List"; } }
        /// <summary>
        /// Must match the name of the hidden travel ID property, since the key column is found by
        /// this string.
        /// </summary>
        public static string IDField { get { return "LT_WorkorderItemTravel_Label_ID"; } }
        /// <summary>
        /// Reuses the detailed ID field of WorkorderServiceList rather than defining its own.
        /// </summary>
        public static string IDFieldDetailed { get { return WorkorderServiceList.IDFieldDetailed; } }
        #endregion
        #endregion

        #region Factory

        /// <summary>
        /// Filter is passed as CriteriaXML. If IDList is not null the fetch uses the ID path and
        /// ignores the filter. A positive MaxRecords limits the rows with TOP.
        /// </summary>
        internal static WorkorderServiceTravelList Get(string Filter, int MaxRecords, List<Guid> IDList)
        {
            return (WorkorderServiceTravelList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }

        /// <summary>
        /// Uses a null ID list, so the fetch takes the filter XML path, which applies grid
        /// criteria, grid sort order and the region filter. A limit of -1 means no TOP clause.
        /// </summary>
        public static WorkorderServiceTravelList GetList(string xmlCriteria)
        {
            return (WorkorderServiceTravelList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }

        /// <summary>
        /// Wraps one travel ID in a list and goes through the ID-list path, so the result has at
        /// most one row per matching travel record.
        /// </summary>
        public static WorkorderServiceTravelList GetListForSingleItem(Guid WorkorderItemTravelID)
        {
            return WorkorderServiceTravelList.GetListFromIDList(new List<Guid>() { WorkorderItemTravelID });
        }

        /// <summary>
        /// Passing a null list throws at the Count check. The filter string is empty because the ID
        /// path does not read it.
        /// </summary>
        public static WorkorderServiceTravelList GetListFromIDList(List<Guid> IDList)
        {
            // An empty list returns an empty collection without querying. Without this check, the
            // trimming step in the fetch would remove the opening parenthesis of the IN clause
            // instead of a trailing comma.
            if (IDList.Count == 0)
            {
                return new WorkorderServiceTravelList();
            }
            return (WorkorderServiceTravelList)DataPortal.Fetch(new Criteria("", IDList, -1));
        }

        /// <summary>
        /// Builds the list directly, without the data portal, so no query runs. The constructor
        /// still sets up the formatter.
        /// </summary>
        public static WorkorderServiceTravelList GetEmptyList()
        {
            //IGNORE THREADSAFETY FOR EMPTY LIST KLUDGE
            return new WorkorderServiceTravelList();
        }

        #endregion

        #region Criteria

        /// <summary>
        /// Carries the fetch arguments through DataPortal.Fetch. It is marked Serializable so the
        /// data portal can pass it across process boundaries.
        /// </summary>
        [Serializable]
        private class Criteria
        {
            /// <summary>
            /// When not null it selects the ID-list path in DataPortal_Fetch and overrides
            /// CriteriaXML.
            /// </summary>
            public List<Guid> IDList;
            public string CriteriaXML;
            /// <summary>
            /// A positive value becomes a TOP clause. Zero or a negative value leaves the row count
            /// unlimited.
            /// </summary>
            public int MaxRecords;
            public Criteria(string _CriteriaXML, List<Guid> _IDList, int _MaxRecords)
            {
                CriteriaXML = _CriteriaXML;
                IDList = _IDList;
                MaxRecords = _MaxRecords;
            }
        }
        #endregion

        #region Server Code
        /// <summary>
        /// Runs on the data portal side. It loads the lookups, builds the SQL for the chosen path
        /// and adds one row per record read. The rows keep the database order given by the ORDER BY
        /// or by the grid sort.
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {


            //FORCE READ OF TEXT - I guess loading strings
            string dummy;

            // The looked-up text is discarded. Only the lookup itself matters here.
            dummy = LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemTask.Label.CompletionType.Complete");


            dummy = LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemTask.Label.CompletionType.Incomplete");


            dummy = LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemTask.Label.CompletionType.NotApplicable");



            // Loaded once per fetch and used as in-memory lookups for every row: tax codes by ID,
            // user names by ID, and rate name, charge and unit by ID.
            TaxCodeList tcl = TaxCodeList.GetList();
            UserPickList upl = UserPickList.GetList(false);
            RatePickList rpl = RatePickList.GetList(false);

            // The object passed to DataPortal.Fetch must be this private Criteria type, or the
            // cast throws.
            Criteria criteria = (Criteria)Criteria;
            // Taken once, so every row's relative service time is measured against the same
            // instant.
            DateTime LocalTimeNow = DBUtil.CurrentWorkingDateTime;

            // All joins are left outer, so missing related records give null columns instead of
            // dropping the row. The WHERE clause keeps only workorders whose type column is 1 and
            // rows that have a travel record. The aliases here must match the names read in the
            // loop below. ~MAXRECS~ is a placeholder filled in next.
            string q = "SELECT ~MAXRECS~ aWorkorderService.aServiceNumber AS aWorkorderNumber,  aContract.aName AS aContractName, ACLIENT.aContractExpires, ACLIENT.aContractID,  " +
                "ACLIENT.aName AS aClientName, ACLIENT.aID AS aClientID, aClient.aHeadOfficeID, aHeadOffice.aName as aHeadOfficeName, aWorkorder.aInternalReferenceNumber,  " +
                "aWorkorder.aCustomerReferenceNumber,  aProject.aName AS aProjectName, aProject.aID AS aProjectID, aRegion.aName AS aRegionName,  " +
                "aRegion.aID AS aRegionID, aWorkorderStatus.aName AS aWorkorderStatusName, aWorkorderStatus.aID AS aWorkorderStatusID, aWorkorderStatus.AARGB,  " +
                "aWorkorderService.aServiceDate,  aWorkorderService.aInvoiceNumber, aWorkorder.aOnsite,  aWorkorder.aClosed, aWorkorder.aServiceCompleted,  " +
                "aWorkorder.aCustomerContactName,  aWorkorder.aSummary, aWorkorderCategory.aName AS aWorkorderCategoryName, aWorkorderCategory.aID AS aWorkorderCategoryID, " +
                "aWorkorder.aFromPMID,  aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber,  aWorkorder.aFromQuoteID,  aWorkorderQuote.aQuoteNumber,  " +
                "aWorkorderService.aCloseByDate, ACLIENT.aDispatchZoneID,  aDispatchZone.aName AS aDispatchZoneName,  " +
                "ACLIENT.aClientGroupID, aClientGroup.aName AS aClientGroupName, AWORKORDERITEM.aSummary AS aWORKORDERITEMSUMMARY, AWORKORDERITEM.aTypeID,  " +
                "aWorkorderItemType.aName AS aTypeName, AWORKORDERITEM.aRequestDate, aPriority.aName AS aPriorityName, AWORKORDERITEM.aPriorityID,  " +
                "AWORKORDERITEM.aWorkorderStatusID AS aWorkorderItemStatusID, aWorkorderItemStatus.aName AS aWorkorderItemStatusName, aWorkorderItemStatus.aargb AS aWIARGB, AWORKORDERITEM.aUnitID,  " +
                "aUnitModel.aName AS aUnitModelName, aUnitModel.aModelNumber,  aUnitModelVendor.aName AS aUnitVendorName, aUnit.aSerial, AUNIT.ADESCRIPTION AS AUNITDESCRIPTION, aUnit.aUnitModelID, AWORKORDERITEM.aWorkorderItemUnitServiceTypeID,  " +
                "aUnitServiceType.aName AS aWIUnitServiceTypeName, aWorkorderItemOutsideService.aVendorSentToID, aVendorSentToTable.aName AS aVendorSentToName, aWorkorderItemOutsideService.aVendorSentViaID,  " +
                "aVendorSentViaTable.aName AS aVendorSentViaName, aWorkorderItemOutsideService.aRMANumber,  aWorkorderItemOutsideService.aTrackingNumber,  " +
                "aWorkorderItemOutsideService.aRepairCost,  aWorkorderItemOutsideService.aRepairPrice,  aWorkorderItemOutsideService.aShippingCost,  aWorkorderItemOutsideService.aShippingPrice,  " +
                "aWorkorderItemOutsideService.aDateSent,  aWorkorderItemOutsideService.aDateETA,  aWorkorderItemOutsideService.aDateReturned,  aWorkorderItemOutsideService.aSenderUserID,  " +
                "AWORKORDERITEM.aTechNotes, AWORKORDERITEM.aWarrantyService,  aWorkorderItemTravel.aUserID AS aWITUserID, aWorkorderItemTravel.aTravelStartDate,  " +
                "aWorkorderItemTravel.aTravelStopDate,  aWorkorderItemTravel.aTravelRateID,  aWorkorderItemTravel.aTravelDetails, aWorkorderItemTravel.aTravelRateQuantity,  " +
                "aWorkorderItemTravel.aNoChargeQuantity AS aWITNoChargeQuantity, aRate.AACCOUNTNUMBER AS aRateAccount,  aWorkorderItemTravel.aDistance, aWorkorderItemTravel.aTaxRateSaleID AS aWITTaxRateSaleID,  " +
                "ASERVICEBANK.AEFFECTIVEDATE,  aWorkorder.aID AS aWorkorderID, AWORKORDERITEM.aID AS aWorkorderItemID, aWorkorderItemTravel.aID AS aWorkorderItemTravelID " +
                "FROM  AWORKORDER  " +
                "LEFT OUTER JOIN AWORKORDERITEM ON (AWORKORDER.AID=AWORKORDERITEM.AWORKORDERID)  " +
                "LEFT OUTER JOIN AWORKORDERITEMOUTSIDESERVICE ON (AWORKORDERITEM.AID=AWORKORDERITEMOUTSIDESERVICE.AWORKORDERITEMID)  " +
                "LEFT OUTER JOIN AWORKORDERSTATUS aWorkorderItemStatus ON (AWORKORDERITEM.AWORKORDERSTATUSID=aWorkorderItemStatus.AID)  " +
                "LEFT OUTER JOIN AVENDOR aVendorSentToTable ON (AWORKORDERITEMOUTSIDESERVICE.AVENDORSENTTOID=aVendorSentToTable.AID)  " +
                "LEFT OUTER JOIN AVENDOR aVendorSentViaTable ON (AWORKORDERITEMOUTSIDESERVICE.AVENDORSENTVIAID=aVendorSentViaTable.AID)  " +
                "LEFT OUTER JOIN APRIORITY ON (AWORKORDERITEM.APRIORITYID=APRIORITY.AID)  " +
                "LEFT OUTER JOIN AUNITSERVICETYPE ON (AWORKORDERITEM.AWORKORDERITEMUNITSERVICETYPEID=AUNITSERVICETYPE.AID)  " +
                "LEFT OUTER JOIN AWORKORDERITEMTYPE ON (AWORKORDERITEM.ATYPEID=AWORKORDERITEMTYPE.AID)  " +
                "LEFT OUTER JOIN AUNIT ON (AUNIT.AID=AWORKORDERITEM.AUNITID)  " +
                "LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID=AUNITMODEL.AID)  " +
                "LEFT OUTER JOIN AVENDOR aUnitModelVendor ON (AUNITMODEL.AVENDORID=aUnitModelVendor.AID)  " +
                "LEFT OUTER JOIN AWORKORDERQUOTE ON (AWORKORDER.AFROMQUOTEID=AWORKORDERQUOTE.AID)  " +
                "LEFT OUTER JOIN AWORKORDERPREVENTIVEMAINTENANCE ON (AWORKORDER.AFROMPMID=AWORKORDERPREVENTIVEMAINTENANCE.AID)  " +
                "LEFT OUTER JOIN AWORKORDERCATEGORY ON (AWORKORDER.AWORKORDERCATEGORYID=AWORKORDERCATEGORY.AID)  " +
                "LEFT OUTER JOIN APROJECT ON (AWORKORDER.APROJECTID=APROJECT.AID)  " +
                "LEFT OUTER JOIN AWORKORDERSERVICE ON (AWORKORDER.AID=AWORKORDERSERVICE.AWORKORDERID)  " +
                "LEFT OUTER JOIN AWORKORDERSTATUS ON (AWORKORDERSERVICE.AWORKORDERSTATUSID=AWORKORDERSTATUS.AID)  " +
                "LEFT OUTER JOIN ACLIENT ON (AWORKORDER.ACLIENTID=ACLIENT.AID)  " +
                "LEFT OUTER JOIN AREGION ON (ACLIENT.AREGIONID=AREGION.AID)  " +
                "LEFT OUTER JOIN ADISPATCHZONE ON (ACLIENT.ADISPATCHZONEID=ADISPATCHZONE.AID)  " +
                "LEFT OUTER JOIN ACLIENTGROUP ON (ACLIENT.ACLIENTGROUPID=ACLIENTGROUP.AID)  " +
                "LEFT OUTER JOIN AWORKORDERITEMTRAVEL ON (AWORKORDERITEM.AID=AWORKORDERITEMTRAVEL.AWORKORDERITEMID)  " +
                "LEFT OUTER JOIN ARATE ON (ARATE.AID=AWORKORDERITEMTRAVEL.ATRAVELRATEID)  " +
                "LEFT OUTER JOIN ATAXCODE ON (AWORKORDERITEMTRAVEL.ATAXRATESALEID=ATAXCODE.AID)  " +
                "LEFT OUTER JOIN AUSER ON (AWORKORDERITEMTRAVEL.AUSERID=AUSER.AID)  " +
                "LEFT OUTER JOIN ARATEUNITCHARGEDESCRIPTION ON (ARATE.ARATEUNITCHARGEDESCRIPTIONID=ARATEUNITCHARGEDESCRIPTION.AID)  " +
                "LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID=AHEADOFFICE.AID)  " +
                "LEFT OUTER JOIN ASERVICEBANK ON (AWORKORDERITEMTRAVEL.ASERVICEBANKID = ASERVICEBANK.AID)  " +
                "LEFT OUTER JOIN aContract ON ACLIENT.aContractID = aContract.aID " +
                "WHERE (aWorkorder.aWorkorderType = 1) AND (aWorkorderItemTravel.aID IS NOT NULL) ";

            // For example, MaxRecords 50 gives "SELECT TOP 50 ...". Zero or -1 removes the
            // placeholder entirely.
            if (criteria.MaxRecords > 0)
                q = q.Replace("~MAXRECS~", "TOP " + criteria.MaxRecords.ToString());
            else
                q = q.Replace("~MAXRECS~", "");

            // Used only on the ID-list path; the filter path takes its ordering from the grid
            // criteria XML.
            string OrderBy = " aWorkorder.aID, AWORKORDERITEM.aID ";

            DBCommandWrapper cm;
            // The ID-list path adds neither the grid criteria nor the region filter. It selects
            // purely by travel ID.
            if (criteria.IDList != null)
            {
                //only the items in the list
                StringBuilder sbIN = new StringBuilder();
                sbIN.Append(" AND (aWorkorderItemTravel.aID in (");
                foreach (Guid gItem in criteria.IDList)
                {
                    // Each ID is written as a quoted, braced, upper-case GUID string followed by a
                    // comma.
                    sbIN.Append("'");
                    sbIN.Append("{");
                    sbIN.Append(gItem.ToString().ToUpperInvariant());
                    sbIN.Append("}");
                    sbIN.Append("',");
                }
                // Removes the final comma. With one ID the clause becomes " AND
                // (aWorkorderItemTravel.aID in ('{ID}')) ".
                sbIN.Length = sbIN.Length - 1;
                sbIN.Append(")) ");
                cm = DBUtil.DB.GetSqlStringCommandWrapper(q + sbIN.ToString() + " ORDER BY " + OrderBy);
            }
            else
            {
                // Grid column criteria and sort columns both come from the same XML. The region
                // filter is applied to the whole statement after they are appended.
                cm = DBUtil.DB.GetSqlStringCommandWrapper(DBUtil.AddRegionFilter(q + AyaBizUtils.GetGridColumnCriteria(criteria.CriteriaXML, false) + " " + AyaBizUtils.GetGridSortOrderColumns(criteria.CriteriaXML)));
            }

            // SafeDataReader turns database nulls from the left joins into defaults such as
            // Guid.Empty, empty strings, zero and false. The checks against Guid.Empty and zero
            // below depend on this.
            using (SafeDataReader dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cm)))
            {

                while (dr.Read())
                {
                    // A new struct for every row. Since it is a value type, each row stored holds
                    // its own copy.
                    WorkorderServiceTravelListInfo Info = new WorkorderServiceTravelListInfo();
                    Info.mWorkorderID = dr.GetGuid("aWorkorderID");
                    // The workorder number is stored as text, which suits the StringToInt32
                    // comparison on the column.
                    Info.mWorkorder = new GridNameValueCellItem(dr.GetGuid("aWorkorderID"), dr.GetInt32("aWorkorderNumber").ToString(), RootObjectTypes.Workorder);
                    // A quote number of 0, including the null case mapped by the reader, becomes
                    // an empty label.
                    Info.mFromQuoteID = new GridNameValueCellItem(dr.GetGuid("aFromQuoteID"),
                                                                    (dr.GetInt32("aQuoteNumber") == 0) ? "" : dr.GetInt32("aQuoteNumber").ToString(),
                                                                    RootObjectTypes.WorkorderQuote);

                    // Same rule as the quote: a preventive maintenance number of 0 shows as empty.
                    Info.mFromPMID = new GridNameValueCellItem(dr.GetGuid("aFromPMID"),
                                                                (dr.GetInt32("aPreventiveMaintenanceNumber") == 0) ? "" : dr.GetInt32("aPreventiveMaintenanceNumber").ToString(),
                                                                RootObjectTypes.WorkorderPreventiveMaintenance);


                    Info.mContract = new GridNameValueCellItem(dr.GetGuid("aContractID"), dr.GetString("aContractName"), RootObjectTypes.Contract);
                    Info.mContractExpires = DBUtil.ToLocal(dr.GetSmartDate("aContractExpires"));
                    Info.mClient = new GridNameValueCellItem(dr.GetGuid("aClientID"), dr.GetString("aClientName"), RootObjectTypes.Client);
                    Info.mHeadOffice = new GridNameValueCellItem(dr.GetGuid("aHeadOfficeID"), dr.GetString("aHeadOfficeName"), RootObjectTypes.HeadOffice);
                    Info.mProject = new GridNameValueCellItem(dr.GetGuid("aProjectID"), dr.GetString("aProjectName"), RootObjectTypes.Project);
                    Info.mRegion = new GridNameValueCellItem(dr.GetGuid("aRegionID"), dr.GetString("aRegionName"), RootObjectTypes.Region);
                    Info.mStatus = new GridNameValueCellItem(dr.GetGuid("aWorkorderStatusID"), dr.GetString("aWorkorderStatusName"), RootObjectTypes.WorkorderStatus);
                    Info.mCategory = new GridNameValueCellItem(dr.GetGuid("aWorkorderCategoryID"), dr.GetString("aWorkorderCategoryName"), RootObjectTypes.WorkorderCategory);
                    Info.mStatusARGB = dr.GetInt32("AARGB");
                    Info.mInternalReferenceNumber = dr.GetString("aInternalReferenceNumber");
                    Info.mCustomerReferenceNumber = dr.GetString("aCustomerReferenceNumber");
                    Info.mCustomerContactName = dr.GetString("aCustomerContactName");
                    Info.mSummary = dr.GetString("aSummary");
                    Info.mServiceDate = DBUtil.ToLocal(dr.GetSmartDate("aServiceDate"));
                    // Formats the service date relative to LocalTimeNow using the formatter for
                    // the user's language.
                    Info.mServiceDateRelative = new GridRelativeTimeCellItem(rtfm.Format(LocalTimeNow, Info.mServiceDate));
                    Info.mInvoiceNumber = dr.GetString("aInvoiceNumber");
                    Info.mOnsite = dr.GetBoolean("aOnsite");
                    Info.mClosed = dr.GetBoolean("aClosed");
                    Info.mServiceCompleted = dr.GetBoolean("aServiceCompleted");
                    Info.mDispatchZone = new GridNameValueCellItem(dr.GetGuid("aDispatchZoneID"), dr.GetString("aDispatchZoneName"), RootObjectTypes.DispatchZone);
                    Info.mClientGroup = new GridNameValueCellItem(dr.GetGuid("aClientGroupID"), dr.GetString("aClientGroupName"), RootObjectTypes.ClientGroup);
                    Info.mCloseByDate = DBUtil.ToLocal(dr.GetSmartDate("aCloseByDate"));
                    Info.mWorkorderItemID = dr.GetGuid("aWorkorderItemID");
                    Info.mWorkorderItemSummary = dr.GetString("aWORKORDERITEMSUMMARY");
                    Info.mWorkorderItemType = new GridNameValueCellItem(dr.GetGuid("aTypeID"), dr.GetString("aTypeName"), RootObjectTypes.WorkorderItemType);
                    Info.mRequestDate = DBUtil.ToLocal(dr.GetSmartDate("aRequestDate"));
                    Info.mPriority = new GridNameValueCellItem(dr.GetGuid("aPriorityID"), dr.GetString("aPriorityName"), RootObjectTypes.Priority);
                    Info.mWorkorderItemStatus = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemStatusID"), dr.GetString("aWorkorderItemStatusName"), RootObjectTypes.WorkorderStatus);
                    Info.mWorkorderItemStatusARGB = dr.GetInt32("aWIARGB");
                    // Builds the unit label from model number, model name, vendor, serial and
                    // description, using the global default unit name display format.
                    Info.mSerial = new GridNameValueCellItem(dr.GetGuid("aUnitID"), Unit.UnitNameFormatter(dr.GetString("aModelNumber"), dr.GetString("aUnitModelName"), dr.GetString("aUnitVendorName"), dr.GetString("aSerial"), dr.GetString("AUNITDESCRIPTION"), AyaBizUtils.GlobalSettings.DefaultUnitNameDisplayFormat), RootObjectTypes.Unit);
                    // The display is the model name passed through AyaBizUtils.SS, followed by the
                    // model number.
                    Info.mUnitModel = new GridNameValueCellItem(dr.GetGuid("aUnitModelID"), AyaBizUtils.SS( "", dr.GetString("aUnitModelName"), " ") + dr.GetString("aModelNumber"), RootObjectTypes.UnitModel);
                    Info.mWorkorderItemUnitServiceType = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemUnitServiceTypeID"), dr.GetString("aWIUnitServiceTypeName"), RootObjectTypes.UnitServiceType);
                    Info.mVendorSentTo = new GridNameValueCellItem(dr.GetGuid("aVendorSentToID"), dr.GetString("aVendorSentToName"), RootObjectTypes.Vendor);
                    Info.mVendorSentVia = new GridNameValueCellItem(dr.GetGuid("aVendorSentViaID"), dr.GetString("aVendorSentViaName"), RootObjectTypes.Vendor);
                    // Resolves the sender's name through the user pick list indexer. Only the name
                    // is kept.
                    Info.mSenderUser = upl[dr.GetGuid("aSenderUserID")];
                    Info.mRMANumber = dr.GetString("aRMANumber");
                    Info.mTrackingNumber = dr.GetString("aTrackingNumber");
                    Info.mRepairCost = dr.GetDecimal("aRepairCost");
                    Info.mRepairPrice = dr.GetDecimal("aRepairPrice");
                    Info.mShippingCost = dr.GetDecimal("aShippingCost");
                    Info.mShippingPrice = dr.GetDecimal("aShippingPrice");
                    Info.mDateSent = DBUtil.ToLocal(dr.GetSmartDate("aDateSent"));
                    Info.mDateETA = DBUtil.ToLocal(dr.GetSmartDate("aDateETA"));
                    Info.mDateReturned = DBUtil.ToLocal(dr.GetSmartDate("aDateReturned"));
                    Info.mWarrantyService = dr.GetBoolean("aWarrantyService");
                    Info.mTechNotes = dr.GetString("aTechNotes");
                    // The travel ID is the key used by Equals, Contains and IDField.
                    Info.mWorkorderItemTravelID = dr.GetGuid("aWorkorderItemTravelID");
                    Guid UserID = dr.GetGuid("aWITUserID");
                    // The ID stays as the button value, while the name comes from the user pick
                    // list.
                    Info.mTravelUser = new GridNameValueCellItem(UserID, upl[UserID], RootObjectTypes.User);
                    // Read before the rate block because the choice of singular or plural unit
                    // text depends on it.
                    Info.mTravelRateQuantity = dr.GetDecimal("aTravelRateQuantity");
                    Guid RateID = dr.GetGuid("aTravelRateID");
                    // Guid.Empty means the travel row has no rate, whether the column is null or
                    // the join found nothing. The rate fields are then blanked and the charge set
                    // to zero.
                    if (RateID != Guid.Empty)
                    {
                        RatePickList.RatePickListInfo rp = rpl[RateID];
                        Info.mTravelServiceRate = rp.Name;
                        Info.mTravelRateCharge = rp.Charge;
                        // For example, a quantity of 1 picks the singular unit name, while 1.5 or
                        // 0 picks the plural.
                        if (Info.mTravelRateQuantity == 1) Info.mTravelRateUnit = rp.UnitNameSingle;
                        else Info.mTravelRateUnit = rp.UnitNamePlural;
                    }
                    else
                    {
                        Info.mTravelServiceRate = "";
                        Info.mTravelRateCharge = 0;
                        Info.mTravelRateUnit = "";
                    }

                    
                    // Read from the query rather than the pick list, because it comes from the
                    // joined rate row.
                    Info.mLaborServiceRateAccountNumber = dr.GetString("aRateAccount");

                    Guid TaxCodeID = dr.GetGuid("aWITTaxRateSaleID");
                    // With no tax code, both factors are zero and both flags exempt, so both tax
                    // values come out as 0.00 below.
                    if (TaxCodeID != Guid.Empty)
                    {
                        TaxCodeList.TaxCodeListInfo tc = tcl[TaxCodeID];
                        Info.mTravelTaxRateSale = tc.Name;
                        Info.mTravelTaxA = tc.TaxA;
                        Info.mTravelTaxB = tc.TaxB;
                        Info.mTravelTaxAExempt = tc.TaxAExempt;
                        Info.mTravelTaxBExempt = tc.TaxBExempt;
                        Info.mTravelTaxOnTax = tc.TaxOnTax;


                    }
                    else
                    {
                        Info.mTravelTaxRateSale = "";
                        Info.mTravelTaxA = 0;
                        Info.mTravelTaxB = 0;
                        // Both exempt flags default to true when there is no tax code.
                        Info.mTravelTaxAExempt = true;
                        Info.mTravelTaxBExempt = true;
                        Info.mTravelTaxOnTax = false;
                    }

                    Info.mTravelStartDate = DBUtil.ToLocal(dr.GetSmartDate("aTravelStartDate"));
                    Info.mTravelStopDate = DBUtil.ToLocal(dr.GetSmartDate("aTravelStopDate"));
                    Info.mTravelNoChargeQuantity = dr.GetDecimal("aWITNoChargeQuantity");
                    Info.mTravelDetails = dr.GetString("aTravelDetails");
                    Info.mDistance = dr.GetDecimal("aDistance");
                    Info.mServiceBankDate = DBUtil.ToLocal(dr.GetSmartDate("aEffectiveDate"));
                    //net, grid
                    Info.mNet = decimal.Round(Info.mTravelRateQuantity * Info.mTravelRateCharge, 2, MidpointRounding.AwayFromZero);
                    //TaxA, grid
                    Info.mTaxAValue = decimal.Round(Info.mNet * Info.mTravelTaxA, 2, MidpointRounding.AwayFromZero);

                    //TaxB, grid
                    if (Info.mTravelTaxOnTax == true)
                        Info.mTaxBValue = decimal.Round((Info.mNet + Info.mTaxAValue) * Info.mTravelTaxB, 2, MidpointRounding.AwayFromZero);
                    else
                        Info.mTaxBValue = decimal.Round(Info.mNet * Info.mTravelTaxB, 2, MidpointRounding.AwayFromZero);

                    //total, grid
                    Info.mLineTotal = decimal.Round(Info.mNet + Info.mTaxBValue + Info.mTaxAValue, 2, MidpointRounding.AwayFromZero);


                    // Adds through InnerList because the public list is read-only. Rows keep the
                    // order in which the reader returned them.
                    InnerList.Add(Info);

                }    //end of while    

            }   //end of using

        }   //end of DataPortal_Fetch

        #endregion
    }
}
