/*
 * Loads the schedule markers whose follow-up column points at a given root object, as ID and name
 * pairs sorted by name, into a read-only collection. GetList checks the ID and passes it in a
 * Criteria to DataPortal.Fetch, which calls DataPortal_Fetch to fill the inner list. Callers then
 * read items by position or by ID, and Contains matches items by ID only.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Security;
using CSLA;
using CSLA.Security;
using CSLA.Data;
using System.Data;
using System.ComponentModel;


namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// 
    ///Production Description	Request score lists items for the follow up picker limited to root object
    ///Preconditions			login
    ///Success					Returns list
    ///              
    ///ROLES/AUTH
    ///User must have READ access to [ScheduleMarker] 
    /// </summary>
    [Serializable()]
    public class FollowUpPickList : ReadOnlyCollectionBase
    {
        #region Business Methods


        #region Root Bindable Object
        /// <summary>
        /// Each item holds one marker row's ID and name, both filled straight from the reader in
        /// DataPortal_Fetch.
        /// </summary>
        [Serializable()]
        public struct FollowUpPickListInfo
        {
            internal Guid mID;
            public Guid ID { get { return mID; } }

            internal string mName;
            public string Name { get { return mName; } }


            /// <summary>
            /// Only the ID is compared, so two items with the same ID but different names count as
            /// equal.
            /// </summary>
            public bool Equals(FollowUpPickListInfo obj)
            {
                return this.mID.Equals(obj.mID);
            }
        }

        #endregion



        #endregion //Business Methods


        #region Factory Methods

        protected FollowUpPickList() { /* require use of factory methods */ }


        public FollowUpPickListInfo this[int Item]
        {
            get
            {
                return (FollowUpPickListInfo)List[Item];
            }
        }

        /// <summary>
        /// Scans the list in order and returns the first item with this ID, so a lookup is linear
        /// in the list size; an ID not present throws ArgumentException instead of returning a
        /// default item.
        /// </summary>
        public FollowUpPickListInfo this[Guid ItemID]
        {
            get
            {
                foreach (FollowUpPickListInfo li in List)
                    if (li.mID == ItemID)
                        return li;

                throw new System.ArgumentException("FollowUpPickList: ID not found:\r\n" + ItemID.ToString());
            }
        }

        /// <summary>
        /// Uses the ID-only Equals above, so it returns true for any item sharing the given item's
        /// ID.
        /// </summary>
        public Boolean Contains(FollowUpPickListInfo obj)
        {

            foreach (FollowUpPickListInfo li in List)
            {
                if (li.Equals(obj))
                    return true;
            }
            return false;
        }


        public static FollowUpPickList GetList(Guid rootObjectID)
        {
            // An empty ID is rejected here, so no database query is made for it.
            if (rootObjectID == Guid.Empty)
                throw new ApplicationException("FollowUpPickList->GetList: Error rootObjectID is empty");

            return (FollowUpPickList)DataPortal.Fetch(new Criteria(rootObjectID));
        }



        #endregion //Factory Methods


        #region DataPortal Hooks



        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                // The root ID is bound to the @ID parameter, and ORDER BY ANAME sets the order
                // that the position indexer exposes.
                dr = DBUtil.GetReaderFromSQLString("SELECT AID, ANAME FROM aschedulemarker WHERE AFOLLOWID = @ID ORDER BY ANAME", crit.rootObjectID);
                while (dr.Read())
                {
                    FollowUpPickListInfo li = new FollowUpPickListInfo();
                    li.mID = dr.GetGuid("aID");
                    li.mName = dr.GetString("aName");
                    InnerList.Add(li);
                }
            }
            finally
            {
                // The finally block closes the reader even when reading a row throws.
                if (dr != null) dr.Close();
            }

        }


        #endregion


        #region Criteria

        [Serializable()]
        private class Criteria
        {
            public Guid rootObjectID;
            public Criteria(Guid _rootObjectID)
            {
                rootObjectID = _rootObjectID;
            }
        }

        #endregion


    }//eoc



}//eons
