#define TRACE
using System;
using System.Collections;
using System.Collections.Generic;

using System.Diagnostics;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Text;
using System.Data;

namespace GARRATO.GarroNex.BLL
{
	[Serializable()]
	public class GridFilterPickList : CSLA.ReadOnlyCollectionBase
	{
		#region Business Methods

		//Implementation of this particular pick list uses
		//a structure to hold the items in this collection
		//rather than another CSLA object - this is not typical
		[Serializable()]
		public struct GridFilterPickListInfo
		{
			internal Guid mID;
			internal string mName;
			internal string mGridKey;
			internal string mFilterXML;
			internal Guid mOnlyUserID;
			internal Guid mOnlySecurityGroupID;
			internal DataSet mViewDS;

			public Guid ID
			{
				get
				{
					return mID;
				}
			}

			public string Name
			{
				get
				{
					return mName;
				}
			}

			public string GridKey
			{
				get
				{
					return mGridKey;
				}
			}
			/// <summary>
			/// Complete filter verbatim from the database view XML
			/// </summary>
			/// <value></value>
			/// <returns></returns>
			/// <remarks>p2.7.2</remarks>
			public string FilterXML
			{
				get
				{
					return mFilterXML;
				}
			}
			/// <summary>
			/// The user for whom this filter applies, Empty Guid if none -also Admins can always see it regardless (not right-specific)
			/// </summary>
			/// <value></value>
			/// <returns></returns>
			/// <remarks>p2.7.2</remarks>
			public Guid OnlyUserID
			{
				get
				{
					return mOnlyUserID;
				}
			}

			/// <summary>
			/// The security rule group for whom this filter applies, Empty Guid if none -also Admins can always see it regardless
			/// </summary>
			/// <value></value>
			/// <returns></returns>
			/// <remarks>p2.7.2</remarks>
			public Guid OnlySecurityGroupID
			{
				get
				{
					return mOnlySecurityGroupID;
				}
			}


			/// <summary>
			/// The filter group table from the view XML
			/// </summary>
			/// <value></value>
			/// <returns></returns>
			/// <remarks>Always return a table, even if empty (no specified filters)
			/// this implementation is unusual-using the collection to fetch portions of complex xml
			/// by use of the DataSet
			/// </remarks>
			public DataTable ViewFilter
			{
				get
				{

					//Get all filters from the multi-filter group table in the View XML
					if (mViewDS.Tables.Contains("WHEREITEMGROUP"))
					{
						return mViewDS.Tables["WHEREITEMGROUP"];
					}
					else
					{
						return new DataTable();
					}
				}
			}

			public  bool Equals(GridFilterPickListInfo obj)
			{
				return mID.Equals(obj.mID);
			}
		}

		public  Dictionary<string, Guid> GetListOfGridKey(string GridKey)
		{
			Dictionary<string, Guid> sl = new Dictionary<string, Guid>();
			foreach (GridFilterPickListInfo i in List)
			{
				if (i.GridKey == GridKey)
				{
                    if (sl.ContainsKey(i.Name))
                    {
                        int idx = 0;
                        string sDupName = i.Name;
                        while (sl.ContainsKey(sDupName))
                        {
                            idx++;
                            sDupName = i.Name + " [" + idx.ToString() + "]";
                        }
                        sl.Add(sDupName, i.ID);
                    }
                    else
                    {
                        sl.Add(i.Name, i.ID);
                    }
				}
			}
			return sl;
		}
		#endregion
		//Provide strongly typed access to the list
		public GridFilterPickListInfo this[int Item]
		{
			get
			{
				return (GridFilterPickListInfo) List[Item];
			}
		}

		public GridFilterPickListInfo this[Guid ItemID]
		{
			get
			{
				foreach(GridFilterPickListInfo item in List)
				{
					if(item.mID == ItemID)
					{
						return item;
					}
				}
				throw new ArgumentException("GridFilterPickList: ID not found:\r\n" + ItemID.ToString());
			}
		}
		public bool Contains(GridFilterPickListInfo obj)
		{
			foreach (GridFilterPickListInfo item in List)
			{
				if (item.Equals(obj))
				{
					return true;
				}
			}
			return false;
		}
		public bool Contains(Guid GridFilterID)
		{
			foreach (GridFilterPickListInfo item in List)
			{
				if (item.ID.Equals(GridFilterID))
				{
					return true;
				}
			}
			return false;
		}


		#region Factory Methods
		//protect constructor - only used in Criteria Shared Factory method
		protected GridFilterPickList()
		{
		}

		[Serializable()]
		private class Criteria
		{
			public User TheUser;
			public Criteria(User _theUser)
			{
				TheUser = _theUser;
			}
		}
		public static GridFilterPickList GetList(User u)
		{
			return (GridFilterPickList) DataPortal.Fetch(new Criteria(u));
		}
		#endregion


		#region Data Access

		protected override void DataPortal_Fetch(object Criteria)
		{
			Criteria crit = (Criteria) Criteria;
            SafeDataReader dr = null;
			try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT aID, aGridKey, aName, aFilterXML, aOnlyUserID, aOnlySecurityGroupID FROM aGridFilter ORDER BY aName");
                while (dr.Read())
                {
                    //Test admin or if record is for this user or this users security group
                    if (crit.TheUser.IsAdministrator || ((dr.GetGuid("aOnlyUserID").Equals(Guid.Empty) && dr.GetGuid("aOnlySecurityGroupID").Equals(Guid.Empty))
                        || crit.TheUser.ID.Equals(dr.GetGuid("aOnlyUserID")) || crit.TheUser.MemberOfGroup.Equals(dr.GetGuid("aOnlySecurityGroupID"))))
                    {
                        GridFilterPickListInfo l = new GridFilterPickListInfo();
                        l.mID = dr.GetGuid("aID");

                        l.mGridKey = dr.GetString("aGridKey");
                        //Process the filter to scrub out forbidden contact relationships from 
                        l.mFilterXML = UIUserGridLastView.ScrubOutContactFieldsFromViewXML(dr.GetString("aFilterXML"), l.mGridKey);
                        l.mName = dr.GetString("aName");
                        l.mOnlySecurityGroupID = dr.GetGuid("aOnlySecurityGroupID");
                        l.mOnlyUserID = dr.GetGuid("aOnlyUserID");

                        //Create the DataSet for view specific XML parsing
                        l.mViewDS = new DataSet();
                        if (!string.IsNullOrEmpty(l.mFilterXML))
                        {
                            System.IO.StringReader xmlSR = new System.IO.StringReader(AyaBizUtils.EscapeXml(l.mFilterXML));
                            l.mViewDS.ReadXml(xmlSR);
                        }

                        //Add item
                        this.InnerList.Add(l);
                    }
                }
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }
		#endregion

	}

}
