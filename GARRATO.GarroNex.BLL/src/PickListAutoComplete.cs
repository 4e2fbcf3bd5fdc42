/*
 * Fetches ID and name pairs for autocomplete pick lists. A list key picks the table, and an
 * optional search term filters names by a case-insensitive substring match. The GetList overloads
 * put the term, key, active-only flag and regional flag into Criteria. DataPortal_Fetch then
 * builds the SQL step by step: a base select for the key, an optional active filter, an optional
 * region filter, and finally the sort order. Each row becomes a PickListAutoCompleteInfo struct in
 * InnerList, and callers look rows up by position or by Guid.
 */
using System;
using System.Text;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Collections.Generic;
namespace GARRATO.GarroNex.BLL
{

    /// <summary>
    /// Used for generating picklists for auto completion
    /// Only to be used for lists of ID TEXT
    /// </summary>
    [Serializable()]
    public class PickListAutoComplete : ReadOnlyCollectionBase
    {
        protected PickListAutoComplete() { }

        #region Business Methods

        /// <summary>
        /// The cast is needed because the base List stores plain objects.
        /// </summary>
        public PickListAutoCompleteInfo this[int Item]
        {
            get { return (PickListAutoCompleteInfo)this.List[Item]; }
        }

        /// <summary>
        /// Linear scan. It throws ArgumentException when the ID is absent, so callers unsure of
        /// presence should call Contains(Guid) first.
        /// </summary>
        public PickListAutoComplete.PickListAutoCompleteInfo this[Guid ItemID]
        {
            get
            {
                foreach (PickListAutoCompleteInfo obj in this.List)
                {
                    if (obj.mID == ItemID)
                    {
                        return obj;
                    }
                }
                throw new ArgumentException("PickListAutoComplete: ID not found:\r\n" + ItemID.ToString());
            }
        }

        /// <summary>
        /// Matches on ID alone, through the struct's Equals; names are ignored.
        /// </summary>
        public bool Contains(PickListAutoComplete.PickListAutoCompleteInfo obj)
        {
            foreach (PickListAutoCompleteInfo o in this.List)
            {
                if (o.Equals(obj)) { return true; }
            }
            return false;
        }

        public bool Contains(Guid Id)
        {
            foreach (PickListAutoCompleteInfo o in this.List)
            {
                if (o.ID.Equals(Id)) { return true; }
            }
            return false;
        }



        /// <summary>
        /// An immutable pair outside this class; only DataPortal_Fetch sets mID and mName.
        /// </summary>
        [Serializable()]
        public struct PickListAutoCompleteInfo
        {
            internal Guid mID;
            internal string mName;

            public Guid ID { get { return mID; } }
            public string Name { get { return mName; } }


            /// <summary>
            /// Two items with the same ID but different names count as equal.
            /// </summary>
            public bool Equals(PickListAutoComplete.PickListAutoCompleteInfo obj)
            {
                return (mID.Equals(obj.mID));
            }
        }
        #endregion



        #region Fetch

        [Serializable()]
        private class Criteria
        {
            public string SearchTerm;
            public string ListKey;
            public bool ActiveOnly;
            public bool Regional;
            public Criteria(string _searchTerm, string _listKey, bool _activeOnly, bool _regional)
            {
                SearchTerm = _searchTerm;
                ListKey = _listKey;
                ActiveOnly = _activeOnly;
                Regional = _regional;
            }
        }


        /// <summary>
        /// Returns a populated list of BLL.PickListAutoComplete.PickListAutoCompleteInfo objects
        /// </summary>
        /// <param name="searchTerm"></param>
        /// <param name="listKey"></param>
        /// <returns></returns>
        public static PickListAutoComplete GetList(string searchTerm, string listKey)
        {
            // Same as the four-argument overload with both the active-only and regional filters
            // off.
            var Parms = new Criteria(searchTerm, listKey, false, false);
            return (PickListAutoComplete)DataPortal.Fetch(Parms);
        }


        /// <summary>
        /// Returns a populated list with optional flag for active only result
        /// </summary>
        /// <param name="searchTerm"></param>
        /// <param name="listKey"></param>
        /// <param name="activeOnly"></param>
        /// <param name="regional"></param>
        /// <returns></returns>
        public static PickListAutoComplete GetList(string searchTerm, string listKey, bool activeOnly, bool regional)
        {
            var Parms = new Criteria(searchTerm, listKey, activeOnly, regional);
            return (PickListAutoComplete)DataPortal.Fetch(Parms);
        }



        #endregion

        #region DataPortal


        protected override void DataPortal_Fetch(object Criteria)
        {
            var crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            string strSQL = string.Empty;
            string order = " ORDER BY ANAME";
            // When the term counts as fetch-all, no search parameter is bound and every row of the
            // table qualifies.
            bool fetchAll = AyaBizUtils.IsFetchAllSearchTerm(crit.SearchTerm);
            // @SEARCHTERM is bound further down, wrapped in % signs and lowercased, so the match
            // ignores case.
            string whereTerm = " LOWER(ANAME) LIKE @SEARCHTERM";



            if (fetchAll)
            {
                // "1=1" keeps the vendor queries' "AND " + whereTerm valid when no name filter is
                // wanted.
                whereTerm = " 1=1";
            }


            //NOTES: valid keys:  "vendor:manufacturer" and etc, "user" needs to be handled elsewhere  (place holder, might not use that here)


            string ObjectName = "A" + crit.ListKey.ToUpperInvariant();


            switch (crit.ListKey)
            {
                // Vendor keys all read AVENDOR and differ only in the vendor type number written
                // into the SQL.
                case "vendor:manufacturer":
                    {
                        strSQL = "SELECT AID, ANAME FROM AVENDOR WHERE AVENDORTYPE=" + ((int)VendorTypes.Manufacturer).ToString() + " AND " + whereTerm;
                        break;
                    }
                case "vendor:shipper":
                    {
                        strSQL = "SELECT AID, ANAME FROM AVENDOR WHERE AVENDORTYPE=" + ((int)VendorTypes.Shipper).ToString() + " AND " + whereTerm;
                        break;
                    }
                case "vendor:subcontractor":
                    {
                        strSQL = "SELECT AID, ANAME FROM AVENDOR WHERE AVENDORTYPE=" + ((int)VendorTypes.SubContractor).ToString() + " AND " + whereTerm;
                        break;
                    }
                case "vendor:thirdpartyrepair":
                    {
                        strSQL = "SELECT AID, ANAME FROM AVENDOR WHERE AVENDORTYPE=" + ((int)VendorTypes.ThirdPartyRepair).ToString() + " AND " + whereTerm;
                        break;
                    }
                case "vendor:wholesaler":
                    {
                        strSQL = "SELECT AID, ANAME FROM AVENDOR WHERE AVENDORTYPE=" + ((int)VendorTypes.Wholesaler).ToString() + " AND " + whereTerm;
                        break;
                    }

                // These keys are rejected here; callers must go to PickListFactory.
                case "user":
                    {
                        //special case, these show up in the form of "LT_O_CreatorUser" etc, not supported, use PickListFactory instead
                        throw new NotImplementedException("PickListAutoComplete: \"user\" not supported, use PickListFactory instead");


                    }

                default:
                    {
                        //This way the default covers all "standard" queries
                        if (!IsPlainIdentifier(crit.ListKey))
                        {
                            throw new ArgumentException("PickListAutoComplete: invalid list key");
                        }
                        if (fetchAll)
                        {
                            // No WHERE is written in this case, which is why the active-only step
                            // checks for one.
                            strSQL = "SELECT AID, ANAME FROM " + ObjectName;
                        }
                        else
                        {
                            strSQL = "SELECT AID, ANAME FROM " + ObjectName + " WHERE " + whereTerm;
                        }
                        break;
                    }
            }



            try
            {
                if (crit.ActiveOnly)
                {
                    // The vendor queries and filtered default queries already contain " WHERE ";
                    // only a fetch-all default query lacks it.
                    if (strSQL.Contains(" WHERE "))
                    {
                        strSQL += " AND AACTIVE=1";
                    }
                    else
                    {
                        strSQL += " WHERE AACTIVE=1";
                    }
                }

                //Apply regional filter if required
                if (crit.Regional && ObjectName != "AREGION")
                {
                    // The region filter is applied to ObjectName's region column. It is skipped
                    // when the key names the region table itself, for example the key "region",
                    // which becomes AREGION.
                    strSQL = DBUtil.AddRegionFilter(strSQL, ObjectName, "AREGIONID");
                }
                // ORDER BY is appended last so that the active and region clauses stay before it.
                strSQL += order;

                DBCommandWrapper cmd = DBUtil.DB.GetSqlStringCommandWrapper(strSQL);
                if (!fetchAll)
                {
                    // For example, the term "Bolt" binds "%bolt%", which matches names such as
                    // "Anchor Bolt".
                    cmd.AddInParameter("@SEARCHTERM", DbType.String, ("%" + crit.SearchTerm + "%").ToLowerInvariant());
                }
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));
                // Column positions are looked up once, before the loop, instead of by name on
                // every row.
                int i = dr.GetOrdinal("AID");
                int ii = dr.GetOrdinal("ANAME");

                while (dr.Read())
                {
                    PickListAutoCompleteInfo AListItem = new PickListAutoCompleteInfo();
                    AListItem.mID = dr.GetGuid(i);
                    AListItem.mName = dr.GetString(ii);
                    this.InnerList.Add(AListItem);
                }

            }
            finally
            {
                // Closes the reader even when execution or a read throws.
                if (dr != null) { dr.Close(); }
            }

        }

        /// <summary>
        /// Returns false for null, empty, or any character other than ASCII letters, digits and
        /// underscore. For example, "vendor:manufacturer" fails because of the colon.
        /// </summary>
        private static bool IsPlainIdentifier(string s)
        {
            if (string.IsNullOrEmpty(s)) { return false; }
            foreach (char c in s)
            {
                if (!((c >= 'a' && c <= 'z') || (c >= 'A' && c <= 'Z') || (c >= '0' && c <= '9') || c == '_')) { return false; }
            }
            return true;
        }

        #endregion


    }


}
