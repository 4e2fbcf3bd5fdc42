using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Text;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class ProjectList : ReadOnlyCollectionBase
    {

        #region Constructor

        protected ProjectList()
        {
        }

        #endregion

        #region Business Methods

        /// <summary>
        /// Item
        /// </summary>
        public ProjectListInfo this[int Item]
        {
            get
            {
                return (ProjectListInfo)(this.List[Item]);
            }
        }

        public string this[Guid ItemID]
        {
            get
            {
                foreach (ProjectListInfo obj in this.List)
                {
                    if (obj.mName.Value == ItemID)
                    {
                        return obj.mName.Display;
                    }
                }
                return "Missing: " + ItemID.ToString();
            }
        }

        /// <summary>
        /// Contains
        /// </summary>
        public bool Contains(ProjectListInfo obj)
        {
            foreach (ProjectListInfo o in this.List)
            {
                if (o.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }

        #endregion

        #region Properties required in all Lists

        /// <summary>
        /// NOTE: To be used for all LISTS that use this with input variable lists the major 
        /// object name in uppercase i.e. PART, UNIT, COMPANY etc.
        /// </summary>
        public static string ReportKey
        {
            get
            {
                return "ProjectList";
            }
        }

        /// <summary>
        /// Report generation key for detailed list
        /// </summary>
        public static string DetailedReportKey
        {
            get
            {
                return "";
            }
        }


        /// <summary>
        /// The object type of the list that this represents
        /// </summary>
        /// <remarks>used in common with the child.ObjectType property semi generically</remarks>
        public static RootObjectTypes BaseObjectType
        {
            get
            {
                return RootObjectTypes.Project;
            }
        }

        /// <summary>
        /// string used to generate the locale for this list
        /// </summary>
        public string LocaleKey
        {
            get
            {
                return "Project.Label.List";
            }
        }

        /// <summary>
        /// The type of record represented by this list
        /// </summary>
        /// <remarks>For resolved/unresolved references</remarks>
        public static Type ListRecordType
        {
            get
            {
                return typeof(ProjectListInfo);
            }
        }

        /// <summary>
        /// ID Field for loading from an idlist, ID field value
        /// </summary>
        /// <value>ID Field</value>
        public static string IDField
        {
            get
            {
                return "LT_O_Project";
            }
        }

        /// <summary>
        /// ID Field for loading from an idlist, ID field .Value value
        /// </summary>
        /// <remarks>usually the same as IDField</remarks>
        public static string IDFieldDetailed
        {
            get
            {
                return ProjectList.IDField;
            }
        }

        #endregion



        #region Factory Methods

        internal static ProjectList Get(string Filter, int MaxRecords, List<Guid> IDList)
        {
            return (ProjectList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }


        /// <summary>
        /// Get list from search form XML as produced by AyaBizUtils.MakeSearchCriteriaXML
        /// NOTE: in a search we deliberatly pass no idlist.
        /// </summary>
        public static ProjectList GetList(string xmlCriteria)
        {
            return (ProjectList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }


        /// <summary>
        /// Create a list based on the IDs given for use in getting info from ajax call
        /// used from client report server object and the export
        /// </summary>
        public static ProjectList GetListFromIDList(List<Guid> IDList)
        {
            if (IDList.Count == 0)
            {
                return new ProjectList();
            }
            return (ProjectList)DataPortal.Fetch(new Criteria("", IDList, -1));
        }


        public static ProjectList GetEmptyList()
        {
            return new ProjectList();
        }

        #endregion








        #region Child

        [Serializable()]
        public struct ProjectListInfo
        {
            //Declare fields corresponding to list items here
            internal GridNameValueCellItem mName;
            internal GridNameValueCellItem mProjectOverseer;
            internal SmartDate mDateStarted;
            internal SmartDate mDateCompleted;
            internal bool mActive;
            internal string mAccountNumber;
            internal GridNameValueCellItem mRegion;

            //this property is the grid link
            [SqlColumnName("aProject.aName", "aProject.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Project)]
            public GridNameValueCellItem LT_O_Project
            {
                get
                {
                    return mName;
                }
            }


            [SqlColumnName("aUser.aInitials", "aProject.aProjectOverseerID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.User)]
            public GridNameValueCellItem LT_Project_Label_ProjectOverseerID
            {
                get
                {
                    return mProjectOverseer;
                }
            }

            [Display(DisplayType.DateTime)]
            public object LT_Project_Label_DateStarted
            {
                get
                {
                    return mDateStarted.DBValue;
                }
            }

            [Display(DisplayType.DateTime)]
            public object LT_Project_Label_DateCompleted
            {
                get
                {
                    return mDateCompleted.DBValue;
                }
            }

            [SqlColumnName("aProject.AACCOUNTNUMBER")]
            [Display(DisplayType.Text)]
            public string LT_Project_Label_AccountNumber
            {
                get
                {
                    return mAccountNumber;
                }
            }

            [Display(DisplayType.TrueFalse)]
            public bool LT_Project_Label_Active
            {
                get
                {
                    return mActive;
                }
            }

            [SqlColumnName("aRegion.aName", "aRegion.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region)]
            public GridNameValueCellItem LT_O_Region
            {
                get
                {
                    return mRegion;
                }
            }

            /// <summary>
            /// Equals
            /// </summary>
            public bool Equals(ProjectListInfo obj)
            {
                return this.mName.Value.Equals(obj.mName.Value);
            }
        } //end child
        #endregion

        #region Criteria

        //Criteria contains all passed parameters



        [Serializable()]
        private class Criteria
        {
            //Holds IDs from passed list if it's used
            public List<Guid> IDList;

            //This is a generic/universal criteria structure that can be submitted for all lists, so every list is passable a Guid for search
            //this removes the need for a unique criteria structure for each list built.
            public string CriteriaXML;

            public int MaxRecords;


            public Criteria(string _CriteriaXML, List<Guid> _IDList, int _MaxRecords)
            {
                CriteriaXML = _CriteriaXML;
                IDList = _IDList;
                MaxRecords = _MaxRecords;
            }
        } //end criteria

        #endregion


        #region Data Access - SQL SELECT

        /// <summary>
        /// Create a list from DAL
        /// </summary>
        /// <remarks>Called by CSLA only</remarks>
        [SuppressMessage("Microsoft.Security", "CA2100:Review SQL queries for security vulnerabilities", Justification = "SQL is safe/required in code base to function")]
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria criteria = (Criteria)Criteria;

            SafeDataReader dr = null;
            try
            {
                string query = "";

                if (criteria.IDList != null)
                {
                    //FROM IDLIST
                    StringBuilder idlist = new StringBuilder();
                    //Build the "IN('guid1','guid2')" string
                    idlist.Append(" WHERE aProject.aID in (");
                    foreach (Guid g in criteria.IDList)
                    {
                        //Produce sql friendly guid strings including all the curly bracets with quotes around them and comma
                        //NOTE: It must be upper case
                        idlist.Append("'");
                        idlist.Append("{");
                        idlist.Append(g.ToString().ToUpperInvariant());
                        idlist.Append("}");
                        idlist.Append("',");
                    }
                    //Either trim off trailing , or put in a fake guid so the select doesn't fail on an empty list
                    if (criteria.IDList.Count > 0)
                    {
                        idlist.Length = idlist.Length - 1;
                    }
                    else
                    {
                        idlist.Append("'{00000000-0000-0000-0000-000000000000}'");
                    }
                    idlist.Append(") ");

                    query = @"SELECT aProject.aID AS aProjectID, aProject.aName AS aProjectName, aUser.aFirstName,  aUser.aLastName, aUser.aInitials,  AUSERREGIONTABLE.ANAME AS AUSERREGIONNAME,  aUser.aEmployeeNumber, aProject.aDateCompleted,  aProject.aRegionID, aRegion.aName AS aRegionName,  aProject.AACCOUNTNUMBER, aProject.aDateStarted,  aProject.AACTIVE, aProject.aProjectOverseerID FROM aProject LEFT OUTER JOIN aUser ON aProject.aProjectOverseerID = aUser.aID  LEFT OUTER JOIN AREGION AUSERREGIONTABLE ON (AUSER.AREGIONID=AUSERREGIONTABLE.AID) LEFT OUTER JOIN aRegion ON aProject.aRegionID = aRegion.aID " + idlist.ToString() + " " + AyaBizUtils.GetGridSortOrderColumns(criteria.CriteriaXML);
                }
                else
                {
                    //FROM CRITERIA
                    query = @"SELECT ~MAXRECS~ aProject.aID AS aProjectID, aProject.aName AS aProjectName, aUser.aFirstName,  aUser.aLastName, aUser.aInitials,  AUSERREGIONTABLE.ANAME AS AUSERREGIONNAME,  aUser.aEmployeeNumber, aProject.aDateCompleted,  aProject.aRegionID, aRegion.aName AS aRegionName,  aProject.AACCOUNTNUMBER, aProject.aDateStarted,  aProject.AACTIVE, aProject.aProjectOverseerID FROM aProject LEFT OUTER JOIN aUser ON aProject.aProjectOverseerID = aUser.aID  LEFT OUTER JOIN AREGION AUSERREGIONTABLE ON (AUSER.AREGIONID=AUSERREGIONTABLE.AID) LEFT OUTER JOIN aRegion ON aProject.aRegionID = aRegion.aID " + AyaBizUtils.GetGridColumnCriteria(criteria.CriteriaXML, true) + " " + AyaBizUtils.GetGridSortOrderColumns(criteria.CriteriaXML);
                    //~MAXRECS~
                    if (criteria.MaxRecords > 0)
                    {
                        query = query.Replace("~MAXRECS~", "TOP " + criteria.MaxRecords.ToString());
                    }
                    else
                    {
                        query = query.Replace("~MAXRECS~", "");
                    }
                    //REGION FILTER FOR LISTS
                    query = DBUtil.AddRegionFilter(query, "aProject", "");
                }


                dr = DBUtil.GetReaderFromSQLString(query);
                while (dr.Read())
                {
                    ProjectListInfo item;
                    item.mName = new GridNameValueCellItem(dr.GetGuid("aProjectID"), dr.GetString("aProjectName"), RootObjectTypes.Project);
                    item.mProjectOverseer = new GridNameValueCellItem(dr.GetGuid("aProjectOverseerID"), GARRATO.GarroNex.BLL.User.NameFormatter(dr.GetString("aFirstName"), dr.GetString("aLastName"), dr.GetString("aInitials"), dr.GetString("aEmployeeNumber"), dr.GetString("AUSERREGIONNAME"), AyaBizUtils.GlobalSettings.DefaultScheduleableUserNameDisplayFormat), RootObjectTypes.User);
                    item.mRegion = new GridNameValueCellItem(dr.GetGuid("aRegionID"), dr.GetString("aRegionName"), RootObjectTypes.Region);
                    item.mAccountNumber = dr.GetString("AACCOUNTNUMBER");
                    item.mDateStarted = DBUtil.ToLocal(dr.GetSmartDate("aDateStarted"));
                    item.mDateCompleted = DBUtil.ToLocal(dr.GetSmartDate("aDateCompleted"));
                    item.mActive = dr.GetBoolean("AACTIVE");


                    this.InnerList.Add(item);
                }
            } // ensure dr closure
            finally
            {
                if (dr != null)
                {
                    dr.Close();
                }
            }
        }
        #endregion
    } //end list object
}
