using System;
using System.Text;
using System.Data;
using System.Data.SqlClient;
using System.Data.Common;
using System.Collections.Generic;
using GARRATO.GarroNex.DAL;
using GARRATO.Data;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// A read-only collection of <see cref="WorkorderQuoteItemList"/> objects.
	/// </summary>
	[Serializable()]
	public class WorkorderQuoteItemList : ReadOnlyCollectionBase
	{
        RelativeTimeFormatter rtfm;

        protected WorkorderQuoteItemList()
        {
            rtfm = RelativeTimeFormatter.GetItem(User.CurrentUserLanguage);
        }

		#region Business Methods

	    /// <summary>
	    /// The collection of information
	    /// for <see cref="WorkorderQuoteItemListInfo"/> items.
	    /// </summary>
	    /// <param name="Item">Row index.</param>
	    /// <returns>Collection of <see cref="WorkorderQuoteItemList"/> items.</returns>
        ///
	    public WorkorderQuoteItemListInfo this[int Item]
	    {
		    get { return (WorkorderQuoteItemListInfo)(this.List[Item]); }
	    }


	    /// <summary>
	    /// The collection of information
	    /// for <see cref="WorkorderQuoteItemListInfo"/> items by ID.
	    /// </summary>
	    /// <param name="ItemID">Key value for item to return.</param>
	    /// <returns>Collection of <see cref="WorkorderQuoteItemList"/> items.</returns>
	    public string this[System.Guid ItemID]
	    {
		    get
		    {
			    foreach (WorkorderQuoteItemListInfo item in this.List)
			    {
				    if (item.mWorkorder.Value == ItemID)
				    {
					    return item.mWorkorder.Display;
				    }
			    }
			    return "Missing: " + ItemID.ToString();
		    }
	    }

        /// <summary>
		/// Determines whether a <see cref="WorkorderQuoteItemListInfo"/> item is in the collection.
		/// </summary>
		/// <param name="obj">The <see cref="WorkorderQuoteItemListInfo"/> item to search for.</param>
		/// <returns>
		/// 	<c>true</c> if the <see cref="WorkorderQuoteItemListInfo"/> item is found; otherwise, <c>false</c>.
		/// </returns>
		public bool Contains(WorkorderQuoteItemListInfo obj)
		{
			foreach (WorkorderQuoteItemListInfo item in this.List)
			{
				if (item.Equals(obj))
				{
					return true;
				}
			}
			return false;
		}
        
        

        /// <summary>
	    /// Key for reports based on this business object collection type
        /// "Id" is a special code and will automatically use the value in IDProperty as the key
	    /// </summary>
        public static string ReportKey
        {
            get
            {
                return "WorkorderQuoteItemList";
            }
        }

        /// <summary>
        /// Key for detailed reports based on this business object collection type if any (empty if not)
        /// "Id" is a special code and will automatically use the value in IDProperty as the key
        /// </summary>
        public static string DetailedReportKey
        {
            get
            {
                return WorkorderQuoteDetailedReportData.ReportKey;
            }
        }

        /// <summary>
        /// Base Type of object for serializing list of them in a grid layout
        /// </summary>
        public static RootObjectTypes BaseObjectType
        {
            get { return RootObjectTypes.WorkorderQuote; }
        }
        public static System.Type ListRecordType
        {
            get { return typeof(WorkorderQuoteItemListInfo); }
        }

        public string LocaleKey
        {
            get
            { 
                return "WorkorderItem.Label.List"; 
            }
        }
        
        /// <summary>
        /// The PK ID ( GUID ) Field, used for extracting this value from the Csla ListBase derived object
        /// </summary>
        public static string IDField
        {
		    get{return "LT_WorkorderItem_Label_ID";}
        }
        /// <summary>
        /// The PK ID ( GUID ) Field, for detailed version, 
        /// it may be empty if there is no detailed version and the GridValue method will 
        /// use the IDField property instead
        /// </summary>
        public static string IDFieldDetailed
        {
            get { return WorkorderQuoteDetailedReportData.IDField; }
        }

		#endregion

		#region Static Methods

        /// <summary>
        /// Special version of GetList to allow custom record limit
        /// </summary>
        /// <param name="Filter">Special key (optional)</param>
        /// <param name="MaxRecords">How many records to limit</param>
        /// <param name="IDList">Work order item IDs to fetch (optional)</param>
        /// <returns></returns>
        internal static WorkorderQuoteItemList Get(String Filter, int MaxRecords, List<Guid> IDList)
        {
            return (WorkorderQuoteItemList)(DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords)));
        }

	    /// <summary>
	    /// Gets a <see cref="WorkorderQuoteItemList"/> collection.
	    /// </summary>
		public static WorkorderQuoteItemList GetList(String xmlCriteria)
		{
			return (WorkorderQuoteItemList)(DataPortal.Fetch(new Criteria(xmlCriteria, null, -1)));
		}
		public static WorkorderQuoteItemList GetList(String xmlCriteria, int MaxRecords)
		{
			return (WorkorderQuoteItemList)(DataPortal.Fetch(new Criteria(xmlCriteria, null,MaxRecords )));
		}

        /// <summary>
        /// Important : Make sure you use the BaseObjectType or RootObjectTypes.WorkorderQuote to ensure you 
        /// get your type that you expect.Otherwise you 
        /// won't get the right list baseObjType may be different than the string value you pass
        /// </summary>
        /// <param name="WorkorderItemID"></param>
        /// <returns></returns>
        public static WorkorderQuoteItemList GetListForSingleItem(System.Guid WorkorderItemID)
        {
            return GetListFromIDList(new List<Guid> { WorkorderItemID });
        }


        /// <summary>
        /// Important : Make sure you use the BaseObjectType or RootObjectTypes.WorkorderQuote to ensure you 
        /// get your type that you expect.Otherwise you 
        /// won't get the right list baseObjType may be different than the string value you pass
        /// </summary>
        /// <param name="IDList"></param>
        /// <returns></returns>
        public static WorkorderQuoteItemList GetListFromIDList(List<System.Guid> IDList)
        {
            if (IDList.Count == 0)
                return new WorkorderQuoteItemList();
            else
                return (WorkorderQuoteItemList)(DataPortal.Fetch(new Criteria("", IDList, -1)));
        }

	    /// <summary>
	    /// Returns an empty list so UI can initialize itself
	    /// </summary>
	    /// <returns></returns>
	    public static WorkorderQuoteItemList GetEmptyList()
	    {
		    return new WorkorderQuoteItemList();
	    }
        #endregion

		#region Data Access

        /// <summary>
        /// Fetch the list from the database
        /// </summary>
        /// <param name="Criteria"></param>
        protected override void DataPortal_Fetch(object Criteria)
        {
            WorkorderQuoteItemList.Criteria crit = (WorkorderQuoteItemList.Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                DBCommandWrapper cm = null;
                string q = "SELECT ~MAXRECS~ ACLIENT.aName AS aClientName, ACLIENT.aID AS aClientID, aWorkorder.aInternalReferenceNumber,  aWorkorder.aCustomerReferenceNumber,  aProject.aName AS aProjectName, aProject.aID AS aProjectID, aRegion.aName AS aRegionName,  aRegion.aID AS aRegionID, aWorkorder.aOnsite,  aWorkorder.aClosed, aWorkorder.aServiceCompleted,  aWorkorder.aCustomerContactName,  aWorkorder.aSummary, aWorkorderCategory.aName AS aWorkorderCategoryName, aWorkorderCategory.aID AS aWorkorderCategoryID,   aWorkorderQuote.aQuoteNumber, ACLIENT.aDispatchZoneID,  aDispatchZone.aName AS aDispatchZoneName,  ACLIENT.aClientGroupID, aClientGroup.aName AS aClientGroupName, AWORKORDERITEM.aSummary AS aWORKORDERITEMSUMMARY, AWORKORDERITEM.aTypeID,  aWorkorderItemType.aName AS aTypeName,  AWORKORDERITEM.aRequestDate, aPriority.aName AS aPriorityName, AWORKORDERITEM.aPriorityID,  AWORKORDERITEM.aWorkorderStatusID AS aWorkorderItemStatusID, aWorkorderItemStatus.aName AS aWorkorderItemStatusName, AWORKORDERITEM.aUnitID,  aUnitModel.aName AS aUnitModelName, aUnitModel.aModelNumber,  aUnitModelVendor.aName AS aUnitVendorName, aUnit.aSerial, AUNIT.ADESCRIPTION AS AUNITDESCRIPTION,  aUnit.aUnitModelID, AWORKORDERITEM.aWorkorderItemUnitServiceTypeID,  aUnitServiceType.aName AS aWIUnitServiceTypeName, AWORKORDERITEM.aTechNotes,  AWORKORDERITEM.aWarrantyService,  AWORKORDERITEM.aID AS aWorkorderItemID,  aWorkorderQuote.aQuoteStatusType,  aWorkorderQuote.aPreparedByID, aWorkorderQuote.aIntroduction,  aWorkorderQuote.aValidUntilDate,  aWorkorderQuote.aDateSubmitted, aWorkorderQuote.aDateApproved,  aWorkorderQuote.aQuoteRequestDate,  aUser.aFirstName, aUser.aLastName,  aUser.aInitials, aUser.aEmployeeNumber,  aWorkorderQuote.aWorkorderID,  aWorkorder.aID FROM  ACLIENT  LEFT OUTER JOIN ADISPATCHZONE ON (ACLIENT.ADISPATCHZONEID=ADISPATCHZONE.AID)  LEFT OUTER JOIN ACLIENTGROUP ON (ACLIENT.ACLIENTGROUPID=ACLIENTGROUP.AID)  INNER JOIN AWORKORDER ON (ACLIENT.AID=AWORKORDER.ACLIENTID)  LEFT OUTER JOIN AREGION ON (ACLIENT.AREGIONID=AREGION.AID)  LEFT OUTER JOIN AWORKORDERCATEGORY ON (AWORKORDER.AWORKORDERCATEGORYID=AWORKORDERCATEGORY.AID)  INNER JOIN AWORKORDERQUOTE ON (AWORKORDERQUOTE.AWORKORDERID=AWORKORDER.AID)  LEFT OUTER JOIN aUser ON (aWorkorderQuote.aPreparedByID = aUser.aID)  LEFT OUTER JOIN APROJECT ON (APROJECT.AID=AWORKORDER.APROJECTID)  LEFT OUTER JOIN AWORKORDERITEM ON (AWORKORDER.AID=AWORKORDERITEM.AWORKORDERID)  LEFT OUTER JOIN AWORKORDERSTATUS aWorkorderItemStatus ON (AWORKORDERITEM.AWORKORDERSTATUSID=aWorkorderItemStatus.AID)  LEFT OUTER JOIN APRIORITY ON (AWORKORDERITEM.APRIORITYID=APRIORITY.AID)  LEFT OUTER JOIN AUNITSERVICETYPE ON (AWORKORDERITEM.AWORKORDERITEMUNITSERVICETYPEID=AUNITSERVICETYPE.AID)  LEFT OUTER JOIN AWORKORDERITEMTYPE ON (AWORKORDERITEM.ATYPEID=AWORKORDERITEMTYPE.AID)  LEFT OUTER JOIN AUNIT ON (AUNIT.AID=AWORKORDERITEM.AUNITID)  LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID=AUNITMODEL.AID)  LEFT OUTER JOIN AVENDOR aUnitModelVendor ON (AUNITMODEL.AVENDORID=aUnitModelVendor.AID) WHERE (aWorkorder.aWorkorderType = 3) ";

                //Record limit
                string maxRecs = "";
                if (crit.MaxRecords > 0)
                    maxRecs = "TOP " + crit.MaxRecords.ToString();
                q = q.Replace("~MAXRECS~", maxRecs);

                string orderBy = " aWorkorder.aID ";

                if (crit.IDList != null)
                {
                    //Restrict to the requested work order items
                    StringBuilder sbIn = new StringBuilder();
                    sbIn.Append(" AND (aWorkorderItem.aID in (");
                    foreach (Guid id in crit.IDList)
                    {
                        sbIn.Append("'{");
                        sbIn.Append(id.ToString().ToUpperInvariant());
                        sbIn.Append("}',");
                    }
                    sbIn.Length = sbIn.Length - 1;
                    sbIn.Append(")) ");
                    cm = DBUtil.DB.GetSqlStringCommandWrapper(q + sbIn.ToString() + " ORDER BY " + orderBy);
                }
                else
                {
                    cm = DBUtil.DB.GetSqlStringCommandWrapper(
                        DBUtil.AddRegionFilter(q + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, false) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML)));
                }

                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cm));

                while (dr.Read())
                {
                    WorkorderQuoteItemListInfo info = new WorkorderQuoteItemListInfo();

                    //Quote / work order header
                    info.mWorkorderID = dr.GetGuid("aWorkorderID");
                    info.mWorkorder = new GridNameValueCellItem(dr.GetGuid("aWorkorderID"), dr.GetInt32("aQuoteNumber").ToString(), RootObjectTypes.Workorder);
                    info.mQuoteStatusType = (WorkorderQuoteStatusTypes)dr.GetInt16("aQuoteStatusType");
                    info.mPreparedBy = new GridNameValueCellItem(dr.GetGuid("aPreparedByID"),
                        User.NameFormatter(dr.GetString("aFirstName"), dr.GetString("aLastName"), dr.GetString("aInitials"),
                        dr.GetString("aEmployeeNumber"), dr.GetString("AREGIONNAME"), AyaBizUtils.GlobalSettings.DefaultScheduleableUserNameDisplayFormat),
                        RootObjectTypes.User);
                    info.mQuoteRequestDate = DBUtil.ToLocal(dr.GetSmartDate("aQuoteRequestDate"));
                    info.mValidUntilDate = DBUtil.ToLocal(dr.GetSmartDate("aValidUntilDate"));
                    info.mDateSubmitted = DBUtil.ToLocal(dr.GetSmartDate("aDateSubmitted"));
                    info.mDateApproved = DBUtil.ToLocal(dr.GetSmartDate("aDateApproved"));
                    info.mIntroduction = dr.GetString("aIntroduction");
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

                    //Work order item
                    info.mWorkorderItemID = dr.GetGuid("aWorkorderItemID");
                    info.mWorkorderItemSummary = dr.GetString("aWORKORDERITEMSUMMARY");
                    info.mWorkorderItemType = new GridNameValueCellItem(dr.GetGuid("aTypeID"), dr.GetString("aTypeName"), RootObjectTypes.WorkorderItemType);
                    info.mRequestDate = DBUtil.ToLocal(dr.GetSmartDate("aRequestDate"));
                    info.mPriority = new GridNameValueCellItem(dr.GetGuid("aPriorityID"), dr.GetString("aPriorityName"), RootObjectTypes.Priority);
                    info.mWorkorderItemStatus = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemStatusID"), dr.GetString("aWorkorderItemStatusName"), RootObjectTypes.WorkorderStatus);
                    info.mSerial = new GridNameValueCellItem(dr.GetGuid("aUnitID"),
                        Unit.UnitNameFormatter(dr.GetString("aModelNumber"), dr.GetString("aUnitModelName"), dr.GetString("aUnitVendorName"),
                        dr.GetString("aSerial"), dr.GetString("AUNITDESCRIPTION"), AyaBizUtils.GlobalSettings.DefaultUnitNameDisplayFormat),
                        RootObjectTypes.Unit);
                    info.mUnitModel = new GridNameValueCellItem(dr.GetGuid("aUnitModelID"),
                        AyaBizUtils.SS("", dr.GetString("aUnitModelName"), " ") + dr.GetString("aModelNumber"), RootObjectTypes.UnitModel);
                    info.mWorkorderItemUnitServiceType = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemUnitServiceTypeID"), dr.GetString("aWIUnitServiceTypeName"), RootObjectTypes.UnitServiceType);
                    info.mWarrantyService = dr.GetBoolean("aWarrantyService");

                    InnerList.Add(info);
                }
            }
            finally
            {
                if (dr != null) dr.Close();
            }
        }

		/// <summary>
		/// A nested class on the current WorkorderQuoteItemList class, which holds an individual item of data
		/// inside the list
		/// </summary>
		[Serializable()]
		public struct WorkorderQuoteItemListInfo
		{

			[Display(DisplayType.Hidden)]
			public System.Guid LT_Workorder_Label_ID
			{
				get { return mWorkorderID; }
			}
			internal System.Guid mWorkorderID;


			[SqlColumnName("aWorkorderQuote.aQuoteNumber", "aWorkorder.aID"),
			Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderQuote, CompareAs=CompareType.StringToInt32)]
			public GridNameValueCellItem LT_O_WorkorderQuote
			{
				get { return mWorkorder; }
			}
			internal GridNameValueCellItem mWorkorder;



			[Display(DisplayType.ListQuoteStatusTypes)]
			public WorkorderQuoteStatusTypes LT_WorkorderQuote_Label_QuoteStatusType
			{
				get { return mQuoteStatusType; }
			}
			internal WorkorderQuoteStatusTypes mQuoteStatusType;


			[SqlColumnName("aUser.aLastName", "aWorkorderQuote.aPreparedByID"),
			Display(DisplayType.Button, RootObjectType = RootObjectTypes.User)]
            public GridNameValueCellItem LT_WorkorderQuote_Label_PreparedByID
			{
				get { return mPreparedBy; }
			}
			internal GridNameValueCellItem mPreparedBy;


			[Display(DisplayType.DateTime)]
			public object LT_WorkorderQuote_Label_QuoteRequestDate
			{
				get { return mQuoteRequestDate.DBValue; }
			}
			internal SmartDate mQuoteRequestDate;


			[Display(DisplayType.DateTime)]
			public object LT_WorkorderQuote_Label_ValidUntilDate
			{
				get { return mValidUntilDate.DBValue; }
			}
			internal SmartDate mValidUntilDate;


			[Display(DisplayType.DateTime)]
			public object LT_WorkorderQuote_Label_DateSubmitted
			{
				get { return mDateSubmitted.DBValue; }
			}
			internal SmartDate mDateSubmitted;


			[Display(DisplayType.DateTime)]
			public object LT_WorkorderQuote_Label_DateApproved
			{
				get { return mDateApproved.DBValue; }
			}
			internal SmartDate mDateApproved;


			[Display(DisplayType.Text)]
            public System.String LT_WorkorderQuote_Label_Introduction
			{
				get { return mIntroduction; }
			}
			internal System.String mIntroduction;


			[SqlColumnName("aClient.aName", "aClient.aID"),
			Display(DisplayType.Button, RootObjectType = RootObjectTypes.Client)]
			public GridNameValueCellItem LT_O_Client
			{
				get { return mClient; }
			}
            internal GridNameValueCellItem mClient;


			[SqlColumnName("aProject.aName", "aProject.aID"),
			Display(DisplayType.Button, RootObjectType = RootObjectTypes.Project)]
			public GridNameValueCellItem LT_O_Project
			{
				get { return mProject; }
			}
            internal GridNameValueCellItem mProject;

            [SqlColumnName("aRegion.aName", "aRegion.aID"),
			Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region)]
			public GridNameValueCellItem LT_O_Region
			{
				get { return mRegion; }
			}
            internal GridNameValueCellItem mRegion;

            [SqlColumnName("aWorkorderCategory.aName", "aWorkorderCategory.aID"),
			Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderCategory)]
			public GridNameValueCellItem LT_O_WorkorderCategory
			{
				get { return mCategory; }
			}
			internal GridNameValueCellItem mCategory;


			[Display(DisplayType.Text)]
			public System.String LT_Workorder_Label_InternalReferenceNumber
			{
				get { return mInternalReferenceNumber; }
			}
			internal System.String mInternalReferenceNumber;


			[Display(DisplayType.Text)]
			public System.String LT_Workorder_Label_CustomerReferenceNumber
			{
				get { return mCustomerReferenceNumber; }
			}
			internal System.String mCustomerReferenceNumber;


			[Display(DisplayType.Text)]
			public System.String LT_Workorder_Label_CustomerContactName
			{
				get { return mCustomerContactName; }
			}
			internal System.String mCustomerContactName;


			[Display(DisplayType.Text)]
			public System.String LT_Workorder_Label_Summary
			{
				get { return mSummary; }
			}
			internal System.String mSummary;


			[Display(DisplayType.TrueFalse)]
			public System.Boolean LT_Workorder_Label_Onsite
			{
				get { return mOnsite; }
			}
			internal System.Boolean mOnsite;


			[Display(DisplayType.TrueFalse)]
			public System.Boolean LT_Workorder_Label_ServiceCompleted
			{
				get { return mServiceCompleted; }
			}
			internal System.Boolean mServiceCompleted;


			[SqlColumnName("aClientGroup.aName", "aClientGroup.aID"),
			Display(DisplayType.Button, RootObjectType = RootObjectTypes.ClientGroup)]
			public GridNameValueCellItem LT_O_ClientGroup
			{
				get { return mClientGroup; }
			}
			internal GridNameValueCellItem mClientGroup;


			[SqlColumnName("aDispatchZone.aName", "aDispatchZone.aID"),
			Display(DisplayType.Button, RootObjectType = RootObjectTypes.DispatchZone)]
			public GridNameValueCellItem LT_O_DispatchZone
			{
				get { return mDispatchZone; }
			}
			internal GridNameValueCellItem mDispatchZone;

			[Display(DisplayType.Hidden)]
			public System.Guid LT_WorkorderItem_Label_ID
			{
				get { return mWorkorderItemID; }
			}
			internal System.Guid mWorkorderItemID;

			[Display(DisplayType.Text)]
			public System.String LT_WorkorderItem_Label_Summary
			{
				get { return mWorkorderItemSummary; }
			}
			internal System.String mWorkorderItemSummary;


			[SqlColumnName("aWorkorderItemType.aName", "aWorkorderItem.aTypeID"),
			Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderItemType)]
			public GridNameValueCellItem LT_WorkorderItem_Label_TypeID
			{
				get { return mWorkorderItemType; }
			}
			internal GridNameValueCellItem mWorkorderItemType;


			[Display(DisplayType.DateTime)]
			public object LT_WorkorderItem_Label_RequestDate
			{
				get { return mRequestDate.DBValue; }
			}
			internal SmartDate mRequestDate;


			[SqlColumnName("aPriority.aName", "aWorkorderItem.aPriorityID"),
			Display(DisplayType.Button, RootObjectType = RootObjectTypes.Priority)]
			public GridNameValueCellItem LT_WorkorderItem_Label_PriorityID
			{
				get { return mPriority; }
			}
			internal GridNameValueCellItem mPriority;


			[SqlColumnName("aWorkorderItemStatus.aName", "aWorkorderItem.aWorkorderStatusID"),
			Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderStatus)]
			public GridNameValueCellItem LT_WorkorderItem_Label_WorkorderStatusID
			{
				get { return mWorkorderItemStatus; }
			}
			internal GridNameValueCellItem mWorkorderItemStatus;


			[SqlColumnName("aUnit.aSerial", "aWorkorderItem.aUnitID"),
			Display(DisplayType.Button, RootObjectType = RootObjectTypes.Unit)]
			public GridNameValueCellItem LT_Unit_Label_Serial
			{
				get { return mSerial; }
			}
			internal GridNameValueCellItem mSerial;


			[SqlColumnName("aUnitModel.aName", "aUnit.aUnitModelID"),
			Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitModel)]
			public GridNameValueCellItem LT_O_UnitModel
			{
				get { return mUnitModel; }
			}
			internal GridNameValueCellItem mUnitModel;


			[SqlColumnName("aUnitServiceType.aName", "aWorkorderItem.aWorkorderItemUnitServiceTypeID"),
			Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitServiceType)]
			public GridNameValueCellItem LT_O_UnitServiceType
			{
				get { return mWorkorderItemUnitServiceType; }
			}
			internal GridNameValueCellItem mWorkorderItemUnitServiceType;

			[Display(DisplayType.TrueFalse)]
			public System.Boolean LT_WorkorderItem_Label_WarrantyService
			{
				get { return mWarrantyService; }
			}
			internal System.Boolean mWarrantyService;


			/// <summary>
			/// Determines whether a <see cref="WorkorderQuoteItemListInfo"/> item has the same values as the current object.
			/// </summary>
			/// <param name="obj">The <see cref="WorkorderQuoteItemListInfo"/> item to compare.</param>
			/// <returns>
			/// 	<c>true</c> if the <see cref="WorkorderQuoteItemListInfo"/> item has the same values as the current object; otherwise, <c>false</c>.
			/// </returns>
			public bool Equals(WorkorderQuoteItemListInfo obj)
			{
				return this.mWorkorderItemID.Equals(obj.mWorkorderItemID);
			}
		}
		#endregion

		#region Criteria
		/// <summary>
		/// Objects of this type are used to set values to the criteria
		/// properties of the parent <see cref="WorkorderQuoteItemList"/> type,
		/// since those properties cannot be passed as normal
		/// method parameters from the UI to the BO.
		/// </summary>
		[Serializable()]
		private class Criteria
		{
            public List<Guid> IDList;
            public String CriteriaXML;
            public int MaxRecords;

		    public Criteria(String _CriteriaXML, List<Guid> _IDList, int _MaxRecords)
		    {
		        CriteriaXML = _CriteriaXML;
                IDList = _IDList;
                MaxRecords = _MaxRecords;
		    }


        } //private class criteria
		#endregion

	}
}
