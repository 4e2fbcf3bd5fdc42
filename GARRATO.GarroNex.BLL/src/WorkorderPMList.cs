/*
 * Loads a read-only list of preventive maintenance workorders for display in a grid, one row per
 * workorder that has a preventive maintenance record. Each factory method packs its arguments into
 * a Criteria object and passes it to DataPortal.Fetch, which leads to DataPortal_Fetch. That
 * method builds a SELECT, narrows it either by an explicit list of workorder IDs or by grid
 * criteria XML with a region filter, and turns each row into a WorkorderPMListInfo struct. The
 * attributes on the struct's properties tie each grid column to its SQL column and display type.
 * The indexers and Contains find rows by the workorder ID held in mPMWorkorder.
 */
using System;
using System.Data;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{

    [Serializable()]
    public class WorkorderPMList : ReadOnlyCollectionBase
    {

        #region Structures

        /// <summary>
        /// One grid row. Its fields are internal and are set only by DataPortal_Fetch, so callers
        /// read them through the attributed properties below.
        /// </summary>
        [Serializable()]
        public struct WorkorderPMListInfo
        {
            #region GridNameValueCellItems
            internal GridNameValueCellItem mPMWorkorder;
            internal GridNameValueCellItem mClient;
            internal GridNameValueCellItem mProject;
            internal GridNameValueCellItem mRegion;
			internal GridNameValueCellItem mCategory;
            internal string mInternalReferenceNumber;
            internal string mCustomerReferenceNumber;
            internal string mCustomerContactName;
            internal string mSummary;
            internal bool mOnsite;
            internal SmartDate mStopGeneratingDate;
            internal SmartDate mNextServiceDate;
            internal SmartDate mCreatedDate;
            internal AyaDayOfWeek mDayOfTheWeek;
            internal bool mActive;
            internal int mGenerateSpan;
            internal int mThresholdSpan;
            internal AyaUnitsOfTime mGenerateSpanUnit;
            internal AyaUnitsOfTime mThresholdSpanUnit;
            internal GridNameValueCellItem mClientGroup;
            internal GridNameValueCellItem mDispatchZone;
            internal GridNameValueCellItem mHeadOffice;
			#endregion


			/// <summary>
			/// Each two-argument SqlColumnName pairs the shown name column with the ID column that
			/// the SELECT also returns for that entity.
			/// </summary>
			[SqlColumnName("aClientGroup.aName", "aClientGroup.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.ClientGroup)]
			public GridNameValueCellItem LT_O_ClientGroup { get { return mClientGroup; } }
			[SqlColumnName("aDispatchZone.aName", "aDispatchZone.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.DispatchZone)]
			public GridNameValueCellItem LT_O_DispatchZone { get { return mDispatchZone; } }
			/// <summary>
			/// The ID column here is aClient.aHeadOfficeID rather than aHeadOffice.aID, matching
			/// the column the SELECT actually returns.
			/// </summary>
			[SqlColumnName("aHeadOffice.aName", "aClient.aHeadOfficeID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.HeadOffice)]
			public GridNameValueCellItem LT_O_HeadOffice { get { return mHeadOffice; } }
			/// <summary>
			/// The shown text is the preventive maintenance number and the value is the workorder
			/// ID. The fetch stores the number as a string (for example 17 becomes "17"), so
			/// StringToInt32 is set to let comparisons treat it as a number.
			/// </summary>
			[SqlColumnName("aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber", "aWorkorder.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderPreventiveMaintenance, CompareAs = CompareType.StringToInt32)]
            public GridNameValueCellItem LT_O_WorkorderPreventiveMaintenance { get { return mPMWorkorder; } }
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
            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_InternalReferenceNumber { get { return mInternalReferenceNumber; } }
            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_CustomerReferenceNumber { get { return mCustomerReferenceNumber; } }
            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_CustomerContactName { get { return mCustomerContactName; } }
            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_Summary { get { return mSummary; } }
            [Display(DisplayType.TrueFalse)]
            public bool LT_Workorder_Label_Onsite { get { return mOnsite; } }
            /// <summary>
            /// Dates are exposed as object through SmartDate.DBValue, so an empty date comes back
            /// as a database null rather than a DateTime.
            /// </summary>
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderPreventiveMaintenance_Label_StopGeneratingDate { get { return mStopGeneratingDate.DBValue; } }
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderPreventiveMaintenance_Label_NextServiceDate { get { return mNextServiceDate.DBValue; } }
            [SqlColumnName("aWorkorderPreventiveMaintenance.aCreated")]
            [Display(DisplayType.DateTime)]
            public object LT_Common_Label_Created { get { return mCreatedDate.DBValue; } }
            [Display(DisplayType.ListAyaDayOfWeek)]
            public AyaDayOfWeek LT_WorkorderPreventiveMaintenance_Label_DayOfTheWeek { get { return mDayOfTheWeek; } }
            [SqlColumnName("aWorkorderPreventiveMaintenance.AACTIVE")]
            [Display(DisplayType.TrueFalse)]
            public bool LT_Common_Label_Active { get { return mActive; } }
            [Display(DisplayType.WholeNumber)]
            public int LT_WorkorderPreventiveMaintenance_Label_GenerateSpan { get { return mGenerateSpan; } }
            [Display(DisplayType.WholeNumber)]
            public int LT_WorkorderPreventiveMaintenance_Label_ThresholdSpan { get { return mThresholdSpan; } }
            [Display(DisplayType.ListAyaUnitsOfTime)]
            public AyaUnitsOfTime LT_WorkorderPreventiveMaintenance_Label_GenerateSpanUnit { get { return mGenerateSpanUnit; } }
            [Display(DisplayType.ListAyaUnitsOfTime)]
            public AyaUnitsOfTime LT_WorkorderPreventiveMaintenance_Label_ThresholdSpanUnit { get { return mThresholdSpanUnit; } }

			/// <summary>
			/// Two rows are equal when their workorder IDs match; all other fields are ignored.
			/// Contains relies on this.
			/// </summary>
			public bool Equals(WorkorderPMListInfo obj)
            {
                return this.mPMWorkorder.Value.Equals(obj.mPMWorkorder.Value);
            }
        }

        #endregion

        #region Base type required static attributes / properties
        public static string ReportKey { get { return "WorkorderPMList"; } }
        public static string DetailedReportKey { get { return WorkorderPMDetailedReportData.ReportKey; } }
        public static RootObjectTypes BaseObjectType { get { return RootObjectTypes.WorkorderPreventiveMaintenance; } }
        public static Type ListRecordType { get { return typeof(WorkorderPMListInfo); } }
        /// <summary>
        /// Unlike its neighbours, this is an instance property.
        /// </summary>
        public string LocaleKey { get { return "WorkorderPreventiveMaintenance.Label.List"; } }
        //ID field
        public static string IDField { get { return "LT_O_WorkorderPreventiveMaintenance"; } }
        public static string IDFieldDetailed { get { return IDField; } }
        #endregion


        #region Constructo(s)

        /// <summary>
        /// Protected, so outside code gets instances only through the factories. GetEmptyList and
        /// GetListFromIDList use it to return an empty list without a database call.
        /// </summary>
        protected WorkorderPMList()
        {
        }

        /// <summary>
        /// The Criteria constructor takes its arguments as (filter, IDs, max), which is a different
        /// order from this method's parameters. A MaxRecords of zero or less means no row limit.
        /// </summary>
        internal static WorkorderPMList Get(string Filter, int MaxRecords, List<Guid> IDList)
        {
            return (WorkorderPMList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }

        #endregion

        #region List Factory Methods
        public static WorkorderPMList GetList(string xmlCriteria)
        {
            return WorkorderPMList.Get(xmlCriteria, -1, null);
        }
        public static WorkorderPMList GetList(string xmlCriteria, int MaxRecords)
        {
            return WorkorderPMList.Get(xmlCriteria, MaxRecords, null);
        }
        /// <summary>
        /// Wraps a single workorder ID in a list so it takes the same ID-list path.
        /// </summary>
        public static WorkorderPMList GetListForSingleItem(Guid WorkorderID)
        {
            List<Guid> lst = new List<Guid>();
            lst.Add(WorkorderID);
            return GetListFromIDList(lst);
        }
        public static WorkorderPMList GetListFromIDList(List<Guid> WorkorderIDList)
        {
            // An empty list returns at once without a query. The list itself must not be null,
            // because Count is read first.
            if (WorkorderIDList.Count == 0) return new WorkorderPMList();
            // On the ID path the filter string is only used for sort order, so an empty string is
            // passed.
            return WorkorderPMList.Get("", -1, WorkorderIDList);
        }

        public static WorkorderPMList GetEmptyList()
        {
            return new WorkorderPMList();
        }

        #endregion

        #region Collection implementation / business rule

        public WorkorderPMListInfo this[int Item]
        {
            get { return (WorkorderPMListInfo)List[Item]; }
        }

        /// <summary>
        /// Scans the rows one by one and returns the display text for that workorder ID. For
        /// example, a match whose number is 17 returns "17". If nothing matches, it returns
        /// "Missing: " followed by the Guid instead of throwing.
        /// </summary>
        public string this[Guid ItemID]
        {
            get
            {
                foreach (WorkorderPMListInfo itm in this.List)
                {
                    if (itm.mPMWorkorder.Value == ItemID)
                    {
                        return itm.mPMWorkorder.Display;
                    }
                }
                return ("Missing: " + ItemID.ToString());
            }
        }

        /// <summary>
        /// A linear search that uses the struct's ID-only Equals, so any row with the same
        /// workorder ID counts as a match.
        /// </summary>
        public bool Contains(WorkorderPMListInfo obj)
        {
            foreach (WorkorderPMListInfo itm in this.List)
            {
                if (itm.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }

        #endregion

        #region DBLoader / Data portal methods

        //Criteria object for fetch method hides xml format

        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// When this is non-null the fetch filters by these IDs and skips the column criteria
            /// and the region filter.
            /// </summary>
            public List<Guid> IDList;
            public string CriteriaXML;
            public int MaxRecords;

            public Criteria(string _CriteriaXML,List<Guid> _IDList,int _MaxRecords)
            {
                CriteriaXML = _CriteriaXML;
                IDList = _IDList;
                MaxRecords = _MaxRecords;
            }
        }

        /// <summary>
        /// Called by the data portal with the Criteria built in Get. It fills InnerList directly,
        /// because the collection is otherwise read-only.
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            //This method will retrieve a list of data from the database and then populate
            //the collection with the data
            Criteria C = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {

                DBCommandWrapper cmdWrapper = null;
                // The INNER JOIN keeps only workorders that have a preventive maintenance record,
                // and only those whose aWorkorderType equals 2. The LEFT joins keep rows even when
                // the client, project or category is missing. Region, dispatch zone, group and
                // head office are reached through the client, not the workorder. The ~MAXRECS~
                // token is replaced before the command runs.
                string commandText = "SELECT ~MAXRECS~ " +
	                "aWorkorder.aID AS aWorkorderID, aClient.aName AS aClientName, aClient.aID AS ACLIENTID, " + 
	                "aWorkorder.aInternalReferenceNumber, aWorkorder.aCustomerReferenceNumber, " + 
	                "aProject.aName AS aProjectName, aProject.aID AS aProjectID, " + 
	                "aRegion.aName AS aRegionName, aRegion.aID AS aRegionID, aWorkorder.aCustomerContactName, " + 
	                "aWorkorder.aSummary, aWorkorderCategory.aName AS aWorkorderCategoryName, aWorkorderCategory.aID AS aWorkorderCategoryID, aWorkorder.aOnsite, " + 
	                "aWorkorderPreventiveMaintenance.aStopGeneratingDate, " + 
	                "aWorkorderPreventiveMaintenance.aDayOfTheWeek, " + 
	                "aWorkorderPreventiveMaintenance.AACTIVE, " + 
	                "aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber, " + 
	                "aWorkorderPreventiveMaintenance.aNextServiceDate, " +
	                "aWorkorderPreventiveMaintenance.aGenerateSpan, " + 
	                "aWorkorderPreventiveMaintenance.aGenerateSpanUnit, " + 
	                "aWorkorderPreventiveMaintenance.aThresholdSpan, " + 
	                "aWorkorderPreventiveMaintenance.aThresholdSpanUnit, " + 
	                "aWorkorderPreventiveMaintenance.aCreated, " + 
	                "aClient.aHeadOfficeID, aHeadOffice.aName as aHeadOfficeName, " + 
	                "aClient.aDispatchZoneID, aDispatchZone.aName AS aDispatchZoneName, " + 
	                "aClient.aClientGroupID, aClientGroup.aName AS aClientGroupName "+
                "FROM " + 
	                "AWORKORDER " + 
	                "LEFT OUTER JOIN AWORKORDERCATEGORY ON (AWORKORDER.AWORKORDERCATEGORYID=AWORKORDERCATEGORY.AID) " + 
	                "LEFT OUTER JOIN APROJECT ON (AWORKORDER.APROJECTID=APROJECT.AID) " + 
	                "INNER JOIN aWorkorderPreventiveMaintenance ON (aWorkorderPreventiveMaintenance.AWORKORDERID=AWORKORDER.AID) " + 
	                "LEFT OUTER JOIN ACLIENT ON (AWORKORDER.ACLIENTID=ACLIENT.AID) " + 
	                "LEFT OUTER JOIN ADISPATCHZONE ON (ACLIENT.ADISPATCHZONEID=ADISPATCHZONE.AID) " + 
	                "LEFT OUTER JOIN ACLIENTGROUP ON (ACLIENT.ACLIENTGROUPID=ACLIENTGROUP.AID) " + 
	                "LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID=AHEADOFFICE.AID) " + 
	                "LEFT OUTER JOIN AREGION ON (ACLIENT.AREGIONID=AREGION.AID) "+
                "WHERE " + 
	                "(aWorkorder.aWorkorderType = 2) ";

                // For example, MaxRecords 50 gives "SELECT TOP 50 aWorkorder.aID ...". Zero or -1
                // removes the token, leaving no limit.
                if (C.MaxRecords > 0)
                {
                    commandText = commandText.Replace("~MAXRECS~", "TOP " + C.MaxRecords.ToString());
                }
                else
                {
                    commandText = commandText.Replace("~MAXRECS~", "");
                }

                // For one ID, the clause built here is " AND (aWorkorder.aID in ('{ID IN UPPER
                // CASE}')) ". Each Guid is wrapped in braces and quotes and followed by a comma,
                // and the final comma is trimmed off. Only the sort order from CriteriaXML is
                // added after it.
                if (C.IDList != null)
                {
                    StringBuilder sb = new StringBuilder();
                    sb.Append(" AND (aWorkorder.aID in (");
                    foreach (Guid G in C.IDList)
                    {
                        sb.Append("'");
                        sb.Append("{");
                        sb.Append(G.ToString().ToUpperInvariant());
                        sb.Append("}");
                        sb.Append("',");
                    }
                    sb.Length -= 1;//remove last comma
                    sb.Append(")) ");
                    cmdWrapper = DBUtil.DB.GetSqlStringCommandWrapper(commandText + sb.ToString() + " " + AyaBizUtils.GetGridSortOrderColumns(C.CriteriaXML));

                }
                else
                {
                    //AddRegionFilter return a flattened "AND x = x " format so can insert it as is
                    cmdWrapper = DBUtil.DB.GetSqlStringCommandWrapper(DBUtil.AddRegionFilter(commandText + AyaBizUtils.GetGridColumnCriteria(C.CriteriaXML,false) + " " + AyaBizUtils.GetGridSortOrderColumns(C.CriteriaXML)));
                }


                // SafeDataReader returns empty values in place of database nulls, so the
                // outer-joined columns do not fail when a client, project or category is absent.
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmdWrapper));
                while (dr.Read())
                {
                WorkorderPMListInfo X = new WorkorderPMListInfo();
// The cell's value is the workorder ID and its text is the preventive maintenance number,
// converted to a string.
X.mPMWorkorder = new GridNameValueCellItem(dr.GetGuid("aWorkorderID"),dr.GetInt32("aPreventiveMaintenanceNumber").ToString(), RootObjectTypes.Workorder);
X.mClient = new GridNameValueCellItem(dr.GetGuid("aClientID"),dr.GetString("aClientName"), RootObjectTypes.Client);
X.mProject = new GridNameValueCellItem(dr.GetGuid("aProjectID"),dr.GetString("aProjectName"), RootObjectTypes.Project);
X.mRegion = new GridNameValueCellItem(dr.GetGuid("aRegionID"),dr.GetString("aRegionName"), RootObjectTypes.Region);
X.mCategory = new GridNameValueCellItem(dr.GetGuid("aWorkorderCategoryID"),dr.GetString("aWorkorderCategoryName"), RootObjectTypes.WorkorderCategory);
X.mInternalReferenceNumber = dr.GetString("aInternalReferenceNumber");
X.mCustomerReferenceNumber = dr.GetString("aCustomerReferenceNumber");
X.mCustomerContactName = dr.GetString("aCustomerContactName");
X.mSummary = dr.GetString("aSummary");
X.mOnsite = dr.GetBoolean("aOnsite");
X.mStopGeneratingDate = DBUtil.ToLocal(dr.GetSmartDate("aStopGeneratingDate"));
X.mNextServiceDate = DBUtil.ToLocal(dr.GetSmartDate("aNextServiceDate"));
X.mCreatedDate = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
// These enum columns are read as Int16 and cast straight to their enum types, with no range check.
X.mDayOfTheWeek = (AyaDayOfWeek)dr.GetInt16("aDayOfTheWeek");
X.mActive = dr.GetBoolean("AACTIVE");
X.mGenerateSpan= dr.GetInt32("aGenerateSpan");
X.mThresholdSpan= dr.GetInt32("aThresholdSpan");
X.mGenerateSpanUnit = (AyaUnitsOfTime)dr.GetInt16("aGenerateSpanUnit");
X.mThresholdSpanUnit = (AyaUnitsOfTime)dr.GetInt16("aThresholdSpanUnit");
// All three come from the client row, so a workorder with no client gets empty IDs and names here.
X.mHeadOffice = new GridNameValueCellItem(dr.GetGuid("aHeadOfficeID"), dr.GetString("aHeadOfficeName"), RootObjectTypes.HeadOffice);
X.mDispatchZone = new GridNameValueCellItem(dr.GetGuid("aDispatchZoneID"), dr.GetString("aDispatchZoneName"), RootObjectTypes.DispatchZone);
X.mClientGroup = new GridNameValueCellItem(dr.GetGuid("aClientGroupID"), dr.GetString("aClientGroupName"), RootObjectTypes.ClientGroup);
                    base.InnerList.Add(X);
                }

            }
            finally
            {
                // Closes the reader even if the query or the row mapping throws. The null check
                // covers a failure that happens before the reader exists.
                if (dr != null)
                    dr.Close();
            }
        }

        #endregion

    }
}
