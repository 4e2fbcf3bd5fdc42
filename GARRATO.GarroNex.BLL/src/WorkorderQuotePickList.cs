/*
 * Loads a read-only list of one client's quote work orders, each with its quote number, request
 * date and summary, for picking a quote. A static factory builds a Criteria holding the client ID
 * and an optional work order ID to leave out. DataPortal.Fetch passes that Criteria to
 * DataPortal_Fetch, which runs one joined query and adds one WorkorderQuotePickListInfo struct per
 * kept row to the inner list. Callers then read entries by position or by ID, or test membership
 * with Contains, which compares IDs only.
 */
using System;
using System.Data;
using CSLA.Data;
using DBUtil = GARRATO.GarroNex.BLL.DBUtil;
using CSLA;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Quote pick list for the select quote screen in work order
    ///</summary>
    [Serializable()]
    public class WorkorderQuotePickList : ReadOnlyCollectionBase
    {
        #region Construction

        protected WorkorderQuotePickList() { /* require use of factory methods */ }

        #endregion Construction


        #region Business Methods
        [Serializable()]
        public struct WorkorderQuotePickListInfo
        {
            internal Guid mID;
            internal string mQuoteNumber;
            internal DateTime mRequestedDate;
            internal string mSummary;
            public Guid ID { get { return mID; } }
            public string QuoteNumber { get { return mQuoteNumber; } }
            public string Summary { get { return mSummary; } }
            public DateTime RequestedDate { get { return mRequestedDate; } }
            /// <summary>
            /// Two entries are equal when their IDs match, whatever their other fields hold;
            /// Contains relies on this.
            /// </summary>
            public bool Equals(WorkorderQuotePickList.WorkorderQuotePickListInfo obj) { return this.mID.Equals(obj.mID); }
        };

        public WorkorderQuotePickList.WorkorderQuotePickListInfo this[int Item] { get { return ((WorkorderQuotePickListInfo)List[Item]); } }
        /// <summary>
        /// Scans the list from the start; an ID that is not present throws ArgumentException
        /// instead of returning a default struct.
        /// </summary>
        public WorkorderQuotePickList.WorkorderQuotePickListInfo this[Guid ItemID]
        {
            get
            {
                foreach (WorkorderQuotePickList.WorkorderQuotePickListInfo i in this.List)
                {
                    if (i.mID == ItemID)
                        return (i);
                }
                throw new ArgumentException("WorkorderQuotePickList: ID not found:\r\n" + ItemID.ToString());
            }
        }
        /// <summary>
        /// Goes through the typed Equals overload, so an entry with the same ID but a different
        /// quote number or summary still counts as contained.
        /// </summary>
        public bool Contains(WorkorderQuotePickList.WorkorderQuotePickListInfo obj)
        {
            foreach (WorkorderQuotePickList.WorkorderQuotePickListInfo i in this.List)
            {
                if (i.Equals(obj))
                    return true;
            }
            return false;
        }
        #endregion Business Methods


        #region Factory Methods



        /// <summary>
        /// Passes Guid.Empty as the work order to leave out, so DataPortal_Fetch skips no row
        /// unless its ID is itself Guid.Empty.
        /// </summary>
        public static WorkorderQuotePickList GetListByClient(Guid ClientID)
        {
            return (WorkorderQuotePickList)DataPortal.Fetch(new Criteria(ClientID, Guid.Empty));
        }//eom

        /// <summary>
        /// The row whose ID equals WorkorderId, if the query returns one, is dropped from the
        /// result.
        /// </summary>
        public static WorkorderQuotePickList GetListByClient(Guid ClientID, Guid WorkorderId)
        {

            return (WorkorderQuotePickList)DataPortal.Fetch(new Criteria(ClientID, WorkorderId));
        }//eom

        #endregion Factory Methods


        #region CSLA System Data Portal access
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;

            //------------------------------------------------------------------------------------
            try
            {
                // The inner join keeps only work orders that have a row in the quote table; rows
                // come highest quote number first, and the list keeps that order.
                GARRATO.Data.DBCommandWrapper cmdWrapper = DBUtil.DB.GetSqlStringCommandWrapper("SELECT aWorkorder.aID, AWORKORDERQUOTE.aQuoteNumber,  AWORKORDERQUOTE.AQUOTEREQUESTDATE, aWorkorder.aSummary FROM aWorkorder " +
                    "INNER JOIN AWORKORDERQUOTE ON aWorkorder.aID = AWORKORDERQUOTE.aWorkorderID WHERE(aWorkorder.aClientID = @ClientID) AND (aWorkorder.aWorkorderType = @WorkorderType) " +
                    "ORDER BY AWORKORDERQUOTE.AQUOTENUMBER DESC " );
                cmdWrapper.AddInParameter("@ClientID", DbType.Guid, crit.ClientID);
                cmdWrapper.AddInParameter("@WorkorderType", DbType.Int16, 3);//Type of order 3 - quote
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmdWrapper));
                while (dr.Read())
                {
                    WorkorderQuotePickListInfo info = new WorkorderQuotePickListInfo();
                    info.mID = dr.GetGuid("aID");
                    // The comparison happens before the other columns are read, so a skipped row
                    // costs no further reads.
                    if (info.mID == crit.WorkorderID)
                        continue;//skip this as it's the prospective work order

                      // The quote number is read as an integer and kept as its decimal text, so 42
                      // becomes "42".
                      info.mQuoteNumber = dr.GetInt32("aQuoteNumber").ToString();
                      info.mSummary = dr.GetString("aSummary");
                  
                      // The request date passes through DBUtil.ToLocal before it is stored.
                      info.mRequestedDate = DBUtil.ToLocal(dr.GetDateTime("AQUOTEREQUESTDATE"));
                  
                      this.InnerList.Add(info);
                }//end while there's another one
            }
            finally { if (dr != null) dr.Close(); }
            //----------------------------------------------------------
        }//em oF DataPortal_Fetch

        /// <summary>
        /// Carries the fetch parameters from the factory methods through DataPortal.Fetch to
        /// DataPortal_Fetch; it is marked Serializable so it can cross the data portal.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public Guid ClientID;
            public Guid WorkorderID;
            public Criteria(Guid _ClientID, Guid _WorkorderID)
            {
                ClientID = _ClientID;
                WorkorderID = _WorkorderID;
            }
        }//end Criteria
           #endregion CSLA Data Portal


    } //end class

}//ns
