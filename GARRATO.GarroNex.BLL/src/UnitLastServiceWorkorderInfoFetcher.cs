/*
 * Looks up, for one unit ID, the most recent completed work order service. It exposes that
 * service's date, converted to local time, and its service number; the factory passes the ID
 * through Criteria to DataPortal_Fetch, which fills both fields.
 */
using System;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// This class grabs the max service date for a customer
    /// </summary>
    [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
#pragma warning disable 1591
    [Serializable()]
    internal class UnitLastServiceWorkorderInfoFetcher : ReadOnlyBase
    {
        #region Business Methods

        /// <summary>
        /// Left at DateTime's default value when no completed service is found.
        /// </summary>
        private DateTime mLastServiceDate;
        public DateTime LastServiceDate
        {
            get { return mLastServiceDate; }
        }

        /// <summary>
        /// Stays -1 when no completed service is found for the unit.
        /// </summary>
        private int mLastServiceWorkorderNumber = -1;
        public int LastServiceWorkorderNumber
        {
            get { return mLastServiceWorkorderNumber; }
        }

        private UnitLastServiceWorkorderInfoFetcher() { }

        #endregion

        #region Factory Methods
        internal static UnitLastServiceWorkorderInfoFetcher LastServiceInfo(Guid ID)
        {
            return (UnitLastServiceWorkorderInfoFetcher)DataPortal.Fetch(new Criteria(ID));
        }
        #endregion

        #region Data Access

        [Serializable()]
        private class Criteria
        {
            public Guid ID;
            public Criteria(Guid _ID)
            {
                ID = _ID;
            }
        }

        //Note: doesn't load lookup items
        protected override void DataPortal_Fetch(object Criteria)
        {

            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                // Work order items are joined to their work orders and those work orders'
                // services. Only completed work orders for this unit are kept, and TOP 1 with a
                // descending service date picks the latest.
                dr = DBUtil.GetReaderFromSQLString(@"SELECT TOP 1 
                    AWORKORDERITEM.AUNITID, 
                    AWORKORDERSERVICE.ASERVICENUMBER, 
                    AWORKORDERSERVICE.ASERVICEDATE, 
                    AWORKORDER.ASERVICECOMPLETED
                FROM 
                    AWORKORDERITEM 
                    LEFT OUTER JOIN AWORKORDER ON (AWORKORDERITEM.AWORKORDERID = AWORKORDER.AID) 
                    LEFT OUTER JOIN AWORKORDERSERVICE ON (AWORKORDER.AID = AWORKORDERSERVICE.AWORKORDERID)
                WHERE 
                    ASERVICECOMPLETED=1 and aunitid=@ID 
                ORDER BY ASERVICEDATE DESC ", crit.ID);
                // At most one row comes back; if there is none, both fields keep their defaults.
                if (dr.Read())
                {
                    //Unit service date - last completed workorder service

                    mLastServiceDate = DBUtil.ToLocal(dr.GetDateTime("ASERVICEDATE"));
                    mLastServiceWorkorderNumber = dr.GetInt32("ASERVICENUMBER");
                }

            }
            finally
            {
                // Closes the reader even if the query or a read throws.
                if (dr != null)
                    dr.Close();
            }
        }
        #endregion
    }
#pragma warning restore 1591
}
