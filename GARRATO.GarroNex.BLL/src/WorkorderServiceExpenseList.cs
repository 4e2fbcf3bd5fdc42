/*
 * Loads a read-only grid list with one row per workorder item misc expense, joining each expense
 * to its workorder, service, client, item, unit and outside-service data. The public factories
 * either return an empty list at once or pass a Criteria to DataPortal.Fetch, which runs
 * DataPortal_Fetch on a new instance. DataPortal_Fetch builds one large SQL query and filters it
 * either by an explicit list of expense IDs or by grid criteria XML with the region filter. It
 * then copies each row into a WorkorderServiceExpenseListInfo struct, working out the tax amounts
 * and line total per row. The static properties give the grid its record type, ID field names,
 * report keys and base object type.
 */
using System;
using System.Collections.Generic;
using System.Text;
using CSLA;
using CSLA.Data;
using GARRATO.GarroNex.DAL;
using GARRATO.Data;
namespace GARRATO.GarroNex.BLL
{
	[Serializable()]
	public class WorkorderServiceExpenseList : CSLA.ReadOnlyCollectionBase
	{
		/// <summary>
		/// Protected, so callers obtain lists only through the static factories. The relative time
		/// formatter for the current user's language is stored here because DataPortal_Fetch uses
		/// it to build each row's relative service date text.
		/// </summary>
		protected WorkorderServiceExpenseList()
		{
			rtfm = RelativeTimeFormatter.GetItem(User.CurrentUserLanguage);
		}
		//*** expose items as typed list ***
		/// <summary>
		/// Overloaded Typed Item List
		/// </summary>
		public WorkorderServiceExpenseListInfo this[int Item]
		{
			// Casts the boxed struct back out of InnerList, so the caller gets a copy and changing
			// it does not change the stored row. An index outside the list throws rather than
			// returning a default.
			get
			{
				return (WorkorderServiceExpenseListInfo)InnerList[Item];
			}
		}
		/// <summary>
		/// Return item by key
		/// </summary>
		public string this[Guid ItemID]
		{
			get
			{
				// Matches on the workorder ID, not the expense ID. Several expenses on one
				// workorder give several matching rows, and the display text of the first one
				// found is returned.
				foreach (WorkorderServiceExpenseListInfo o in InnerList)
					if (o.mWorkorder.Value == ItemID)
						return o.mWorkorder.Display;
				// When no row has that workorder ID, a readable placeholder is returned instead of
				// throwing, for example "Missing: " followed by the Guid text.
				return "Missing: " + ItemID.ToString();
			}
		}
		/// <summary>
		/// true if this structure exists in the list
		/// </summary>
		/// <param name="obj"></param>
		/// <returns></returns>
		public bool Contains(WorkorderServiceExpenseListInfo obj)
		{
			// A linear scan that relies on the struct's Equals, which compares only the expense
			// ID. Two rows with the same expense ID count as the same item even when their other
			// fields differ.
			foreach (WorkorderServiceExpenseListInfo o in InnerList)
				if (o.Equals(obj))
					return true;
			return false;
		}
		#region Factory Methods
		/// <summary>
		/// Get a non sortable non pagable forward only datareader grid list of workorders
		/// </summary>
		/// <param name="Filter">filter to append to the sql where clause, leave blank if not needed</param>		
		/// <param name="IDList">List of ID for workorder(s) to include in the list all others will be excluded, pass empty list to create an empty list, leave null if not needed</param>
		/// <param name="MaxRecords">Limit amount of records, -1 for no limit</param>
		/// <returns>WorkorderServiceList</returns>
		internal static WorkorderServiceExpenseList Get(string Filter, int MaxRecords, System.Collections.Generic.List<Guid> IDList)
		{
			// An empty, non-null ID list means "include nothing", so an empty list is returned
			// without touching the database. A null list means no ID filter, and the Filter string
			// is then used as grid criteria XML.
			if (IDList != null && IDList.Count == 0)
				return new WorkorderServiceExpenseList();
			// Filter is stored as the criteria XML. DataPortal_Fetch uses it only when IDList is
			// null, because a non-null list takes the ID branch and ignores the XML.
			return (WorkorderServiceExpenseList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
		}

		/// <summary>
		/// Get a sortable pagable forward only datareader grid list of workorders 
		/// </summary>
		/// <param name="xmlCriteria">should be in the form provided by the grid component</param>
		/// <returns></returns>
		public static WorkorderServiceExpenseList GetList(string xmlCriteria)
		{
			// A null ID list sends the fetch down the grid-criteria branch, which applies the XML
			// filter, its sort order and the region filter. Passing -1 removes the TOP clause, so
			// every matching row is returned.
			return (WorkorderServiceExpenseList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
		}

		/// <summary>
		/// Get a list containing only the single expense specified
		/// </summary>
		/// <param name="WorkorderItemMiscExpenseID"></param>
		/// <returns></returns>
		public static WorkorderServiceExpenseList GetListForSingleItem(Guid WorkorderItemMiscExpenseID)
		{
			// Wraps the single ID in a one-item list so the ID-list fetch path handles it. The
			// result has one row, or none if no expense has that ID under the query's filters.
			List<Guid> l = new List<Guid>();
			l.Add(WorkorderItemMiscExpenseID);
			return GetListFromIDList(l);
		}

		/// <summary>
		/// Get a list containing only the expenses specified, empty list returns an empty list
		/// </summary>
		/// <param name="IDList"></param>
		/// <returns></returns>
		public static WorkorderServiceExpenseList GetListFromIDList(List<Guid> IDList)
		{
			// IDList must not be null because Count is read directly. An empty list returns at
			// once, which also keeps DataPortal_Fetch from building an empty IN clause.
			if (IDList.Count == 0)
				return new WorkorderServiceExpenseList();
			// The criteria XML is blank because the ID branch of DataPortal_Fetch never reads it.
			// MaxRecords of -1 means no TOP limit.
			return (WorkorderServiceExpenseList)DataPortal.Fetch(new Criteria("", IDList, -1));
		}
		#region GetEmptyList
		/// <summary>
		/// Get an empty list if it's ever required
		/// </summary>
		/// <returns>WorkorderServiceList</returns>
		public static WorkorderServiceExpenseList GetEmptyList()
		{
			// Uses the protected constructor directly, so no fetch or query runs, but the relative
			// time formatter is still loaded.
			return new WorkorderServiceExpenseList();
		}
		#endregion //GetEmptyList
		#endregion //Factory Methods
		#region "Structure def"
		/// <summary>
		/// One grid row. Each public property returns an internal field that DataPortal_Fetch fills
		/// in. The Display attributes give each column's display type, and the SqlColumnName
		/// attributes name the SQL columns tied to that column.
		/// </summary>
		[Serializable()]
		public struct WorkorderServiceExpenseListInfo
		{
			/// <summary>
			/// Hidden column holding the workorder's own ID, which is separate from the expense ID
			/// used as the list's IDField.
			/// </summary>
			[Display(DisplayType.Hidden)]
			public Guid LT_Workorder_Label_ID { get { return mWorkorderID; } }
			internal Guid mWorkorderID;
			/// <summary>
			/// Shows the service number as text while keeping the workorder ID as its value.
			/// CompareAs StringToInt32 goes with the display text being a number written as a
			/// string.
			/// </summary>
			[SqlColumnName("aWorkorderService.aServiceNumber", "aWorkorder.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Workorder, CompareAs = CompareType.StringToInt32)]
			public GridNameValueCellItem LT_O_Workorder { get { return mWorkorder; } }
			internal GridNameValueCellItem mWorkorder;
			/// <summary>
			/// Display text is blank when the workorder did not come from a quote, because
			/// DataPortal_Fetch turns a zero quote number into an empty string.
			/// </summary>
			[SqlColumnName("aWorkorderQuote.aQuoteNumber", "aWorkorder.aFromQuoteID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderQuote, CompareAs = CompareType.StringToInt32)]
			public GridNameValueCellItem LT_Workorder_Label_FromQuoteID { get { return mFromQuoteID; } }
			internal GridNameValueCellItem mFromQuoteID;
			[SqlColumnName("aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber", "aWorkorder.aFromPMID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderPreventiveMaintenance, CompareAs = CompareType.StringToInt32)]
			public GridNameValueCellItem LT_Workorder_Label_FromPMID { get { return mFromPMID; } }
			internal GridNameValueCellItem mFromPMID;
			[SqlColumnName("aClient.aName", "aClient.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Client)]
			public GridNameValueCellItem LT_O_Client { get { return mClient; } }
			internal GridNameValueCellItem mClient;
			[SqlColumnName("aHeadOffice.aName", "aClient.aHeadOfficeID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.HeadOffice)]
			public GridNameValueCellItem LT_O_HeadOffice { get { return mHeadOffice; } }
			internal GridNameValueCellItem mHeadOffice;
			[SqlColumnName("aProject.aName", "aProject.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Project)]
			public GridNameValueCellItem LT_O_Project { get { return mProject; } }
			internal GridNameValueCellItem mProject;
			[SqlColumnName("aRegion.aName", "aRegion.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region)]
			public GridNameValueCellItem LT_O_Region { get { return mRegion; } }
			internal GridNameValueCellItem mRegion;
			/// <summary>
			/// ColorField names the hidden property LT_WorkorderStatus_Label_ARGB, which returns
			/// the status colour read from the AARGB column. Renaming that property would break the
			/// link, because it is referred to by a string.
			/// </summary>
			[SqlColumnName("aWorkorderStatus.aName", "aWorkorderService.aWorkorderStatusID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderStatus, Color = true, ColorField = "LT_WorkorderStatus_Label_ARGB")]
			public GridNameValueCellItem LT_O_WorkorderStatus { get { return mStatus; } }
			internal GridNameValueCellItem mStatus;
			[Display(DisplayType.Hidden)]
			public int LT_WorkorderStatus_Label_ARGB { get { return mStatusARGB; } }
			internal Int32 mStatusARGB;
			[SqlColumnName("aWorkorderCategory.aName", "aWorkorderCategory.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderCategory)]
			public GridNameValueCellItem LT_O_WorkorderCategory { get { return mCategory; } }
			internal GridNameValueCellItem mCategory;
			[Display(DisplayType.Text)]
			public string LT_Workorder_Label_InternalReferenceNumber { get { return mInternalReferenceNumber; } }
			internal string mInternalReferenceNumber;
			[Display(DisplayType.Text)]
			public string LT_Workorder_Label_CustomerReferenceNumber { get { return mCustomerReferenceNumber; } }
			internal string mCustomerReferenceNumber;
			[Display(DisplayType.Text)]
			public string LT_Workorder_Label_CustomerContactName { get { return mCustomerContactName; } }
			internal string mCustomerContactName;
			[Display(DisplayType.Text)]
			public string LT_Workorder_Label_Summary { get { return mSummary; } }
			internal string mSummary;
			/// <summary>
			/// Holds text that DataPortal_Fetch builds by comparing the service date with the
			/// current working date. The absolute date is exposed separately as
			/// LT_WorkorderService_Label_ServiceDate.
			/// </summary>
			[SqlColumnName("grid")]
			[Display(DisplayType.Text)]
			public GridRelativeTimeCellItem LT_WorkorderService_Label_ServiceDateRelative { get { return mServiceDateRelative; } }
			/// <summary>
			/// The raw service date. The property below returns its DBValue as an object rather
			/// than the SmartDate itself.
			/// </summary>
			internal SmartDate mServiceDate;
			[Display(DisplayType.DateTime)]
			public object LT_WorkorderService_Label_ServiceDate
			{
				get
				{
					return mServiceDate.DBValue;
				}
			}

			internal GridRelativeTimeCellItem mServiceDateRelative;
			[Display(DisplayType.Text)]
			public string LT_WorkorderService_Label_InvoiceNumber { get { return mInvoiceNumber; } }
			internal string mInvoiceNumber;
			[Display(DisplayType.TrueFalse)]
			public bool LT_Workorder_Label_Onsite { get { return mOnsite; } }
			internal bool mOnsite;
			[Display(DisplayType.TrueFalse)]
			public bool LT_Workorder_Label_ServiceCompleted { get { return mServiceCompleted; } }
			internal bool mServiceCompleted;
			[Display(DisplayType.TrueFalse)]
			public bool LT_Workorder_Label_Closed { get { return mClosed; } }
			internal bool mClosed;
			[SqlColumnName("aClientGroup.aName", "aClientGroup.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.ClientGroup)]
			public GridNameValueCellItem LT_O_ClientGroup { get { return mClientGroup; } }
			internal GridNameValueCellItem mClientGroup;
			[SqlColumnName("aDispatchZone.aName", "aDispatchZone.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.DispatchZone)]
			public GridNameValueCellItem LT_O_DispatchZone { get { return mDispatchZone; } }
			internal GridNameValueCellItem mDispatchZone;
			[Display(DisplayType.DateTime)]
			public object LT_WorkorderService_Label_CloseByDate
			{
				get
				{
					return mCloseByDate.DBValue;
				}
			}
			internal SmartDate mCloseByDate;
			[SqlColumnName("aContract.aName", "aClient.aContractID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Contract, ShowInLite = false)]
			public GridNameValueCellItem LT_O_Contract { get { return mContract; } }
			internal GridNameValueCellItem mContract;
			[SqlColumnName("aClient.aContractExpires")]
			[Display(DisplayType.DateTime, ShowInLite = false)]
			public object LT_Client_Label_ContractExpires
			{
				get
				{
					return mContractExpires.DBValue;
				}
			}
			internal SmartDate mContractExpires;
			[Display(DisplayType.Hidden)]
			public Guid LT_WorkorderItem_Label_ID { get { return mWorkorderItemID; } }
			internal Guid mWorkorderItemID;
			[Display(DisplayType.Text)]
			public string LT_WorkorderItem_Label_Summary { get { return mWorkorderItemSummary; } }
			internal string mWorkorderItemSummary;
			[SqlColumnName("aWorkorderItemType.aName", "aWorkorderItem.aTypeID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderItemType)]
			public GridNameValueCellItem LT_WorkorderItem_Label_TypeID { get { return mWorkorderItemType; } }
			internal GridNameValueCellItem mWorkorderItemType;
			[Display(DisplayType.DateTime)]
			public object LT_WorkorderItem_Label_RequestDate
			{
				get
				{
					return mRequestDate.DBValue;
				}
			}
			internal SmartDate mRequestDate;
			[SqlColumnName("aPriority.aName", "aWorkorderItem.aPriorityID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Priority)]
			public GridNameValueCellItem LT_WorkorderItem_Label_PriorityID { get { return mPriority; } }
			internal GridNameValueCellItem mPriority;
			/// <summary>
			/// ColorField must match the name of the hidden WorkorderItemStatusARGB property below,
			/// which returns the item status colour read from the aWIARGB column.
			/// </summary>
			[SqlColumnName("aWorkorderItemStatus.aName", "aWorkorderItem.aWorkorderStatusID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderStatus, Color = true, ColorField = "WorkorderItemStatusARGB")]
			public GridNameValueCellItem LT_WorkorderItem_Label_WorkorderStatusID { get { return mWorkorderItemStatus; } }
			internal GridNameValueCellItem mWorkorderItemStatus;
			[Display(DisplayType.Hidden)]
			public int WorkorderItemStatusARGB { get { return mWorkorderItemStatusARGB; } }
			internal Int32 mWorkorderItemStatusARGB;
			[SqlColumnName("aUnit.aSerial", "aWorkorderItem.aUnitID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Unit)]
			public GridNameValueCellItem LT_Unit_Label_Serial { get { return mSerial; } }
			internal GridNameValueCellItem mSerial;
			[SqlColumnName("aUnitModel.aName", "aUnit.aUnitModelID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitModel)]
			public GridNameValueCellItem LT_O_UnitModel { get { return mUnitModel; } }
			internal GridNameValueCellItem mUnitModel;
			[SqlColumnName("aUnitServiceType.aName", "aWorkorderItem.aWorkorderItemUnitServiceTypeID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitServiceType)]
			public GridNameValueCellItem LT_O_UnitServiceType { get { return mWorkorderItemUnitServiceType; } }
			internal GridNameValueCellItem mWorkorderItemUnitServiceType;
			[SqlColumnName("aVendorSentToTable.aName", "aWorkorderItemOutsideService.aVendorSentToID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor)]
			public GridNameValueCellItem LT_WorkorderItemOutsideService_Label_VendorSentToID { get { return mVendorSentTo; } }
			internal GridNameValueCellItem mVendorSentTo;
			[SqlColumnName("aVendorSentViaTable.aName", "aWorkorderItemOutsideService.aVendorSentViaID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor)]
			public GridNameValueCellItem LT_WorkorderItemOutsideService_Label_VendorSentViaID { get { return mVendorSentVia; } }
			internal GridNameValueCellItem mVendorSentVia;
			[SqlColumnName("grid")]
			[Display(DisplayType.Text)]
			public string LT_WorkorderItemOutsideService_Label_SenderUserID { get { return mSenderUser; } }
			/// <summary>
			/// Holds a user name looked up in the user pick list by aSenderUserID, not the ID
			/// itself.
			/// </summary>
			internal string mSenderUser;
			[Display(DisplayType.Text)]
			public string LT_WorkorderItemOutsideService_Label_RMANumber { get { return mRMANumber; } }
			internal string mRMANumber;
			[Display(DisplayType.Text)]
			public string LT_WorkorderItemOutsideService_Label_TrackingNumber { get { return mTrackingNumber; } }
			internal string mTrackingNumber;
			[Display(DisplayType.Currency)]
			public decimal LT_WorkorderItemOutsideService_Label_RepairCost { get { return mRepairCost; } }
			internal decimal mRepairCost;
			[Display(DisplayType.Currency)]
			public decimal LT_WorkorderItemOutsideService_Label_RepairPrice { get { return mRepairPrice; } }
			internal decimal mRepairPrice;
			[Display(DisplayType.Currency)]
			public decimal LT_WorkorderItemOutsideService_Label_ShippingCost { get { return mShippingCost; } }
			internal decimal mShippingCost;
			[Display(DisplayType.Currency)]
			public decimal LT_WorkorderItemOutsideService_Label_ShippingPrice { get { return mShippingPrice; } }
			internal decimal mShippingPrice;
			[Display(DisplayType.DateTime)]
			public object LT_WorkorderItemOutsideService_Label_DateSent
			{
				get
				{
					return mDateSent.DBValue;
				}
			}
			internal SmartDate mDateSent;
			[Display(DisplayType.DateTime)]
			public object LT_WorkorderItemOutsideService_Label_DateETA
			{
				get
				{
					return mDateETA.DBValue;
				}
			}
			internal SmartDate mDateETA;
			[Display(DisplayType.DateTime)]
			public object LT_WorkorderItemOutsideService_Label_DateReturned
			{
				get
				{
					return mDateReturned.DBValue;
				}
			}
			internal SmartDate mDateReturned;
			[Display(DisplayType.TrueFalse)]
			public bool LT_WorkorderItem_Label_WarrantyService { get { return mWarrantyService; } }
			internal bool mWarrantyService;
			[SqlColumnName("grid")]
			[Display(DisplayType.Text)]
			public string LT_WorkorderItem_Label_TechNotes { get { return mTechNotes; } }
			internal string mTechNotes;
			[Display(DisplayType.Hidden)]
			public Guid LT_WorkorderItemMiscExpense_Label_ID { get { return mWorkorderItemMiscExpenseID; } }
			internal Guid mWorkorderItemMiscExpenseID;
			[SqlColumnName("aUser.aLastName", "aWorkorderItemMiscExpense.aUserID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.User)]
			public GridNameValueCellItem LT_WorkorderItemMiscExpense_Label_User { get { return mUser; } }
			internal GridNameValueCellItem mUser;
			/// <summary>
			/// Filled from the tax code list, not from the aTaxCode.aName column in the reader. It
			/// is an empty string when the expense has no charge tax code.
			/// </summary>
			[SqlColumnName("aTaxCode.aName")]
			[Display(DisplayType.Text)]
			public string LT_WorkorderItemMiscExpense_Label_ExpenseTaxRateSale { get { return mExpenseTaxRateSale; } }
			internal string mExpenseTaxRateSale;
			/// <summary>
			/// Tax rate copied from the expense's charge tax code, or 0 when the expense has no
			/// charge tax code.
			/// </summary>
			[SqlColumnName("grid")]
			[Display(DisplayType.Percentage)]
			public decimal LT_WorkorderItemMiscExpense_Label_ExpenseTaxA { get { return mExpenseTaxA; } }
			internal decimal mExpenseTaxA;
			[SqlColumnName("grid")]
			[Display(DisplayType.Percentage)]
			public decimal LT_WorkorderItemMiscExpense_Label_ExpenseTaxB { get { return mExpenseTaxB; } }
			internal decimal mExpenseTaxB;
			[SqlColumnName("grid")]
			[Display(DisplayType.TrueFalse)]
			public bool LT_WorkorderItemMiscExpense_Label_ExpenseTaxAExempt { get { return mExpenseTaxAExempt; } }
			/// <summary>
			/// Copied from the tax code. When the expense has no charge tax code, both exempt flags
			/// are true and the tax-on-tax flag is false.
			/// </summary>
			internal bool mExpenseTaxAExempt;
			[SqlColumnName("grid")]
			[Display(DisplayType.TrueFalse)]
			public bool LT_WorkorderItemMiscExpense_Label_ExpenseTaxBExempt { get { return mExpenseTaxBExempt; } }
			internal bool mExpenseTaxBExempt;
			[SqlColumnName("grid")]
			[Display(DisplayType.TrueFalse)]
			public bool LT_WorkorderItemMiscExpense_Label_ExpenseTaxOnTax { get { return mExpenseTaxOnTax; } }
			internal bool mExpenseTaxOnTax;
			[Display(DisplayType.Text)]
			public string LT_WorkorderItemMiscExpense_Label_Name { get { return mName; } }
			internal string mName;
			[Display(DisplayType.Currency)]
			public string LT_WorkorderItemMiscExpense_Label_Description { get { return mExpenseDescription; } }
			internal string mExpenseDescription;
			[Display(DisplayType.Currency)]
			public decimal LT_WorkorderItemMiscExpense_Label_TotalCost { get { return mTotalCost; } }
			internal decimal mTotalCost;
			[Display(DisplayType.Currency)]
			public decimal LT_WorkorderItemMiscExpense_Label_TaxPaid { get { return mTaxPaid; } }
			internal decimal mTaxPaid;
			[Display(DisplayType.Currency)]
			public decimal LT_WorkorderItemMiscExpense_Label_ChargeAmount { get { return mChargeAmount; } }
			internal decimal mChargeAmount;
			[Display(DisplayType.TrueFalse)]
			public bool LT_WorkorderItemMiscExpense_Label_ChargeToClient { get { return mChargeToClient; } }
			internal bool mChargeToClient;
			[Display(DisplayType.TrueFalse)]
			public bool LT_WorkorderItemMiscExpense_Label_ReimburseUser { get { return mReimburseUser; } }
			internal bool mReimburseUser;
			/// <summary>
			/// Tax A amount worked out in DataPortal_Fetch from the rounded charge amount. It is 0
			/// when the expense is not charged to the client.
			/// </summary>
			[SqlColumnName("grid")]
			[Display(DisplayType.Currency)]
			public decimal LT_TaxCode_Label_TaxAValue { get { return mTaxAValue; } }
			internal decimal mTaxAValue;
			[SqlColumnName("grid")]
			[Display(DisplayType.Currency)]
			public decimal LT_TaxCode_Label_TaxBValue { get { return mTaxBValue; } }
			internal decimal mTaxBValue;
			/// <summary>
			/// Charge amount plus both tax amounts, rounded to 2 places. It is 0 when the expense
			/// is not charged to the client.
			/// </summary>
			[SqlColumnName("grid")]
			[Display(DisplayType.Currency)]
			public decimal LT_UI_Label_LineTotal { get { return mLineTotal; } }
			internal decimal mLineTotal;
			/// <summary>
			/// true if both objects are the same
			/// </summary>
			/// <param name="obj"></param>
			/// <returns></returns>
			public bool Equals(WorkorderServiceExpenseListInfo obj)
			{
				// Equality rests only on the expense ID. This is the overload that Contains calls.
				return mWorkorderItemMiscExpenseID.Equals(obj.mWorkorderItemMiscExpenseID);
			}
		}
		#endregion
		#region Misc


		/// <summary>
		/// Set in the constructor and used only in DataPortal_Fetch, to format the relative service
		/// date text for each row.
		/// </summary>
		private RelativeTimeFormatter rtfm;

		/// <summary>
		/// Return a string Report key name
		/// </summary>
		public static string ReportKey
		{
			get
			{
				// Report key matching the class name.
				return "WorkorderServiceExpenseList";
			}
		}
		/// <summary>
		/// Return a string Report key name
		/// </summary>
		public static string DetailedReportKey
		{
			get
			{
				return "";	//back to normal list
			}
		}

	

		/// <summary>
		/// Root object type this list is based on
		/// </summary>
		public static RootObjectTypes BaseObjectType
		{
			get
			{
				// Although each row is an expense, the list reports WorkorderService as its base
				// object type, while IDField points at the expense ID.
				return RootObjectTypes.WorkorderService;
			}
		}

		/// <summary>
		/// Gives callers the row struct's type, so they can read its properties and attributes
		/// without having a list instance.
		/// </summary>
		public static Type ListRecordType
        {
			get
			{
				return typeof(WorkorderServiceExpenseListInfo);
            }
        }

		/// <summary>
		/// Locale list title key
		/// </summary>
		public string LocaleKey
		{
			get
			{
				// Unlike the other key properties, this one is an instance property, so a list
				// object is needed to read the title key.
				return "WorkorderItemMiscExpense.Label.List";
			}
		}
		/// <summary>
		/// Return a string that identifies the id of the object
		/// </summary>
		public static string IDField
		{
			get
			{
				// Must match the name of the struct property that returns the expense ID. It is a
				// plain string, so renaming that property silently breaks this link.
				return "LT_WorkorderItemMiscExpense_Label_ID";
			}
		}

		/// <summary>
		/// Return a string that identifies the id of the object in new windows / views in very rare conditions
		/// </summary>
		public static string IDFieldDetailed
		{
			get
			{
				// Reuses WorkorderServiceList's detailed ID field instead of defining one here.
				return WorkorderServiceList.IDFieldDetailed;
			}
		}
		#endregion

		#region Data Access
		#region Criteria
		/// <summary>
		/// Criteria for selection from database
		/// </summary>
		[Serializable()]
		private class Criteria
		{
			/// <summary>
			/// When null, DataPortal_Fetch filters by CriteriaXML. When not null, it filters only
			/// by these expense IDs, and CriteriaXML and the region filter are not applied.
			/// </summary>
			public System.Collections.Generic.List<Guid> IDList;
			public string CriteriaXML;
			/// <summary>
			/// Values above 0 become a TOP clause. Zero or negative values mean no limit.
			/// </summary>
			public int MaxRecords;
			public Criteria(string _CriteriaXML, System.Collections.Generic.List<Guid> _IDList, int _MaxRecords)
			{
				CriteriaXML = _CriteriaXML;
				IDList = _IDList;
				MaxRecords = _MaxRecords;
            }
        }
		#endregion //Criteria

		#region Data portal routines

		/// <summary>
		/// Called by DataPortal.Fetch with a Criteria. It loads text and lookup caches, builds the
		/// SQL for either the ID branch or the grid branch, reads the rows and adds one struct per
		/// row to InnerList. The order matters: the pick lists must be loaded before the row loop,
		/// because user names and tax rates come from them.
		/// </summary>
		protected override void DataPortal_Fetch(object Criteria)
		{
			//cache all localized text for import/export routines (speed)
			LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemTask.Label.CompletionType.Complete");
			LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemTask.Label.CompletionType.Incomplete");
			LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemTask.Label.CompletionType.NotApplicable");

			//Create lookup caches for speed and get data

			//get localized cache 
			TaxCodeList TCL = TaxCodeList.GetList();
			// The user pick list supplies display names for both the outside-service sender and
			// the expense user, looked up by ID for each row.
			UserPickList UPL = UserPickList.GetList(false);
			RatePickList RPL = RatePickList.GetList(false);
			//-------------------------------------------
			//Setup
			Criteria crit = (Criteria)Criteria;
			// Read once, so every row's relative service date is measured against the same moment.
			DateTime today = DBUtil.CurrentWorkingDateTime;

			#region Get the data
			// Starts as null so the finally block can tell whether a reader was ever opened.
			SafeDataReader dr = null;
			try
			{
				//MAIN

				DBCommandWrapper cmd = null;

				// Every join is a LEFT OUTER JOIN from AWORKORDER, so a missing related record
				// gives null columns instead of dropping the row. The WHERE clause keeps only
				// aWorkorderType 1 rows that have an expense, so each result row is one expense.
				// The ~MAXRECS~ placeholder is replaced below: with MaxRecords 50 the query starts
				// "SELECT TOP 50", and with -1 the placeholder is simply removed.
				string sqlcommand = @"SELECT ~MAXRECS~ aWorkorderService.aServiceNumber AS aWorkorderNumber, 
 aContract.aName AS aContractName, ACLIENT.aContractExpires, ACLIENT.aContractID, 
 ACLIENT.aName AS aClientName, ACLIENT.aID AS aClientID, 
 aClient.aHeadOfficeID, aHeadOffice.aName as aHeadOfficeName,
 aWorkorder.aInternalReferenceNumber, 
 aWorkorder.aCustomerReferenceNumber, 
 aProject.aName AS aProjectName, aProject.aID AS aProjectID,
 aRegion.aName AS aRegionName, 
 aRegion.aID AS aRegionID,
 aWorkorderStatus.aName AS aWorkorderStatusName, 
 aWorkorderStatus.aID AS aWorkorderStatusID,
 aWorkorderStatus.AARGB, 
 aWorkorderService.aServiceDate, 
 aWorkorderService.aInvoiceNumber,
 aWorkorder.aOnsite, 
 aWorkorder.aClosed,
 aWorkorder.aServiceCompleted, 
 aWorkorder.aCustomerContactName, 
 aWorkorder.aSummary,
 aWorkorderCategory.aName AS aWorkorderCategoryName, 
 aWorkorderCategory.aID AS aWorkorderCategoryID, 
 aWorkorder.aFromPMID, 
 aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber, 
 aWorkorder.aFromQuoteID, 
 aWorkorderQuote.aQuoteNumber,
 aWorkorderService.aCloseByDate, 
 ACLIENT.aDispatchZoneID, 
 aDispatchZone.aName AS aDispatchZoneName, 
 ACLIENT.aClientGroupID, aClientGroup.aName AS aClientGroupName, 
 AWORKORDERITEM.aSummary AS aWORKORDERITEMSUMMARY, 
 AWORKORDERITEM.aTypeID, 
 aWorkorderItemType.aName AS aTypeName, 
 AWORKORDERITEM.aRequestDate, 
 aPriority.aName AS aPriorityName, 
 AWORKORDERITEM.aPriorityID, 
 AWORKORDERITEM.aWorkorderStatusID AS aWorkorderItemStatusID, 
 aWorkorderItemStatus.aName AS aWorkorderItemStatusName, 
 aWorkorderItemStatus.aargb AS aWIARGB,
 AWORKORDERITEM.aUnitID, 
 aUnitModel.aName AS aUnitModelName, 
 aUnitModel.aModelNumber, 
 aUnitModelVendor.aName AS aUnitVendorName,
 aUnit.aSerial, 
 AUNIT.ADESCRIPTION AS AUNITDESCRIPTION,
 aUnit.aUnitModelID, 
 AWORKORDERITEM.aWorkorderItemUnitServiceTypeID, 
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
 AWORKORDERITEM.aTechNotes,
 AWORKORDERITEM.aWarrantyService, 
 aWorkorder.aID AS aWorkorderID, 
 AWORKORDERITEM.aID AS aWorkorderItemID, 
 aWorkorderItemMiscExpense.aID AS aWorkorderItemMiscExpenseID,
 aWorkorderItemMiscExpense.aTotalCost, 
 aWorkorderItemMiscExpense.aChargeAmount, 
 aWorkorderItemMiscExpense.aDescription AS aWIEDescription,
 aWorkorderItemMiscExpense.aTaxPaid, 
 aWorkorderItemMiscExpense.aChargeTaxCodeID, 
 aWorkorderItemMiscExpense.aName AS aWIEName, 
 aWorkorderItemMiscExpense.aReimburseUser, 
 aWorkorderItemMiscExpense.aUserID AS aWIEUserID, 
 aWorkorderItemMiscExpense.aChargeToClient, 
 aTaxCode.aName, aUser.aLastName
FROM         AWORKORDER
LEFT OUTER JOIN AWORKORDERITEM ON (AWORKORDER.AID=AWORKORDERITEM.AWORKORDERID)
LEFT OUTER JOIN AWORKORDERITEMOUTSIDESERVICE ON (AWORKORDERITEM.AID=AWORKORDERITEMOUTSIDESERVICE.AWORKORDERITEMID)
LEFT OUTER JOIN AWORKORDERSTATUS aWorkorderItemStatus ON (AWORKORDERITEM.AWORKORDERSTATUSID=aWorkorderItemStatus.AID) 
LEFT OUTER JOIN AVENDOR aVendorSentToTable ON (AWORKORDERITEMOUTSIDESERVICE.AVENDORSENTTOID=aVendorSentToTable.AID)
LEFT OUTER JOIN AVENDOR aVendorSentViaTable ON (AWORKORDERITEMOUTSIDESERVICE.AVENDORSENTVIAID=aVendorSentViaTable.AID)
LEFT OUTER JOIN APRIORITY ON (AWORKORDERITEM.APRIORITYID=APRIORITY.AID)
LEFT OUTER JOIN AUNITSERVICETYPE ON (AWORKORDERITEM.AWORKORDERITEMUNITSERVICETYPEID=AUNITSERVICETYPE.AID)
LEFT OUTER JOIN AWORKORDERITEMTYPE ON (AWORKORDERITEM.ATYPEID=AWORKORDERITEMTYPE.AID)
LEFT OUTER JOIN AUNIT ON (AUNIT.AID=AWORKORDERITEM.AUNITID)
LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID=AUNITMODEL.AID)
LEFT OUTER JOIN AVENDOR aUnitModelVendor ON (AUNITMODEL.AVENDORID=aUnitModelVendor.AID)
LEFT OUTER JOIN AWORKORDERQUOTE ON (AWORKORDER.AFROMQUOTEID=AWORKORDERQUOTE.AID)
LEFT OUTER JOIN AWORKORDERPREVENTIVEMAINTENANCE ON (AWORKORDER.AFROMPMID=AWORKORDERPREVENTIVEMAINTENANCE.AID)
LEFT OUTER JOIN AWORKORDERCATEGORY ON (AWORKORDER.AWORKORDERCATEGORYID=AWORKORDERCATEGORY.AID)
LEFT OUTER JOIN APROJECT ON (AWORKORDER.APROJECTID=APROJECT.AID) 
LEFT OUTER JOIN AWORKORDERSERVICE ON (AWORKORDER.AID=AWORKORDERSERVICE.AWORKORDERID)
LEFT OUTER JOIN AWORKORDERSTATUS ON (AWORKORDERSERVICE.AWORKORDERSTATUSID=AWORKORDERSTATUS.AID)
LEFT OUTER JOIN ACLIENT ON (AWORKORDER.ACLIENTID=ACLIENT.AID)
LEFT OUTER JOIN AREGION ON (ACLIENT.AREGIONID=AREGION.AID)
LEFT OUTER JOIN ADISPATCHZONE ON (ACLIENT.ADISPATCHZONEID=ADISPATCHZONE.AID)
LEFT OUTER JOIN ACLIENTGROUP ON (ACLIENT.ACLIENTGROUPID=ACLIENTGROUP.AID)
LEFT OUTER JOIN AWORKORDERITEMMISCEXPENSE ON (AWORKORDERITEM.AID=AWORKORDERITEMMISCEXPENSE.AWORKORDERITEMID)
LEFT OUTER JOIN AUSER ON (AWORKORDERITEMMISCEXPENSE.AUSERID=AUSER.AID)
LEFT OUTER JOIN ATAXCODE ON (AWORKORDERITEMMISCEXPENSE.ACHARGETAXCODEID=ATAXCODE.AID) 
LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID=AHEADOFFICE.AID)
LEFT OUTER JOIN aContract ON ACLIENT.aContractID = aContract.aID

WHERE (aWorkorder.aWorkorderType = 1) AND (aWorkorderItemMiscExpense.aID IS NOT NULL) ";

				//MAX RECORDS
				if (crit.MaxRecords > 0)
					sqlcommand = sqlcommand.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
				else
					sqlcommand = sqlcommand.Replace("~MAXRECS~", "");


				// This fixed order is used only in the ID-list branch. The grid branch instead
				// adds the grid criteria, the sort columns taken from the criteria XML and the
				// region filter.
				string orderby = " aWorkorder.aID, AWORKORDERITEM.aID ";
				// The ID list replaces the grid criteria entirely. In this branch neither the XML
				// filter nor DBUtil.AddRegionFilter is applied.
				if (crit.IDList != null)
				{
					// Builds an IN clause that is added to the existing WHERE. For two IDs A and
					// B, it becomes " AND (aWorkorderItemMiscExpense.aID in ('{A}','{B}')) ".
					System.Text.StringBuilder sb = new System.Text.StringBuilder();
					sb.Append(" AND (aWorkorderItemMiscExpense.aID in (");

					//build list string for query
					foreach (Guid g in crit.IDList)
					{						
						// Each Guid is written in upper case, inside braces and single quotes, and
						// followed by a comma that is trimmed after the loop.
						sb.Append("'");
						sb.Append("{");
						sb.Append(g.ToString().ToUpperInvariant());
						sb.Append("}");
						sb.Append("',");
					}

					//drop last "," and finish
					sb.Length--;
					// Closes both the IN list and the outer bracket. Trimming the last character
					// only removes a comma when the list has at least one ID, which the factories
					// ensure by returning early on empty lists.
					sb.Append(")) ");

					// The SQL text, the ID clause and the ORDER BY are joined into a single
					// command string with no parameters.
					cmd = DBUtil.DB.GetSqlStringCommandWrapper(sqlcommand + sb.ToString() + " ORDER BY " + orderby);

                }
				else
				{
					//append criteria and order
					cmd = DBUtil.DB.GetSqlStringCommandWrapper(DBUtil.AddRegionFilter(sqlcommand + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, false) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML)));
				}


				//Execute and build object
				dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));
				// Reads forward only and adds one struct per row, so the list keeps the query's
				// order.
				while (dr.Read())
				{
					// A fresh struct for each row. Every field is assigned below, so no values
					// carry over from the previous row.
					WorkorderServiceExpenseListInfo wli = new WorkorderServiceExpenseListInfo();
					wli.mWorkorderID = dr.GetGuid("aWorkorderID");
					// The service number becomes the display text, and the workorder ID becomes
					// the value the grid uses to open the workorder.
					wli.mWorkorder = new GridNameValueCellItem(dr.GetGuid("aWorkorderID"), dr.GetInt32("aWorkorderNumber").ToString(), RootObjectTypes.Workorder);

					// A zero quote number, which SafeDataReader also gives for a null column,
					// becomes an empty string. So a workorder not made from a quote shows a blank
					// cell, while quote 1042 shows "1042". The PM number on the next line is
					// handled the same way.
					wli.mFromQuoteID = new GridNameValueCellItem(dr.GetGuid("aFromQuoteID"), dr.GetInt32("aQuoteNumber") == 0 ? "" : dr.GetInt32("aQuoteNumber").ToString(), RootObjectTypes.WorkorderQuote);
					wli.mFromPMID = new GridNameValueCellItem(dr.GetGuid("aFromPMID"), dr.GetInt32("aPreventiveMaintenanceNumber") == 0 ? "" : dr.GetInt32("aPreventiveMaintenanceNumber").ToString(), RootObjectTypes.WorkorderPreventiveMaintenance);
					wli.mContract = new GridNameValueCellItem(dr.GetGuid("aContractID"), dr.GetString("aContractName"), RootObjectTypes.Contract);

					wli.mContractExpires = DBUtil.ToLocal(dr.GetSmartDate("aContractExpires"));


					wli.mClient = new GridNameValueCellItem(dr.GetGuid("aClientID"), dr.GetString("aClientName"), RootObjectTypes.Client);


					wli.mHeadOffice = new GridNameValueCellItem(dr.GetGuid("aHeadOfficeID"), dr.GetString("aHeadOfficeName"), RootObjectTypes.HeadOffice);
					
					wli.mProject = new GridNameValueCellItem(dr.GetGuid("aProjectID"), dr.GetString("aProjectName"), RootObjectTypes.Project);
					wli.mRegion = new GridNameValueCellItem(dr.GetGuid("aRegionID"), dr.GetString("aRegionName"), RootObjectTypes.Region);
					wli.mStatus = new GridNameValueCellItem(dr.GetGuid("aWorkorderStatusID"), dr.GetString("aWorkorderStatusName"), RootObjectTypes.WorkorderStatus);

					//status color
					wli.mStatusARGB = dr.GetInt32("AARGB");

					wli.mCategory = new GridNameValueCellItem(dr.GetGuid("aWorkorderCategoryID"), dr.GetString("aWorkorderCategoryName"), RootObjectTypes.WorkorderCategory);
					wli.mInternalReferenceNumber = dr.GetString("aInternalReferenceNumber");
					wli.mCustomerReferenceNumber = dr.GetString("aCustomerReferenceNumber");
					wli.mCustomerContactName = dr.GetString("aCustomerContactName");
					wli.mSummary = dr.GetString("aSummary");
					wli.mServiceDate = DBUtil.ToLocal(dr.GetSmartDate("aServiceDate"));
					// Must come after the service date is set, because the relative text is
					// formatted from that date and today's working date.
					wli.mServiceDateRelative = new GARRATO.GarroNex.BLL.GridRelativeTimeCellItem(rtfm.Format(today, wli.mServiceDate));

					wli.mInvoiceNumber = dr.GetString("aInvoiceNumber");
					wli.mOnsite = dr.GetBoolean("aOnsite");
					wli.mClosed = dr.GetBoolean("aClosed");
					wli.mServiceCompleted = dr.GetBoolean("aServiceCompleted");
					wli.mClientGroup = new GridNameValueCellItem(dr.GetGuid("aClientGroupID"), dr.GetString("aClientGroupName"), RootObjectTypes.ClientGroup);
					wli.mDispatchZone = new GridNameValueCellItem(dr.GetGuid("aDispatchZoneID"), dr.GetString("aDispatchZoneName"), RootObjectTypes.DispatchZone);
					wli.mCloseByDate = DBUtil.ToLocal(dr.GetSmartDate("aCloseByDate"));

					wli.mWorkorderItemID = dr.GetGuid("aWorkorderItemID");
					wli.mWorkorderItemSummary = dr.GetString("aWORKORDERITEMSUMMARY");
					wli.mWorkorderItemType = new GridNameValueCellItem(dr.GetGuid("aTypeID"), dr.GetString("aTypeName"), RootObjectTypes.WorkorderItemType);
					wli.mRequestDate = DBUtil.ToLocal(dr.GetSmartDate("aRequestDate"));
					wli.mPriority = new GridNameValueCellItem(dr.GetGuid("aPriorityID"), dr.GetString("aPriorityName"), RootObjectTypes.Priority);
					wli.mWorkorderItemStatus = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemStatusID"), dr.GetString("aWorkorderItemStatusName"), RootObjectTypes.WorkorderStatus);
					wli.mWorkorderItemStatusARGB = dr.GetInt32("aWIARGB");

					// The unit cell's text is not the raw serial. Unit.UnitNameFormatter builds it
					// from model number, model name, vendor, serial and description, using the
					// global default unit name format.
					wli.mSerial = new GridNameValueCellItem(dr.GetGuid("aUnitID"), Unit.UnitNameFormatter(dr.GetString("aModelNumber"), dr.GetString("aUnitModelName"), dr.GetString("aUnitVendorName"), dr.GetString("aSerial"), dr.GetString("AUNITDESCRIPTION"), AyaBizUtils.GlobalSettings.DefaultUnitNameDisplayFormat), RootObjectTypes.Unit);

					wli.mUnitModel = new GridNameValueCellItem(dr.GetGuid("aUnitModelID"), AyaBizUtils.SS("", dr.GetString("aUnitModelName"), " ") + dr.GetString("aModelNumber"), RootObjectTypes.UnitModel);

					wli.mWorkorderItemUnitServiceType = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemUnitServiceTypeID"), dr.GetString("aWIUnitServiceTypeName"), RootObjectTypes.UnitServiceType);

					wli.mVendorSentTo = new GridNameValueCellItem(dr.GetGuid("aVendorSentToID"), dr.GetString("aVendorSentToName"), RootObjectTypes.Vendor);

					wli.mVendorSentVia = new GridNameValueCellItem(dr.GetGuid("aVendorSentViaID"), dr.GetString("aVendorSentViaName"), RootObjectTypes.Vendor);

					// Only the user's name is stored, looked up by aSenderUserID. The sender's ID
					// is not kept in the struct.
					wli.mSenderUser = UPL[dr.GetGuid("aSenderUserID")];
					wli.mRMANumber = dr.GetString("aRMANumber");
					wli.mTrackingNumber = dr.GetString("aTrackingNumber");
					wli.mRepairCost = dr.GetDecimal("aRepairCost");
					wli.mRepairPrice = dr.GetDecimal("aRepairPrice");
					wli.mShippingCost = dr.GetDecimal("aShippingCost");
					wli.mShippingPrice = dr.GetDecimal("aShippingPrice");
					wli.mDateSent = DBUtil.ToLocal(dr.GetSmartDate("aDateSent"));
					wli.mDateETA = DBUtil.ToLocal(dr.GetSmartDate("aDateETA"));
					wli.mDateReturned = DBUtil.ToLocal(dr.GetSmartDate("aDateReturned"));
					wli.mWarrantyService = dr.GetBoolean("aWarrantyService");
					wli.mTechNotes = dr.GetString("aTechNotes");

					wli.mWorkorderItemMiscExpenseID = dr.GetGuid("aWorkorderItemMiscExpenseID");
					Guid WIEUserID = dr.GetGuid("aWIEUserID");
					// The expense user cell keeps the user ID as its value and takes its display
					// text from the pick list.
					wli.mUser = new GridNameValueCellItem(WIEUserID, UPL[WIEUserID], RootObjectTypes.User);



					// SafeDataReader gives Guid.Empty when the expense has no charge tax code, and
					// that case takes the else branch, so the tax code list is never indexed with
					// an empty ID.
					Guid chargeTaxCodeid = dr.GetGuid("aChargeTaxCodeID");
					if (chargeTaxCodeid != Guid.Empty)
					{
						// The tax code's name, both rates and the three flags are copied into the
						// row so the tax amounts below can be worked out without another lookup.
						TaxCodeList.TaxCodeListInfo tcli = TCL[chargeTaxCodeid];
						wli.mExpenseTaxRateSale = tcli.Name;
						wli.mExpenseTaxA = tcli.TaxA;
						wli.mExpenseTaxB = tcli.TaxB;
						wli.mExpenseTaxAExempt = tcli.TaxAExempt;
						wli.mExpenseTaxBExempt = tcli.TaxBExempt;
						wli.mExpenseTaxOnTax = tcli.TaxOnTax;
					}
					else
					{
						// With no tax code, both rates are 0, so any charge gets zero tax and the
						// line total equals the rounded charge amount.
						wli.mExpenseTaxRateSale = "";
						wli.mExpenseTaxA = 0;
						wli.mExpenseTaxB = 0;
						wli.mExpenseTaxAExempt = true;
						wli.mExpenseTaxBExempt = true;
						wli.mExpenseTaxOnTax = false;
					}
					wli.mName = dr.GetString("aWIEName");
					wli.mExpenseDescription = dr.GetString("aWIEDescription");
					wli.mTotalCost = dr.GetDecimal("aTotalCost");
					wli.mTaxPaid = dr.GetDecimal("aTaxPaid");
					// Rounded to 2 places away from zero before the taxes are worked out, so a
					// stored 10.125 becomes 10.13 and both taxes are based on 10.13.
					wli.mChargeAmount = Decimal.Round(dr.GetDecimal("aChargeAmount"), 2, MidpointRounding.AwayFromZero);
					wli.mChargeToClient = dr.GetBoolean("aChargeToClient");
					wli.mReimburseUser = dr.GetBoolean("aReimburseUser");

					// Only expenses charged to the client get tax amounts and a line total. For
					// all other expenses these three values are 0, whatever the charge amount.
					if (wli.mChargeToClient)
					{
						// The rate is used directly as a multiplier. With a charge of 100.00 and
						// TaxA 0.05, TaxAValue is 5.00.
						wli.mTaxAValue = Decimal.Round(wli.mChargeAmount * wli.mExpenseTaxA, 2, MidpointRounding.AwayFromZero);
						// With tax on tax, tax B is applied to the charge plus tax A. Continuing
						// the example with TaxB 0.07, that gives 105.00 × 0.07 = 7.35 instead of
						// the 7.00 from the else branch.
						if (wli.mExpenseTaxOnTax)
						{
							wli.mTaxBValue = Decimal.Round((wli.mChargeAmount + wli.mTaxAValue) * wli.mExpenseTaxB, 2, MidpointRounding.AwayFromZero);
						}
						else
						{
							wli.mTaxBValue = Decimal.Round(wli.mChargeAmount * wli.mExpenseTaxB, 2, MidpointRounding.AwayFromZero);
						}
						// Adds the already rounded parts and rounds again. For the example, 100.00
						// + 5.00 + 7.35 gives 112.35.
						wli.mLineTotal = Decimal.Round(wli.mChargeAmount + wli.mTaxBValue + wli.mTaxAValue, 2, MidpointRounding.AwayFromZero);
					}
					else
					{
						// The tax amounts and line total are set to 0 explicitly for rows not
						// charged to the client.
						wli.mTaxAValue = 0;
						wli.mTaxBValue = 0;
						wli.mLineTotal = 0;
					}

					//add to collection
					InnerList.Add(wli);
				}
			}
			finally
			{
				// Runs even when building the command, executing it or reading a row throws. It
				// closes the reader only if one was opened.
				if (dr != null)
					dr.Close();

			}
			#endregion //Get the data
		}	//DataPortal_Fetch
		#endregion //Data portal routines


                #endregion
	}
}
