/*
 * Loads a read-only, grid-ready list of preventive maintenance workorder items. Each row joins a
 * workorder item with its preventive maintenance record, client, unit and lookup names. Static
 * factories pack a filter XML, an ID list and a row limit into a private Criteria object and pass
 * it to CSLA's DataPortal. DataPortal_Fetch then builds the SQL, copies each row into a
 * WorkorderPMItemListInfo struct and adds it to the inner list. The struct's attribute-tagged
 * properties expose those fields to grid and report code, and the static keys name this list's
 * report, locale and ID column.
 */
using System;
using System.Reflection;
using System.Collections.Generic;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Text;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Rows are added only inside DataPortal_Fetch, and outside code obtains instances through the
    /// static factories because the constructor is protected.
    /// </summary>
    [Serializable()]
    public class WorkorderPMItemList : CSLA.ReadOnlyCollectionBase
    {

        /// <summary>
        /// Relative time formatter for the current user's language, looked up once per instance in
        /// the constructor.
        /// </summary>
        private RelativeTimeFormatter rtfm;
        /// <summary>
        /// Protected, so callers go through GetList, GetListFromIDList, GetListForSingleItem or
        /// GetEmptyList instead of creating an unfilled list directly.
        /// </summary>
        protected WorkorderPMItemList()
        {
            // prevent direct creation
            rtfm = RelativeTimeFormatter.GetItem(User.CurrentUserLanguage);

        }

        public WorkorderPMItemListInfo this[int Item]
        {
            get
            {
                // The cast holds because DataPortal_Fetch adds nothing but WorkorderPMItemListInfo
                // values to the inner list.
                return ((WorkorderPMItemListInfo)(List[Item]));
            }
        }
        /// <summary>
        /// Looks a row up by the Value of its mWorkorder cell, which DataPortal_Fetch builds from
        /// the aWorkorderID column. Several items of one workorder share that value, so the first
        /// matching row in list order wins.
        /// </summary>
        public string this[Guid ItemID]
        {
            get
            {
                for (int i = 0; i < List.Count; i++)
                {
                    if (((WorkorderPMItemListInfo)(List[i])).mWorkorder.Value == ItemID)
                    {
                        return ((WorkorderPMItemListInfo)(List[i])).ToString();
                    }
                }
                // No match gives a readable placeholder instead of null or an exception, e.g.
                // "Missing: " followed by the Guid text.
                return "Missing: " + ItemID.ToString();
            }
        }

        /// <summary>
        /// Linear scan, so the cost grows with the list size; matching goes through the struct's
        /// Equals.
        /// </summary>
        public bool Contains(WorkorderPMItemListInfo obj)
        {
            for (int i = 0; i < List.Count; i++)
            {
                // Equals compares only mWorkorderItemID, so two rows with the same item ID count
                // as the same row even if their other fields differ.
                if (((WorkorderPMItemListInfo)(List[i])).Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Fixed key that identifies this list's report.
        /// </summary>
        public static string ReportKey
        {
            get { return "WorkorderPMItemList"; }
        }

        /// <summary>
        /// The detailed report key is taken from WorkorderPMDetailedReportData rather than repeated
        /// here, so the two always agree.
        /// </summary>
        public static string DetailedReportKey
        {
            get { return WorkorderPMDetailedReportData.ReportKey; }
        }
        /// <summary>
        /// Root object type reported for rows of this list.
        /// </summary>
        public static RootObjectTypes BaseObjectType
        {
            get { return RootObjectTypes.WorkorderPreventiveMaintenance; }
        }
        /// <summary>
        /// Exposes the row struct's type, whose tagged properties describe the list's columns.
        /// </summary>
        public static Type ListRecordType
        {
            get { return typeof(WorkorderPMItemListInfo); }
        }
        /// <summary>
        /// Localization key for the list's label.
        /// </summary>
        public string LocaleKey
        {
            get { return "WorkorderItem.Label.List"; }
        }
        /// <summary>
        /// Must match the name of the struct property LT_WorkorderItem_Label_ID, so the list's ID
        /// column is the workorder item ID, not the workorder ID.
        /// </summary>
        public static string IDField
        {
            get { return "LT_WorkorderItem_Label_ID"; }
        }
        public static string IDFieldDetailed
        {
            // Taken from WorkorderPMList rather than defined here.
            get { return WorkorderPMList.IDFieldDetailed; }
        }

        /// <summary>
        /// When IDList is not null, DataPortal_Fetch takes the ID-list branch and Filter is not
        /// applied; MaxRecords still limits the rows in both branches.
        /// </summary>
        internal static WorkorderPMItemList Get(string Filter, int MaxRecords, List<Guid> IDList)
        {
            WorkorderPMItemList obj;
            obj = (WorkorderPMItemList)(DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords)));
            return obj;
        }

        public static WorkorderPMItemList GetList(string xmlCriteria)
        {
            WorkorderPMItemList obj;
            // MaxRecords of -1 means no TOP clause, so every matching row is returned.
            obj = (WorkorderPMItemList)(CSLA.DataPortal.Fetch(new Criteria(xmlCriteria, null, -1)));
            return obj;
        }
        public static WorkorderPMItemList GetList(string xmlCriteria, int MaxRecords)
        {
            WorkorderPMItemList obj;
            obj = (WorkorderPMItemList)(DataPortal.Fetch(new Criteria(xmlCriteria, null, MaxRecords)));
            return obj;
        }

        /// <summary>
        /// Wraps one item ID in a list so it follows the same path as GetListFromIDList.
        /// </summary>
        public static WorkorderPMItemList GetListForSingleItem(Guid WorkorderItemID)
        {
            return GetListFromIDList(new List<Guid>() { WorkorderItemID });
        }

        public static WorkorderPMItemList GetListFromIDList(List<Guid> IDList)
        {
            // An empty list returns an empty collection with no database call. DataPortal_Fetch's
            // IN-list builder strips the last character after the loop, which with no IDs would
            // remove the opening parenthesis and leave malformed SQL. A null IDList throws here on
            // Count.
            if (IDList.Count == 0)
                return new WorkorderPMItemList();

            // An empty filter string and -1 record limit; the ID list alone selects the rows.
            return (WorkorderPMItemList)(CSLA.DataPortal.Fetch(new Criteria("", IDList, -1)));
        }

        /// <summary>
        /// Empty list with no database access, for callers that need a valid but empty collection.
        /// </summary>
        public static WorkorderPMItemList GetEmptyList()
        {
            return new WorkorderPMItemList();
        }
        /// <summary>
        /// One grid row; fields are set directly by DataPortal_Fetch through internal access, and
        /// public read-only properties expose them.
        /// </summary>
        [Serializable()]
        public struct WorkorderPMItemListInfo
        {
            #region "data fields"
            internal Guid mWorkorderID;
            /// <summary>
            /// Built from the workorder ID, but its display text is the preventive maintenance
            /// number, not the workorder number.
            /// </summary>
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


            internal SmartDate mStopGeneratingDate;
            internal SmartDate mNextServiceDate;
            internal SmartDate mCreatedDate;
            /// <summary>
            /// Stored as Int16 in the database and cast to the enum in DataPortal_Fetch; the spans
            /// and span units below follow the same pattern for the units.
            /// </summary>
            internal AyaDayOfWeek mDayOfTheWeek;
            internal bool mActive;
            internal int mGenerateSpan;
            internal int mThresholdSpan;
            internal AyaUnitsOfTime mGenerateSpanUnit;
            internal AyaUnitsOfTime mThresholdSpanUnit;

            /// <summary>
            /// Comes from the left-joined item table, so a workorder without items gives Guid.Empty
            /// here through SafeDataReader.
            /// </summary>
            internal Guid mWorkorderItemID;
            internal string mWorkorderItemSummary;
            internal GridNameValueCellItem mWorkorderItemType;
            internal SmartDate mRequestDate;
            internal GridNameValueCellItem mPriority;
            internal GridNameValueCellItem mWorkorderItemStatus;
            internal GridNameValueCellItem mSerial;
            internal GridNameValueCellItem mUnitModel;
            internal GridNameValueCellItem mWorkorderItemUnitServiceType;
            internal bool mWarrantyService;

            /// <summary>
            /// Raw ARGB colour integer of the item's status, read from the status table's aargb
            /// column.
            /// </summary>
            internal int mWorkorderItemStatusARGB;
            #endregion


            /// <summary>
            /// Hidden column carrying the workorder ID for code that needs it without showing it.
            /// </summary>
            [Display(DisplayType.Hidden)]
            public Guid LT_Workorder_Label_ID
            {
                get { return this.mWorkorderID; }
            }

            /// <summary>
            /// Display text is the preventive maintenance number as a string. CompareAs
            /// StringToInt32 compares it as an integer, so "9" sorts before "10" instead of after
            /// it as plain text would.
            /// </summary>
            [SqlColumnName("aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber", "aWorkorder.aID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderPreventiveMaintenance, CompareAs = CompareType.StringToInt32)]
            public GridNameValueCellItem LT_O_WorkorderPreventiveMaintenance { get { return mWorkorder; } }

            /// <summary>
            /// Returns DBValue instead of the SmartDate, so the grid receives a plain value; the
            /// other date properties do the same.
            /// </summary>
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderPreventiveMaintenance_Label_StopGeneratingDate { get { return this.mStopGeneratingDate.DBValue; } }
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderPreventiveMaintenance_Label_NextServiceDate { get { return this.mNextServiceDate.DBValue; } }

            [SqlColumnName("aWorkorderPreventiveMaintenance.aCreated"), Display(DisplayType.DateTime)]
            public object LT_Common_Label_Created { get { return this.mCreatedDate.DBValue; } }

            /// <summary>
            /// Shown through the day-of-week list display type instead of the raw enum number.
            /// </summary>
            [Display(DisplayType.ListAyaDayOfWeek)]
            public AyaDayOfWeek LT_WorkorderPreventiveMaintenance_Label_DayOfTheWeek { get { return this.mDayOfTheWeek; } }

            [SqlColumnName("aWorkorderPreventiveMaintenance.AACTIVE"), Display(DisplayType.TrueFalse)]
            public bool LT_Common_Label_Active { get { return this.mActive; } }

            [Display(DisplayType.WholeNumber)]
            public int LT_WorkorderPreventiveMaintenance_Label_GenerateSpan { get { return this.mGenerateSpan; } }

            [Display(DisplayType.WholeNumber)]
            public int LT_WorkorderPreventiveMaintenance_Label_ThresholdSpan { get { return this.mThresholdSpan; } }

            [Display(DisplayType.ListAyaUnitsOfTime)]
            public AyaUnitsOfTime LT_WorkorderPreventiveMaintenance_Label_GenerateSpanUnit { get { return this.mGenerateSpanUnit; } }

            [Display(DisplayType.ListAyaUnitsOfTime)]
            public AyaUnitsOfTime LT_WorkorderPreventiveMaintenance_Label_ThresholdSpanUnit { get { return this.mThresholdSpanUnit; } }

            /// <summary>
            /// The SqlColumnName pairs give the display column first and the ID column second, as
            /// with aClient.aName and aClient.aID.
            /// </summary>
            [SqlColumnName("aClient.aName", "aClient.aID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.Client)]
            public GridNameValueCellItem LT_O_Client { get { return mClient; } }

            [SqlColumnName("aProject.aName", "aProject.aID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.Project)]
            public GridNameValueCellItem LT_O_Project { get { return mProject; } }

            [SqlColumnName("aRegion.aName", "aRegion.aID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region)]
            public GridNameValueCellItem LT_O_Region { get { return mRegion; } }

            [SqlColumnName("aWorkorderCategory.aName", "aWorkorderCategory.aID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderCategory)]
            public GridNameValueCellItem LT_O_WorkorderCategory { get { return mCategory; } }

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

            /// <summary>
            /// Hidden, though still read from the database for each row.
            /// </summary>
            [Display(DisplayType.Hidden)]
            public bool LT_Workorder_Label_ServiceCompleted { get { return this.mServiceCompleted; } }


            [SqlColumnName("aClientGroup.aName", "aClientGroup.aID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.ClientGroup)]
            public GridNameValueCellItem LT_O_ClientGroup { get { return mClientGroup; } }

            [SqlColumnName("aDispatchZone.aName", "aDispatchZone.aID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.DispatchZone)]
            public GridNameValueCellItem LT_O_DispatchZone { get { return mDispatchZone; } }


            /// <summary>
            /// The property named by IDField, so the list's identity column is this item ID.
            /// </summary>
            [Display(DisplayType.Hidden)]
            public Guid LT_WorkorderItem_Label_ID
            {
                get { return this.mWorkorderItemID; }
            }

            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Summary { get { return this.mWorkorderItemSummary; } }


            /// <summary>
            /// The ID column is the item table's foreign key rather than the type table's own aID,
            /// which is null when the item has no type.
            /// </summary>
            [SqlColumnName("aWorkorderItemType.aName", "aWorkorderItem.aTypeID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderItemType)]
            public GridNameValueCellItem LT_WorkorderItem_Label_TypeID { get { return mWorkorderItemType; } }


            [Display(DisplayType.DateTime)]
            public object LT_WorkorderItem_Label_RequestDate { get { return this.mRequestDate.DBValue; } }

            [SqlColumnName("aPriority.aName", "aWorkorderItem.aPriorityID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.Priority)]
            public GridNameValueCellItem LT_WorkorderItem_Label_PriorityID { get { return mPriority; } }

            /// <summary>
            /// Color and ColorField point the grid at the WorkorderItemStatusARGB property;
            /// renaming that property breaks the link.
            /// </summary>
            [SqlColumnName("aWorkorderItemStatus.aName", "aWorkorderItem.aWorkorderStatusID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderStatus, Color = true, ColorField = "WorkorderItemStatusARGB")]
            public GridNameValueCellItem LT_WorkorderItem_Label_WorkorderStatusID { get { return this.mWorkorderItemStatus; } }
            /// <summary>
            /// Hidden because it only feeds the status cell's colour.
            /// </summary>
            [Display(DisplayType.Hidden)]
            public int WorkorderItemStatusARGB { get { return this.mWorkorderItemStatusARGB; } }


            [SqlColumnName("aUnit.aSerial", "aWorkorderItem.aUnitID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.Unit)]
            public GridNameValueCellItem LT_Unit_Label_Serial { get { return mSerial; } }

            /// <summary>
            /// The ID column comes from the unit table, since the model is reached through the
            /// unit, not the item.
            /// </summary>
            [SqlColumnName("aUnitModel.aName", "aUnit.aUnitModelID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitModel)]
            public GridNameValueCellItem LT_O_UnitModel { get { return mUnitModel; } }

            [SqlColumnName("aUnitServiceType.aName", "aWorkorderItem.aWorkorderItemUnitServiceTypeID"), Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitServiceType)]
            public GridNameValueCellItem LT_O_UnitServiceType { get { return this.mWorkorderItemUnitServiceType; } }

            [Display(DisplayType.TrueFalse)]
            public bool LT_WorkorderItem_Label_WarrantyService { get { return this.mWarrantyService; } }



            /// <summary>
            /// Equality by workorder item ID only; Contains relies on this.
            /// </summary>
            public bool Equals(WorkorderPMItemListInfo obj)
            {
                return mWorkorderItemID.Equals(obj.mWorkorderItemID);
            }
        }

        #region Criteria
        /// <summary>
        /// Carries the fetch parameters through CSLA's DataPortal, which needs it serializable.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// When not null, selects the ID-list branch in DataPortal_Fetch and CriteriaXML is
            /// ignored.
            /// </summary>
            public List<Guid> IDList;
            public string CriteriaXML;
            /// <summary>
            /// A value of zero or less means no row limit.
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
        #region DataPortal partial methods

        #region Data Access
        /// <summary>
        /// Builds one SQL statement, runs it and turns every returned row into a
        /// WorkorderPMItemListInfo added to the inner list.
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            // DataPortal passes the Criteria built by the factories as an object, so it is cast
            // back here.
            Criteria criteria = (Criteria)Criteria;


            // Starts as null so the finally block can tell whether the reader was ever opened.
            SafeDataReader dr = null;


            try
            {
                DBCommandWrapper cmd = null;

                // The INNER JOIN on the preventive maintenance table keeps only workorders that
                // have such a record. The LEFT JOINs keep a workorder whose item, client or lookup
                // rows are missing, with those columns null. The WHERE clause also restricts rows
                // to aWorkorderType 2. ~MAXRECS~ is a placeholder filled below.
                string sql = "SELECT ~MAXRECS~ ACLIENT.aName AS aClientName, ACLIENT.aID AS aClientID, aWorkorder.aInternalReferenceNumber, " +
" aWorkorder.aCustomerReferenceNumber, " +
" aProject.aName AS aProjectName, aProject.aID AS aProjectID, aRegion.aName AS aRegionName, " +
" aRegion.aID AS aRegionID, aWorkorder.aOnsite, " +
" aWorkorder.aClosed, aWorkorder.aServiceCompleted, " +
" aWorkorder.aCustomerContactName, " +
" aWorkorder.aSummary, aWorkorderCategory.aName AS aWorkorderCategoryName, aWorkorderCategory.aID AS aWorkorderCategoryID, ACLIENT.aDispatchZoneID, " +
" aDispatchZone.aName AS aDispatchZoneName, " +
" ACLIENT.aClientGroupID, aClientGroup.aName AS aClientGroupName, AWORKORDERITEM.aSummary AS aWORKORDERITEMSUMMARY, AWORKORDERITEM.aTypeID, " +
" aWorkorderItemType.aName AS aTypeName, " +
" AWORKORDERITEM.aRequestDate, aPriority.aName AS aPriorityName, AWORKORDERITEM.aPriorityID, " +
" AWORKORDERITEM.aWorkorderStatusID AS aWorkorderItemStatusID, aWorkorderItemStatus.aName AS aWorkorderItemStatusName, aWorkorderItemStatus.aargb AS aWIARGB, AWORKORDERITEM.aUnitID, " +
" aUnitModel.aName AS aUnitModelName, aUnitModel.aModelNumber, " +
" aUnitModelVendor.aName AS aUnitVendorName, aUnit.aSerial, AUNIT.ADESCRIPTION AS AUNITDESCRIPTION, " +
" aUnit.aUnitModelID, AWORKORDERITEM.aWorkorderItemUnitServiceTypeID, " +
" aUnitServiceType.aName AS aWIUnitServiceTypeName, AWORKORDERITEM.aTechNotes, " +
" AWORKORDERITEM.aWarrantyService, " +
" AWORKORDERITEM.aID AS aWorkorderItemID, " +
" aWorkorder.aID, aWorkorderPreventiveMaintenance.aCreated, " +
" aWorkorderPreventiveMaintenance.aWorkorderStatusID, " +
" aWorkorderPreventiveMaintenance.aStopGeneratingDate, " +
" aWorkorderPreventiveMaintenance.aDayOfTheWeek, " +
" aWorkorderPreventiveMaintenance.AACTIVE, " +
" aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber, " +
" aWorkorderPreventiveMaintenance.aNextServiceDate, " +
" aWorkorderPreventiveMaintenance.aGenerateSpan, " +
" aWorkorderPreventiveMaintenance.aGenerateSpanUnit, " +
" aWorkorderPreventiveMaintenance.aThresholdSpan, " +
" aWorkorderPreventiveMaintenance.aThresholdSpanUnit, " +
" aWorkorderPreventiveMaintenance.aWorkorderID " +
" FROM  AWORKORDER " +
" LEFT OUTER JOIN AWORKORDERITEM " +
" ON (AWORKORDER.AID=AWORKORDERITEM.AWORKORDERID) " +
" LEFT OUTER JOIN AWORKORDERITEMOUTSIDESERVICE ON (AWORKORDERITEM.AID=AWORKORDERITEMOUTSIDESERVICE.AWORKORDERITEMID) " +
" LEFT OUTER JOIN AWORKORDERSTATUS aWorkorderItemStatus ON (AWORKORDERITEM.AWORKORDERSTATUSID=aWorkorderItemStatus.AID) " +
" LEFT OUTER JOIN AVENDOR aVendorSentToTable ON (AWORKORDERITEMOUTSIDESERVICE.AVENDORSENTTOID=aVendorSentToTable.AID) " +
" LEFT OUTER JOIN AVENDOR aVendorSentViaTable ON (AWORKORDERITEMOUTSIDESERVICE.AVENDORSENTVIAID=aVendorSentViaTable.AID) " +
" LEFT OUTER JOIN APRIORITY ON (AWORKORDERITEM.APRIORITYID=APRIORITY.AID) " +
" LEFT OUTER JOIN AUNITSERVICETYPE ON (AWORKORDERITEM.AWORKORDERITEMUNITSERVICETYPEID=AUNITSERVICETYPE.AID) " +
" LEFT OUTER JOIN AWORKORDERITEMTYPE ON (AWORKORDERITEM.ATYPEID=AWORKORDERITEMTYPE.AID) " +
" LEFT OUTER JOIN AUNIT ON (AUNIT.AID=AWORKORDERITEM.AUNITID) " +
" LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID=AUNITMODEL.AID) " +
" LEFT OUTER JOIN AVENDOR aUnitModelVendor ON (AUNITMODEL.AVENDORID=aUnitModelVendor.AID) " +
" LEFT OUTER JOIN AWORKORDERCATEGORY ON (AWORKORDER.AWORKORDERCATEGORYID=AWORKORDERCATEGORY.AID) " +
" LEFT OUTER JOIN APROJECT ON (AWORKORDER.APROJECTID=APROJECT.AID) " +
" INNER JOIN aWorkorderPreventiveMaintenance ON (aWorkorderPreventiveMaintenance.AWORKORDERID=AWORKORDER.AID) " +
" LEFT OUTER JOIN aWorkorderStatus ON (aWorkorderStatus.aID = aWorkorderPreventiveMaintenance.aWorkorderStatusID) " +
" LEFT OUTER JOIN ACLIENT ON (AWORKORDER.ACLIENTID=ACLIENT.AID) " +
" LEFT OUTER JOIN AREGION ON (ACLIENT.AREGIONID=AREGION.AID) " +
" LEFT OUTER JOIN ADISPATCHZONE ON (ACLIENT.ADISPATCHZONEID=ADISPATCHZONE.AID) " +
" LEFT OUTER JOIN ACLIENTGROUP ON (ACLIENT.ACLIENTGROUPID=ACLIENTGROUP.AID) " +

"WHERE (aWorkorder.aWorkorderType = 2) ";


                // Replaces the placeholder before any filter is appended. MaxRecords 50 gives
                // "SELECT TOP 50 ACLIENT.aName ...".
                if (criteria.MaxRecords > 0)
                {
                    sql = sql.Replace("~MAXRECS~", "TOP " + criteria.MaxRecords.ToString());
                }
                else
                {
                    // With no limit the placeholder is removed, leaving "SELECT  ACLIENT.aName
                    // ...".
                    sql = sql.Replace("~MAXRECS~", "");
                }



                // Used only by the ID-list branch; the criteria branch takes its order from the
                // criteria XML.
                string orderBy = " aWorkorder.aID ";

                if (criteria.IDList != null)
                {
                    StringBuilder sb = new StringBuilder();
                    // Extends the existing WHERE clause with AND, so the IN test applies together
                    // with the workorder type filter.
                    sb.Append(" AND (aWorkorderItem.aID in (");
                    // Each ID is written as an uppercase braced Guid in quotes followed by a
                    // comma. Two IDs give " AND (aWorkorderItem.aID in ('{A...}','{B...}')) " once
                    // the last comma is stripped.
                    foreach (Guid g in criteria.IDList)
                    {
                        sb.Append("'");
                        sb.Append("{");
                        sb.Append(g.ToString().ToUpperInvariant());
                        sb.Append("}");
                        sb.Append("',");
                    }
                    // Drops the comma after the last ID; this step assumes the loop ran at least
                    // once.
                    sb.Length = sb.Length - 1;//strip off last comma
                    sb.Append(")) ");
                    // This branch adds no region filter and no grid column criteria, only the ID
                    // list and the order by workorder ID.
                    cmd = DBUtil.DB.GetSqlStringCommandWrapper(sql + sb.ToString() + " ORDER BY " + orderBy);

                }
                else
                {
                    // Grid column criteria are appended before the sort columns so the WHERE
                    // conditions come ahead of any ORDER BY, and the whole statement is passed
                    // through DBUtil.AddRegionFilter.
                    cmd = DBUtil.DB.GetSqlStringCommandWrapper(DBUtil.AddRegionFilter(sql + AyaBizUtils.GetGridColumnCriteria(criteria.CriteriaXML, false) + " " + AyaBizUtils.GetGridSortOrderColumns(criteria.CriteriaXML)));
                }
                // SafeDataReader returns defaults such as Guid.Empty, empty strings, zero and
                // false for null columns, so rows from the LEFT JOINs can be read without null
                // checks.
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));
                while (dr.Read())
                {
                    WorkorderPMItemListInfo info;
                    // A fresh struct per row; InnerList.Add stores that row's values.
                    info = new WorkorderPMItemListInfo();

                    // Read from the preventive maintenance table's aWorkorderID column, which
                    // equals AWORKORDER.AID because of the inner join.
                    info.mWorkorderID = dr.GetGuid("aWorkorderID");
                    // The cell pairs the workorder ID with the preventive maintenance number as
                    // its text, matching the sort rule on LT_O_WorkorderPreventiveMaintenance.
                    info.mWorkorder = new GridNameValueCellItem(dr.GetGuid("aWorkorderID"), dr.GetInt32("aPreventiveMaintenanceNumber").ToString(), RootObjectTypes.Workorder);
                    // Each date is passed through DBUtil.ToLocal before storage, as the created
                    // and request dates are too.
                    info.mStopGeneratingDate = DBUtil.ToLocal(dr.GetSmartDate("aStopGeneratingDate"));
                    info.mNextServiceDate = DBUtil.ToLocal(dr.GetSmartDate("aNextServiceDate"));
                    info.mCreatedDate = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                    // These enum columns are read as Int16 and cast, so their stored values must
                    // be valid members of the enums.
                    info.mDayOfTheWeek = (AyaDayOfWeek)dr.GetInt16("aDayOfTheWeek");
                    info.mActive = dr.GetBoolean("AACTIVE");
                    info.mGenerateSpan = dr.GetInt32("aGenerateSpan");
                    info.mThresholdSpan = dr.GetInt32("aThresholdSpan");
                    info.mGenerateSpanUnit = (AyaUnitsOfTime)dr.GetInt16("aGenerateSpanUnit");
                    info.mThresholdSpanUnit = (AyaUnitsOfTime)dr.GetInt16("aThresholdSpanUnit");

                    // Each lookup becomes an ID and name cell; a missing client, project or other
                    // lookup gives Guid.Empty with an empty name.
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


                    // Guid.Empty when the workorder has no items, since the item table is
                    // left-joined.
                    info.mWorkorderItemID = dr.GetGuid("aWorkorderItemID");
                    info.mWorkorderItemSummary = dr.GetString("aWORKORDERITEMSUMMARY");
                    info.mWorkorderItemType = new GridNameValueCellItem(dr.GetGuid("aTypeID"), dr.GetString("aTypeName"), RootObjectTypes.WorkorderItemType);
                    info.mRequestDate = DBUtil.ToLocal(dr.GetSmartDate("aRequestDate"));
                    info.mPriority = new GridNameValueCellItem(dr.GetGuid("aPriorityID"), dr.GetString("aPriorityName"), RootObjectTypes.Priority);
                    info.mWorkorderItemStatus = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemStatusID"), dr.GetString("aWorkorderItemStatusName"), RootObjectTypes.WorkorderStatus);
                    // Read into the hidden colour field that the status cell uses.
                    info.mWorkorderItemStatusARGB = dr.GetInt32("aWIARGB");
                    // The unit's display text is composed from model number, model name, vendor
                    // name, serial and description according to the global default unit name
                    // display format.
                    info.mSerial = new GridNameValueCellItem(dr.GetGuid("aUnitID"), Unit.UnitNameFormatter(dr.GetString("aModelNumber"), dr.GetString("aUnitModelName"), dr.GetString("aUnitVendorName"), dr.GetString("aSerial"), dr.GetString("AUNITDESCRIPTION"), AyaBizUtils.GlobalSettings.DefaultUnitNameDisplayFormat), RootObjectTypes.Unit);
                    // Combines the model name, through AyaBizUtils.SS, with the model number.
                    info.mUnitModel = new GridNameValueCellItem(dr.GetGuid("aUnitModelID"), AyaBizUtils.SS("", dr.GetString("aUnitModelName"), " ") + dr.GetString("aModelNumber"), RootObjectTypes.UnitModel);
                    info.mWorkorderItemUnitServiceType = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemUnitServiceTypeID"), dr.GetString("aWIUnitServiceTypeName"), RootObjectTypes.UnitServiceType);
                    info.mWarrantyService = dr.GetBoolean("aWarrantyService");


                    // InnerList lets this class add rows even though the collection is read-only
                    // to callers.
                    InnerList.Add(info);
                }
            }

            finally
            {
                // Runs even when the query or a column read throws, so the reader is closed on
                // both success and failure.
                if (dr != null) dr.Close();
            }
        }
        #endregion
        #endregion
    }
}
