/*
 * Loads a read-only list of clients, each reduced to ID, name, active flag and region, for picking
 * a client. The static GetList overloads and GetListForHeadOffice wrap their arguments in a
 * Criteria, and DataPortal_Fetch chooses one query from it: the clients of one head office, all
 * clients, or the clients in an ID list, the last two optionally filtered by region. Entries are
 * found by position or by ID, and DuplicateNames reports names shared by more than one client.
 */
using System;
using System.Collections.Generic;
using CSLA;
using System.Security.Principal;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Entries are added straight to InnerList during the fetch; this class offers no add or remove
    /// members.
    /// </summary>
    [Serializable()]
    public class ClientPickList : ReadOnlyCollectionBase
    {
        #region Protected ctor

        protected ClientPickList()
        { 
        }

        #endregion

        #region this[]

        /// <summary>
        /// A value type, so indexers hand back copies; its fields are internal and filled only by
        /// the fetch loop here.
        /// </summary>
        [Serializable()]
        public struct ClientPickListInfo
        {
            internal Guid mID;
            internal string mName;
            internal bool mActive;
            internal Guid mRegionID;

            public Guid ID
            {
                get { return mID; }
            }

            public string Name
            {
                get { return mName; }
            }

            public bool Active
            {
                get { return mActive; }
            }

            public Guid RegionID
            {
                get
                {
                    return mRegionID;
                }
            }

           

            /// <summary>
            /// Two entries are equal when their IDs match; name, flag and region are ignored.
            /// </summary>
            public bool Equals(ClientPickListInfo obj)
            {
                return mID.Equals(obj.mID);
            }

        }

        public ClientPickListInfo this[int Item]
        {
            get
            {
                return ((ClientPickListInfo)(List[Item]));
            }
        }

        /// <summary>
        /// Throws ArgumentException when no entry has the ID rather than returning a default;
        /// Contains(Guid) tests first without throwing.
        /// </summary>
        public ClientPickListInfo this[Guid ItemID]
        {
            get
            {
                foreach (ClientPickListInfo info in List)
                {
                    if (info.mID == ItemID)
                    {
                        return info;
                    }
                }
                throw new ArgumentException("ClientPickList: ID not found:\r\n" + ItemID.ToString());

            }
        }

        #endregion

        #region Additional Properties

        /// <summary>
        /// Each name is added once for every repeat after its first occurrence, with exact
        /// case-sensitive comparison: names A, B, A, A give A, A, and a list without repeats gives
        /// an empty list.
        /// </summary>
        public System.Collections.Generic.List<string> DuplicateNames
        {
            get
            {
                List<string> cList = new List<string>();
                List<string> tempList = new List<string>();

                foreach (ClientPickListInfo info in List)
                {
                    if (tempList.Contains(info.Name))
                    {
                        cList.Add(info.Name);
                    }
                    else
                    {
                        tempList.Add(info.Name);
                    }
                }
                return cList;
            }
        }

        #endregion

        #region Contains
   
        /// <summary>
        /// Matches through ClientPickListInfo.Equals, so only the ID matters.
        /// </summary>
        public bool Contains(ClientPickListInfo obj)
        {
            foreach (ClientPickListInfo info in List)
            {
                if (info.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }

        #endregion

        #region Contains

        public bool Contains(Guid ClientID)
        {
            foreach (ClientPickListInfo info in List)
            {
                if (info.ID.Equals(ClientID))
                {
                    return true;
                }
            }
            return false;
        }

        #endregion

        #region Static methods 

        /// <summary>
        /// Every client, with no region filter.
        /// </summary>
        public static ClientPickList GetList()
        {
            return (ClientPickList)DataPortal.Fetch(new Criteria(Guid.Empty, null, false));
            
        }

        /// <summary>
        /// Every client, passed through the region filter when Regionalized is true.
        /// </summary>
        public static ClientPickList GetList(bool Regionalized)
        {
            return (ClientPickList)DataPortal.Fetch(new Criteria(Guid.Empty, null, Regionalized));
        }


        /// <summary>
        /// Clients of one head office; an empty headOfficeID instead loads every client.
        /// </summary>
        public static ClientPickList GetListForHeadOffice(Guid headOfficeID)
        {
            return (ClientPickList)DataPortal.Fetch(new Criteria(headOfficeID, null, false));
        }


        /// <summary>
        /// A null IDList loads every client, and an empty one gives an empty list.
        /// </summary>
        public static ClientPickList GetList(System.Collections.Generic.List<Guid> IDList, bool Regionalized)
        {
            return (ClientPickList)DataPortal.Fetch(new Criteria(Guid.Empty, IDList, Regionalized));
        }

        /// <summary>
        /// Loads the full unfiltered list only to compute its duplicate names.
        /// </summary>
        public static System.Collections.Generic.List<string> DuplicateNameCheck()
        {

            return GetList().DuplicateNames;
        }

        #endregion

        #region Criteria

        /// <summary>
        /// Any non-empty HeadOfficeID overrides the other two values in DataPortal_Fetch.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public Guid HeadOfficeID;
            public bool Regionalized;
            public System.Collections.Generic.List<Guid> IDList;

            public Criteria(Guid _HeadOfficeID,
            System.Collections.Generic.List<Guid> _IDList,
            bool _Regionalized)
            {
                HeadOfficeID = _HeadOfficeID;
                IDList = _IDList;
                Regionalized = _Regionalized;
            }
        }

        #endregion

        #region DataPortal methods

        /// <summary>
        /// Load the client pick list from the database.
        /// </summary>
        /// <param name="Criteria">Criteria object selecting the clients to load</param>
        protected override void DataPortal_Fetch(object Criteria)
        {
            // get the real Criteria class, which is the only
            // type of criteria we're prepared to deal with here.
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            
            try
            {

                // A head office query ignores IDList and Regionalized entirely.
                if (crit.HeadOfficeID != System.Guid.Empty)
                {
                    dr = DBUtil.GetReaderFromSQLString("SELECT aID, AACTIVE, aName, aRegionID FROM aClient WHERE aHeadOfficeID=@ID ORDER BY aName", crit.HeadOfficeID);
                }
                else
                {
                    if (crit.IDList == null)
                    {
                        string str = "SELECT aID, AACTIVE, aName, aRegionID FROM aClient ORDER BY ANAME ";

                        // Regionalized lists pass the query text through DBUtil.AddRegionFilter;
                        // otherwise every client is read.
                        if (crit.Regionalized)
                        {
                            str = DBUtil.AddRegionFilter(str);
                        }

                        dr = DBUtil.GetReaderFromSQLString(str);
                    }
                    else if (crit.IDList.Count > 0)
                    {
                        System.Text.StringBuilder str = new System.Text.StringBuilder();
                        str.Append(" (aClient.aID in (");

                        // Builds the same quoted, braced, upper-case Guid list as the note
                        // collection, trimming the final comma before closing both parentheses.
                        foreach (System.Guid g in crit.IDList)
                        {
                            str.Append("\'");
                            str.Append("{");
                            str.Append(g.ToString().ToUpperInvariant());
                            str.Append("}");
                            str.Append("\',");
                        }

                        //remove the last comma
                        str.Length = str.Length - 1;
                        str.Append(")) ");

                        // RegionAClientClause follows the ID clause only when Regionalized is set,
                        // and the names sort in ascending order.
                        dr = DBUtil.GetReaderFromSQLString("SELECT aID, AACTIVE, aName, aRegionID FROM aClient WHERE " + str.ToString() + (crit.Regionalized ? DBUtil.RegionAClientClause : "") + " ORDER BY ACLIENT.ANAME ");
                    }
                    else
                    {
                        // An empty ID list leaves the collection empty without a query; the
                        // finally still runs, with no reader to close.
                        return;
                    }
                }


                // Column ordinals are looked up once and reused for every row.
                int idCol, activeCol, nameCol, regionIDCol;
                idCol = dr.GetOrdinal("AID");
                activeCol = dr.GetOrdinal("AACTIVE");
                nameCol = dr.GetOrdinal("ANAME");
                regionIDCol = dr.GetOrdinal("AREGIONID");

                while (dr.Read())
                {
                    ClientPickListInfo info = new ClientPickListInfo();
                    info.mID = dr.GetGuid(idCol);
                    info.mActive = dr.GetBoolean(activeCol);
                    info.mName = dr.GetString(nameCol);
                    info.mRegionID = dr.GetGuid(regionIDCol);

                    this.InnerList.Add(info);
                }

     
            }
            finally
            {
                
                if (dr != null)
                {
                    dr.Close();
                }
            }

        }

        #endregion

    }
}
