using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using GARRATO.Profile;
//INTELLISENSE ADD
using GARRATO.GarroNex.BLL;
namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Workorder Item Labor List Collection (read only).
	/// </summary>
	[Serializable()]
	public class WorkorderServiceLaborList : ReadOnlyCollectionBase
	{
		private RelativeTimeFormatter rtfm;
		#region Business Properties and Methods
		
		///<summary>
		///Indexer for WorkorderServiceLaborList
		///</summary>
		public WorkorderServiceLaborListInfo this[int Item]
		{
			get
			{
				return ((WorkorderServiceLaborListInfo)(base.List[Item]));
			}
		}
		public string this[Guid ItemID]
		{
			get
			{
				foreach (WorkorderServiceLaborListInfo thisItem in base.List)
				{
					if (thisItem.mWorkorder.Value == ItemID)
					{
						return thisItem.mWorkorder.Display;
					}
				}
				return @"Missing: " + ItemID.ToString();
			}
		}
		/// <summary>
		/// Wether or not it exists in the colleciton
		/// </summary>
		/// <param name="obj"></param>
		/// <returns></returns>
		public bool Contains(WorkorderServiceLaborListInfo obj)
		{
			foreach (WorkorderServiceLaborListInfo oItem in base.List)
			{
				if (oItem.Equals(obj))
				{
					return true;
				}
			}
			return false;
		}
		#endregion
		#region Properties and Methods
		#region Collection
		//Properties defining collection and the underlying list (if any)
		///<summary>
		///Static Helper Strings For Cacheing and Microsoft Reporting
		///</summary>
		public static string ReportKey
		{
			get { return "WorkorderServiceLaborList"; }
		}
		public static string DetailedReportKey
		{
			get { return ""; }
		
		}
		///<summary>
		///The database portion of the root type
		///</summary>
		public static RootObjectTypes BaseObjectType
		{
			get { return RootObjectTypes.WorkorderService; }
		}
		
		///<summary>
		///The underlying record type of a referenced List type (or null)
		///</summary>
		public static Type ListRecordType
		{
			get { return typeof(WorkorderServiceLaborListInfo); }
		}
		/// <summary>
		/// LocaleKey for display name
		/// </summary>
		public string LocaleKey
		{
			get { return @"WorkorderItemLabor.Label.List"; }
		}
		/// <summary>
		/// ID Field name
		/// </summary>
		public static string IDField
		{
			get { return @"LT_WorkorderItemLabor_Label_ID"; }
		}
		/// <summary>
		/// Detailed report ID field name
		/// </summary>
		public static string IDFieldDetailed
		{
			get { return WorkorderServiceList.IDFieldDetailed;  }
		}
		
		
		/// <summary>
		/// List Item Info Struct for, WorkorderServiceLaborList
		/// </summary>
		[Serializable()]
		 public struct WorkorderServiceLaborListInfo
		{
			/// <summary>
			/// The Workorder Item Labor Record Object ID ( Guid )
			/// </summary>
			[Display(DisplayType.Hidden)]
			public Guid LT_Workorder_Label_ID { get { return mWorkorderID; } }
			internal Guid mWorkorderID;
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aWorkorderService.aServiceNumber", "aWorkorder.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Workorder, CompareAs = CompareType.StringToInt32)]
			public GridNameValueCellItem LT_O_Workorder { get { return this.mWorkorder; } }
			internal GridNameValueCellItem mWorkorder;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aWorkorderQuote.aQuoteNumber", "aWorkorder.aFromQuoteID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderQuote, CompareAs = CompareType.StringToInt32)]
			public GridNameValueCellItem LT_Workorder_Label_FromQuoteID { get { return this.mFromQuoteID; } }
			internal GridNameValueCellItem mFromQuoteID;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber", "aWorkorder.aFromPMID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderPreventiveMaintenance, CompareAs = CompareType.StringToInt32)]
			public GridNameValueCellItem LT_Workorder_Label_FromPMID { get { return this.mFromPMID; } }
			internal GridNameValueCellItem mFromPMID;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aClient.aName", "aClient.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Client)]
			public GridNameValueCellItem LT_O_Client { get { return this.mClient; } }
			internal GridNameValueCellItem mClient;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aHeadOffice.aName", "aClient.aHeadOfficeID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.HeadOffice)]
			public GridNameValueCellItem LT_O_HeadOffice { get { return this.mHeadOffice; } }
			internal GridNameValueCellItem mHeadOffice;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aProject.aName", "aProject.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Project)]
			public GridNameValueCellItem LT_O_Project { get { return this.mProject; } }
			internal GridNameValueCellItem mProject;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aRegion.aName", "aRegion.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region)]
			public GridNameValueCellItem LT_O_Region { get { return this.mRegion; } }
			internal GridNameValueCellItem mRegion;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aWorkorderStatus.aName", "aWorkorderService.aWorkorderStatusID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderStatus, Color=true, ColorField="LT_WorkorderStatus_Label_ARGB")]
			public GridNameValueCellItem LT_O_WorkorderStatus { get { return this.mStatus; } }
			internal GridNameValueCellItem mStatus;
			/// <summary>
			/// For coloring WorkorderStatus cells, not visible
			/// </summary>
			[Display(DisplayType.Hidden)]
			public int LT_WorkorderStatus_Label_ARGB { get { return mStatusARGB; } }
			internal int mStatusARGB;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aWorkorderCategory.aName", "aWorkorderCategory.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderCategory)]
			public GridNameValueCellItem LT_O_WorkorderCategory { get { return this.mCategory; } }
			internal GridNameValueCellItem mCategory;
			
			
			/// <summary>
			/// InternalReferenceNumber
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.Text)]
			public string LT_Workorder_Label_InternalReferenceNumber { get { return this.mInternalReferenceNumber; } }
			internal string mInternalReferenceNumber;
			
			
			/// <summary>
			/// CustomerReferenceNumber
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.Text)]
			public string LT_Workorder_Label_CustomerReferenceNumber { get { return this.mCustomerReferenceNumber; } }
			internal string mCustomerReferenceNumber;
			
			
			/// <summary>
			/// CustomerContactName
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.Text)]
			public string LT_Workorder_Label_CustomerContactName { get { return this.mCustomerContactName; } }
			internal string mCustomerContactName;
			
			
			/// <summary>
			/// Summary of the workorder item (a brief statement of the problem)
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.Text)]
			public string LT_Workorder_Label_Summary { get { return this.mSummary; } }
			internal string mSummary;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("grid")]
			[Display(DisplayType.Text)]
			public GridRelativeTimeCellItem LT_WorkorderService_Label_ServiceDateRelative { get { return this.mServiceDateRelative; } }
			internal GridRelativeTimeCellItem mServiceDateRelative;
			/// <summary>
			/// Workorder service date/time billing matched to (meter hours stamped with this time on service side)
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.DateTime)]
			public object LT_WorkorderService_Label_ServiceDate { get { return this.mServiceDate.DBValue; } }
			internal SmartDate mServiceDate;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.Text)]
			public string LT_WorkorderService_Label_InvoiceNumber { get { return this.mInvoiceNumber; } }
			internal string mInvoiceNumber;
			
			
			/// <summary>
			/// Was workorder onsite (at client)?
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.TrueFalse)]
			public bool LT_Workorder_Label_Onsite { get { return this.mOnsite; } }
			internal bool mOnsite;
			
			
			/// <summary>
			/// Was service part of this workorder completed?
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.TrueFalse)]
			public bool LT_Workorder_Label_ServiceCompleted { get { return this.mServiceCompleted; } }
			internal bool mServiceCompleted;
			
			
			/// <summary>
			/// Is workorder closed?
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.TrueFalse)]
			public bool LT_Workorder_Label_Closed { get { return this.mClosed; } }
			internal bool mClosed;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aClientGroup.aName", "aClientGroup.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.ClientGroup)]
			public GridNameValueCellItem LT_O_ClientGroup { get { return this.mClientGroup; } }
			internal GridNameValueCellItem mClientGroup;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aDispatchZone.aName", "aDispatchZone.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.DispatchZone)]
			public GridNameValueCellItem LT_O_DispatchZone { get { return this.mDispatchZone; } }
			internal GridNameValueCellItem mDispatchZone;
			
			
			/// <summary>
			/// DateTime service must be completed for client contract
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.DateTime, ShowInLite=false)]
			public object LT_WorkorderService_Label_CloseByDate { get { return this.mCloseByDate.DBValue; } }
			internal SmartDate mCloseByDate;
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aContract.aName", "aClient.aContractID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Contract, ShowInLite=false)]
			public GridNameValueCellItem LT_O_Contract { get { return this.mContract; } }
			internal GridNameValueCellItem mContract;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aClient.aContractExpires")]
			[Display(DisplayType.DateTime, ShowInLite=false)]
			public object LT_Client_Label_ContractExpires { get { return this.mContractExpires.DBValue; } }
			internal SmartDate mContractExpires;
			/// <summary>
			/// The Workorder Item Labor Record Object ID ( Guid )
			/// </summary>
			[Display(DisplayType.Hidden)]
			public Guid LT_WorkorderItem_Label_ID { get { return mWorkorderItemID; } }
			internal Guid mWorkorderItemID;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.Text)]
			public string LT_WorkorderItem_Label_Summary { get { return this.mWorkorderItemSummary; } }
			internal string mWorkorderItemSummary;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aWorkorderItemType.aName", "aWorkorderItem.aTypeID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderItemType)]
			public GridNameValueCellItem LT_WorkorderItem_Label_TypeID { get { return this.mWorkorderItemType; } }
			internal GridNameValueCellItem mWorkorderItemType;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.DateTime)]
			public object LT_WorkorderItem_Label_RequestDate { get { return this.mRequestDate.DBValue; } }
			internal SmartDate mRequestDate;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aPriority.aName", "aWorkorderItem.aPriorityID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Priority)]
			public GridNameValueCellItem LT_WorkorderItem_Label_PriorityID { get { return this.mPriority; } }
			internal GridNameValueCellItem mPriority;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aWorkorderItemStatus.aName", "aWorkorderItem.aWorkorderStatusID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderStatus, Color=true, ColorField="WorkorderItemStatusARGB")]
			public GridNameValueCellItem LT_WorkorderItem_Label_WorkorderStatusID { get { return this.mWorkorderItemStatus; } }
			internal GridNameValueCellItem mWorkorderItemStatus;
			/// <summary>
			/// For coloring WorkorderStatus cells, not visible
			/// </summary>
			[Display(DisplayType.Hidden)]
			public int WorkorderItemStatusARGB { get { return this.mWorkorderItemStatusARGB; } }
			internal int mWorkorderItemStatusARGB;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aUnit.aSerial", "aWorkorderItem.aUnitID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Unit)]
			public GridNameValueCellItem LT_Unit_Label_Serial { get { return this.mSerial; } }
			internal GridNameValueCellItem mSerial;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aUnitModel.aName", "aUnit.aUnitModelID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitModel)]
			public GridNameValueCellItem LT_O_UnitModel { get { return this.mUnitModel; } }
			internal GridNameValueCellItem mUnitModel;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aUnitServiceType.aName", "aWorkorderItem.aWorkorderItemUnitServiceTypeID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitServiceType)]
			public GridNameValueCellItem LT_O_UnitServiceType { get { return this.mWorkorderItemUnitServiceType; } }
			internal GridNameValueCellItem mWorkorderItemUnitServiceType;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aVendorSentToTable.aName", "aWorkorderItemOutsideService.aVendorSentToID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor, ShowInLite=false)]
			public GridNameValueCellItem LT_WorkorderItemOutsideService_Label_VendorSentToID { get { return this.mVendorSentTo; } }
			internal GridNameValueCellItem mVendorSentTo;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aVendorSentViaTable.aName", "aWorkorderItemOutsideService.aVendorSentViaID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor, ShowInLite=false)]
			public GridNameValueCellItem LT_WorkorderItemOutsideService_Label_VendorSentViaID { get { return this.mVendorSentVia; } }
			internal GridNameValueCellItem mVendorSentVia;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("grid")]
			[Display(DisplayType.Text, ShowInLite=false)]
			public string LT_WorkorderItemOutsideService_Label_SenderUserID { get { return this.mSenderUser; } }
			internal string mSenderUser;
			
			
			/// <summary>
			/// RMANumber
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.Text, ShowInLite=false)]
			public string LT_WorkorderItemOutsideService_Label_RMANumber { get { return this.mRMANumber; } }
			internal string mRMANumber;
			
			
			/// <summary>
			/// TrackingNumber
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.Text, ShowInLite=false)]
			public string LT_WorkorderItemOutsideService_Label_TrackingNumber { get { return this.mTrackingNumber; } }
			internal string mTrackingNumber;
			
			
			/// <summary>
			/// Repair cost
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.Currency, ShowInLite=false)]
			public decimal LT_WorkorderItemOutsideService_Label_RepairCost { get { return this.mRepairCost; } }
			internal decimal mRepairCost;
			
			
			/// <summary>
			/// Repair price
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.Currency, ShowInLite=false)]
			public decimal LT_WorkorderItemOutsideService_Label_RepairPrice { get { return this.mRepairPrice; } }
			internal decimal mRepairPrice;
			
			
			/// <summary>
			/// Shipping cost
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.Currency, ShowInLite=false)]
			public decimal LT_WorkorderItemOutsideService_Label_ShippingCost { get { return this.mShippingCost; } }
			internal decimal mShippingCost;
			
			
			/// <summary>
			/// Shipping price
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.Currency, ShowInLite=false)]
			public decimal LT_WorkorderItemOutsideService_Label_ShippingPrice { get { return this.mShippingPrice; } }
			internal decimal mShippingPrice;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.DateTime, ShowInLite=false)]
			public object LT_WorkorderItemOutsideService_Label_DateSent { get { return this.mDateSent.DBValue; } }
			internal SmartDate mDateSent;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.DateTime, ShowInLite=false)]
			public object LT_WorkorderItemOutsideService_Label_DateETA { get { return this.mDateETA.DBValue; } }
			internal SmartDate mDateETA;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.DateTime, ShowInLite=false)]
			public object LT_WorkorderItemOutsideService_Label_DateReturned { get { return this.mDateReturned.DBValue; } }
			internal SmartDate mDateReturned;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.TrueFalse, ShowInLite=false)]
			public bool LT_WorkorderItem_Label_WarrantyService { get { return this.mWarrantyService; } }
			internal bool mWarrantyService;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("grid")]
			[Display(DisplayType.Text)]
			public string LT_WorkorderItem_Label_TechNotes { get { return this.mTechNotes; } }
			internal string mTechNotes;
			
			
			/// <summary>
			/// Rate Account number - Human readable number system identifier
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aRate.AACCOUNTNUMBER")]
			[Display(DisplayType.Text, RootObjectType=RootObjectTypes.Rate)]
			public string LT_Rate_Label_AccountNumber { get { return this.mLaborServiceRateAccountNumber; } }
			internal string mLaborServiceRateAccountNumber;
			
			
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object ID ( Guid )
			/// </summary>
			[Display(DisplayType.Hidden)]
			public Guid LT_WorkorderItemLabor_Label_ID { get { return mWorkorderItemLaborID; } }
			internal Guid mWorkorderItemLaborID;
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aUser.aLastName", "aWorkorderItemLabor.aUserID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.User)]
			public GridNameValueCellItem LT_WorkorderItemLabor_Label_UserID { get { return this.mLaborUser; } }
			internal GridNameValueCellItem mLaborUser;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aRate.aName")]
			[Display(DisplayType.Text, RootObjectType=RootObjectTypes.Rate)]
			public string LT_WorkorderItemLabor_Label_ServiceRateID { get { return this.mLaborServiceRate; } }
			internal string mLaborServiceRate;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aRate.aCharge")]
			[Display(DisplayType.Currency)]
			public decimal LT_WorkorderItemLabor_Label_LaborRateCharge { get { return this.mLaborRateCharge; } }
			internal decimal mLaborRateCharge;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aRateUnitChargeDescription.aName")]
			[Display(DisplayType.Text)]
			public string LT_O_RateUnitChargeDescription { get { return this.mLaborRateUnit; } }
			internal string mLaborRateUnit;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("aTaxCode.aName")]
			[Display(DisplayType.Text)]
			public string LT_WorkorderItemLabor_Label_TaxCodeID { get { return this.mLaborTaxRateSale; } }
			internal string mLaborTaxRateSale;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("grid")]
			[Display(DisplayType.Percentage)]
			public decimal LT_TaxCode_Label_TaxA { get { return this.mLaborTaxA; } }
			internal decimal mLaborTaxA;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("grid")]
			[Display(DisplayType.Percentage)]
			public decimal LT_TaxCode_Label_TaxB { get { return this.mLaborTaxB; } }
			internal decimal mLaborTaxB;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("grid")]
			[Display(DisplayType.TrueFalse)]
			public bool LT_TaxCode_Label_TaxAExempt { get { return this.mLaborTaxAExempt; } }
			internal bool mLaborTaxAExempt;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("grid")]
			[Display(DisplayType.TrueFalse)]
			public bool LT_TaxCode_Label_TaxBExempt { get { return this.mLaborTaxBExempt; } }
			internal bool mLaborTaxBExempt;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("grid")]
			[Display(DisplayType.TrueFalse)]
			public bool LT_TaxCode_Label_TaxOnTax { get { return this.mLaborTaxOnTax; } }
			internal bool mLaborTaxOnTax;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.DateTime)]
			public object LT_WorkorderItemLabor_Label_ServiceStartDate { get { return this.mServiceStartDate.DBValue; } }
			internal SmartDate mServiceStartDate;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.DateTime)]
			public object LT_WorkorderItemLabor_Label_ServiceStopDate { get { return this.mServiceStopDate.DBValue; } }
			internal SmartDate mServiceStopDate;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.DecimalNumber)]
			public decimal LT_WorkorderItemLabor_Label_ServiceRateQuantity { get { return this.mServiceRateQuantity; } }
			internal decimal mServiceRateQuantity;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.DecimalNumber)]
			public decimal LT_WorkorderItemLabor_Label_NoChargeQuantity { get { return this.mNoChargeQuantity; } }
			internal decimal mNoChargeQuantity;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("grid")]
			[Display(DisplayType.Text)]
			public string LT_WorkorderItemLabor_Label_ServiceDetails { get { return this.mServiceDetails; } }
			internal string mServiceDetails;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("grid")]
			[Display(DisplayType.TrueFalse, ShowInLite=false)]
			public bool LT_WorkorderItemLabor_Label_LaborBanked { get { return this.mLaborBanked; } }
			internal bool mLaborBanked;
			
			
			/// <summary>
			/// EffectiveDate
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[Display(DisplayType.DateTime, ShowInLite=false)]
			public object LT_ServiceBank_Label_EffectiveDate { get { return this.mServiceBankDate.DBValue; } }
			internal SmartDate mServiceBankDate;
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("grid")]
			[Display(DisplayType.Currency)]
			public decimal LT_UI_Label_NetValue { get { return this.mNet; } }
			internal decimal mNet;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("grid")]
			[Display(DisplayType.Currency)]
			public decimal LT_TaxCode_Label_TaxAValue { get { return this.mTaxAValue; } }
			internal decimal mTaxAValue;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("grid")]
			[Display(DisplayType.Currency)]
			public decimal LT_TaxCode_Label_TaxBValue { get { return this.mTaxBValue; } }
			internal decimal mTaxBValue;
			
			
			/// <summary>
			/// The Workorder Item Labor Record Object 
			/// </summary>
			[SqlColumnName("grid")]
			[Display(DisplayType.Currency)]
			public decimal LT_UI_Label_LineTotal { get { return this.mLineTotal; } }
			internal decimal mLineTotal;
			
			
			public bool Equals(WorkorderServiceLaborListInfo obj)
			{
				return this.mWorkorderItemLaborID.Equals(obj.mWorkorderItemLaborID);
			}
		}
		#endregion
		#endregion
		#region Factory Methods
		
		internal static WorkorderServiceLaborList Get(string Filter, int MaxRecords, List<Guid> IDList)
		{
			return (WorkorderServiceLaborList)CSLA.DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
		}
		public static WorkorderServiceLaborList GetList(string xmlCriteria)
		{
			return (WorkorderServiceLaborList)CSLA.DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
		}
		public static WorkorderServiceLaborList GetListForSingleItem(Guid WorkorderItemLaborID)
		{
			return WorkorderServiceLaborList.GetListFromIDList(new List<Guid>{WorkorderItemLaborID});
		}
		public static WorkorderServiceLaborList GetListFromIDList(List<Guid> IDList)
		{
			if (IDList.Count == 0)
			{
				return new WorkorderServiceLaborList();
			}
			return (WorkorderServiceLaborList)CSLA.DataPortal.Fetch(new Criteria(@"", IDList, -1));
		}
		public static WorkorderServiceLaborList GetEmptyList()
		{
			return new WorkorderServiceLaborList();
		}
		protected WorkorderServiceLaborList()
		{ //Use factory methods and DataPortal_XYZ methods.
			//Always load the formatter at list level
			rtfm = RelativeTimeFormatter.GetItem(User.CurrentUserLanguage);
		
		}
		#endregion
		#region Data Access
		protected override void DataPortal_Fetch(object Criteria)
		{
			LocalizedTextTable.GetLocalizedTextDirect(@"WorkorderItemTask.Label.CompletionType.Complete");
			LocalizedTextTable.GetLocalizedTextDirect(@"WorkorderItemTask.Label.CompletionType.Incomplete");
			LocalizedTextTable.GetLocalizedTextDirect(@"WorkorderItemTask.Label.CompletionType.NotApplicable");
			//Load the tax rate choice list ( this will be cached so it's not WOT-prohibitive )
			//Note that this can not be provided by the choicelist class because it does not have a TAXINCLUDED property
			TaxCodeList InTaxRateList = TaxCodeList.GetList();
			
			//LOAD USER NAME HELPER DICTIONARY
			UserPickList InUserList = UserPickList.GetList(false);
			
			//PREFETCH THE RATE LIST (not server bound) so we don't have to load it once for each line (BIG savings)
			RatePickList InRateList = RatePickList.GetList(false);
			
			
			Criteria crit = (Criteria)Criteria;
			
			DateTime MyWorkingDateTime = DBUtil.CurrentWorkingDateTime;
			using (SafeDataReader dr = new SafeDataReader(DBUtil.DB.ExecuteReader(getWOT(crit))))
			{
				while (dr.Read())
				{
					WorkorderServiceLaborListInfo newItem = new WorkorderServiceLaborListInfo();
					newItem.mWorkorderID = dr.GetGuid(@"aWorkorderID");
					newItem.mWorkorder = new GridNameValueCellItem(dr.GetGuid(@"aWorkorderID"), dr.GetInt32(@"aWorkorderNumber").ToString(), RootObjectTypes.Workorder);
					newItem.mFromQuoteID = new GridNameValueCellItem(dr.GetGuid(@"aFromQuoteID"), dr.GetInt32(@"aQuoteNumber") == 0 ? "" : dr.GetInt32(@"aQuoteNumber").ToString(), RootObjectTypes.WorkorderQuote);
					newItem.mFromPMID = new GridNameValueCellItem(dr.GetGuid(@"aFromPMID"), dr.GetInt32(@"aPreventiveMaintenanceNumber") == 0 ? "" : dr.GetInt32(@"aPreventiveMaintenanceNumber").ToString(), RootObjectTypes.WorkorderPreventiveMaintenance);
					newItem.mContract = new GridNameValueCellItem(dr.GetGuid(@"aContractID"), dr.GetString(@"aContractName"), RootObjectTypes.Contract);
					newItem.mContractExpires = DBUtil.ToLocal(dr.GetSmartDate(@"aContractExpires"));
					newItem.mClient = new GridNameValueCellItem(dr.GetGuid(@"aClientID"), dr.GetString(@"aClientName"), RootObjectTypes.Client);
					newItem.mHeadOffice = new GridNameValueCellItem(dr.GetGuid(@"aHeadOfficeID"), dr.GetString(@"aHeadOfficeName"), RootObjectTypes.HeadOffice);
					newItem.mProject = new GridNameValueCellItem(dr.GetGuid(@"aProjectID"), dr.GetString(@"aProjectName"), RootObjectTypes.Project);
					newItem.mRegion = new GridNameValueCellItem(dr.GetGuid(@"aRegionID"), dr.GetString(@"aRegionName"), RootObjectTypes.Region);
					newItem.mStatus = new GridNameValueCellItem(dr.GetGuid(@"aWorkorderStatusID"), dr.GetString(@"aWorkorderStatusName"), RootObjectTypes.WorkorderStatus);
					newItem.mCategory = new GridNameValueCellItem(dr.GetGuid(@"aWorkorderCategoryID"), dr.GetString(@"aWorkorderCategoryName"), RootObjectTypes.WorkorderCategory);
					newItem.mStatusARGB = dr.GetInt32(@"AARGB"); 
					newItem.mInternalReferenceNumber = dr.GetString(@"aInternalReferenceNumber");
					newItem.mCustomerReferenceNumber = dr.GetString(@"aCustomerReferenceNumber");
					newItem.mCustomerContactName = dr.GetString(@"aCustomerContactName");
					newItem.mSummary = dr.GetString(@"aSummary");
					newItem.mServiceDate = DBUtil.ToLocal(dr.GetSmartDate(@"aServiceDate"));
					newItem.mServiceDateRelative = new GridRelativeTimeCellItem(rtfm.Format(MyWorkingDateTime, newItem.mServiceDate));
					newItem.mInvoiceNumber = dr.GetString(@"aInvoiceNumber");
					newItem.mOnsite = dr.GetBoolean(@"aOnsite");
					newItem.mClosed = dr.GetBoolean(@"aClosed");
					newItem.mServiceCompleted = dr.GetBoolean(@"aServiceCompleted");
					newItem.mDispatchZone = new GridNameValueCellItem(dr.GetGuid(@"aDispatchZoneID"), dr.GetString(@"aDispatchZoneName"), RootObjectTypes.DispatchZone);
					newItem.mClientGroup = new GridNameValueCellItem(dr.GetGuid(@"aClientGroupID"), dr.GetString(@"aClientGroupName"), RootObjectTypes.ClientGroup);
					newItem.mCloseByDate = DBUtil.ToLocal(dr.GetSmartDate(@"aCloseByDate"));
					newItem.mWorkorderItemID = dr.GetGuid(@"aWorkorderItemID");
					newItem.mWorkorderItemSummary = dr.GetString(@"aWORKORDERITEMSUMMARY");
					newItem.mWorkorderItemType = new GridNameValueCellItem(dr.GetGuid(@"aTypeID"), dr.GetString(@"aTypeName"), RootObjectTypes.WorkorderItemType);
					newItem.mRequestDate = DBUtil.ToLocal(dr.GetSmartDate(@"aRequestDate"));
					newItem.mPriority = new GridNameValueCellItem(dr.GetGuid(@"aPriorityID"), dr.GetString(@"aPriorityName"), RootObjectTypes.Priority);
					newItem.mWorkorderItemStatus = new GridNameValueCellItem(dr.GetGuid(@"aWorkorderItemStatusID"), dr.GetString(@"aWorkorderItemStatusName"), RootObjectTypes.WorkorderStatus);
					newItem.mWorkorderItemStatusARGB = dr.GetInt32(@"aWIARGB"); 
					newItem.mSerial = new GridNameValueCellItem(dr.GetGuid(@"aUnitID"), Unit.UnitNameFormatter(dr.GetString(@"aModelNumber"), dr.GetString(@"aUnitModelName"), dr.GetString(@"aUnitVendorName"), dr.GetString(@"aSerial"), dr.GetString(@"AUNITDESCRIPTION"), AyaBizUtils.GlobalSettings.DefaultUnitNameDisplayFormat), RootObjectTypes.Unit);
					newItem.mUnitModel = new GridNameValueCellItem(dr.GetGuid(@"aUnitModelID"), AyaBizUtils.SS("", dr.GetString(@"aUnitModelName"), " ") + dr.GetString(@"aModelNumber"), RootObjectTypes.UnitModel);
					newItem.mWorkorderItemUnitServiceType = new GridNameValueCellItem(dr.GetGuid(@"aWorkorderItemUnitServiceTypeID"), dr.GetString(@"aWIUnitServiceTypeName"), RootObjectTypes.UnitServiceType);
					newItem.mVendorSentTo = new GridNameValueCellItem(dr.GetGuid(@"aVendorSentToID"), dr.GetString(@"aVendorSentToName"), RootObjectTypes.Vendor);
					newItem.mVendorSentVia = new GridNameValueCellItem(dr.GetGuid(@"aVendorSentViaID"), dr.GetString(@"aVendorSentViaName"), RootObjectTypes.Vendor);
					newItem.mSenderUser = InUserList[dr.GetGuid(@"aSenderUserID")];
					newItem.mRMANumber = dr.GetString(@"aRMANumber");
					newItem.mTrackingNumber = dr.GetString(@"aTrackingNumber");
					newItem.mRepairCost = dr.GetDecimal(@"aRepairCost");
					newItem.mRepairPrice = dr.GetDecimal(@"aRepairPrice");
					newItem.mShippingCost = dr.GetDecimal(@"aShippingCost");
					newItem.mShippingPrice = dr.GetDecimal(@"aShippingPrice");
					newItem.mDateSent = DBUtil.ToLocal(dr.GetSmartDate(@"aDateSent"));
					newItem.mDateETA = DBUtil.ToLocal(dr.GetSmartDate(@"aDateETA"));
					newItem.mDateReturned = DBUtil.ToLocal(dr.GetSmartDate(@"aDateReturned"));
					newItem.mWarrantyService = dr.GetBoolean(@"aWarrantyService");
					newItem.mTechNotes = dr.GetString(@"aTechNotes");
					newItem.mWorkorderItemLaborID = dr.GetGuid(@"aWorkorderItemLaborID");
					Guid aLUserID = dr.GetGuid(@"aWILUserID");
					newItem.mLaborUser = new GridNameValueCellItem(aLUserID, InUserList[aLUserID], RootObjectTypes.User);
					newItem.mServiceRateQuantity = dr.GetDecimal(@"aServiceRateQuantity");
					Guid RateID = dr.GetGuid(@"aWILRateID");
					
					if (RateID != Guid.Empty)
					{//HAS A RATE
						RatePickList.RatePickListInfo RateToLoad = InRateList[RateID];
						newItem.mLaborServiceRate = RateToLoad.Name;
						newItem.mLaborRateCharge = RateToLoad.Charge;
						//Since WOT Short-circuiting is used i have to construct the servicetypeunit here as well as in property get
						if (newItem.mServiceRateQuantity == 1)
						{
							newItem.mLaborRateUnit = RateToLoad.UnitNameSingle;
						}
						else
						{
							newItem.mLaborRateUnit = RateToLoad.UnitNamePlural;
						}
					}
					else
					{//does not have rate
						newItem.mLaborServiceRate = @"";
						newItem.mLaborRateCharge = 0;
						newItem.mLaborRateUnit = @"";
					}
					
					newItem.mLaborServiceRateAccountNumber = dr.GetString(@"aWILRateAccount");
					Guid TaxID = dr.GetGuid(@"aWILTaxRateSaleID");
					
					if (TaxID != Guid.Empty)
					{//HAS A TAX
						TaxCodeList.TaxCodeListInfo TaxToLoad = InTaxRateList[TaxID];
						newItem.mLaborTaxRateSale = TaxToLoad.Name;
						newItem.mLaborTaxA = TaxToLoad.TaxA;
						newItem.mLaborTaxB = TaxToLoad.TaxB;
						newItem.mLaborTaxAExempt = TaxToLoad.TaxAExempt;
						newItem.mLaborTaxBExempt = TaxToLoad.TaxBExempt;
						newItem.mLaborTaxOnTax = TaxToLoad.TaxOnTax;
					}
					else
					{//HAS NO TAX
						newItem.mLaborTaxRateSale = @"";
						newItem.mLaborTaxA = 0;
						newItem.mLaborTaxB = 0;
						newItem.mLaborTaxAExempt = true;
						newItem.mLaborTaxBExempt = true;
						newItem.mLaborTaxOnTax = false;
					}
					
					newItem.mServiceStartDate = DBUtil.ToLocal(dr.GetSmartDate(@"aServiceStartDate"));
					newItem.mServiceStopDate = DBUtil.ToLocal(dr.GetSmartDate(@"aServiceStopDate"));
					newItem.mNoChargeQuantity = dr.GetDecimal(@"aNoChargeQuantity");
					newItem.mServiceDetails = dr.GetString(@"aServiceDetails");
					newItem.mLaborBanked = (!(dr.GetGuid(@"aServiceBankID") == Guid.Empty));
					newItem.mServiceBankDate = DBUtil.ToLocal(dr.GetSmartDate(@"aEffectiveDate"));
					newItem.mNet = Decimal.Round((newItem.mServiceRateQuantity * newItem.mLaborRateCharge), 2, MidpointRounding.AwayFromZero);
					newItem.mTaxAValue = Decimal.Round((newItem.mNet * newItem.mLaborTaxA), 2, MidpointRounding.AwayFromZero);
					if (newItem.mLaborTaxOnTax)
					{
						newItem.mTaxBValue = Decimal.Round(((newItem.mNet + newItem.mTaxAValue) * newItem.mLaborTaxB), 2, MidpointRounding.AwayFromZero);
					}
					else
					{
						newItem.mTaxBValue = Decimal.Round((newItem.mNet * newItem.mLaborTaxB), 2, MidpointRounding.AwayFromZero);
					}
					
					newItem.mLineTotal = Decimal.Round((newItem.mNet + newItem.mTaxBValue + newItem.mTaxAValue), 2, MidpointRounding.AwayFromZero);
					InnerList.Add(newItem);
				}
			}
		}
		#endregion
		#region SQL
		
		/*
		*	if it's a report then call it without maxrecs or IDlist params
		*/
		private static string SELECTCOLUMNSLIST = "SELECT ~MAXRECS~ " +
		"aWorkorderService.aServiceNumber AS aWorkorderNumber,  " +
		"aContract.aName AS aContractName, ACLIENT.aContractExpires, ACLIENT.aContractID,  " +
		"ACLIENT.aName AS aClientName, ACLIENT.aID AS aClientID, aClient.aHeadOfficeID, aHeadOffice.aName as aHeadOfficeName, " +
		"aWorkorder.aInternalReferenceNumber,  " +
		"aWorkorder.aCustomerReferenceNumber,  " +
		"aProject.aName AS aProjectName, aProject.aID AS aProjectID, aRegion.aName AS aRegionName,  " +
		"aRegion.aID AS aRegionID, aWorkorderStatus.aName AS aWorkorderStatusName, " +
		"aWorkorderStatus.aID AS aWorkorderStatusID, aWorkorderStatus.AARGB, " +
		"aWorkorderService.aServiceDate,  " +
		"aWorkorderService.aInvoiceNumber, " +
		"aWorkorder.aOnsite,  aWorkorder.aClosed, aWorkorder.aServiceCompleted,  " +
		"aWorkorder.aCustomerContactName,  " +
		"aWorkorder.aSummary, aWorkorderCategory.aName AS aWorkorderCategoryName, " +
		"aWorkorderCategory.aID AS aWorkorderCategoryID, aWorkorder.aFromPMID,  " +
		"aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber,  " +
		"aWorkorder.aFromQuoteID,  aWorkorderQuote.aQuoteNumber,  aWorkorderService.aCloseByDate, " +
		"ACLIENT.aDispatchZoneID,  aDispatchZone.aName AS aDispatchZoneName,  " +
		"ACLIENT.aClientGroupID, aClientGroup.aName AS aClientGroupName, " +
		"AWORKORDERITEM.aSummary AS aWORKORDERITEMSUMMARY, AWORKORDERITEM.aTypeID,  " +
		"aWorkorderItemType.aName AS aTypeName, AWORKORDERITEM.aRequestDate, " +
		"aPriority.aName AS aPriorityName, " +
		"AWORKORDERITEM.aPriorityID,  AWORKORDERITEM.aWorkorderStatusID AS aWorkorderItemStatusID, " +
		"aWorkorderItemStatus.aName AS aWorkorderItemStatusName, aWorkorderItemStatus.aargb AS aWIARGB, " +
		"AWORKORDERITEM.aUnitID,  aUnitModel.aName AS aUnitModelName, " +
		"aUnitModel.aModelNumber,  aUnitModelVendor.aName AS aUnitVendorName, " +
		"aUnit.aSerial, AUNIT.ADESCRIPTION AS AUNITDESCRIPTION, " +
		"aUnit.aUnitModelID, AWORKORDERITEM.aWorkorderItemUnitServiceTypeID,  " +
		"aUnitServiceType.aName AS aWIUnitServiceTypeName, aWorkorderItemOutsideService.aVendorSentToID, " +
		"aVendorSentToTable.aName AS aVendorSentToName, aWorkorderItemOutsideService.aVendorSentViaID,  " +
		"aVendorSentViaTable.aName AS aVendorSentViaName, aWorkorderItemOutsideService.aRMANumber,  " +
		"aWorkorderItemOutsideService.aTrackingNumber,  aWorkorderItemOutsideService.aRepairCost,  " +
		"aWorkorderItemOutsideService.aRepairPrice,  aWorkorderItemOutsideService.aShippingCost,  " +
		"aWorkorderItemOutsideService.aShippingPrice,  aWorkorderItemOutsideService.aDateSent,  " +
		"aWorkorderItemOutsideService.aDateETA,  aWorkorderItemOutsideService.aDateReturned,  " +
		"aWorkorderItemOutsideService.aSenderUserID,  AWORKORDERITEM.aTechNotes, AWORKORDERITEM.aWarrantyService,  " +
		"aWorkorderItemLabor.aUserID AS aWILUserID, aWorkorderItemLabor.aServiceRateID " +
		"AS aWILRateID, aWorkorderItemLabor.aTaxRateSaleID AS aWILTaxRateSaleID, aWorkorderItemLabor.aServiceStartDate,  " +
		"aWorkorderItemLabor.aServiceStopDate,  aWorkorderItemLabor.aServiceRateQuantity,  " +
		"aWorkorderItemLabor.aNoChargeQuantity,  aWorkorderItemLabor.aServiceDetails,  aWorkorderItemLabor.aServiceBankID,  ASERVICEBANK.AEFFECTIVEDATE,  " +
		"aWorkorder.aID AS aWorkorderID, " +
		"AWORKORDERITEM.aID AS aWorkorderItemID, aWorkorderItemLabor.aID AS aWorkorderItemLaborID, aUser.aLastName,  " +
		"aRate.aName AS aWILRateName, aRate.AACCOUNTNUMBER AS aWILRateAccount, aTaxCode.aName AS aWILTaxCodeName ";
		
		
		
		
		
		/// <summary>
		/// From ready for ~WHERE~ & column sorting Append opertions 
		/// </summary>
		private static string SELECTFROMWHERELIST = "FROM  AWORKORDER " +
		"LEFT OUTER JOIN AWORKORDERITEM ON (AWORKORDER.AID=AWORKORDERITEM.AWORKORDERID) " +
		"LEFT OUTER JOIN AWORKORDERITEMOUTSIDESERVICE ON " +
		"(AWORKORDERITEM.AID=AWORKORDERITEMOUTSIDESERVICE.AWORKORDERITEMID)  " +
		"LEFT OUTER JOIN AWORKORDERSTATUS aWorkorderItemStatus ON (AWORKORDERITEM.AWORKORDERSTATUSID=aWorkorderItemStatus.AID)  " +
		"LEFT OUTER JOIN AVENDOR aVendorSentToTable ON (AWORKORDERITEMOUTSIDESERVICE.AVENDORSENTTOID=aVendorSentToTable.AID)  " +
		"LEFT OUTER JOIN AVENDOR aVendorSentViaTable ON (AWORKORDERITEMOUTSIDESERVICE.AVENDORSENTVIAID=aVendorSentViaTable.AID)  " +
		"LEFT OUTER JOIN APRIORITY ON (AWORKORDERITEM.APRIORITYID=APRIORITY.AID)  " +
		"LEFT OUTER JOIN AUNITSERVICETYPE ON (AWORKORDERITEM.AWORKORDERITEMUNITSERVICETYPEID=AUNITSERVICETYPE.AID)  " +
		"LEFT OUTER JOIN AWORKORDERITEMTYPE ON (AWORKORDERITEM.ATYPEID=AWORKORDERITEMTYPE.AID)  " +
		"LEFT OUTER  JOIN AUNIT ON (AUNIT.AID=AWORKORDERITEM.AUNITID)  " +
		"LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID=AUNITMODEL.AID)  " +
		"LEFT OUTER JOIN AVENDOR aUnitModelVendor ON (AUNITMODEL.AVENDORID=aUnitModelVendor.AID)  " +
		"LEFT OUTER JOIN AWORKORDERQUOTE ON (AWORKORDER.AFROMQUOTEID=AWORKORDERQUOTE.AID)  " +
		"LEFT OUTER JOIN AWORKORDERPREVENTIVEMAINTENANCE ON (AWORKORDER.AFROMPMID=AWORKORDERPREVENTIVEMAINTENANCE.AID)  " +
		"LEFT OUTER JOIN AWORKORDERCATEGORY ON (AWORKORDER.AWORKORDERCATEGORYID=AWORKORDERCATEGORY.AID)  " +
		"LEFT OUTER JOIN APROJECT ON (AWORKORDER.APROJECTID=APROJECT.AID) " +
		"LEFT OUTER JOIN AWORKORDERSERVICE ON (AWORKORDER.AID=AWORKORDERSERVICE.AWORKORDERID)  " +
		"LEFT OUTER JOIN AWORKORDERSTATUS ON (AWORKORDERSERVICE.AWORKORDERSTATUSID=AWORKORDERSTATUS.AID)  " +
		"LEFT OUTER JOIN ACLIENT ON (AWORKORDER.ACLIENTID=ACLIENT.AID)  " +
		"LEFT OUTER JOIN AREGION ON (ACLIENT.AREGIONID=AREGION.AID)  " +
		"LEFT OUTER JOIN ADISPATCHZONE ON (ACLIENT.ADISPATCHZONEID=ADISPATCHZONE.AID)  " +
		"LEFT OUTER JOIN ACLIENTGROUP ON (ACLIENT.ACLIENTGROUPID=ACLIENTGROUP.AID)  " +
		"LEFT OUTER JOIN AWORKORDERITEMLABOR ON (AWORKORDERITEM.AID=AWORKORDERITEMLABOR.AWORKORDERITEMID)  " +
		"LEFT OUTER JOIN AUSER ON (AWORKORDERITEMLABOR.AUSERID=AUSER.AID)  " +
		"LEFT OUTER JOIN ATAXCODE ON (AWORKORDERITEMLABOR.ATAXRATESALEID=ATAXCODE.AID)  " +
		"LEFT OUTER JOIN ARATE ON (AWORKORDERITEMLABOR.ASERVICERATEID=ARATE.AID)  " +
		"LEFT OUTER JOIN ARATEUNITCHARGEDESCRIPTION ON (ARATE.ARATEUNITCHARGEDESCRIPTIONID=ARATEUNITCHARGEDESCRIPTION.AID)  " +
		"LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID=AHEADOFFICE.AID) " +
		"LEFT OUTER JOIN ASERVICEBANK ON (AWORKORDERITEMLABOR.ASERVICEBANKID = ASERVICEBANK.AID) " +
		"LEFT OUTER JOIN aContract ON ACLIENT.aContractID = aContract.aID " +
		"WHERE (aWorkorder.aWorkorderType = 1) AND (aWorkorderItemLabor.aID IS NOT NULL) ";
		
		
		
		
		/// <summary>
		/// Build prepared SQL statement
		/// </summary>
		/// <returns>Prepared SQL command</returns>
		private static DBCommandWrapper getWOT(Criteria crit)
		{
			string s;
			// determine if this is a retrieve list or an actual list 
			if (crit.MaxRecords > 0)
			{
				s = SELECTCOLUMNSLIST.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
			}
			else
			{
				s = SELECTCOLUMNSLIST.Replace("~MAXRECS~", "");
			}
			
			string SortOrder = " aWorkorder.aID";
			
			DBCommandWrapper dbCommandWrapper;
			if (crit.IDList != null)
			{
				StringBuilder idl = new StringBuilder();
				idl.Append(" AND (aWorkorderItemLabor.aID in (");
				foreach (Guid idg in crit.IDList)
				{
					idl.Append(@"'");
					idl.Append("{");
					idl.Append(idg.ToString().ToUpperInvariant());
					idl.Append("}");
					idl.Append(@"',");
				}
				idl.Length = idl.Length - 1;
				idl.Append(")) ");
				dbCommandWrapper = DBUtil.DB.GetSqlStringCommandWrapper(s + SELECTFROMWHERELIST + idl.ToString() + @" ORDER BY " + SortOrder);
			}
			else
			{
				dbCommandWrapper = DBUtil.DB.GetSqlStringCommandWrapper(
				DBUtil.AddRegionFilter(s + SELECTFROMWHERELIST + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, false) + @" " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML)));
			}
			return dbCommandWrapper; 
		}
		/// <summary>
		/// Criteria for type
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
		#endregion
	}
}
