/*
 * Lists client service requests with ASTATUS 0 for dashboard display, oldest first. GetList passes
 * an empty Criteria through the data portal to DataPortal_Fetch. DataPortal_Fetch runs one joined
 * query that goes through DBUtil.AddRegionFilter and maps each row into an info struct holding the
 * created date, title, client name, requester and ID. Lookups by position, by ID and by Contains
 * compare request IDs.
 */
using System;
using System.Collections.Generic;
using System.Text;
using GARRATO.Data;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Readonly CSR for use on ClientServiceRequest but for dashboard display
    /// </summary>
    [Serializable()]
    public class DashBoardClientServiceRequestList : CSLA.ReadOnlyCollectionBase
    {
        [Serializable()]
        public struct DashBoardClientServiceRequestListInfo
        {
            /// <summary>
            /// Date only; the time part of the creation timestamp is dropped when the row is read.
            /// </summary>
            internal DateTime mCreated;
            public DateTime LT_Common_Label_Created { get { return mCreated; } }

            internal string mTitle;
            public string LT_O_ClientServiceRequest { get { return mTitle; } }

            internal string mClient;
            public string LT_O_Client { get { return mClient; } }

            internal Guid mID;
            public Guid ID { get { return mID; } }

            /// <summary>
            /// Taken from the request's own AREQUESTEDBY column, not from the joined AUSER row of
            /// the creator.
            /// </summary>
            internal string mRequestedBy;
            public string LT_ClientServiceRequest_Label_RequestedBy { get { return mRequestedBy; } }



            public bool Equals(DashBoardClientServiceRequestListInfo obj)
            {
                return this.mID.Equals(obj.mID);
            }
        }

        /// <summary>
        /// Indexer
        /// </summary>
        public DashBoardClientServiceRequestListInfo this[int Item]
        {
            get
            {
                return (DashBoardClientServiceRequestListInfo)(List[Item]);
            }
        }

        /// <summary>
        /// Get ByID
        /// </summary>
        public string this[Guid ItemID]
        {
            get
            {
                // Linear search by ID; an unknown ID yields "Missing: " plus the GUID rather than
                // null.
                foreach (DashBoardClientServiceRequestListInfo info in this.List)
                {
                    if (info.mID == ItemID) { return info.mTitle; }
                }
                return "Missing: " + ItemID.ToString();
            }
        }

        protected DashBoardClientServiceRequestList() {/* require new */}

        /// <summary>
        /// Does the list contain an item with the same unique key fields as passed item
        /// </summary>
        public bool Contains(DashBoardClientServiceRequestListInfo obj)
        {
            foreach (DashBoardClientServiceRequestListInfo info in this.List)
            {
                if (info.Equals(obj)) { return true; }
            }
            return false;
        }


        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// Carries no values; GetList passes it only because the data portal fetch takes a
            /// criteria object.
            /// </summary>
            public Criteria() { }
        }


        /// <summary>
        /// returns all list items
        /// </summary>
        /// <returns></returns>
        public static DashBoardClientServiceRequestList GetList()
        {
            return (DashBoardClientServiceRequestList)CSLA.DataPortal.Fetch(new Criteria());
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;


            SafeDataReader dr = null;
            try
            {
                // The base query is passed with the table name ACLIENT and an empty string through
                // DBUtil.AddRegionFilter, and ORDER BY is appended to that result so it comes
                // after anything the filter adds. The INNER JOINs on AUSER and ACLIENT leave out
                // requests whose creator or client row is missing. The LEFT OUTER JOINs keep
                // requests that have no unit, region, head office or work order.
                dr = DBUtil.GetReaderFromSQLString(DBUtil.AddRegionFilter("SELECT " +
                  " ACLIENTSERVICEREQUEST.*, " +
                  " AUNIT.ASERIAL, " +
                  " AUNITMODEL.ANAME AS AUNITMODELNAME,AUNITMODEL.AMODELNUMBER, " +
                  " AVENDOR.ANAME AS AUNITVENDORNAME, " +
                  " AUSER.AFIRSTNAME, " +
                  " AUSER.ALASTNAME, " +
                  " AUSER.AINITIALS, " +
                  " AUSER.AEMPLOYEENUMBER, " +
                  " ACLIENT.ANAME AS ACLIENTNAME, " +
                  " ACLIENT.AREGIONID,AREGION.ANAME AS AREGIONNAME, " +
                  "  AHEADOFFICE.ANAME AS AHEADOFFICENAME, " +
                  " AWORKORDERSERVICE.ASERVICENUMBER      " +
                  ", AWORKORDERITEM.AWORKORDERID  " +
                  " FROM " +
                  " ACLIENTSERVICEREQUEST" +
                  " INNER JOIN AUSER ON (ACLIENTSERVICEREQUEST.ACREATOR = AUSER.AID)" +
                  " INNER JOIN ACLIENT ON (ACLIENTSERVICEREQUEST.ACLIENTID = ACLIENT.AID)" +
                  " LEFT OUTER JOIN AREGION ON ACLIENT.AREGIONID = AREGION.AID" +
                  " LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID = AHEADOFFICE.AID)" +
                  " LEFT OUTER JOIN AUNIT ON (ACLIENTSERVICEREQUEST.AUNITID = AUNIT.AID)" +
                  " LEFT OUTER JOIN AWORKORDERITEM ON (ACLIENTSERVICEREQUEST.AWORKORDERITEMID = AWORKORDERITEM.AID)" +
                  " LEFT OUTER JOIN AWORKORDERSERVICE ON (AWORKORDERITEM.AWORKORDERID = AWORKORDERSERVICE.AWORKORDERID)" +
                  " LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID = AUNITMODEL.AID) " +
                  " LEFT OUTER JOIN AVENDOR ON (AUNITMODEL.AVENDORID = AVENDOR.AID) " +

                  " WHERE ACLIENTSERVICEREQUEST.ASTATUS=0 ", "ACLIENT", "") + " ORDER BY ACLIENTSERVICEREQUEST.ACREATED ASC");
                // Rows come sorted by ACREATED ascending, so the oldest request sits at index 0.
                while (dr.Read())
                {
                    DashBoardClientServiceRequestListInfo info = new DashBoardClientServiceRequestListInfo();
                    // DBUtil.ToLocal converts the stored value before .Date cuts it to the day.
                    info.mCreated = DBUtil.ToLocal(dr.GetSmartDate("ACREATED")).Date;
                    info.mID = dr.GetGuid("AID");
                    info.mTitle = dr.GetString("ATITLE");
                    info.mClient = dr.GetString("ACLIENTNAME");
                    info.mRequestedBy = dr.GetString("AREQUESTEDBY");
                    this.InnerList.Add(info);
                }

            }
            finally
            {
                // dr stays null if the query call throws, so only a reader that was actually
                // opened gets closed.
                if (dr != null)
                {
                    dr.Close();
                }
            }
        }



    }
}
