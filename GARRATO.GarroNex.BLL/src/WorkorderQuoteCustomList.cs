/*
 * Loads and holds a read-only, grid-ready set of rows that join quote workorders with their items,
 * client, project, region, category, user and unit lookups, one row per workorder item. Each
 * static factory builds a Criteria object and passes it to CSLA.DataPortal.Fetch, and
 * DataPortal_Fetch uses it to assemble a SQL statement, read the results and add one
 * WorkorderQuoteCustomListInfo per row to the inner list. The static report and ID-field
 * properties name the row type and its key column. The constructor captures a
 * RelativeTimeFormatter for the current user's language. The positional indexer, the Guid indexer
 * and Contains all read the filled list without going back to the database.
 */
using System;
using System.Data;
using GARRATO.Data;
namespace GARRATO.GarroNex.BLL
{

    [Serializable()]
    public class WorkorderQuoteCustomList : CSLA.ReadOnlyCollectionBase
    {
        /// <summary>
        /// Formatter for the current user's language, set in the constructor, so every instance has
        /// one, including the empty lists returned by GetEmptyList and GetListFromIDList.
        /// </summary>
        private RelativeTimeFormatter rtfm;

        /// <summary>
        /// Protected, so other code gets instances through the static factory methods.
        /// </summary>
        protected WorkorderQuoteCustomList()
        {
            rtfm = RelativeTimeFormatter.GetItem(User.CurrentUserLanguage);
        }

        #region Business Methods

        public WorkorderQuoteCustomListInfo this[int Item]
        {
            // Casts the stored row back to its struct type; an index outside the list throws from
            // the underlying list.
            get { return (WorkorderQuoteCustomListInfo)List[Item]; }
        }
        /// <summary>
        /// Gets a item with the specified ID, if no match is found, returns a "Missing: " string with the ID
        /// </summary>
        /// <param name="ItemID">Unique identifier to match</param>
        public string this[Guid ItemID]
        {
            // Matches against mWorkorder.Value, which holds the workorder ID and not the item ID,
            // and returns the quote number text. Because a quote workorder with several items
            // yields several rows with the same workorder ID, the first row found wins. If nothing
            // matches, the caller gets text such as "Missing: " followed by the Guid, not null.
            get
            {
                foreach (WorkorderQuoteCustomListInfo Item in this.List)
                {
                    if (Item.mWorkorder.Value == ItemID)
                    {
                        return Item.mWorkorder.Display;
                    }
                }
                return "Missing: " + ItemID.ToString();
            }
        }
        /// <summary>
        /// Linear scan using the row's own Equals overload, which compares only the workorder item
        /// ID, so a row with the same item ID but different field values still counts as contained.
        /// </summary>
        public bool Contains(WorkorderQuoteCustomListInfo obj)
        {
            foreach (WorkorderQuoteCustomListInfo itemInfo in this.List)
            {
                if (itemInfo.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }

        #endregion
        #region Business Methods: Report Properties
        public static string ReportKey
        {
            get { return "WorkorderQuoteCustomList"; }
        }

        public static string DetailedReportKey
        {
            get { return ""; }
        }

        public static RootObjectTypes BaseObjectType
        {
            get { return RootObjectTypes.WorkorderQuote; }
        }
        #endregion

        #region Boilerplate for List<T>

        public static Type ListRecordType
        {
            get { return typeof(WorkorderQuoteCustomListInfo); }
        }

        public string LocaleKey
        {
            get { return "WorkorderItem.Label.CustomFields"; }
        }

        /// <summary>
        /// Names the row property that carries the workorder item ID, the same key that Equals
        /// compares and that the ID-list filter in DataPortal_Fetch matches on.
        /// </summary>
        public static string IDField
        {
            get { return "LT_WorkorderItem_Label_ID"; }
        }
        /// <summary>
        /// Reuses the detailed ID field of WorkorderQuoteList rather than defining its own.
        /// </summary>
        public static string IDFieldDetailed
        {
            get { return WorkorderQuoteList.IDFieldDetailed; }
        }
        #endregion
        #region Business Methods: Datasource Definition
        /// <summary>
        /// One flattened grid row. Fields are internal and written only while DataPortal_Fetch
        /// reads a record; the public properties are read-only and carry the Display and
        /// SqlColumnName attributes that describe how each column is shown and which database
        /// columns back it.
        /// </summary>
        [Serializable()]
        public struct WorkorderQuoteCustomListInfo
        {

            /// <summary>
            /// mWorkorderID and mWorkorder.Value are both filled from the same aWorkorderID column;
            /// the first backs the hidden ID property, the second the quote-number button.
            /// </summary>
            internal Guid mWorkorderID;
            internal GridNameValueCellItem mWorkorder;
            internal GridNameValueCellItem mClient;
            internal GridNameValueCellItem mProject;
            internal GridNameValueCellItem mRegion;
            internal GridNameValueCellItem mCategory;
            internal string mInternalReferenceNumber;
            internal string mCustomerReferenceNumber;
            internal string mCustomerContactName;
            internal string mSummary;
            internal bool mOnsite;
            internal bool mServiceCompleted;
            internal GridNameValueCellItem mClientGroup;
            internal GridNameValueCellItem mDispatchZone;
            internal WorkorderQuoteStatusTypes mQuoteStatusType;
            internal GridNameValueCellItem mPreparedBy;
            internal CSLA.SmartDate mQuoteRequestDate;
            internal CSLA.SmartDate mValidUntilDate;
            internal CSLA.SmartDate mDateSubmitted;
            internal CSLA.SmartDate mDateApproved;
            internal string mIntroduction;
            /// <summary>
            /// Key of the row: Equals, IDField and GetListFromIDList all work on this workorder
            /// item ID.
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
            internal bool mWarrantyService;

            /// <summary>
            /// Status colour read from the status table's aargb column; it is exposed through
            /// WorkorderItemStatusARGB, which the status property names as its ColorField.
            /// </summary>
            internal int mWorkorderItemStatusARGB;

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




            [Display(DisplayType.Hidden)]
            public Guid LT_Workorder_Label_ID
            {
                get { return this.mWorkorderID; }
            }

            /// <summary>
            /// The SqlColumnName pair gives the display column first and the ID column second. The
            /// cell text is the quote number turned into a string, and CompareAs asks for it to be
            /// compared as an Int32, so 999 sorts before 1042 rather than after it as plain text
            /// would.
            /// </summary>
            [SqlColumnName("aWorkorderQuote.aQuoteNumber", "aWorkorder.aID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderQuote, CompareAs = CompareType.StringToInt32)]
            public GridNameValueCellItem LT_O_WorkorderQuote
            {
                get { return this.mWorkorder; }
            }

            [SqlColumnName("aClient.aName", "aClient.aID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.Client)]
            public GridNameValueCellItem LT_O_Client
            {
                get { return this.mClient; }
            }

            [SqlColumnName("aProject.aName", "aProject.aID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.Project)]
            public GridNameValueCellItem LT_O_Project
            {
                get { return this.mProject; }
            }
            [SqlColumnName("aRegion.aName", "aRegion.aID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region)]
            public GridNameValueCellItem LT_O_Region
            {
                get { return this.mRegion; }
            }
            [SqlColumnName("aWorkorderCategory.aName", "aWorkorderCategory.aID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderCategory)]
            public GridNameValueCellItem LT_O_WorkorderCategory
            {
                get { return this.mCategory; }
            }

            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_InternalReferenceNumber { get { return this.mInternalReferenceNumber; } }

            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_CustomerReferenceNumber { get { return this.mCustomerReferenceNumber; } }
            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_CustomerContactName { get { return this.mCustomerContactName; } }
            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_Summary { get { return this.mSummary; } }
            [Display(DisplayType.TrueFalse)]
            public bool LT_Workorder_Label_Onsite { get { return this.mOnsite; } }
            [Display(DisplayType.TrueFalse)]
            public bool LT_Workorder_Label_ServiceCompleted { get { return this.mServiceCompleted; } }
            [SqlColumnName("aClientGroup.aName", "aClientGroup.aID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.ClientGroup)]
            public GridNameValueCellItem LT_O_ClientGroup
            {
                get { return this.mClientGroup; }
            }
            [SqlColumnName("aDispatchZone.aName", "aDispatchZone.aID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.DispatchZone)]
            public GridNameValueCellItem LT_O_DispatchZone
            {
                get { return this.mDispatchZone; }
            }

            /// <summary>
            /// Enum value cast from the Int16 aQuoteStatusType column during the fetch.
            /// </summary>
            [Display(DisplayType.ListQuoteStatusTypes)]
            public WorkorderQuoteStatusTypes LT_WorkorderQuote_Label_QuoteStatusType { get { return this.mQuoteStatusType; } }
            /// <summary>
            /// Sorting and filtering go by aUser.aLastName, while the shown text comes from
            /// User.NameFormatter with the global schedulable-user name format, so the visible text
            /// and the sort column can differ.
            /// </summary>
            [SqlColumnName("aUser.aLastName", "aWorkorderQuote.aPreparedByID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.User)]
            public GridNameValueCellItem LT_WorkorderQuote_Label_PreparedByID
            {
                get { return this.mPreparedBy; }
            }

            /// <summary>
            /// These date properties return SmartDate.DBValue rather than a DateTime, so an empty
            /// date comes out as a database null instead of a placeholder date value.
            /// </summary>
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderQuote_Label_QuoteRequestDate { get { return this.mQuoteRequestDate.DBValue; } }
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderQuote_Label_ValidUntilDate { get { return this.mValidUntilDate.DBValue; } }
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderQuote_Label_DateSubmitted { get { return this.mDateSubmitted.DBValue; } }
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderQuote_Label_DateApproved { get { return this.mDateApproved.DBValue; } }
            [Display(DisplayType.Text)]
            public string LT_WorkorderQuote_Label_Introduction { get { return this.mIntroduction; } }


            /// <summary>
            /// Hidden key column named by IDField.
            /// </summary>
            [Display(DisplayType.Hidden)]
            public Guid LT_WorkorderItem_Label_ID
            {
                get { return this.mWorkorderItemID; }
            }
            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Summary { get { return this.mWorkorderItemSummary; } }
            [SqlColumnName("aWorkorderItemType.aName", "aWorkorderItem.aTypeID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderItemType)]
            public GridNameValueCellItem LT_WorkorderItem_Label_TypeID
            {
                get { return this.mWorkorderItemType; }
            }
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderItem_Label_RequestDate { get { return this.mRequestDate.DBValue; } }
            [SqlColumnName("aPriority.aName", "aWorkorderItem.aPriorityID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.Priority)]
            public GridNameValueCellItem LT_WorkorderItem_Label_PriorityID
            {
                get { return this.mPriority; }
            }

            /// <summary>
            /// ColorField must match the WorkorderItemStatusARGB property name exactly, since it is
            /// given here as a string.
            /// </summary>
            [SqlColumnName("aWorkorderItemStatus.aName",
                "aWorkorderItem.aWorkorderStatusID"),
Display(DisplayType.Button,
RootObjectType = RootObjectTypes.WorkorderStatus,
Color = true,
ColorField = "WorkorderItemStatusARGB"
)]
            public GridNameValueCellItem LT_WorkorderItem_Label_WorkorderStatusID
            {
                get
                {
                    return this.mWorkorderItemStatus;
                }
            }
            [Display(DisplayType.Hidden)]
            public int WorkorderItemStatusARGB { get { return this.mWorkorderItemStatusARGB; } }

            /// <summary>
            /// Backed by aUnit.aSerial for SQL purposes, but the shown text is built by
            /// Unit.UnitNameFormatter from several unit fields, so it can contain more than the
            /// serial.
            /// </summary>
            [SqlColumnName("aUnit.aSerial", "aWorkorderItem.aUnitID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.Unit)]
            public GridNameValueCellItem LT_Unit_Label_Serial
            {
                get { return this.mSerial; }
            }
            /// <summary>
            /// The shown text combines the model name and model number; the SQL column names only
            /// the model name.
            /// </summary>
            [SqlColumnName("aUnitModel.aName", "aUnit.aUnitModelID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitModel)]
            public GridNameValueCellItem LT_O_UnitModel
            {
                get { return this.mUnitModel; }
            }
            [SqlColumnName("aUnitServiceType.aName", "aWorkorderItem.aWorkorderItemUnitServiceTypeID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitServiceType)]
            public GridNameValueCellItem LT_O_UnitServiceType
            {
                get { return this.mWorkorderItemUnitServiceType; }
            }
            [Display(DisplayType.TrueFalse)]
            public bool LT_WorkorderItem_Label_WarrantyService { get { return this.mWarrantyService; } }
            /// <summary>
            /// Free-text item custom fields copied straight from aCustom1 to aCustom0.
            /// </summary>
            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Custom1 { get { return this.mCustom1; } }
            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Custom2 { get { return this.mCustom2; } }
            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Custom3 { get { return this.mCustom3; } }
            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Custom4 { get { return this.mCustom4; } }
            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Custom5 { get { return this.mCustom5; } }
            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Custom6 { get { return this.mCustom6; } }
            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Custom7 { get { return this.mCustom7; } }
            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Custom8 { get { return this.mCustom8; } }
            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Custom9 { get { return this.mCustom9; } }
            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Custom0 { get { return this.mCustom0; } }





            /// <summary>
            /// Overload, not an override of object.Equals: two rows are equal when their workorder
            /// item IDs match, whatever else differs. Contains calls this overload.
            /// </summary>
            public bool Equals(WorkorderQuoteCustomListInfo obj)
            {
                return this.mWorkorderItemID.Equals(obj.mWorkorderItemID);
            }
        }

        #endregion


        #region Business Methods: Criteria

        /// <summary>
        /// Carries the fetch parameters through the DataPortal, hence Serializable. A non-null
        /// IDList selects rows by workorder item ID and ignores CriteriaXML; otherwise CriteriaXML
        /// supplies the grid filter and sort. MaxRecords above zero limits the row count.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public System.Collections.Generic.List<Guid> IDList;
            public string CriteriaXML;
            public int MaxRecords;

            public Criteria(string _CriteriaXML, System.Collections.Generic.List<Guid> _IDList, int _MaxRecords)
            {
                CriteriaXML = _CriteriaXML;
                IDList = _IDList;
                MaxRecords = _MaxRecords;
            }
        }
        #endregion
        #region Business Methods: Get List
        /// <summary>
        /// Internal entry point that passes all three parameters unchanged, so a caller can combine
        /// a filter, a row limit and an ID list.
        /// </summary>
        internal static WorkorderQuoteCustomList Get(string Filter, int MaxRecords, System.Collections.Generic.List<Guid> IDList)
        {
            return (WorkorderQuoteCustomList)CSLA.DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }

        /// <summary>
        /// No ID list and a limit of -1, so the rows come from the grid filter and sort in the XML
        /// and are not capped.
        /// </summary>
        public static WorkorderQuoteCustomList GetList(string xmlCriteria)
        {
            return (WorkorderQuoteCustomList)CSLA.DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }

        /// <summary>
        /// Returns a list for a single passed in workorder item
        /// </summary>
        /// <param name="WorkorderItemID"></param>
        /// <returns></returns>
        public static WorkorderQuoteCustomList GetListForSingleItem(Guid WorkorderItemID)
        {
            // Wraps the one item ID in a list and reuses the ID-list path, so the result holds the
            // row for that item if it is found.
            var x = new System.Collections.Generic.List<Guid>();
            x.Add(WorkorderItemID);
            return GetListFromIDList(x);
        }




        public static WorkorderQuoteCustomList GetListFromIDList(System.Collections.Generic.List<Guid> IDList)
        {
            // An empty list returns an empty collection without a database call; the IN clause
            // built in DataPortal_Fetch needs at least one ID. IDList must not be null here,
            // because Count is read first.
            if (IDList.Count == 0)
                return new WorkorderQuoteCustomList();
            else
                return (WorkorderQuoteCustomList)CSLA.DataPortal.Fetch(new Criteria("", IDList, -1));
        }

        /// <summary>
        /// Empty collection with no database access.
        /// </summary>
        public static WorkorderQuoteCustomList GetEmptyList()
        {
            return new WorkorderQuoteCustomList();
        }
        #endregion
        #region Business Methods: DataPortal Code

        /// <summary>
        /// Called by CSLA.DataPortal.Fetch with the Criteria built by a factory method. It builds
        /// one SQL statement, runs it and appends one row struct per record to InnerList.
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;

            // Declared outside the try so the finally block can close the reader whether the fetch
            // succeeds or throws.
            CSLA.Data.SafeDataReader dr = null;
            try
            {
                DBCommandWrapper cmd = null;
                // The query starts from clients and inner-joins workorders and quotes, so only
                // workorders that have a quote and a client appear. Items and every lookup are
                // left-joined, so a quote workorder with no items still returns one row with empty
                // item columns. The WHERE clause keeps only workorders whose aWorkorderType is 3.
                // ~MAXRECS~ is a placeholder, filled in just below.
                string SQL = @"SELECT ~MAXRECS~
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
aWorkorder.aFromPMID, 
aWorkorder.aFromQuoteID,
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
AWORKORDERITEM.aCustom1, 
AWORKORDERITEM.aCustom2,
AWORKORDERITEM.aCustom3, 
AWORKORDERITEM.aCustom4, 
AWORKORDERITEM.aCustom5, 
AWORKORDERITEM.aCustom6, 
AWORKORDERITEM.aCustom7,
AWORKORDERITEM.aCustom8, 
AWORKORDERITEM.aCustom9, 
AWORKORDERITEM.aCustom0,
AWORKORDERITEM.aID AS aWorkorderItemID,
aWorkorderQuote.aQuoteNumber, 
aWorkorderQuote.aQuoteStatusType, 
aWorkorderQuote.aPreparedByID, 
aWorkorderQuote.aQuoteRequestDate, 
aWorkorderQuote.aIntroduction,
aWorkorderQuote.aValidUntilDate,
aWorkorderQuote.aDateSubmitted, 
aWorkorderQuote.aDateApproved, 
aWorkorderQuote.aCreated,
aWorkorderQuote.aWorkorderID,
aUser.aFirstName, 
aUser.aLastName, 
aUser.aInitials,
aUser.aEmployeeNumber
FROM  ACLIENT 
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
LEFT OUTER JOIN AVENDOR aUnitModelVendor ON (AUNITMODEL.AVENDORID=aUnitModelVendor.AID) WHERE (aWorkorder.aWorkorderType = 3) ";

                // The placeholder is replaced in both branches so it never reaches the database.
                // For example, MaxRecords 50 gives "SELECT TOP 50 ...", while 0 or -1 just removes
                // it and leaves no limit.
                if (crit.MaxRecords > 0)
                {
                    SQL = SQL.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
                }
                else
                {
                    SQL = SQL.Replace("~MAXRECS~", "");
                }

                // Used only for ordering in the ID-list branch; the other branch takes its order
                // from the criteria XML.
                const string IDColumn = " aWorkorder.aID ";

                // The ID-list branch ignores CriteriaXML and skips DBUtil.AddRegionFilter. The
                // other branch appends the grid column criteria and sort order from the XML and
                // passes the whole statement through the region filter.
                if (crit.IDList != null)
                {
                    System.Text.StringBuilder queryString = new System.Text.StringBuilder();
                    // Filters on workorder item IDs, not workorder IDs, so each listed item gives
                    // at most the rows for that item.
                    queryString.Append(" AND (aWorkorderItem.aID in (");
                    foreach (Guid id in crit.IDList)
                    {
                        queryString.Append("'");
                        queryString.Append("{");
                        // Each Guid is written upper-case in braces and single quotes. For
                        // example, two IDs produce " AND (aWorkorderItem.aID in ('{…}','{…}')) ".
                        queryString.Append(id.ToString().ToUpperInvariant());
                        queryString.Append("}");
                        queryString.Append("',");
                    }
                    // Drops the trailing comma left after the last ID before the closing brackets
                    // are appended.
                    queryString.Length = queryString.Length - 1;
                    queryString.Append(")) ");
                    cmd = DBUtil.DB.GetSqlStringCommandWrapper(SQL + queryString.ToString() + " ORDER BY " + IDColumn);
                }
                else
                {
                    // The criteria text and sort columns come from AyaBizUtils helpers and are
                    // joined to the base SQL before the region filter is applied to the full
                    // string.
                    cmd = DBUtil.DB.GetSqlStringCommandWrapper(
                        DBUtil.AddRegionFilter(SQL +
                        AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, false) +
                        " " +
                        AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML)));
                }
                // Wraps the raw reader in CSLA's SafeDataReader, which returns default values
                // instead of throwing for null columns such as the item fields of a quote with no
                // items.
                dr = new CSLA.Data.SafeDataReader(DBUtil.DB.ExecuteReader(cmd));
                while (dr.Read())
                {
                    // A fresh struct for each record. Because it is a value type, every field must
                    // be set before it is added, since later changes to info would not reach the
                    // stored copy.
                    WorkorderQuoteCustomListInfo info;
                    info = new WorkorderQuoteCustomListInfo();

                    info.mWorkorderID = dr.GetGuid("aWorkorderID");
                    // The cell pairs the workorder ID with the quote number as text and is tagged
                    // as RootObjectTypes.Workorder, while the property's Display attribute names
                    // WorkorderQuote.
                    info.mWorkorder = new GridNameValueCellItem(dr.GetGuid("aWorkorderID"), dr.GetInt32("aQuoteNumber").ToString(), RootObjectTypes.Workorder);

                    info.mQuoteStatusType = (WorkorderQuoteStatusTypes)dr.GetInt16("aQuoteStatusType");
                    // The preparer's display name uses the user's name parts, employee number and
                    // the region name joined through the client, in the global schedulable-user
                    // name format.
                    info.mPreparedBy = new GridNameValueCellItem(dr.GetGuid("aPreparedByID"), User.NameFormatter(dr.GetString("aFirstName"), dr.GetString("aLastName"), dr.GetString("aInitials"), dr.GetString("aEmployeeNumber"), dr.GetString("AREGIONNAME"), AyaBizUtils.GlobalSettings.DefaultScheduleableUserNameDisplayFormat), RootObjectTypes.User);

                    // Each quote date is passed through DBUtil.ToLocal before it is stored, and
                    // the item request date below is treated the same way.
                    info.mQuoteRequestDate = DBUtil.ToLocal(dr.GetSmartDate("aQuoteRequestDate"));
                    info.mValidUntilDate = DBUtil.ToLocal(dr.GetSmartDate("aValidUntilDate"));
                    info.mDateSubmitted = DBUtil.ToLocal(dr.GetSmartDate("aDateSubmitted"));
                    info.mDateApproved = DBUtil.ToLocal(dr.GetSmartDate("aDateApproved"));
                    info.mIntroduction = dr.GetString("aIntroduction");





                    // Each lookup cell pairs the joined table's ID with its name and object type,
                    // so a grid button can open the related record.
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
                    // Stored separately from the status cell so the grid can colour it through the
                    // ColorField link.
                    info.mWorkorderItemStatusARGB = dr.GetInt32("aWIARGB");
                    // Display text built by Unit.UnitNameFormatter from model number, model name,
                    // vendor, serial and description in the global unit name format.
                    info.mSerial = new GridNameValueCellItem(dr.GetGuid("aUnitID"), Unit.UnitNameFormatter(dr.GetString("aModelNumber"), dr.GetString("aUnitModelName"), dr.GetString("aUnitVendorName"), dr.GetString("aSerial"), dr.GetString("AUNITDESCRIPTION"), AyaBizUtils.GlobalSettings.DefaultUnitNameDisplayFormat), RootObjectTypes.Unit);
                    // Model name passed through AyaBizUtils.SS, then the model number appended.
                    info.mUnitModel = new GridNameValueCellItem(dr.GetGuid("aUnitModelID"), AyaBizUtils.SS("", dr.GetString("aUnitModelName"), " ") + dr.GetString("aModelNumber"), RootObjectTypes.UnitModel);
                    info.mWorkorderItemUnitServiceType = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemUnitServiceTypeID"), dr.GetString("aWIUnitServiceTypeName"), RootObjectTypes.UnitServiceType);
                    info.mWarrantyService = dr.GetBoolean("aWarrantyService");

                    // The custom fields are copied column for column; only the assignment order
                    // differs from the field order.
                    info.mCustom0 = dr.GetString("aCustom0");
                    info.mCustom1 = dr.GetString("aCustom1");
                    info.mCustom2 = dr.GetString("aCustom2");
                    info.mCustom3 = dr.GetString("aCustom3");
                    info.mCustom4 = dr.GetString("aCustom4");
                    info.mCustom5 = dr.GetString("aCustom5");
                    info.mCustom6 = dr.GetString("aCustom6");
                    info.mCustom7 = dr.GetString("aCustom7");
                    info.mCustom8 = dr.GetString("aCustom8");
                    info.mCustom9 = dr.GetString("aCustom9");



                    // Adds the completed row; InnerList is written to directly during the fetch.
                    this.InnerList.Add(info);
                }
            }
            finally
            {
                // dr stays null if building or running the command throws, so the check avoids a
                // second exception in the finally block.
                if (dr != null)
                    dr.Close();
            }

        }
        #endregion

    }
}
