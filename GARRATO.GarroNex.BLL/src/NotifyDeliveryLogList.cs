/*
 * Reads notification delivery log rows into a read-only list of display records. An administrator
 * gets every row; anyone else gets only the rows addressed to the current thread's user.
 * DataPortal_Fetch loads a user pick list up front and, in admin mode only, a client pick list. It
 * then turns each row's recipient into a display name and its event into text. Rows sent to a
 * client are kept only in admin mode, the only mode in which the client pick list is loaded.
 */
using GARRATO.Data;
using System;
using System.Text;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class NotifyDeliveryLogList : ReadOnlyCollectionBase
    {
        public NotifyDeliveryLogListInfo this[int Item]
        {
            get
            {
                return (NotifyDeliveryLogListInfo)List[Item];
            }
        }

        protected NotifyDeliveryLogList() { }
        public static string ReportKey
        {
            get { return "NotifyDeliveryLogList"; }
        }
        /// <summary>
        /// Property names follow locale keys, so the labels come from the localized text rather
        /// than from the member names.
        /// </summary>
        [Serializable()]
        public struct NotifyDeliveryLogListInfo
        {
            internal SmartDate mDeliveryDate;
            internal string mEventKey;
            internal string mToUser;
            internal bool mDelivered;
            internal NotifyDeliveryMethods mDeliveryMethod;
            internal string mErrorMessage;


            public object LT_NotifyDeliveryLog_Label_DeliveryDate
            {
                // Returns the date as a database-style value for the grid.
                get { return mDeliveryDate.DBValue; }
            }


            public string LT_NotifyDeliveryLog_Label_EventKey
            {
                get { return mEventKey; }
            }

            public string LT_NotifyDeliveryLog_Label_ToUser
            {
                get { return mToUser; }
            }

            public bool LT_NotifyDeliveryLog_Label_Delivered
            {
                get { return mDelivered; }
            }

            public NotifyDeliveryMethods LT_O_NotifySubscriptionDelivery
            {
                get { return mDeliveryMethod; }
            }

            public string LT_NotifyDeliveryLog_Label_ErrorMessage
            {
                get { return mErrorMessage; }
            }
        }






        /// <summary>
        /// Gets all delivery log(s) 
        /// AdminMode true gets all, false gets log(s) for the current user
        /// </summary>
        public static NotifyDeliveryLogList GetList(Boolean AdminMode)
        {
            // AdminMode true reads every row; false reads only those sent to the current thread
            // user.
            return (NotifyDeliveryLogList)DataPortal.Fetch(new Criteria(AdminMode));
        }

        public static NotifyDeliveryLogList GetEmptyList()
        {
            // Builds an empty list without touching the database.
            return new NotifyDeliveryLogList();
        }

        protected override void DataPortal_Fetch(Object Criteria)
        {
            UserPickList UPL = UserPickList.GetList(false);
            ClientPickList CPL = null;
            Criteria crit = (Criteria)Criteria;

            SafeDataReader dr = null;
            try
            {
                if (crit.AdminMode)
                {
                    // Every row, oldest delivery first.
                    dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aNotifyDeliveryLog ORDER BY aDeliveryDate");
                }
                else
                {
                    // Only the rows whose aToUserID is the current thread's user, oldest delivery
                    // first.
                    dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aNotifyDeliveryLog WHERE aToUserID=@ID ORDER BY aDeliveryDate", User.CurrentThreadUserID);
                }
                // The client pick list is needed only to name client recipients, which only admin
                // mode keeps.
                if (crit.AdminMode)
                    CPL = ClientPickList.GetList();

                while (dr.Read())
                {
                    NotifyDeliveryLogListInfo NDLI = new NotifyDeliveryLogListInfo();
                    Guid ToClientID = dr.GetGuid("aToClientID");
                    // Outside admin mode, rows with a client recipient are skipped, so the client
                    // branch below runs only when CPL has been loaded.
                    if (crit.AdminMode || ToClientID == Guid.Empty)
                    {
                        NDLI.mDelivered = dr.GetBoolean("aDelivered");
                        NDLI.mDeliveryDate = DBUtil.ToLocal(dr.GetSmartDate("aDeliveryDate"));
                        // The delivery method is stored as a 16-bit number and cast to
                        // NotifyDeliveryMethods.
                        NDLI.mDeliveryMethod = (NotifyDeliveryMethods)dr.GetInt16("aDeliveryMethod");
                        NDLI.mErrorMessage = dr.GetString("aErrorMessage");
                        if (ToClientID != Guid.Empty)
                        {
                            // A client ID that is not in the pick list is shown as "DELETED
                            // CLIENT".
                            if (CPL.Contains(ToClientID))
                                NDLI.mToUser = CPL[ToClientID].Name;
                            else
                                NDLI.mToUser = "DELETED CLIENT";
                            // All client rows share one localized client notification label
                            // instead of a per-event key.
                            NDLI.mEventKey = LocalizedTextTable.GetLocalizedTextDirect("Client.Label.Notification");
                        }
                        else
                        {

                            //if RootObjectType was integration module the UserID was 00000000-0000-0000-0000-000000000000 because there is no user in the system to link to an integration bot
                            if (dr.GetInt16("aRootObjectType") == ((Int16)RootObjectTypes.IntegrationModule))
                                NDLI.mToUser = "-";
                            else
                                NDLI.mToUser = UPL[dr.GetGuid("aToUserID")];

                            // For user rows, the event text key comes from the pair of root object
                            // type and event type; integration module rows, which have no user,
                            // show "-" as the recipient.
                            NDLI.mEventKey = NotifyEventUIHelper.GetEventLocalizedTextKey((RootObjectTypes)dr.GetInt16("aRootObjectType"), dr.GetInt16("aEventType"));
                        }
                        this.InnerList.Add(NDLI);
                    }
                }
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }


        [Serializable()]
        private class Criteria
        {

            /// <summary>
            /// Chooses between the all-rows query and the current-user query.
            /// </summary>
            public Boolean AdminMode;
            public Criteria(Boolean _AdminMode)
            {
                AdminMode = _AdminMode;
            }
        }
    }
}
