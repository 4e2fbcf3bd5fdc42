/*
 * Loads a read-only list of quote scheduled-user rows, one per user scheduled on a workorder item,
 * with each row also carrying its quote, workorder, client and item details for display in a grid.
 * A static factory builds a Criteria object and hands it to the CSLA DataPortal, which calls
 * DataPortal_Fetch. That method builds one SQL query, filtered either by an explicit list of
 * scheduled-user ids or by grid criteria XML. It then copies each result row into a
 * WorkorderQuoteScheduledUserListInfo struct, resolving user and rate names from pick lists loaded
 * before the query. The constructor must run before the fetch because the fetch uses the
 * relative-time formatter it sets up.
 */
using System;
using System.Data;
using System.Text;
using System.Collections.Generic;
using CSLA;
using CSLA.Data;
using CSLA.Security;
using GARRATO.Data;


namespace GARRATO.GarroNex.BLL
{

	/// <summary>
	///Workorder Quote Scheduled User plus Workorder Quote plus Workorder item list
	/// </summary>
	[Serializable()]
	public class WorkorderQuoteScheduledUserList : CSLA.ReadOnlyCollectionBase
	{

		/// <summary>
		/// Relative-time formatter for the current user's language. The constructor creates it, and
		/// DataPortal_Fetch uses it to fill each row's relative start-date cell, so any code path
		/// that fills rows needs it set.
		/// </summary>
		RelativeTimeFormatter rtfm;
		#region Business Methods

		/// <summary>
		/// Gets the indexed value for the Workorder nested struct list collection
		/// </summary>
		public WorkorderQuoteScheduledUserList.WorkorderQuoteScheduledUserListInfo this[int Item]
		{
			// Positional access; the cast cannot fail for rows added by DataPortal_Fetch, since
			// only WorkorderQuoteScheduledUserListInfo values are put into InnerList.
			get { return (WorkorderQuoteScheduledUserList.WorkorderQuoteScheduledUserListInfo)List[Item]; }
		}

		/// <summary>
		/// Returns the display text of the item with the matching workorder quote id
		/// </summary>
		/// <param name="ItemID">Workorder ID</param>
		public string this[Guid ItemID]
		{
			get
			{
				foreach (WorkorderQuoteScheduledUserListInfo child in List)
				{
					// Matches on the scheduled-user id, not the workorder or quote id, and returns
					// the first match's workorder item summary; a linear scan, so cost grows with
					// list size.
					if (child.mWorkorderItemScheduledUserID == ItemID)
						return child.mWorkorderItemSummary;
				}
				// No exception when nothing matches; the caller gets a readable placeholder
				// holding the searched id instead.
				return "Missing: " + ItemID.ToString();
			}
		}

		/// <summary>
		/// Check if item in collection
		/// </summary>
		/// <param name="obj">Item to look for</param>
		public bool Contains(WorkorderQuoteScheduledUserListInfo obj)
		{
			foreach (WorkorderQuoteScheduledUserListInfo child in List)
			{
				// Resolves to the struct's own Equals overload, so two rows count as equal
				// whenever their scheduled-user ids match, whatever their other fields hold.
				if (child.Equals(obj))
					return true;
			}
			return false;
		}

		#endregion //Business Methods

		#region Static helpers

		/// <summary>
		/// Key identifying this list for reporting
		/// </summary>
		public static string ReportKey
		{
			get { return "WorkorderQuoteScheduledUserList"; }
		}

		/// <summary>
		/// Key of the detailed report, none for this list
		/// </summary>
		public static string DetailedReportKey
		{
			get { return ""; }
		}

		/// <summary>
		/// Base object type of this list
		/// </summary>
		public static RootObjectTypes BaseObjectType
		{
			get { return RootObjectTypes.WorkorderQuote; }
		}

		/// <summary>
		/// Type of the records held in this list
		/// </summary>
		public static Type ListRecordType
		{
			get { return typeof(WorkorderQuoteScheduledUserListInfo); }
		}

		/// <summary>
		/// Localized text key for this list
		/// </summary>
		public string LocaleKey
		{
			get { return "WorkorderItem.Label.ScheduledUsers"; }
		}

		/// <summary>
		/// Name of the ID field of the records
		/// </summary>
		public static string IDField
		{
			// Must match the name of the hidden scheduled-user id property on the row struct,
			// which is the key Equals and the string indexer use.
			get { return "LT_WorkorderItemScheduledUser_Label_ID"; }
		}

		/// <summary>
		/// Name of the ID field used for the detailed list
		/// </summary>
		public static string IDFieldDetailed
		{
			// Borrows the detailed-id field name from WorkorderQuoteList, so a change there also
			// changes this list's detailed id field.
			get { return WorkorderQuoteList.IDFieldDetailed; }
		}

		#endregion //Static helpers

		#region Factory Methods

		/// <summary>
		/// Initializes a new instance of the <see cref="WorkorderQuoteScheduledUserList"/> class.
		/// </summary>
		protected WorkorderQuoteScheduledUserList()
		{
			// Reads User.CurrentUserLanguage at construction time, so relative start dates are
			// worded in the language of whoever creates the list, including the empty lists
			// returned without a fetch.
			rtfm = RelativeTimeFormatter.GetItem(User.CurrentUserLanguage);
		}

		#endregion //Initialization

		#region Nested Struct

		/// <summary>
		///WorkorderQuote grid list struct definition
		/// </summary>
		[Serializable()]
		public struct WorkorderQuoteScheduledUserListInfo
		{

			/// <summary>
			/// One grid row. Because DataPortal_Fetch declares the struct local without new, C#
			/// requires every field to be assigned before the value is added to the list; a new
			/// field here needs a matching assignment in the fetch loop or the code will not
			/// compile.
			/// </summary>
			internal Guid mWorkorderID;

			[Display(DisplayType.Hidden)]
			public Guid LT_Workorder_Label_ID { get { return mWorkorderID; } }
			/// <summary>
			/// Holds the workorder id as its value but the quote number as its text, so the cell
			/// shows the quote number while it refers to the workorder record.
			/// </summary>
			internal GridNameValueCellItem mWorkorder;

			/// <summary>
			/// The two column names pair the shown quote-number column with the workorder id column
			/// from the fetch query.
			/// </summary>
			[SqlColumnName("aWorkorderQuote.aQuoteNumber", "aWorkorder.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderQuote, CompareAs = CompareType.StringToInt32)]
			public GridNameValueCellItem LT_O_WorkorderQuote { get { return mWorkorder; } }

			internal GridNameValueCellItem mClient;


			internal GridNameValueCellItem mProject;


			internal GridNameValueCellItem mRegion;

			internal GridNameValueCellItem mCategory;

			/// <summary>
			/// Filled by casting the stored Int16 quote status straight to the enum; any stored
			/// number outside the enum still casts without error.
			/// </summary>
			internal WorkorderQuoteStatusTypes mQuoteStatusType;

			[Display(DisplayType.ListQuoteStatusTypes)]
			public WorkorderQuoteStatusTypes LT_WorkorderQuote_Label_QuoteStatusType { get { return mQuoteStatusType; } }

			/// <summary>
			/// Plain text, not an id cell: the fetch replaces the preparer id with the name from
			/// the user pick list.
			/// </summary>
			internal string mPreparedBy;

			[SqlColumnName("grid")]
			[Display(DisplayType.Text)]
			public string LT_WorkorderQuote_Label_PreparedByID { get { return mPreparedBy; } }

			internal SmartDate mQuoteRequestDate;

			/// <summary>
			/// Date getters return SmartDate.DBValue, giving the grid an object rather than a
			/// SmartDate.
			/// </summary>
			[Display(DisplayType.DateTime)]
			public object LT_WorkorderQuote_Label_QuoteRequestDate { get { return mQuoteRequestDate.DBValue; } }

			internal SmartDate mValidUntilDate;

			[Display(DisplayType.DateTime)]
			public object LT_WorkorderQuote_Label_ValidUntilDate { get { return mValidUntilDate.DBValue; } }

			internal SmartDate mDateSubmitted;

			[Display(DisplayType.DateTime)]
			public object LT_WorkorderQuote_Label_DateSubmitted { get { return mDateSubmitted.DBValue; } }

			internal SmartDate mDateApproved;

			[Display(DisplayType.DateTime)]
			public object LT_WorkorderQuote_Label_DateApproved { get { return mDateApproved.DBValue; } }

			internal string mIntroduction;

			[Display(DisplayType.Text)]
			public string LT_WorkorderQuote_Label_Introduction { get { return mIntroduction; } }

			[SqlColumnName("aClient.aName", "aClient.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Client)]
			public GridNameValueCellItem LT_O_Client { get { return mClient; } }

			[SqlColumnName("aProject.aName", "aProject.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Project)]
			public GridNameValueCellItem LT_O_Project { get { return mProject; } }

			[SqlColumnName("aRegion.aName", "aRegion.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region)]
			public GridNameValueCellItem LT_O_Region { get { return mRegion; } }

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

			/// <summary>
			/// Client group and dispatch zone come from the client row, not from the workorder,
			/// through the client joins in the query.
			/// </summary>
			internal GridNameValueCellItem mClientGroup;

			[SqlColumnName("aClientGroup.aName", "aClientGroup.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.ClientGroup)]
			public GridNameValueCellItem LT_O_ClientGroup { get { return mClientGroup; } }

			internal GridNameValueCellItem mDispatchZone;

			[SqlColumnName("aDispatchZone.aName", "aDispatchZone.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.DispatchZone)]
			public GridNameValueCellItem LT_O_DispatchZone { get { return mDispatchZone; } }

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

			/// <summary>
			/// ColorField names the hidden WorkorderItemStatusARGB property, so renaming that
			/// property breaks the status cell's coloring.
			/// </summary>
			[SqlColumnName("aWorkorderItemStatus.aName", "aWorkorderItem.aWorkorderStatusID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderStatus, Color = true, ColorField = "WorkorderItemStatusARGB")]
			public GridNameValueCellItem LT_WorkorderItem_Label_WorkorderStatusID { get { return mWorkorderItemStatus; } }


			/// <summary>
			/// Holds the unit id as its value; the fetch builds the text from model, vendor, serial
			/// and description together.
			/// </summary>
			internal GridNameValueCellItem mSerial;

			[SqlColumnName("aUnit.aSerial", "aWorkorderItem.aUnitID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Unit)]
			public GridNameValueCellItem LT_Unit_Label_Serial { get { return mSerial; } }

			/// <summary>
			/// Text joins the model name and model number; the id is the unit's model id, not the
			/// unit id.
			/// </summary>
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

			/// <summary>
			/// Status color as a single Int32 read from the status table; hidden, used only through
			/// ColorField above.
			/// </summary>
			internal int mWorkorderItemStatusARGB;
			[Display(DisplayType.Hidden)]
			public int WorkorderItemStatusARGB { get { return mWorkorderItemStatusARGB; } }

			/// <summary>
			/// Key of the row: one value per scheduled-user record. Equals, Contains, the string
			/// indexer and the id-list filter all match on it.
			/// </summary>
			internal Guid mWorkorderItemScheduledUserID;
			[Display(DisplayType.Hidden)]
			public Guid LT_WorkorderItemScheduledUser_Label_ID { get { return mWorkorderItemScheduledUserID; } }

			internal decimal mEstimatedQuantity;

			[Display(DisplayType.DecimalNumber)]
			public decimal LT_WorkorderItemScheduledUser_Label_EstimatedQuantity { get { return mEstimatedQuantity; } }

			internal GridNameValueCellItem mUserID;
			[SqlColumnName("aUser_1.aLastName", "aWorkorderItemScheduledUser.aUserID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.User)]
			public GridNameValueCellItem LT_WorkorderItemScheduledUser_Label_UserID { get { return mUserID; } }

			/// <summary>
			/// Start date as relative text, such as the time until or since start, fixed at fetch
			/// time against one reference time and not refreshed later.
			/// </summary>
			internal GridRelativeTimeCellItem mStartDateRelative;
			[SqlColumnName("aWorkorderItemScheduledUser.aStartDate")]
			[Display(DisplayType.Text)]
			public GridRelativeTimeCellItem LT_WorkorderItemScheduledUser_Label_StartDateRelative { get { return mStartDateRelative; } }




			internal SmartDate mStartDate;

			[Display(DisplayType.DateTime)]
			public object LT_WorkorderItemScheduledUser_Label_StartDate { get { return mStartDate.DBValue; } }

			internal SmartDate mStopDate;

			[Display(DisplayType.DateTime)]
			public object LT_WorkorderItemScheduledUser_Label_StopDate { get { return mStopDate.DBValue; } }



			/// <summary>
			/// Value is the scheduled user's service rate id; text is the rate name from the rate
			/// pick list, or blank when no rate is set.
			/// </summary>
			internal GridNameValueCellItem mServiceRateID;
			[SqlColumnName("aRate.aName", "aWorkorderItemScheduledUser.aServiceRateID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Rate)]
			public GridNameValueCellItem LT_WorkorderItemScheduledUser_Label_ServiceRateID { get { return mServiceRateID; } }

			/// <summary>
			/// Account number read straight from the joined rate row, not from the pick list.
			/// </summary>
			internal string mLaborServiceRateAccountNumber;

			[SqlColumnName("aRate.AACCOUNTNUMBER")]
			[Display(DisplayType.Text, RootObjectType = RootObjectTypes.Rate)]
			public string LT_Rate_Label_AccountNumber { get { return mLaborServiceRateAccountNumber; } }

			/// <summary>
			/// Provides equality evaluation for the GridNameValueCellItem listcollection of Workorder Quotes
			/// </summary>
			/// <param name="obj">Struct to evaluate</param>
			public bool Equals(WorkorderQuoteScheduledUserListInfo obj)
			{
				// Compares only the scheduled-user id; a row fetched twice with changed details
				// still counts as equal.
				return mWorkorderItemScheduledUserID.Equals(obj.mWorkorderItemScheduledUserID);
			}
		}//end struct WorkorderQuoteScheduledUserListInfo



		#endregion //Nested struct

		#region Criteria
		/// <summary>
		///Internal criteria definition
		/// </summary>
		[Serializable()]
		class Criteria
		{
			/// <summary>
			/// Null IDList selects the criteria-XML path; a non-null list selects rows by
			/// scheduled-user id and ignores CriteriaXML.
			/// </summary>
			public List<Guid> IDList;
			public string CriteriaXML;
			/// <summary>
			/// Values above zero cap the row count with TOP; zero or negative means no cap.
			/// </summary>
			public int MaxRecords;

			/// <summary>
			/// Plain carrier of the fetch arguments; it is marked Serializable so the DataPortal
			/// can pass it to DataPortal_Fetch.
			/// </summary>
			public Criteria(string _CriteriaXML, List<Guid> _IDList, int _MaxRecords)
			{
				CriteriaXML = _CriteriaXML;
				IDList = _IDList;
				MaxRecords = _MaxRecords;
			}
		}//end Criteria definition
		#endregion //Criteria

		#region Data Access



		/// <summary>
		/// Returns a collection of items by supplied search criteria.
		/// </summary>
		/// <param name="Filter">xmlstring search parameter</param>
		/// <returns>The list of Workorder Quote items</returns>
		internal static WorkorderQuoteScheduledUserList Get(
			string Filter, int MaxRecords, List<Guid> IDList)
		{
			// Passes both a filter and an id list; when IDList is non-null, the fetch uses the ids
			// and Filter has no effect.
			return (WorkorderQuoteScheduledUserList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
		}

		/// <summary>
		/// Returns the list filtered and sorted by the supplied xml criteria
		/// </summary>
		/// <returns>The list of Workorder Quote scheduled users</returns>
		public static WorkorderQuoteScheduledUserList GetList(string xmlCriteria)
		{
			// MaxRecords -1 means no TOP clause, and a null id list means the rows come from the
			// XML criteria with the region filter applied.
			return (WorkorderQuoteScheduledUserList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
		}

		/// <summary>
		/// Wraps one id in a one-item list, so the fetch returns at most the rows for that
		/// scheduled user.
		/// </summary>
		public static WorkorderQuoteScheduledUserList GetListForSingleItem(Guid WorkorderItemScheduledUserID)
		{
			return GetListFromIDList(new List<Guid>() { WorkorderItemScheduledUserID });
		}

		public static WorkorderQuoteScheduledUserList GetListFromIDList(List<Guid> IDList)
		{
			// Returns an empty list without any query; the id-list SQL builder trims a trailing
			// comma and needs at least one id to produce a valid IN list.
			if (IDList.Count == 0)
				return new WorkorderQuoteScheduledUserList();

			// Empty criteria text is unused on this path because the non-null id list takes
			// precedence.
			return (WorkorderQuoteScheduledUserList)DataPortal.Fetch(new Criteria("", IDList, -1));
		}

		public static WorkorderQuoteScheduledUserList GetEmptyList()
		{
			// A list with no rows and no database access, still with its formatter set by the
			// constructor.
			return new WorkorderQuoteScheduledUserList();
		}

		/// <summary>
		/// Gets list from dataportal GET request
		/// </summary>
		/// <param name="Criteria"></param>
		protected override void DataPortal_Fetch(object Criteria)
		{
			//Get lists for picklist lookup assignment later
			UserPickList ml_UserPL = UserPickList.GetList(false);
			// Both pick lists are loaded once before the reader opens, so each row does a name
			// lookup in memory instead of a query per row.
			RatePickList ml_rtpl = RatePickList.GetList(false);

			// Cast back to the Criteria type that each factory method passes.
			Criteria crit = (Criteria)Criteria;


			// Taken once before the loop, so every row's relative start date is measured from the
			// same moment.
			DateTime mCurrentDateTime = DBUtil.CurrentWorkingDateTime;


			SafeDataReader dr = null;
			try
			{
				DBCommandWrapper SQLcommand = null;
				// One row per scheduled user: the inner joins keep only clients with workorders
				// that have a quote, and the final IS NOT NULL turns the left join to scheduled
				// users into a required match. The workorder type is tested against a fixed value.
				// The token ~MAXRECS~ is replaced before use, for example MaxRecords 50 gives
				// SELECT TOP 50.
				string sql =
				@"SELECT ~MAXRECS~
					ACLIENT.aName AS aClientName,
					ACLIENT.aID AS aClientID,
					aWorkorder.aInternalReferenceNumber, 
					 aWorkorder.aCustomerReferenceNumber, 
					 
					aProject.aName AS aProjectName,
					aProject.aID AS aProjectID,
					aRegion.aName AS aRegionName, 
					 aRegion.aID AS aRegionID,
					aWorkorder.aOnsite, 
					 aWorkorder.aClosed,
					aWorkorder.aServiceCompleted, 
					 aWorkorder.aCustomerContactName, 
					 aWorkorder.aSummary,
					aWorkorderCategory.aName AS aWorkorderCategoryName,
					aWorkorderCategory.aID AS aWorkorderCategoryID, 

					aWorkorderQuote.aQuoteNumber,
					ACLIENT.aDispatchZoneID, 
					 aDispatchZone.aName AS aDispatchZoneName, 
					 ACLIENT.aClientGroupID,
					aClientGroup.aName AS aClientGroupName,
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
					AWORKORDERITEM.aTechNotes, 
					 AWORKORDERITEM.aWarrantyService,
					AWORKORDERITEM.aID AS aWorkorderItemID,

					aWorkorderQuote.aQuoteStatusType,
					aWorkorderQuote.aPreparedByID,
					aWorkorderQuote.aIntroduction,
					aWorkorderQuote.aValidUntilDate,
					aWorkorderQuote.aDateSubmitted,
					aWorkorderQuote.aDateApproved,
					aWorkorderQuote.aQuoteRequestDate, 
					 aUser.aLastName,
					aWorkorderQuote.aWorkorderID, 
					 aWorkorder.aID,
					aWorkorderItemScheduledUser.aID AS aWorkorderItemScheduledUserID,
					aWorkorderItemScheduledUser.aUserID AS aScheduledUserID,
					aWorkorderItemScheduledUser.aEstimatedQuantity,
					aWorkorderItemScheduledUser.aStartDate, 
					aWorkorderItemScheduledUser.aStopDate,
					aWorkorderItemScheduledUser.aServiceRateID AS aScheduledUserRateID,
					aRate.AACCOUNTNUMBER AS aRateAccount
				FROM
					ACLIENT 
					LEFT OUTER JOIN ADISPATCHZONE ON (ACLIENT.ADISPATCHZONEID=ADISPATCHZONE.AID) 
					LEFT OUTER JOIN ACLIENTGROUP ON (ACLIENT.ACLIENTGROUPID=ACLIENTGROUP.AID)
					INNER JOIN AWORKORDER ON (ACLIENT.AID=AWORKORDER.ACLIENTID) 
					LEFT OUTER JOIN AREGION ON (ACLIENT.AREGIONID=AREGION.AID) 
					LEFT OUTER JOIN AWORKORDERCATEGORY ON (AWORKORDER.AWORKORDERCATEGORYID=AWORKORDERCATEGORY.AID) 
					INNER JOIN AWORKORDERQUOTE ON (AWORKORDERQUOTE.AWORKORDERID=AWORKORDER.AID) 
					LEFT OUTER JOIN aUser ON (aWorkorderQuote.aPreparedByID = aUser.aID) 
					LEFT OUTER JOIN APROJECT ON (APROJECT.AID=AWORKORDER.APROJECTID)
					LEFT OUTER JOIN AWORKORDERITEM ON (AWORKORDER.AID=AWORKORDERITEM.AWORKORDERID)
					LEFT OUTER JOIN AWORKORDERSTATUS aWorkorderItemStatus ON (AWORKORDERITEM.AWORKORDERSTATUSID=aWorkorderItemStatus.AID)
					LEFT OUTER JOIN APRIORITY ON (AWORKORDERITEM.APRIORITYID=APRIORITY.AID)
					LEFT OUTER JOIN AUNITSERVICETYPE ON (AWORKORDERITEM.AWORKORDERITEMUNITSERVICETYPEID=AUNITSERVICETYPE.AID)
					LEFT OUTER JOIN AWORKORDERITEMTYPE ON (AWORKORDERITEM.ATYPEID=AWORKORDERITEMTYPE.AID)
					LEFT OUTER JOIN AUNIT ON (AUNIT.AID=AWORKORDERITEM.AUNITID)
					LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID=AUNITMODEL.AID)
					LEFT OUTER JOIN AVENDOR aUnitModelVendor ON (AUNITMODEL.AVENDORID=aUnitModelVendor.AID)
					LEFT OUTER JOIN AWORKORDERITEMSCHEDULEDUSER ON (AWORKORDERITEM.AID=AWORKORDERITEMSCHEDULEDUSER.AWORKORDERITEMID)
					LEFT OUTER JOIN ARATE ON (AWORKORDERITEMSCHEDULEDUSER.ASERVICERATEID=ARATE.AID)
					LEFT OUTER JOIN AUSER aUser_1 ON (AWORKORDERITEMSCHEDULEDUSER.AUSERID=aUser_1.AID)
				WHERE (aWorkorder.aWorkorderType = 3) AND (aWorkorderItemScheduledUser.aID IS NOT NULL) ";

				//Append "Top X" if MaxRecords is greater than 0
				if (crit.MaxRecords > 0)
					sql = sql.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
				else
					sql = sql.Replace("~MAXRECS~", "");


				// Sort used only on the id-list path, which ignores the grid sort order held in
				// the criteria XML.
				string forceSQLSortFieldName = " aWorkorder.aID ";
				// For ids A and B this builds AND (aWorkorderItemScheduledUser.aID in
				// ('{A}','{B}')), upper-case and in braces, and then orders by workorder id.
				if (crit.IDList != null)
				{
					StringBuilder sb = new StringBuilder();
					sb.Append(" AND (aWorkorderItemScheduledUser.aID in (");
					foreach (Guid g in crit.IDList)
					{
						sb.Append("'");
						sb.Append("{");
						// Ids are written as upper-case text in braces inside quotes, so the
						// database compares them as string literals.
						sb.Append(g.ToString().ToUpperInvariant());
						sb.Append("}");
						sb.Append("',");
					}
					// Drops the comma after the last id; with an empty list this would remove the
					// opening parenthesis instead, which is why GetListFromIDList returns early on
					// zero ids.
					sb.Length = sb.Length - 1;
					sb.Append(")) ");
					// This path skips DBUtil.AddRegionFilter, so rows chosen by id are not passed
					// through the region filter.
					SQLcommand = DBUtil.DB.GetSqlStringCommandWrapper(sql +
						sb.ToString() +
						" ORDER BY " +
						forceSQLSortFieldName);
				}
				else
				{
					// Filter conditions from the criteria XML come first, then the sort clause,
					// and the whole statement passes through DBUtil.AddRegionFilter.
					SQLcommand = DBUtil.DB.GetSqlStringCommandWrapper(
						DBUtil.AddRegionFilter(
							sql +
							AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, false)
							+ " "
							+ AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML)));
				}


				// Wrapped in SafeDataReader, whose typed getters the loop uses for every column,
				// including those from left-joined tables.
				dr = new SafeDataReader(DBUtil.DB.ExecuteReader(SQLcommand));

				while (dr.Read())
				{
					// Declared without new; the loop must set every field before the add below.
					WorkorderQuoteScheduledUserListInfo te;

					//Workorder quote

					te.mWorkorderID = dr.GetGuid("aWorkorderID");
					// Quote number read as Int32 and turned into text for the cell, while the
					// workorder id is kept as its value.
					te.mWorkorder = new GridNameValueCellItem(dr.GetGuid("aWorkorderID"), dr.GetInt32("aQuoteNumber").ToString(),
						RootObjectTypes.Workorder);

					te.mQuoteStatusType = (WorkorderQuoteStatusTypes)dr.GetInt16("aQuoteStatusType");
					// Preparer id becomes a display name through the user pick list loaded before
					// the query.
					te.mPreparedBy = ml_UserPL[dr.GetGuid("aPreparedByID")];
					// Each stored date goes through DBUtil.ToLocal before it is stored, and the
					// same is done for the item and labor dates below.
					te.mQuoteRequestDate = DBUtil.ToLocal(dr.GetSmartDate("aQuoteRequestDate"));
					te.mValidUntilDate = DBUtil.ToLocal(dr.GetSmartDate("aValidUntilDate"));
					te.mDateSubmitted = DBUtil.ToLocal(dr.GetSmartDate("aDateSubmitted"));
					te.mDateApproved = DBUtil.ToLocal(dr.GetSmartDate("aDateApproved"));
					te.mIntroduction = dr.GetString("aIntroduction");
					// Client, project, region and category cells each pair a joined id column with
					// its name column; the aliases must match the SELECT list.
					te.mClient = new GridNameValueCellItem(dr.GetGuid("aClientID"), dr.GetString("aClientName"), RootObjectTypes.Client);

					te.mProject = new GridNameValueCellItem(dr.GetGuid("aProjectID"), dr.GetString("aProjectName"), RootObjectTypes.Project);
					te.mRegion = new GridNameValueCellItem(dr.GetGuid("aRegionID"), dr.GetString("aRegionName"), RootObjectTypes.Region);
					te.mCategory = new GridNameValueCellItem(dr.GetGuid("aWorkorderCategoryID"), dr.GetString("aWorkorderCategoryName"), RootObjectTypes.WorkorderCategory);
					te.mInternalReferenceNumber = dr.GetString("aInternalReferenceNumber");
					te.mCustomerReferenceNumber = dr.GetString("aCustomerReferenceNumber");
					te.mCustomerContactName = dr.GetString("aCustomerContactName");
					te.mSummary = dr.GetString("aSummary");
					te.mOnsite = dr.GetBoolean("aOnsite");
					te.mServiceCompleted = dr.GetBoolean("aServiceCompleted");
					// Dispatch zone and client group come from the client row's own foreign keys.
					te.mDispatchZone = new GridNameValueCellItem(dr.GetGuid("aDispatchZoneID"), dr.GetString("aDispatchZoneName"),
						RootObjectTypes.DispatchZone);
					te.mClientGroup = new GridNameValueCellItem(dr.GetGuid("aClientGroupID"), dr.GetString("aClientGroupName"),
						RootObjectTypes.ClientGroup);

					//Workorder item
					te.mWorkorderItemID = dr.GetGuid("aWorkorderItemID");
					// Item summary is also the text the string indexer returns for this row's
					// scheduled-user id.
					te.mWorkorderItemSummary = dr.GetString("aWORKORDERITEMSUMMARY");
					te.mWorkorderItemType = new GridNameValueCellItem(dr.GetGuid("aTypeID"), dr.GetString("aTypeName"), RootObjectTypes.WorkorderItemType);

					te.mRequestDate = DBUtil.ToLocal(dr.GetSmartDate("aRequestDate"));
					te.mPriority = new GridNameValueCellItem(dr.GetGuid("aPriorityID"), dr.GetString("aPriorityName"), RootObjectTypes.Priority);

					te.mWorkorderItemStatus = new GridNameValueCellItem(
						dr.GetGuid("aWorkorderItemStatusID"),
						dr.GetString("aWorkorderItemStatusName"),
						RootObjectTypes.WorkorderStatus);

					//Workorder Item status color value, used to color the status cell
					te.mWorkorderItemStatusARGB = dr.GetInt32("aWIARGB");

					//Seriel number custom formatted fields and abilitiy to route on the whole string
					te.mSerial = new GridNameValueCellItem(
						dr.GetGuid("aUnitID"),
						Unit.UnitNameFormatter(
							dr.GetString("aModelNumber")
							, dr.GetString("aUnitModelName")
							, dr.GetString("aUnitVendorName")
							, dr.GetString("aSerial")
							, dr.GetString("AUNITDESCRIPTION")
							, AyaBizUtils.GlobalSettings.DefaultUnitNameDisplayFormat
						),
						RootObjectTypes.Unit);

					// Model cell text is the model name, passed through AyaBizUtils.SS, followed
					// by the model number.
					te.mUnitModel = new GridNameValueCellItem(dr.GetGuid("aUnitModelID"),
						AyaBizUtils.SS("", dr.GetString("aUnitModelName"), " ") + dr.GetString("aModelNumber"),
						RootObjectTypes.UnitModel);

					// Service type comes from the item's own service-type column, not from the
					// unit.
					te.mWorkorderItemUnitServiceType =
					   new GridNameValueCellItem(dr.GetGuid("aWorkorderItemUnitServiceTypeID"), dr.GetString("aWIUnitServiceTypeName"),
					   RootObjectTypes.UnitServiceType);

					te.mWarrantyService = dr.GetBoolean("aWarrantyService");

					// Row key; set from the scheduled user's id alias, which the WHERE clause
					// requires to be present.
					te.mWorkorderItemScheduledUserID = dr.GetGuid("aWorkorderItemScheduledUserID");
					te.mEstimatedQuantity = dr.GetDecimal("aEstimatedQuantity");

					// The scheduled user's name is resolved through the same user pick list used
					// for the quote preparer.
					Guid mUserID = dr.GetGuid("aScheduledUserID");
					te.mUserID = new GridNameValueCellItem(mUserID, ml_UserPL[mUserID], RootObjectTypes.User);

					//Labour Dates formatting
					te.mStartDate = DBUtil.ToLocal(dr.GetSmartDate("aStartDate"));
					// Uses the start date after ToLocal and the single reference time, so all rows
					// are worded against one clock.
					te.mStartDateRelative = new GridRelativeTimeCellItem(rtfm.Format(mCurrentDateTime, te.mStartDate));
					te.mStopDate = DBUtil.ToLocal(dr.GetSmartDate("aStopDate"));

					// Rate pick-list lookup happens only for a non-empty rate id; an empty id gets
					// a blank-named cell with no lookup.
					Guid mLaborRateID = dr.GetGuid("aScheduledUserRateID");
					if (mLaborRateID != Guid.Empty)
					{
						// The displayed name is taken from the pick-list entry for this rate id,
						// not from the joined rate table.
						RatePickList.RatePickListInfo mRatePickListInfo = ml_rtpl[mLaborRateID];
						te.mServiceRateID =
						new GridNameValueCellItem(mLaborRateID, mRatePickListInfo.Name, RootObjectTypes.Rate);
					}
					else
						te.mServiceRateID = new GridNameValueCellItem(mLaborRateID, "", RootObjectTypes.Rate);
					// Read from the rate join whether or not a rate id was set.
					te.mLaborServiceRateAccountNumber = dr.GetString("aRateAccount");


					//add to list
					InnerList.Add(te);
				}
			}
			finally
			{
				// Closes the reader even when building a row throws; the null check covers
				// failures before the reader is opened, such as while building the SQL command.
				if (dr != null)
					dr.Close();
			}
		}//eof dp fetch

		#endregion //Data Access
	}//eof class


}//eof namespace
