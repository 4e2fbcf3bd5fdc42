/*
 * Loads a read-only grid list of service template workorders, with one row per joined workorder
 * service record holding service number, template description, region and creation date. The
 * factory methods that fetch all build a private Criteria and go through DataPortal.Fetch, which
 * lands in DataPortal_Fetch. That method builds SQL either from an explicit ID list or from grid
 * filter and sort XML, reads each row into a TemplateServiceListInfo and adds it to InnerList. The
 * static key and type properties describe the list to report and grid code, and the Guid indexer
 * and Contains search the loaded rows linearly.
 */
using System;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Collections.Generic;
using System.Text;
using System.Data;
using System.Data.SqlClient;
namespace GARRATO.GarroNex.BLL
{

    [Serializable]
    public class TemplateServiceList : ReadOnlyCollectionBase
    {
        #region Business Properties and Methods



#pragma warning disable 0169
        /// <summary>
        /// One grid row; its fields are set by DataPortal_Fetch, and the public properties expose
        /// them with the column and display attributes the grid reads.
        /// </summary>
        [Serializable]
        public struct TemplateServiceListInfo
        {
            /// <summary>
            /// Holds the workorder ID as its value and the service number, as text, as its display;
            /// it is the row's identity for Equals and for the Guid indexer.
            /// </summary>
            internal GridNameValueCellItem mServiceWorkorder;
            /// <summary>
            /// Keyed by the same workorder ID as mServiceWorkorder, so both columns refer to the
            /// same record.
            /// </summary>
            internal GridNameValueCellItem mDescription;



            internal SmartDate mDateCreated;
            internal GridNameValueCellItem mRegion;


            [SqlColumnName("aWorkorderService.aServiceNumber", "aWorkorder.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderServiceTemplate, CompareAs = CompareType.StringToInt32)]
            public GridNameValueCellItem LT_O_WorkorderService //AUI can't accept narrowly typed native types here eg int type, must give things their most general type though 
            {
                get { return mServiceWorkorder; }
            }



            [SqlColumnName("aWorkorder.aTemplateDescription", "aWorkorder.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderServiceTemplate)]
            public GridNameValueCellItem LT_Workorder_Label_TemplateDescription
            {
                get { return mDescription; }
            }



            [Display(DisplayType.DateTime)]
            public object LT_WorkorderService_Label_Created
            {
                // Hands the grid the SmartDate's DBValue as an untyped object rather than the
                // SmartDate itself.
                get { return mDateCreated.DBValue; }
            }


            [SqlColumnName("aRegion.aName", "aRegion.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region)]
            public GridNameValueCellItem LT_O_Region //AUI can't accept narrowly typed native types here eg int type, must give things their most general type though 
            {
                get { return mRegion; }
            }



            /// <summary>
            /// Two rows are equal when their workorder IDs match; description, region and date are
            /// ignored, so Contains treats rows for the same workorder as duplicates.
            /// </summary>
            public bool Equals(TemplateServiceListInfo obj)
            {
                return mServiceWorkorder.Value.Equals(obj.mServiceWorkorder.Value);
            }

        }

#pragma warning restore 0169

        protected TemplateServiceList()
        {
        }

        public TemplateServiceListInfo this[int Item]
        {
            get { return (TemplateServiceListInfo)List[Item]; }
        }

        #region default Indexer with Guid as Item Key

        /// <summary>
        /// Item() indexer access a specified Guid's ToString() in an TemplateServiceList
        /// </summary>		
        /// <returns>string</returns>
        public string this[System.Guid ItemID]
        {
            get
            {
                // Linear scan; the first row whose workorder ID matches wins, so with several
                // service rows for one workorder the first one's service number is returned.
                foreach (TemplateServiceListInfo x in List)
                {
                    if (x.mServiceWorkorder.Value == ItemID)
                        return x.mServiceWorkorder.Display;
                }
                // An unknown ID yields readable text instead of throwing: "Missing: " followed by
                // the Guid's text.
                return "Missing: " + ItemID.ToString();
            }
        }
        #endregion //Get by Key

        /// <summary>
        /// Linear search using the struct's Equals, so it matches on workorder ID alone and costs
        /// one comparison per loaded row.
        /// </summary>
        public bool Contains(TemplateServiceListInfo obj)
        {
            foreach (TemplateServiceListInfo x in List)
            {
                if (x.Equals(obj))
                    return true;
            }
            return false;
        }

        #endregion //Business Properties and Methods

        #region Report Key

        /// <summary>
        /// Returns Report key for this collection class
        /// </summary>
        public static string ReportKey
        {
            get
            {
                return "TemplateServiceList";
            }
        }


        /// <summary>
        /// Returns Report key for this collection class
        /// </summary>
        public static string DetailedReportKey
        {
            get
            {
                return "";
            }
        }

        #endregion //Report Key

        #region Class information

        /// <summary>
        /// Returns BaseObjectType for this collection class
        /// </summary>
        public static RootObjectTypes BaseObjectType
        {
            get
            {
                return RootObjectTypes.WorkorderServiceTemplate;
            }
        }
        #endregion //Class information

        #region List vs Detail Record Type

        /// <summary>
        /// Returns the List Record Type to use in DataPortal_Fetch and Report building
        /// </summary>
        public static Type ListRecordType
        {
            get
            {
                return typeof(TemplateServiceListInfo);
            }
        }

        #endregion //List vs Detail Record Type

        #region Header Label Locale Key

        /// <summary>
        /// Returns the locale key for display headings
        /// </summary>
        public string LocaleKey
        {
            get
            {
                return  "WorkorderService.Label.List";
            }
        }

        #endregion

        #region IdentifierField

        /// <summary>
        /// Simple list of column names that will be used by AUI for things like setting column widths and hiding insignificant columns
        /// </summary>
        public static string IDField
        {
            get
            {
                // Must match the name of the LT_O_WorkorderService property exactly, since callers
                // get it only as a string.
                return "LT_O_WorkorderService";
            }
        }

        public static string IDFieldDetailed
        {

            // The detailed view uses the same identifier column as the list view.
            get { return IDField; }

        }
        #endregion

        #region Factory Methods

        /// <summary>
        /// Internal constructor with all criteria for construction
        /// </summary>
        internal static TemplateServiceList Get(string Filter, int MaxRecords, List<System.Guid> IDList)
        {
            // Takes a caller-chosen MaxRecords; the public factories pass -1, which
            // DataPortal_Fetch treats as no row limit.
            return (TemplateServiceList)(DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords)));
        }


        /// <summary>
        /// Get by  XML Criteria
        /// </summary>
        /// <returns>A TemplateServiceList collection.</returns>
        public static TemplateServiceList GetList(string xmlCriteria)
        {
            // A null ID list selects the filter-and-sort branch of DataPortal_Fetch, where the XML
            // column criteria and the region filter apply.
            return (TemplateServiceList)(DataPortal.Fetch(new Criteria(xmlCriteria, null, -1)));
        }

        public static TemplateServiceList GetListForSingleItem(System.Guid WorkorderID)
        {

            return GetListFromIDList(new List<Guid> { WorkorderID });
        }

        /// <summary>
        /// Only fetch items that correlate to the member of the passed list of IDs
        /// </summary>
        public static TemplateServiceList GetListFromIDList(List<Guid> IDList)
        {
            if (IDList.Count == 0)
            {
                //since the empty list fetch returns all unfiltered records
                //we bypass that here. 
                return new TemplateServiceList();
            }
            else
            {
                // With an ID list, DataPortal_Fetch applies no column criteria or region filter,
                // so every listed workorder that passes the fixed WHERE clause is returned.
                return (TemplateServiceList)(DataPortal.Fetch(new Criteria("", IDList, -1)));
            }
        }


        /// <summary>
        /// Empty List
        /// </summary>
        public static TemplateServiceList GetEmptyList()
        {
            return new TemplateServiceList();
        }

        #endregion //Factory Methods

        #region Criteria

        /// <summary>
        /// Carries the fetch parameters through DataPortal; it is serializable so it can be passed
        /// to a remote data portal.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// Null selects XML filtering; non-null selects an IN list of these IDs.
            /// </summary>
            public List<Guid> IDList;
            public string CriteriaXML;
            /// <summary>
            /// Zero or below means no TOP clause.
            /// </summary>
            public int MaxRecords;

            public Criteria(string _CriteriaXML, List<System.Guid> _IDList, int _MaxRecords)
            {
                CriteriaXML = _CriteriaXML;
                IDList = _IDList;
                MaxRecords = _MaxRecords;
            }
        }

        #endregion //Criteria



        #region Data Access

        /// <summary>
        /// Loads a TemplateServiceList collection.
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;

            SafeDataReader dr = null;
            try
            {
                DBCommandWrapper cmd = null;
                // ~MAXRECS~ is a placeholder replaced below; the INNER JOIN gives one row per
                // workorder service record, and the LEFT OUTER JOIN keeps workorders that have no
                // region.
                String sql = "SELECT ~MAXRECS~ aWorkorder.aID AS aWorkorderID, aWorkorderService.aServiceNumber, aWorkorder.aTemplateDescription, aWorkorder.aRegionID, aRegion.aName AS aRegionName,  aWorkorder.ACreated as CREATED ";
                sql += "FROM  AWORKORDER   INNER JOIN AWORKORDERService ON (AWORKORDERService.AWORKORDERID=AWORKORDER.AID) LEFT OUTER JOIN aRegion ON aWorkorder.aRegionID = aRegion.aID WHERE (aWorkorder.aWorkorderType = 4) ";

                // Example: MaxRecords 50 gives "SELECT TOP 50 aWorkorder.aID ...", while -1 from
                // GetList just removes the placeholder and returns all matches.
                if (crit.MaxRecords > 0)
                {
                    sql = sql.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
                }
                else
                {
                    sql = sql.Replace("~MAXRECS~", "");
                }

                // This branch takes only the sort order from the XML; neither grid column criteria
                // nor the region filter are added.
                if (crit.IDList != null)
                {
                    StringBuilder sb1 = new StringBuilder();
                    sb1.Append(" AND (aWorkorder.aID in (");
                    foreach (Guid i in crit.IDList)
                    {
                        sb1.Append("'");
                        sb1.Append("{");
                        // Each ID is written as a quoted, braced, upper-case Guid literal; for two
                        // IDs the clause reads AND (aWorkorder.aID in ('{A…}','{B…}')).
                        sb1.Append(i.ToString().ToUpperInvariant());
                        sb1.Append("}");
                        sb1.Append("',");
                    }
                    //trim off the last comma
                    sb1.Length = sb1.Length - 1;
                    sb1.Append(")) ");
                    cmd = DBUtil.DB.GetSqlStringCommandWrapper(sql + sb1.ToString() + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML));

                }
                else
                {
                    // Grid column criteria are appended to the WHERE clause before the sort order,
                    // then DBUtil.AddRegionFilter receives the whole statement with aWorkorder as
                    // the table argument.
                    sql = DBUtil.AddRegionFilter(sql + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, false) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML), "aWorkorder", "");
                    cmd = DBUtil.DB.GetSqlStringCommandWrapper(sql);
                }


                // The finally block closes this reader even if building the command or reading a
                // row throws.
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));
                while (dr.Read())
                {
                    TemplateServiceListInfo TemplateServiceListInfo = new TemplateServiceListInfo();






                    // The integer service number is turned into text for the cell's display.
                    TemplateServiceListInfo.mServiceWorkorder = new GridNameValueCellItem(
                        dr.GetGuid("aWorkorderID"),
                        dr.GetInt32("aServiceNumber").ToString(),
                        RootObjectTypes.Workorder);

                    // Region ID and name come from the LEFT OUTER JOIN, so rows for workorders
                    // without a region also reach this read.
                    TemplateServiceListInfo.mRegion = new GridNameValueCellItem(
                        dr.GetGuid("aRegionID"),
                        dr.GetString("aRegionName"),
                        RootObjectTypes.Region);




                    TemplateServiceListInfo.mDescription = new GridNameValueCellItem(
                        dr.GetGuid("aWorkorderID"),
                        dr.GetString("aTemplateDescription"),
                        RootObjectTypes.Workorder);
                    // The creation date is converted with DBUtil.ToLocal before it is stored in
                    // the row.
                    TemplateServiceListInfo.mDateCreated = DBUtil.ToLocal(dr.GetSmartDate("Created"));



                    // Rows go straight into InnerList; this loop is the only place in the class
                    // where rows are added.
                    InnerList.Add(TemplateServiceListInfo);
                }
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }

        #endregion //Data Access
    }






}
