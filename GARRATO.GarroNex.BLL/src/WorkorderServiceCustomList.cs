/*
 * Loads one record per workorder item that belongs to a service-type workorder (aWorkorderType =
 * 1), pulling in related client, status, unit, outside-service and custom-field values, and
 * exposes the records as a read-only list for grids and reports. The public factory methods and
 * the internal Get wrap their arguments in a Criteria object and call DataPortal.Fetch, which ends
 * in DataPortal_Fetch. That method fills the SQL template and limits it either by an explicit list
 * of workorder item IDs or by grid criteria XML with the region filter. It then turns each reader
 * row into a WorkorderServiceCustomListInfo struct. The relative-time formatter set in the
 * constructor is shared by every row of one fetch, and the attributes on the struct's properties
 * tell the grid how to show each column and which SQL columns stand behind it.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using CSLA.Core;
using System.Data.Common;
using System.Dynamic;
namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// A readonly list business object WorkorderServiceCustomList. No child objects.
	/// </summary>
	/// <remarks>
	/// Represents a list of serialized workorderservice records. Implements a readonly BusinessCollection.
	/// </remarks>
	/// 
	[Serializable()]
	public class WorkorderServiceCustomList : ReadOnlyCollectionBase
	{
		#region Collection Business Methods

		/// <summary>
		/// Protected so that instances come only from the static factory methods or from the data
		/// portal. The formatter is taken here, for the current user's language at construction
		/// time, because DataPortal_Fetch needs it for every row's relative service date.
		/// </summary>
		protected WorkorderServiceCustomList()
		{
			rtfm = RelativeTimeFormatter.GetItem(User.CurrentUserLanguage);
		}

		/// <summary>
		/// One formatter per list instance; every row in a fetch formats its relative service date
		/// with it against the same reference time.
		/// </summary>
		RelativeTimeFormatter rtfm;
		/// <summary>
		/// One record per workorder item row from the query. The internal fields are written only
		/// in DataPortal_Fetch, and the public properties are read-only. Because this is a struct,
		/// the indexer and enumeration hand out copies, so changing a copy never changes the list.
		/// </summary>
		[Serializable()]
		public struct WorkorderServiceCustomListInfo
		{
			/// <summary>
			/// Holds the same aWorkorderID value as the key of mWorkorder. It is kept as a plain
			/// Guid so the hidden open-object column can return it directly.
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
			internal GridRelativeTimeCellItem mServiceDateRelative;
			internal GridNameValueCellItem mHeadOffice;
			internal GridNameValueCellItem mContract;
			internal SmartDate mContractExpires;
			#region WORKORDERITEM FIELDS
			internal Guid mWorkorderItemID;
			internal string mWorkorderItemSummary;
			internal GridNameValueCellItem mWorkorderItemType;
			internal SmartDate mRequestDate;
			internal GridNameValueCellItem mPriority;
			internal GridNameValueCellItem mWorkorderItemStatus;
			internal GridNameValueCellItem mSerial;
			internal GridNameValueCellItem mUnitModel;
			internal GridNameValueCellItem mWorkorderItemUnitServiceType;
			#region OUTSIDE SERVICE FIELDS
			internal GridNameValueCellItem mVendorSentTo;
			internal GridNameValueCellItem mVendorSentVia;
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
			#endregion
			#region GARRONEX METADATA FIELDS
			internal string mTechNotes;
			internal bool mWarrantyService;
			internal Int32 mWorkorderItemStatusARGB;
			#endregion
			#region CUSTOM FIELDS
			internal string mCustom1;
			internal string mCustom2;
			internal string mCustom3;
			internal string mCustom4;
			internal string mCustom5;
			internal string mCustom6;
			internal string mCustom7;
			internal string mCustom8;
			internal string mCustom9;
			internal string mCustom0;
			#endregion
			#endregion
			//OPEN OBJECT COLUMN
			[Display(DisplayType.Hidden)]
			public Guid LT_Workorder_Label_ID { get { return mWorkorderID; } }

			// WORKORDER FIELDS
			[SqlColumnName("aWorkorderService.aServiceNumber", "aWorkorder.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Workorder, CompareAs = CompareType.StringToInt32)]
			public GridNameValueCellItem LT_O_Workorder { get { return mWorkorder; } }
			/// <summary>
			/// The two names given to SqlColumnName match what the fetch reads into this cell: the
			/// quote number as display text and aFromQuoteID as its key. The same display-then-key
			/// pattern is used by the other button columns below.
			/// </summary>
			[SqlColumnName("aWorkorderQuote.aQuoteNumber", "aWorkorder.aFromQuoteID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderQuote, CompareAs = CompareType.StringToInt32)]
			public GridNameValueCellItem LT_Workorder_Label_FromQuoteID { get { return mFromQuoteID; } }
			[SqlColumnName("aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber", "aWorkorder.aFromPMID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderPreventiveMaintenance, CompareAs = CompareType.StringToInt32)]
			public GridNameValueCellItem LT_Workorder_Label_FromPMID { get { return mFromPMID; } }
			/// <summary>
			/// Button columns carry a RootObjectType, and the same type is passed to the
			/// GridNameValueCellItem built for the cell in DataPortal_Fetch.
			/// </summary>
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
			/// Color = true with ColorField tells the grid to colour this cell from the hidden
			/// LT_WorkorderStatus_Label_ARGB property. Renaming that property means changing this
			/// string too.
			/// </summary>
			[SqlColumnName("aWorkorderStatus.aName", "aWorkorderService.aWorkorderStatusID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderStatus, Color = true, ColorField = "LT_WorkorderStatus_Label_ARGB")]
			public GridNameValueCellItem LT_O_WorkorderStatus { get { return mStatus; } }
			/// <summary>
			/// Hidden column that carries the status colour (AARGB) for the colour setting on the
			/// status column above.
			/// </summary>
			[Display(DisplayType.Hidden)]
			public Int32 LT_WorkorderStatus_Label_ARGB { get { return mStatusARGB; } }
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
			/// Marked "grid" instead of a table column because the text is computed in
			/// DataPortal_Fetch from aServiceDate and the fetch's reference time, not read straight
			/// from a column.
			/// </summary>
			[SqlColumnName("grid")]
			[Display(DisplayType.Text)]
			public GridRelativeTimeCellItem LT_WorkorderService_Label_ServiceDateRelative { get { return mServiceDateRelative; } }

			/// <summary>
			/// Typed object and returning SmartDate.DBValue, so an empty date reaches the grid as a
			/// database null and not as a minimum date. The other date properties follow the same
			/// pattern.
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
			[Display(DisplayType.DateTime)]
			public object LT_WorkorderService_Label_CloseByDate { get { return mCloseByDate.DBValue; } }
			/// <summary>
			/// ShowInLite = false keeps this column, and the contract expiry column below, out of
			/// the lite display.
			/// </summary>
			[SqlColumnName("aContract.aName", "aClient.aContractID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Contract, ShowInLite = false)]
			public GridNameValueCellItem LT_O_Contract { get { return mContract; } }
			[SqlColumnName("aClient.aContractExpires")]
			[Display(DisplayType.DateTime, ShowInLite = false)]
			public object LT_Client_Label_ContractExpires { get { return mContractExpires.DBValue; } }
			#region WORKORDERITEM FIELDS
			/// <summary>
			/// Hidden key of the row's workorder item. IDField names this property, and Equals
			/// compares on the field behind it.
			/// </summary>
			[Display(DisplayType.Hidden)]
			public Guid LT_WorkorderItem_Label_ID { get { return mWorkorderItemID; } }
			[Display(DisplayType.Text)]
			public string LT_WorkorderItem_Label_Summary { get { return mWorkorderItemSummary; } }
			[SqlColumnName("aWorkorderItemType.aName", "aWorkorderItem.aTypeID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderItemType)]
			public GridNameValueCellItem LT_WorkorderItem_Label_TypeID { get { return mWorkorderItemType; } }
			[Display(DisplayType.DateTime)]
			public object LT_WorkorderItem_Label_RequestDate { get { return mRequestDate.DBValue; } }
			[SqlColumnName("aPriority.aName", "aWorkorderItem.aPriorityID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Priority)]
			public GridNameValueCellItem LT_WorkorderItem_Label_PriorityID { get { return mPriority; } }
			/// <summary>
			/// Item status colour comes from the WorkorderItemStatusARGB property named in
			/// ColorField, which is filled from the aWIARGB column.
			/// </summary>
			[SqlColumnName("aWorkorderItemStatus.aName", "aWorkorderItem.aWorkorderStatusID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderStatus, Color = true, ColorField = "WorkorderItemStatusARGB")]
			public GridNameValueCellItem LT_WorkorderItem_Label_WorkorderStatusID { get { return mWorkorderItemStatus; } }
			[Display(DisplayType.Hidden)]
			public Int32 WorkorderItemStatusARGB { get { return mWorkorderItemStatusARGB; } }
			/// <summary>
			/// The display text is not the bare serial: DataPortal_Fetch builds it with
			/// Unit.UnitNameFormatter from model number, model name, vendor, serial and
			/// description, in the global default unit name format.
			/// </summary>
			[SqlColumnName("aUnit.aSerial", "aWorkorderItem.aUnitID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Unit)]
			public GridNameValueCellItem LT_Unit_Label_Serial { get { return mSerial; } }
			[SqlColumnName("aUnitModel.aName", "aUnit.aUnitModelID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitModel)]
			public GridNameValueCellItem LT_O_UnitModel { get { return mUnitModel; } }
			[SqlColumnName("aUnitServiceType.aName", "aWorkorderItem.aWorkorderItemUnitServiceTypeID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitServiceType)]
			public GridNameValueCellItem LT_O_UnitServiceType { get { return mWorkorderItemUnitServiceType; } }
			#region OUTSIDE SERVICE FIELDS
			/// <summary>
			/// Both vendor columns use RootObjectTypes.Vendor. The query joins AVENDOR twice, under
			/// the aliases aVendorSentToTable and aVendorSentViaTable, to tell them apart.
			/// </summary>
			[SqlColumnName("aVendorSentToTable.aName", "aWorkorderItemOutsideService.aVendorSentToID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor)]
			public GridNameValueCellItem LT_WorkorderItemOutsideService_Label_VendorSentToID { get { return mVendorSentTo; } }
			[SqlColumnName("aVendorSentViaTable.aName", "aWorkorderItemOutsideService.aVendorSentViaID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor)]
			public GridNameValueCellItem LT_WorkorderItemOutsideService_Label_VendorSentViaID { get { return mVendorSentVia; } }
			/// <summary>
			/// Marked "grid" because the text is looked up in the cached user pick list from
			/// aSenderUserID during the fetch.
			/// </summary>
			[SqlColumnName("grid")]
			[Display(DisplayType.Text)]
			public string LT_WorkorderItemOutsideService_Label_SenderUserID { get { return mSenderUser; } }
			[Display(DisplayType.Text)]
			public string LT_WorkorderItemOutsideService_Label_RMANumber { get { return mRMANumber; } }
			[Display(DisplayType.Text)]
			public string LT_WorkorderItemOutsideService_Label_TrackingNumber { get { return mTrackingNumber; } }
			/// <summary>
			/// The four money columns are read with GetDecimal and shown as currency. A row with no
			/// outside-service record yields the reader's default for a null value.
			/// </summary>
			[Display(DisplayType.Currency)]
			public decimal LT_WorkorderItemOutsideService_Label_RepairCost { get { return mRepairCost; } }
			[Display(DisplayType.Currency)]
			public decimal LT_WorkorderItemOutsideService_Label_RepairPrice { get { return mRepairPrice; } }
			[Display(DisplayType.Currency)]
			public decimal LT_WorkorderItemOutsideService_Label_ShippingCost { get { return mShippingCost; } }
			[Display(DisplayType.Currency)]
			public decimal LT_WorkorderItemOutsideService_Label_ShippingPrice { get { return mShippingPrice; } }
			[Display(DisplayType.DateTime)]
			public object LT_WorkorderItemOutsideService_Label_DateSent { get { return mDateSent.DBValue; } }
			[Display(DisplayType.DateTime)]
			public object LT_WorkorderItemOutsideService_Label_DateETA { get { return mDateETA.DBValue; } }
			[Display(DisplayType.DateTime)]
			public object LT_WorkorderItemOutsideService_Label_DateReturned { get { return mDateReturned.DBValue; } }
			#endregion
			#region GARRONEX METADATA FIELDS
			[Display(DisplayType.TrueFalse)]
			public bool LT_WorkorderItem_Label_WarrantyService { get { return mWarrantyService; } }
			/// <summary>
			/// Technician notes are marked "grid" like the other values that are not offered as a
			/// direct SQL column.
			/// </summary>
			[SqlColumnName("grid")]
			[Display(DisplayType.Text )]
			public string LT_WorkorderItem_Label_TechNotes { get { return mTechNotes; } }
			#endregion
			#region CUSTOM FIELDS
			/// <summary>
			/// The ten custom text columns map one to one to aCustom0 through aCustom9 on the
			/// workorder item. LocaleKey points the grid at their labels.
			/// </summary>
			[Display(DisplayType.Text)]
			public string LT_WorkorderItem_Label_Custom1 { get { return mCustom1; } }
			[Display(DisplayType.Text)]
			public string LT_WorkorderItem_Label_Custom2 { get { return mCustom2; } }
			[Display(DisplayType.Text)]
			public string LT_WorkorderItem_Label_Custom3 { get { return mCustom3; } }
			[Display(DisplayType.Text)]
			public string LT_WorkorderItem_Label_Custom4 { get { return mCustom4; } }
			[Display(DisplayType.Text)]
			public string LT_WorkorderItem_Label_Custom5 { get { return mCustom5; } }
			[Display(DisplayType.Text)]
			public string LT_WorkorderItem_Label_Custom6 { get { return mCustom6; } }
			[Display(DisplayType.Text)]
			public string LT_WorkorderItem_Label_Custom7 { get { return mCustom7; } }
			[Display(DisplayType.Text)]
			public string LT_WorkorderItem_Label_Custom8 { get { return mCustom8; } }
			[Display(DisplayType.Text)]
			public string LT_WorkorderItem_Label_Custom9 { get { return mCustom9; } }
			[Display(DisplayType.Text)]
			public string LT_WorkorderItem_Label_Custom0 { get { return mCustom0; } }
			#endregion
			#endregion
			/// <summary>
			/// Two records count as equal when they hold the same workorder item ID, whatever their
			/// other fields. This overload takes the struct type, and Contains relies on it.
			/// </summary>
			public bool Equals(WorkorderServiceCustomListInfo obj)
			{
				return mWorkorderItemID.Equals(obj.mWorkorderItemID);
			}
		}

	

		/// <summary>
		/// Casts the stored entry back to the struct, returning a copy. An index outside the list
		/// throws from the underlying list.
		/// </summary>
		public WorkorderServiceCustomListInfo this[int Item] { get { return (WorkorderServiceCustomListInfo)List[Item]; } }
		/// <summary>
		/// Scans rows in order and returns the workorder number text of the first row whose
		/// workorder key matches. The key is the workorder ID, not the item ID, and several rows
		/// can share it because there is one row per item. When no row matches, the result is
		/// "Missing: " followed by the Guid.
		/// </summary>
		public string this[Guid ItemID]
		{
			get
			{
				foreach (WorkorderServiceCustomListInfo listItem in List)
				{
					if (listItem.mWorkorder.Value == ItemID)
					{
						return listItem.mWorkorder.Display;
					}
				}
				return "Missing: " + ItemID.ToString();
			}
		}
		/// <summary>
		/// Linear search that uses the item-ID Equals above, so a record from another fetch is
		/// found if its workorder item ID is present.
		/// </summary>
		public bool Contains(WorkorderServiceCustomListInfo obj)
		{
			foreach (WorkorderServiceCustomListInfo x in List)
			{
				if (x.Equals(obj))
					return true;
			}
			return false;
		}
		/// <summary>
		/// Static metadata for the report and grid code: the report key, the root object type the
		/// list is based on, and the struct type that describes each record's columns.
		/// </summary>
		public static string ReportKey { get { return "WorkorderServiceCustomList"; } }
		public static string DetailedReportKey { get { return ""; } }
		public static RootObjectTypes BaseObjectType { get { return RootObjectTypes.WorkorderService; } }
		public static Type ListRecordType { get { return typeof(WorkorderServiceCustomListInfo); } }



		#endregion

		#region Localization
		/// <summary>
		/// Locale key used to label the custom field columns.
		/// </summary>
		public string LocaleKey { get { return "WorkorderItem.Label.CustomFields"; } }
		#endregion
		#region Factory Methods

		/// <summary>
		/// Filter becomes the criteria XML. When IDList is not null the fetch takes the ID path and
		/// ignores Filter. A MaxRecords above zero becomes a TOP clause, for example 100 gives
		/// "SELECT TOP 100".
		/// </summary>
		internal static WorkorderServiceCustomList Get(string Filter, int MaxRecords, List<Guid> IDList) { return (WorkorderServiceCustomList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords)); }
		public static WorkorderServiceCustomList GetList(string xmlCriteria)
		{
			// A null ID list with MaxRecords of -1 selects the grid path with no TOP clause, so
			// the XML decides the column filter, the sort order and the region filter.
			return (WorkorderServiceCustomList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
		}
		public static WorkorderServiceCustomList GetListForSingleItem(Guid WorkorderItemID)
		{
			// A single item is sent through the ID-list path, so the result has one record when
			// that workorder item belongs to a service-type workorder, and none otherwise.
			return GetListFromIDList(new List<Guid>() { WorkorderItemID });
		}
		/// <summary>
		/// With an empty list no query is run. Without this check the fetch would remove the
		/// opening parenthesis of "in (" instead of a trailing comma when it trims the last
		/// character.
		/// </summary>
		public static WorkorderServiceCustomList GetListFromIDList(List<Guid> IDList)
		{
			//short circuit if there are no items
			if (IDList.Count == 0)
				return new WorkorderServiceCustomList();
			else
				return (WorkorderServiceCustomList)DataPortal.Fetch(new Criteria("", IDList, -1));
		}
		/// <summary>
		/// Builds a list with no rows and no database call. The constructor still sets the
		/// formatter.
		/// </summary>
		public static WorkorderServiceCustomList GetEmptyList()
		{
			return new WorkorderServiceCustomList();
		}

		#endregion

		#region DataAccess
		/// <summary>
		/// Serializable so it can travel through the data portal to DataPortal_Fetch, which casts
		/// it back.
		/// </summary>
		[Serializable()]
		private class Criteria
		{
			public List<Guid> IDList;
			public string CriteriaXML;
			public int MaxRecords;
			public Criteria(string _CriteriaXML, List<Guid> _IDList, int _MaxRecords)
			{ CriteriaXML = _CriteriaXML; IDList = _IDList; MaxRecords = _MaxRecords; }
		}

		/// <summary>
		/// Names the hidden workorder item ID property, so callers can find each row's key by
		/// property name.
		/// </summary>
		public static string IDField { get { return "LT_WorkorderItem_Label_ID"; } }
		/// <summary>
		/// Reuses the detailed ID field of WorkorderServiceList instead of defining its own.
		/// </summary>
		public static string IDFieldDetailed { get { return WorkorderServiceList.IDFieldDetailed; } }

		/// <summary>
		/// Builds the SQL, runs it and turns each row into a record. The steps run in order: load
		/// the lookups, fill the TOP placeholder, add the ID or grid filtering, then read.
		/// </summary>
		protected override void DataPortal_Fetch(object Criteria)
		{
			// The user pick list is loaded once per fetch so the per-row sender lookup does not go
			// back to the database.
			UserPickList CachedUserList = UserPickList.GetList(false);
			var criteria = (Criteria)Criteria;
			// Captured once so every row's relative service date is measured from the same moment.
			var dtLimit = DBUtil.CurrentWorkingDateTime;
			DBCommandWrapper cm = null;
			// Starts from AWORKORDER and left-joins everything else, so missing lookups leave
			// nulls instead of dropping rows. The WHERE keeps only service-type workorders and
			// requires a workorder item, so workorders without items produce no row. ~MAXRECS~ is
			// a placeholder that is always replaced below. Column aliases such as aWorkorderNumber
			// and aWIARGB are the names the reader uses later.
			string q = @"
SELECT ~MAXRECS~ aWorkorderService.aServiceNumber AS aWorkorderNumber, 
 aContract.aName AS aContractName, ACLIENT.aContractExpires, ACLIENT.aContractID, 
 ACLIENT.aName AS aClientName, ACLIENT.aID AS aClientID, aClient.aHeadOfficeID, aHeadOffice.aName as aHeadOfficeName,
 aWorkorder.aInternalReferenceNumber, 
 aWorkorder.aCustomerReferenceNumber, 
 aProject.aName AS aProjectName, aProject.aID AS aProjectID, aRegion.aName AS aRegionName, 
 aRegion.aID AS aRegionID, aWorkorderStatus.aName AS aWorkorderStatusName, aWorkorderStatus.aID AS aWorkorderStatusID, aWorkorderStatus.AARGB, 
 aWorkorderService.aServiceDate, 
 aWorkorderService.aInvoiceNumber,
 aWorkorder.aOnsite, 
 aWorkorder.aClosed, aWorkorder.aServiceCompleted, 
 aWorkorder.aCustomerContactName, 
 aWorkorder.aSummary,
 aWorkorderCategory.aName AS aWorkorderCategoryName, aWorkorderCategory.aID AS aWorkorderCategoryID,
 aWorkorder.aFromPMID, 
 aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber, 
 aWorkorder.aFromQuoteID, 
 aWorkorderQuote.aQuoteNumber, 
 aWorkorderService.aCloseByDate,
 ACLIENT.aDispatchZoneID, 
 aDispatchZone.aName AS aDispatchZoneName, 
 ACLIENT.aClientGroupID, aClientGroup.aName AS aClientGroupName, AWORKORDERITEM.aSummary AS aWORKORDERITEMSUMMARY, AWORKORDERITEM.aTypeID, 
 aWorkorderItemType.aName AS aTypeName, AWORKORDERITEM.aRequestDate, aPriority.aName AS aPriorityName, AWORKORDERITEM.aPriorityID, 
 AWORKORDERITEM.aWorkorderStatusID AS aWorkorderItemStatusID, aWorkorderItemStatus.aName AS aWorkorderItemStatusName, aWorkorderItemStatus.aargb AS aWIARGB,
 AWORKORDERITEM.aUnitID, 
 aUnitModel.aName AS aUnitModelName, aUnitModel.aModelNumber, 
 aUnitModelVendor.aName AS aUnitVendorName, aUnit.aSerial, AUNIT.ADESCRIPTION AS AUNITDESCRIPTION, aUnit.aUnitModelID,
 AWORKORDERITEM.aWorkorderItemUnitServiceTypeID, 
 aUnitServiceType.aName AS aWIUnitServiceTypeName, aWorkorderItemOutsideService.aVendorSentToID, aVendorSentToTable.aName AS aVendorSentToName, aWorkorderItemOutsideService.aVendorSentViaID, 
 aVendorSentViaTable.aName AS aVendorSentViaName, aWorkorderItemOutsideService.aRMANumber, 
 aWorkorderItemOutsideService.aTrackingNumber, 
 aWorkorderItemOutsideService.aRepairCost, 
 aWorkorderItemOutsideService.aRepairPrice, 
 aWorkorderItemOutsideService.aShippingCost, 
 aWorkorderItemOutsideService.aShippingPrice, 
 aWorkorderItemOutsideService.aDateSent, 
 aWorkorderItemOutsideService.aDateETA, 
 aWorkorderItemOutsideService.aDateReturned, 
 aWorkorderItemOutsideService.aSenderUserID, 
 AWORKORDERITEM.aTechNotes, AWORKORDERITEM.aWarrantyService, 
 AWORKORDERITEM.aCustom1, 
 AWORKORDERITEM.aCustom2, AWORKORDERITEM.aCustom3, 
 AWORKORDERITEM.aCustom4, 
 AWORKORDERITEM.aCustom5, AWORKORDERITEM.aCustom6, 
 AWORKORDERITEM.aCustom7, AWORKORDERITEM.aCustom8, 
 AWORKORDERITEM.aCustom9, 
 AWORKORDERITEM.aCustom0,aWorkorder.aID as aWorkorderID,AWORKORDERITEM.aID AS aWorkorderItemID FROM 
 AWORKORDER 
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
LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID=AHEADOFFICE.AID)
LEFT OUTER JOIN aContract ON ACLIENT.aContractID = aContract.aID
WHERE (aWorkorder.aWorkorderType = 1) AND (AWORKORDERITEM.aID IS NOT NULL) ";

			// For example, MaxRecords 25 turns "SELECT ~MAXRECS~" into "SELECT TOP 25". Zero or -1
			// simply removes the placeholder.
			if (criteria.MaxRecords > 0)
				q = q.Replace("~MAXRECS~", "TOP " + criteria.MaxRecords.ToString());
			else
				q = q.Replace("~MAXRECS~", "");

			// Used only on the ID path, where it orders rows by workorder and then by item. The
			// grid path takes its ordering from the criteria XML.
			string sortorder = @" aWorkorder.aID, AWORKORDERITEM.aID ";

			// ID path. The clause is appended after the fixed WHERE and ANDed to it. The criteria
			// XML and the region filter are not applied here.
			if (criteria.IDList != null)
			{
				var sb=new StringBuilder();

				sb.Append(" AND (aWorkorderItem.aID in (");
				foreach (Guid id in criteria.IDList)
				{
					// Each ID is written as a quoted, braced, upper-case Guid string followed by a
					// comma.
					sb.Append("'");
					sb.Append("{");
					sb.Append(id.ToString().ToUpperInvariant());
					sb.Append("}");
					sb.Append("',");
				}

				// Drops the comma after the last ID. With two IDs the text becomes " AND
				// (aWorkorderItem.aID in ('{A}','{B}')) ", where A and B stand for the upper-cased
				// Guids.
				sb.Length = sb.Length - 1;//remove last comma
				sb.Append(")) ");
				cm = DBUtil.DB.GetSqlStringCommandWrapper(q + sb.ToString() + " ORDER BY " + sortorder);
			}
			else
				cm = DBUtil.DB.GetSqlStringCommandWrapper(DBUtil.AddRegionFilter(q + AyaBizUtils.GetGridColumnCriteria(criteria.CriteriaXML, false) + " " + AyaBizUtils.GetGridSortOrderColumns(criteria.CriteriaXML)));

			// The reader is disposed by the using block even when a row fails to map.
			// SafeDataReader returns default values for database nulls, which the many left joins
			// produce.
			using (SafeDataReader dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cm)))
			{
				while (dr.Read())
				{
					WorkorderServiceCustomListInfo workorderservice;
					workorderservice = new WorkorderServiceCustomListInfo();
					// The same aWorkorderID column feeds both the plain key and the workorder
					// button cell.
					workorderservice.mWorkorderID = dr.GetGuid("aWorkorderID");
					// The workorder cell's text is the service number from aWorkorderService,
					// shown as a string.
					workorderservice.mWorkorder = new GridNameValueCellItem(dr.GetGuid("aWorkorderID"), dr.GetInt32("aWorkorderNumber").ToString(), RootObjectTypes.Workorder);
					// A workorder not made from a quote has a null quote number, which reads as 0
					// and shows as blank text. The preventive maintenance number on the next line
					// follows the same rule.
					workorderservice.mFromQuoteID = new GridNameValueCellItem(dr.GetGuid("aFromQuoteID"), dr.GetInt32("aQuoteNumber") == 0 ? "" : dr.GetInt32("aQuoteNumber").ToString(), RootObjectTypes.WorkorderQuote);
					workorderservice.mFromPMID = new GridNameValueCellItem(dr.GetGuid("aFromPMID"), dr.GetInt32("aPreventiveMaintenanceNumber") == 0 ? "" : dr.GetInt32("aPreventiveMaintenanceNumber").ToString(), RootObjectTypes.WorkorderPreventiveMaintenance);
					workorderservice.mContract = new GridNameValueCellItem(dr.GetGuid("aContractID"), dr.GetString("aContractName"), RootObjectTypes.Contract);

					// Dates go through DBUtil.ToLocal before they are stored. The same is done for
					// the service, close-by, request and outside-service dates.
					workorderservice.mContractExpires = DBUtil.ToLocal(dr.GetSmartDate("aContractExpires"));
					workorderservice.mClient = new GridNameValueCellItem(dr.GetGuid("aClientID"), dr.GetString("aClientName"), RootObjectTypes.Client);
					workorderservice.mHeadOffice = new GridNameValueCellItem(dr.GetGuid("aHeadOfficeID"), dr.GetString("aHeadOfficeName"), RootObjectTypes.HeadOffice);
					workorderservice.mProject = new GridNameValueCellItem(dr.GetGuid("aProjectID"), dr.GetString("aProjectName"), RootObjectTypes.Project);
					workorderservice.mRegion = new GridNameValueCellItem(dr.GetGuid("aRegionID"), dr.GetString("aRegionName"), RootObjectTypes.Region);
					workorderservice.mStatus = new GridNameValueCellItem(dr.GetGuid("aWorkorderStatusID"), dr.GetString("aWorkorderStatusName"), RootObjectTypes.WorkorderStatus);
					workorderservice.mCategory = new GridNameValueCellItem(dr.GetGuid("aWorkorderCategoryID"), dr.GetString("aWorkorderCategoryName"), RootObjectTypes.WorkorderCategory);
					workorderservice.mStatusARGB = dr.GetInt32("AARGB");
					workorderservice.mInternalReferenceNumber = dr.GetString("aInternalReferenceNumber");
					workorderservice.mCustomerReferenceNumber = dr.GetString("aCustomerReferenceNumber");
					workorderservice.mCustomerContactName = dr.GetString("aCustomerContactName");
					workorderservice.mSummary = dr.GetString("aSummary");

					workorderservice.mServiceDate = DBUtil.ToLocal(dr.GetSmartDate("aServiceDate"));
					// The service date is converted to local time first, then formatted relative
					// to dtLimit with the user's language formatter.
					workorderservice.mServiceDateRelative = new GridRelativeTimeCellItem(
							rtfm.Format(dtLimit, workorderservice.mServiceDate));

					workorderservice.mInvoiceNumber = dr.GetString("aInvoiceNumber");
					workorderservice.mOnsite = dr.GetBoolean("aOnsite");
					workorderservice.mClosed = dr.GetBoolean("aClosed");
					workorderservice.mServiceCompleted = dr.GetBoolean("aServiceCompleted");
					workorderservice.mDispatchZone = new GridNameValueCellItem(dr.GetGuid("aDispatchZoneID"), dr.GetString("aDispatchZoneName"), RootObjectTypes.DispatchZone);
					workorderservice.mClientGroup = new GridNameValueCellItem(dr.GetGuid("aClientGroupID"), dr.GetString("aClientGroupName"), RootObjectTypes.ClientGroup);
					workorderservice.mCloseByDate = DBUtil.ToLocal(dr.GetSmartDate("aCloseByDate"));

					#region WORKORDERITEM FIELDS
					workorderservice.mWorkorderItemID = dr.GetGuid("aWorkorderItemID");
					workorderservice.mWorkorderItemSummary = dr.GetString("aWORKORDERITEMSUMMARY");
					workorderservice.mWorkorderItemType = new GridNameValueCellItem(dr.GetGuid("aTypeID"), dr.GetString("aTypeName"), RootObjectTypes.WorkorderItemType);
					workorderservice.mRequestDate = DBUtil.ToLocal(dr.GetSmartDate("aRequestDate"));
					workorderservice.mPriority = new GridNameValueCellItem(dr.GetGuid("aPriorityID"), dr.GetString("aPriorityName"), RootObjectTypes.Priority);
					workorderservice.mWorkorderItemStatus = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemStatusID"), dr.GetString("aWorkorderItemStatusName"), RootObjectTypes.WorkorderStatus);
					workorderservice.mWorkorderItemStatusARGB = dr.GetInt32("aWIARGB");
					// The unit cell's display combines several unit columns in the global default
					// format, as described on LT_Unit_Label_Serial.
					workorderservice.mSerial = new GridNameValueCellItem(dr.GetGuid("aUnitID"), Unit.UnitNameFormatter(dr.GetString("aModelNumber"),
						dr.GetString("aUnitModelName"), dr.GetString("aUnitVendorName"), dr.GetString("aSerial"), dr.GetString("AUNITDESCRIPTION"), AyaBizUtils.GlobalSettings.DefaultUnitNameDisplayFormat), RootObjectTypes.Unit);
					// The display text is the model name passed through AyaBizUtils.SS with a
					// space, followed by the model number.
					workorderservice.mUnitModel = new GridNameValueCellItem(dr.GetGuid("aUnitModelID"), AyaBizUtils.SS("", dr.GetString("aUnitModelName"), " ") + dr.GetString("aModelNumber"), RootObjectTypes.UnitModel);
					workorderservice.mWorkorderItemUnitServiceType = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemUnitServiceTypeID"), dr.GetString("aWIUnitServiceTypeName"), RootObjectTypes.UnitServiceType);
					#region OUTSIDE SERVICE FIELDS
					workorderservice.mVendorSentTo = new GridNameValueCellItem(dr.GetGuid("aVendorSentToID"), dr.GetString("aVendorSentToName"), RootObjectTypes.Vendor);
					workorderservice.mVendorSentVia = new GridNameValueCellItem(dr.GetGuid("aVendorSentViaID"), dr.GetString("aVendorSentViaName"), RootObjectTypes.Vendor);
					// The sender's display text comes from the cached pick list by user ID, not
					// from a joined column.
					workorderservice.mSenderUser = CachedUserList[dr.GetGuid("aSenderUserID")];
					workorderservice.mRMANumber = dr.GetString("aRMANumber");
					workorderservice.mTrackingNumber = dr.GetString("aTrackingNumber");
					workorderservice.mRepairCost = dr.GetDecimal("aRepairCost");
					workorderservice.mRepairPrice = dr.GetDecimal("aRepairPrice");
					workorderservice.mShippingCost = dr.GetDecimal("aShippingCost");
					workorderservice.mShippingPrice = dr.GetDecimal("aShippingPrice");
					workorderservice.mDateSent = DBUtil.ToLocal(dr.GetSmartDate("aDateSent"));
					workorderservice.mDateETA = DBUtil.ToLocal(dr.GetSmartDate("aDateETA"));
					workorderservice.mDateReturned = DBUtil.ToLocal(dr.GetSmartDate("aDateReturned"));
					#endregion
					#region GARRONEX METADATA FIELDS
					workorderservice.mWarrantyService = dr.GetBoolean("aWarrantyService");
					workorderservice.mTechNotes = dr.GetString("aTechNotes");
					#endregion
					#region CUSTOM FIELDS
					// The ten custom strings are copied one to one from the item row's aCustom0
					// through aCustom9 columns.
					workorderservice.mCustom0 = dr.GetString("aCustom0");
					workorderservice.mCustom1 = dr.GetString("aCustom1");
					workorderservice.mCustom2 = dr.GetString("aCustom2");
					workorderservice.mCustom3 = dr.GetString("aCustom3");
					workorderservice.mCustom4 = dr.GetString("aCustom4");
					workorderservice.mCustom5 = dr.GetString("aCustom5");
					workorderservice.mCustom6 = dr.GetString("aCustom6");
					workorderservice.mCustom7 = dr.GetString("aCustom7");
					workorderservice.mCustom8 = dr.GetString("aCustom8");
					workorderservice.mCustom9 = dr.GetString("aCustom9");
					#endregion
					#endregion
					// A new struct is built for each row and added only after all its fields are
					// set, so rows keep the order the query returned them in.
					InnerList.Add(workorderservice);
				}
			}

		}

		#endregion
	}
}
