/*
 * Loads every queued pop-up row for the user on the current thread, ordered by delivery date, into
 * a read-only list of structs shaped for grid display. GetList goes through DataPortal.Fetch with
 * an empty Criteria object. GetEmptyList builds a list without touching the database.
 */
using System;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// The structure for retrieving list of NotifyPopUp that contains pertinent info for display
    /// </summary>
    [Serializable()]
    public class NotifyPopUpList : ReadOnlyCollectionBase
    {

        #region Business Methods

        [Serializable()]
        public struct NotifyPopUpListInfo
        {
            internal Guid mID;
            internal string mMessage;
            internal SmartDate mDeliveryDate;
            internal GridNameValueCellItem mSource;
            public Guid ID { get { return mID; } }
            /// <summary>
            /// Returns the SmartDate's DBValue as an object, so the grid gets a database-style
            /// value rather than a formatted string.
            /// </summary>
            public object LT_NotifyDeliveryLog_Label_DeliveryDate { get { return mDeliveryDate.DBValue; } }
            public string LT_Notify_Label_NotificationMessage { get { return mMessage; } }
            public GridNameValueCellItem LT_Notify_Label_SourceOfEvent { get { return mSource; } }
        }

        public NotifyPopUpListInfo this[int Item]
        {
            get { return (NotifyPopUpListInfo)List[Item]; }
        }
        #endregion

        #region Factory Methods

        protected NotifyPopUpList()
        {
            /* require use of factory methods */
        }

        public static NotifyPopUpList GetList()
        {
            // The criteria carries no user; the fetch picks the user from the current thread.
            return (NotifyPopUpList) DataPortal.Fetch(new Criteria());
        }

        public static NotifyPopUpList GetEmptyList()
        {
            return new NotifyPopUpList();
        }

        #endregion

        #region Criteria

        [Serializable()]
        private class Criteria
        {
            public Criteria()
            {
            }

        }

        #endregion

        #region Data Access


        // called to load data from the database
        protected override void DataPortal_Fetch(object Criteria)
        {
            SafeDataReader dr = null;
            try
            {
                // Filters on User.CurrentThreadUserID, so the rows always belong to whoever runs
                // the fetch.
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aNotifyPopUp WHERE aToUserID=@ID ORDER BY aDeliveryDate", User.CurrentThreadUserID);
                while (dr.Read())
                {
                    NotifyPopUpListInfo info = new NotifyPopUpListInfo();
                    info.mID = dr.GetGuid("aID");
                    // The source cell pairs the root object's ID with the enum's name as display
                    // text and with the enum value itself; the same Int16 column is read for both.
                    info.mSource = new GridNameValueCellItem(dr.GetGuid("aRootObjectID"), ((RootObjectTypes)dr.GetInt16("aRootObjectType")).ToString(), (RootObjectTypes)dr.GetInt16("aRootObjectType"));
                    // Delivery dates are stored in UTC by NotifyPopUp and converted back to local
                    // time here for display.
                    info.mDeliveryDate = DBUtil.ToLocal(dr.GetSmartDate("aDeliveryDate"));
                    info.mMessage = dr.GetString("aMessage");

                    InnerList.Add(info);
                }
            }
            finally
            {
                // Closing in finally releases the reader even if a column read throws partway
                // through the loop.
                if (dr != null)
                {
                    dr.Close();
                }
                dr = null;
            }
        }

        #endregion

    }
}
