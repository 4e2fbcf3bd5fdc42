/*
 * Loads a read-only snapshot of queued client notification rows whose deliver-after time has
 * already passed, oldest first. GetList sends an empty criteria object through the data portal,
 * which runs DataPortal_Fetch; that issues one query and fills the inner list with value-type info
 * items.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Client notification events that are due for delivery (deliver after date passed), oldest first
    /// </summary>
    [Serializable()]
    public class ClientNotificationList : ReadOnlyCollectionBase
    {
        [Serializable()]
        public struct ClientNotificationListInfo
        {
            internal Guid mID;
            internal Guid mClientID;
            internal SmartDate mDeliverAfter;

            public Guid ID { get { return mID; } }
            public Guid ClientID { get { return mClientID; } }
            public DateTime DeliverAfter { get { return mDeliverAfter.Date; } }
        }

        protected ClientNotificationList()
        {
        }

        /// <summary>
        /// Items are structs, so the indexer hands back a copy; their fields are internal and are
        /// filled only during the fetch.
        /// </summary>
        public ClientNotificationListInfo this[int Item] { get { return (ClientNotificationListInfo)List[Item]; } }

        public static ClientNotificationList GetList()
        {
            return (ClientNotificationList)DataPortal.Fetch(new Criteria());
        }

        [Serializable()]
        private class Criteria
        {
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            // The comparison is strict, so a row due exactly now is left for a later fetch.
            DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("SELECT aID, aClientID, aDeliverAfter FROM aClientNotifyEvent WHERE (aDeliverAfter < @Now) ORDER BY aDeliverAfter");
            // Times are stored in UTC, so local working time is converted before comparing, and
            // each row's time is converted back to local when read.
            cmd.AddInParameter("@Now", DbType.DateTime, DBUtil.ToUTC(DBUtil.CurrentWorkingDateTime));
            SafeDataReader dr = null;
            try
            {
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));
                while (dr.Read())
                {
                    ClientNotificationListInfo i = new ClientNotificationListInfo();
                    i.mID = dr.GetGuid("aID");
                    i.mClientID = dr.GetGuid("aClientID");
                    i.mDeliverAfter = DBUtil.ToLocal(dr.GetSmartDate("aDeliverAfter"));
                    InnerList.Add(i);
                }
            }
            finally
            {
                // dr is still null if ExecuteReader throws, and this check keeps Close from
                // raising a second exception over the first.
                if (dr != null)
                    dr.Close();
            }
        }
    }
}
