/*
 * Builds a read-only list of open work orders for one client, each entry holding the work order
 * ID, service number, service date and summary. The two GetListByClient overloads pass a client ID
 * and a work order ID to exclude, with Guid.Empty when there is none. DataPortal_Fetch queries the
 * database and fills the inner list. Lookups by ID and Contains compare entries only by ID.
 */
using System;
using System.Collections;

using CSLA;
using CSLA.Data;
using System.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	[Serializable()]
	public class WorkorderPickList : ReadOnlyCollectionBase
	{
        [Serializable()]
        public struct WorkorderPickListInfo
        {
            internal System.Guid mID;
            internal string mServiceNumber;
            internal System.DateTime mServiceDate;
            internal string mSummary;
            public System.Guid ID { get { return mID; } }
            public string ServiceNumber { get { return mServiceNumber; } }
            public string Summary { get { return mSummary; } }
            public System.DateTime ServiceDate { get { return mServiceDate; } }
            /// <summary>
            /// Compares only IDs, so entries with the same work order ID but different other fields
            /// are treated as equal.
            /// </summary>
            public bool Equals(WorkorderPickListInfo obj)
            {
                return mID.Equals(obj.mID);
            }
        }

	    public WorkorderPickListInfo this[int Item]
	    {
	        get { return ( WorkorderPickListInfo)List[Item]; }
	    }
        public WorkorderPickListInfo this[System.Guid ItemID]
        {
            get
            {
                // Linear scan; returns the first entry with the ID and throws ArgumentException
                // when none matches.
                foreach (WorkorderPickListInfo child in List)
                {
                    if (child.mID == ItemID)
                    {
                        return child;
                    }
                }
                throw new System.ArgumentException("WorkorderPickList: ID not found:\r\n" + ItemID.ToString());
            }
        }
	                                       
		public bool Contains( WorkorderPickListInfo obj )
		{
			foreach( WorkorderPickListInfo e in List )
			{
				if ( e.Equals(obj)  )
				{
					return true;
				}
			}
			return false;
		}
                             
	  protected WorkorderPickList()
		{ 
            // prevent direct  creation
            // Use factory methods instead
        }
        public static WorkorderPickList GetListByClient(System.Guid ClientID)
		{
			// Passes Guid.Empty as the excluded work order, so in practice no row is skipped.
			return ( WorkorderPickList)DataPortal.Fetch(new Criteria(ClientID, System.Guid.Empty) );

        }
        /// <summary>
        /// Get list by client, but exclude the specific workorder, used during editing and before saving.
        /// </summary>
        /// <param name="ClientID">Client to get list of workorders for</param>
        /// <param name="WorkorderId">Workorder to exclude from list</param>
        /// <returns></returns>
        public static WorkorderPickList GetListByClient(System.Guid ClientID, System.Guid WorkorderId)
        {
            return (WorkorderPickList)DataPortal.Fetch(new Criteria(ClientID, WorkorderId));

        }
        [Serializable()]
        private class Criteria
        {
            public System.Guid ClientID;
            public System.Guid WorkorderID;
            public Criteria(System.Guid _ClientID, System.Guid _WorkorderID)
            {
                ClientID = _ClientID;
                WorkorderID = _WorkorderID;
            }
        } //private class criteria

        protected override void DataPortal_Fetch(object Criteria)
        {

            Criteria crit = (Criteria)Criteria;  
            // Keeps only rows for the client whose workorder is neither closed nor
            // service-completed and whose aWorkorderType is 1. Rows are sorted newest service
            // number first on the numeric column, so 10 comes before 9 even though the value is
            // later stored as text.
            DBCommandWrapper cm = DBUtil.DB.GetSqlStringCommandWrapper(
            "SELECT aWorkorder.aID, aWorkorderService.aServiceNumber, " +
            " aWorkorderService.aServiceDate, aWorkorder.aSummary " +
            "FROM aWorkorder INNER JOIN aWorkorderService ON aWorkorder.aID = aWorkorderService.aWorkorderID " +
            "WHERE(aWorkorder.aClientID = @ClientID) AND (aWorkorder.aClosed = @aFalse) AND (aWorkorder.aServiceCompleted = @aFalse) AND (aWorkorder.aWorkorderType = @WorkorderType) " +
            "ORDER BY AWORKORDERSERVICE.ASERVICENUMBER DESC ");
            cm.AddInParameter("@ClientID", DbType.Guid, crit.ClientID);
            cm.AddInParameter("@aFalse", DbType.Boolean, false);
            cm.AddInParameter("@WorkorderType", DbType.Int16, 1);
            using (SafeDataReader dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cm)))
            {
                while (dr.Read())
                {
                    WorkorderPickListInfo w = new WorkorderPickListInfo();                      
                    w.mID = dr.GetGuid("aID"); 
                    //skip if current workorder
                    if (w.mID == crit.WorkorderID) continue;
                    w.mServiceNumber = dr.GetInt32("aServiceNumber").ToString();
                    w.mSummary = dr.GetString("aSummary");
                    // Service dates are converted to local time as they are read.
                    w.mServiceDate = DBUtil.ToLocal(dr.GetDateTime("aServiceDate"));
                    this.InnerList.Add(w);
               }
            }
        } // DataPortal_Fetch
    } // WorkorderPickList
}
