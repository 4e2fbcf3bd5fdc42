using System;
using System.Collections.Generic;
using System.Text;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	///   ScheduleMarkerListAllUsers
	/// </summary>
	[Serializable]
	public class ScheduleMarkerListAllUsers : ReadOnlyCollectionBase
	{
		/// <summary>
		///   use the factory methods
		/// </summary>
		protected ScheduleMarkerListAllUsers()
		{
		}

		#region Properties

		/// <summary>
		///   access to list by index
		/// </summary>
		public ScheduleMarkerListAllUsersInfo this[int Item]
        {
            get
            {
                return (ScheduleMarkerListAllUsersInfo)List[Item];
            }
        }
        /// <summary>
        ///  access to ScheduleMarkerListAllUsers indexed by ID, returns "missing " + ItemID if not found
        /// </summary>
        public string this[Guid ItemID]
        {
            get
            {
                foreach (ScheduleMarkerListAllUsersInfo ri in this.List)
                {
                    if (ri.mScheduleMarker.Value == ItemID)
                        return ri.mScheduleMarker.Display;
                }
                return "Missing: " + ItemID.ToString();
            }
        }
        #endregion



		#region Methods

        /// <summary>
        /// Determine if this structure is part of the list, 
        /// returns true if IDequals
        /// </summary>
		public bool Contains(ScheduleMarkerListAllUsersInfo obj)
		{
			foreach (ScheduleMarkerListAllUsersInfo ri in this.List)
			{
				if (ri.Equals(obj))
					return true;
			}
			return false;
		}
		#endregion



		#region Private Methods and Base Implementation


		#region Properties To Override In Child Class
		/// <summary>
		///  report key
		/// </summary>
		public static string ReportKey
		{
			get
			{
				return "ScheduleMarkerListAllUsers";
			}
		}

		/// <summary>
		///   report for detail, might not be used if detail not applicable but never null
		/// </summary>
		public static string DetailedReportKey
		{
			get
			{
				return "";
			}
		}

		/// <summary>
		/// base object type of this list, basetype
		/// </summary>
		public static RootObjectTypes BaseObjectType
		{
			get
			{
				return RootObjectTypes.ScheduleMarker;
			}
		}

		/// <summary>
		///   LocaleKey
		/// </summary>
		public string LocaleKey
		{
			get
			{
				return "ScheduleMarker.Label.List";
			}
		}

		/// <summary>
		/// returns actual list record type
		/// </summary>
		public static Type ListRecordType
		{
			get
			{
				return typeof(ScheduleMarkerListAllUsersInfo);
			}
		}

		/// <summary>
		/// First column name which is the ID, used to fetch base object, normal or detailed (detailed list items may have multiple ID fields if applicable)
		/// </summary>
		public static string IDField
		{
			get
			{
				return "LT_O_ScheduleMarker";
			}
		}

		/// <summary>
		/// First column name which is the ID, used to fetch base object, standard or detailed
		/// </summary>
		public static string IDFieldDetailed
		{
			get
			{
				return IDField;
			}
		}
		#endregion // Properties To Override In Child Class
        internal static ScheduleMarkerListAllUsers Get(string Filter, int MaxRecords, List<Guid> IDList)
		{
			return (ScheduleMarkerListAllUsers)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
		}

		/// <summary>
		/// Build the list based on criteria passed
		/// </summary>
		public static ScheduleMarkerListAllUsers GetList(string xmlCriteria)
		{
			return (ScheduleMarkerListAllUsers)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
		}

        /// <summary>
        ///   Fetch the list based on a List of IDs, usually used to return search hits
        /// </summary>
        public static ScheduleMarkerListAllUsers GetListFromIDList(List<Guid> IDList)
        {
			//if an empty list is passed return an empty list
			if (IDList.Count == 0)
				return new ScheduleMarkerListAllUsers();
            return (ScheduleMarkerListAllUsers)DataPortal.Fetch(new Criteria("", IDList, -1));
        }

		/// <summary>
		///   return a empty object of the proper type for use by derivde class in situations where this list is not suppposed to be populated for security reasons
		/// </summary>
		public static ScheduleMarkerListAllUsers GetEmptyList()
		{
			return new ScheduleMarkerListAllUsers();
		}

		//criteria object for stored procedures, some properties may not apply to all lists in which case they are ignored
		//if someone tries to create a new list manully without passing a criteria object a new blank criteria object will be created
		//by defalt and passed to the stored proc with other values set to default.
		//Note This is private while the ReportFetch takes a Dictionary of search criteria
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



		//custom filling
		/// <summary>
        ///   Grid list object fetcher
		/// </summary>
		protected override void DataPortal_Fetch(object Criteria)
        {

			Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;

            //CACHE: Fetch list of active users from name fetcher
            UserPickList upl = UserPickList.GetList(false);//Don't need phantoms


				try
				{


					//build SQL String
					//If criteria IDList is passed, build a string with an ID list in it, this is for recordset support and preprocessed cached lookups
					string mySQL=string.Empty;
					if (crit.IDList != null)
					{
						StringBuilder s = new StringBuilder();
						s.Append(" WHERE aScheduleMarker.aID in (");
						foreach (Guid g in crit.IDList)
						{
							s.Append("'");
							s.Append("{");
							s.Append(g.ToString().ToUpperInvariant());
							s.Append("}");
							s.Append("',");
						}
						s.Length = s.Length - 1;
						s.Append(") ");
						mySQL = "SELECT * FROM aScheduleMarker " + s.ToString() + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML);
					}
					else
					{
                        mySQL = "SELECT ~MAXRECS~ ASCHEDULEMARKER.* FROM ASCHEDULEMARKER " + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, true);
                        mySQL = mySQL + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML);

                        //handle max recs there is no conditional clause smarts here as it's too complicated for SQL
                        if (crit.MaxRecords > 0)
                            mySQL = mySQL.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
                        else
                            mySQL = mySQL.Replace("~MAXRECS~", "");
                    }

					// get data
					dr = DBUtil.GetReaderFromSQLString(mySQL);

						while (dr.Read())
						{
							//fill it up here

							ScheduleMarkerListAllUsersInfo ri = new ScheduleMarkerListAllUsersInfo();
							
							
							
							ri.mScheduleMarker = new GridNameValueCellItem(
							dr.GetGuid("AID"),
							 dr.GetString("ANAME"),
							 RootObjectTypes.ScheduleMarker);

							ScheduleMarkerSourceTypes markerFor = (ScheduleMarkerSourceTypes)dr.GetInt16("ASCHEDULEMARKERSOURCETYPE");
							Guid SourceID = dr.GetGuid("aSourceID");

							//user|globalregion | region based jiggery pokery...
							switch (markerFor)
							{
								case ScheduleMarkerSourceTypes.User:
									ri.mMarkerFor = upl[SourceID];
                                  break;

                                case ScheduleMarkerSourceTypes.Regional:
                                    ri.mMarkerFor = NameFetcher.GetItem(RootObjectTypes.Region, SourceID).RecordName;
                                    break;

                                case ScheduleMarkerSourceTypes.Global:
                                    ri.mMarkerFor = NameFetcher.GetItem(RootObjectTypes.Global, Guid.Empty).RecordName;
                                    break;

                                case ScheduleMarkerSourceTypes.DispatchZone:
                                    ri.mMarkerFor = NameFetcher.GetItem(RootObjectTypes.DispatchZone, SourceID).RecordName;
                                    break;
                                    
                                case ScheduleMarkerSourceTypes.ScheduleableUserGroup:
                                    ri.mMarkerFor = NameFetcher.GetItem(RootObjectTypes.ScheduleableUserGroup, SourceID).RecordName;
                                    break;
							}
		
                            RootObjectTypes oFT = (RootObjectTypes)dr.GetInt16("AFOLLOWTYPE");
                            Guid oFId = dr.GetGuid("AFOLLOWID");
                            ri.mFollowObject = "";//blank it if no followObject
                            if (oFId != Guid.Empty && oFT != RootObjectTypes.Nothing)
                                ri.mFollowObject = NameFetcher.GetItem(oFT, oFId).RecordName;

							ri.mARGB = dr.GetInt32("AARGB");
							ri.mStartDateTime = DBUtil.ToLocal( dr.GetSmartDate("ASTARTDATE"));
							ri.mEndDateTime = DBUtil.ToLocal(dr.GetSmartDate("ASTOPDATE"));

							ri.mCompleted = dr.GetBoolean("ACOMPLETED");
		

							this.InnerList.Add(ri);
						}
			}
			finally
			{
				if (dr != null)
					dr.Close();
			}

		}



		//list item structure
		//NOTE: GridNameValueItems must be marked serializable 
		//They must also use these supporting attributes
		//They msut not include subtypes or complex types- flat only
		[Serializable()]
		public struct ScheduleMarkerListAllUsersInfo
		{
			internal GridNameValueCellItem mScheduleMarker;
			internal String mMarkerFor;
			internal String mFollowObject;
			internal int mARGB;
			internal SmartDate mStartDateTime;
			internal SmartDate mEndDateTime;
			internal Boolean mCompleted;
		


			[SqlColumnName("ASCHEDULEMARKER.ANAME", "ASCHEDULEMARKER.AID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.ScheduleMarker)]
			public GridNameValueCellItem LT_O_ScheduleMarker
			{
				get { return mScheduleMarker; }
			}
			
			
			
			 
			[SqlColumnName("grid")]
			[Display(DisplayType.Text)]
			public String LT_ScheduleMarker_Label_ScheduleMarkerSourceType
			{
				get { return mMarkerFor; }
			}
			
			
            [SqlColumnName("grid")]
            [Display(DisplayType.Text)]
            public String LT_ScheduleMarker_Label_FollowUp
            {
                get { return this.mFollowObject; }
            }
 
			[Display(DisplayType.Hidden)]
			public int ARGB
			{
				get { return mARGB; }
			}
            
			[SqlColumnName("ASCHEDULEMARKER.ASTARTDATE")]
			[Display(DisplayType.DateTime)]
			public object LT_ScheduleMarker_Label_StartDate
			{
				get { return mStartDateTime.DBValue; }
			}

            [SqlColumnName("ASCHEDULEMARKER.ASTOPDATE")]
            [Display(DisplayType.DateTime)]
            public object LT_ScheduleMarker_Label_StopDate
            {
                get { return this.mEndDateTime.DBValue; }
            }
			
			[SqlColumnName("ASCHEDULEMARKER.ACOMPLETED")]
			[Display(DisplayType.TrueFalse)]
			public Boolean LT_ScheduleMarker_Label_Completed
			{
				get { return mCompleted; }
			}
		





		


			/// <summary>
			/// Returns true if ID is equal to ID field
			/// </summary>
			public Boolean Equals(ScheduleMarkerListAllUsersInfo obj)
			{
				return this.mScheduleMarker.Value.Equals(obj.mScheduleMarker.Value);
			}
		}


		#endregion Private Methods and Base Implementation
	}
}
