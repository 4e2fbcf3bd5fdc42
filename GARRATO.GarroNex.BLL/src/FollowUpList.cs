/*
 * Loads the schedule markers that follow up one given object, as read-only value-type rows ordered
 * by start date. GetList refuses an empty id and then calls DataPortal.Fetch, which runs
 * DataPortal_Fetch. That method keeps markers whose stop date is after the working date minus 15
 * days. It converts stored UTC times to local time, looks up the followed object's name and the
 * source user's name, and flags rows whose end has already passed. Callers read rows by position
 * or by marker id.
 */
using System;
using System.Collections;
using CSLA;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// List of follow up items for a specific object
    /// </summary>
    [Serializable()]
    public class FollowUpList : CSLA.ReadOnlyCollectionBase
    {
        #region   Business Methods

        //passed in from factory methods


        public FollowUpListInfo this[int Item]
        {
            get
            {
                // Positional access; an index outside the list throws from the underlying
                // collection.
                return (FollowUpListInfo)this.List[Item];
            }
        }

        public FollowUpListInfo this[Guid ItemID]
        {
            get
            {
                // A linear scan by marker id. An id that is not found throws ArgumentException
                // instead of returning a default struct.
                foreach (FollowUpListInfo MyItem in this.List)
                {
                    if (MyItem.mID == ItemID)
                    {
                        return MyItem;
                    }
                }
                throw new ArgumentException("FollowUpList: ID not found:\r\n" + ItemID.ToString());
            }
        }



        #endregion

        #region     Business Methods

        /// <summary>
        /// Matching uses the struct's Equals overload, which compares marker ids only, so two rows
        /// with the same id count as equal even if other fields differ.
        /// </summary>
        public bool Contains(FollowUpListInfo obj)
        {
            foreach (FollowUpListInfo MyItem in this.List)
            {
                if (MyItem.Equals(obj)) return true;
            }
            return false;
        }

        #endregion

        #region Constructors

        protected FollowUpList()
        { /* Prevent direct creation */ }
        #endregion

        #region   Business Methods
        #endregion

        #region Factory Methods
        /// <summary>
        /// Factory method. Loads the pickList with the relevant PickListInfo objects
        /// </summary>
        /// <returns FollowUpListInfo>A FollowUpListInfo object.</returns>
        public static FollowUpList GetList(Guid rootObjectID)
        {
            //non authorization required, all users can read

            if (rootObjectID == Guid.Empty)
            {
                // An empty id is rejected before any database work is done.
                throw new ApplicationException("FollowUpList->GetList: Error rootObjectID is empty");
            }
            return (FollowUpList)DataPortal.Fetch(new Criteria(rootObjectID));
        }
        #endregion

        #region Data Access

        /// <summary>
        /// Criteria used for retrieving a FollowUpList object
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public System.Guid rootObjectID;
            public Criteria(System.Guid _rootObjectID)
            {
                rootObjectID = _rootObjectID;
            }
        }
        protected override void DataPortal_Fetch(object Criteria)
        {
            //we need the user list for doing a name lookup
            UserPickList UP = UserPickList.GetList(false);
            // The clock is read once, so every row in this fetch is compared against the same
            // instant when OutDated is set.
            DateTime DTNow = System.DateTime.Now;
            Criteria MyCriteria = (Criteria)Criteria;

            //look for the item in the database
            DBCommandWrapper CW = DBUtil.DB.GetSqlStringCommandWrapper(
            @"SELECT * FROM ASCHEDULEMARKER WHERE (AFOLLOWID = @FID) AND (ASTOPDATE > @ANOW) ORDER BY ASTARTDATE");
            // The cutoff is 15 days before the working date, so recently ended markers are still
            // listed. For example, a working date of the 20th gives a cutoff of the 5th, so a
            // marker that stopped on the 10th is returned and flagged OutDated.
            System.DateTime DTDiff = DBUtil.CurrentWorkingDateTime.AddDays(-15);

            // The cutoff is converted to UTC because stored dates are UTC, as the ToLocal calls on
            // read show.
            CW.AddInParameter("@ANOW", System.Data.DbType.DateTime, DBUtil.ToUTC(DTDiff));
            // Selects markers whose AFOLLOWID is the object passed to GetList.
            CW.AddInParameter("@FID", System.Data.DbType.Guid, MyCriteria.rootObjectID);

            using (CSLA.Data.SafeDataReader dr = new CSLA.Data.SafeDataReader(DBUtil.DB.ExecuteReader(CW)))
            {

                while (dr.Read())
                {

                    FollowUpListInfo pli = new FollowUpListInfo();
                    pli.mID = dr.GetGuid("AID");
                    pli.mName = dr.GetString("ANAME");
                    pli.mARGB = dr.GetInt32("AARGB");
                    pli.mEndDateTime = DBUtil.ToLocal(dr.GetDateTime("ASTOPDATE"));
                    // The local end time is compared with the real clock captured above, not with
                    // CurrentWorkingDateTime, so the query window and the OutDated flag can use
                    // different reference times.
                    pli.mOutDated = pli.mEndDateTime < DTNow;
                    pli.mStartDateTime = DBUtil.ToLocal(dr.GetDateTime("ASTARTDATE"));
                    //AFOLLOWID UNIQUEIDENTIFIER NULL, AFOLLOWTYPE SMALLINT NULL, 
                    pli.mFollowObject = new TypeAndID((RootObjectTypes)(int)dr.GetInt16("AFOLLOWTYPE"), dr.GetGuid("AFOLLOWID"));
                    // One name lookup is made per row, so its cost grows with the number of
                    // markers.
                    pli.mFollowObjectName = NameFetcher.GetItem(pli.mFollowObject).RecordName;


                    pli.mNotes = dr.GetString("ANOTES");
                    //ASOURCEID UNIQUEIDENTIFIER NULL,
                    Guid SRCID = dr.GetGuid("ASOURCEID");
                    // An empty source id skips the user lookup and gives an empty tech name.
                    if (SRCID != Guid.Empty)
                    {
                        // The user pick list loaded at the start of the fetch, indexed by user id,
                        // supplies the display name.
                        pli.mTechName = UP[SRCID];
                    }
                    else
                    {
                        pli.mTechName = string.Empty;
                    }

                    //Add record to list:
                    this.InnerList.Add(pli);

                }
            }//using

        }



        /// <summary>
        /// Nested Class to provide the read only FollowUpList-specific properties
        /// </summary>
        [Serializable()]
        public struct FollowUpListInfo
        {
            //Create a member variable for each property returned in this list, then expose each 
            //as a public readonly property.

            internal Guid mID;
            /// <summary>
            /// The fields are internal, so only code in this assembly, such as the fetch loop,
            /// assigns them; outside callers see read-only properties.
            /// </summary>
            internal string mName;
            internal string mNotes;
            internal string mTechName;
            internal string mFollowObjectName;
            internal TypeAndID mFollowObject;
            internal int mARGB;
            internal DateTime mStartDateTime;
            internal DateTime mEndDateTime;
            /// <summary>
            /// True when the marker's end time was earlier than the moment the list was fetched.
            /// The flag is not recomputed later.
            /// </summary>
            internal bool mOutDated;


            public Guid ID
            {
                get { return this.mID; }
            }

            public string Name
            {
                get { return this.mName; }
            }

            public string Notes
            {
                get { return this.mNotes; }
            }

            public string TechName
            {
                get { return this.mTechName; }
            }
            public string FollowObjectName
            {
                get { return this.mFollowObjectName; }
            }

            public TypeAndID FollowObject
            {
                get { return this.mFollowObject; }
            }





            public int ARGB
            {
                get { return this.mARGB; }
            }

            public DateTime StartDateTime
            {
                get { return this.mStartDateTime; }
            }


            public DateTime EndDateTime
            {
                get { return this.mEndDateTime; }
            }


            public bool OutDated
            {
                get { return this.mOutDated; }
            }


            /// <summary>
            /// Identity is the marker id alone; Contains relies on this.
            /// </summary>
            public bool Equals(FollowUpListInfo obj)
            {
                return this.mID.Equals(obj.mID);
            }

        }


        #endregion
    }
}
