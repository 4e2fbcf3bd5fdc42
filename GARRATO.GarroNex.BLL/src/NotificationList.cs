/*
 * Builds a read-only list of pending notification deliveries, one entry for each event, matching
 * subscription and delivery method that passes the date and time-window checks. The fetch runs two
 * queries, one for events aimed at a specific user and one for events whose applies-to user is
 * Guid.Empty, and feeds every row to ProcessSubscription. Two caches live on the instance and are
 * cleared at the start of each fetch: subscriptions by ID, and built messages keyed by their
 * request data. Delivery settings are loaded once in the constructor and looked up by delivery
 * method ID. A message that fails to build is logged to NotifyDeliveryLog and only that delivery
 * is skipped.
 */
using System;
using System.Data;
using System.Security;
using System.Collections;
using System.Collections.Generic;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Text.RegularExpressions;

namespace GARRATO.GarroNex.BLL
{
	[Serializable()]
	public class NotificationList : ReadOnlyCollectionBase
	{
        /// <summary>
        /// One deliverable notification: the event it came from, who receives it, by which method
        /// and address, and the subject and message built for that recipient. The fields are
        /// internal so ProcessSubscription can fill them, and callers see them only through
        /// read-only properties.
        /// </summary>
        [Serializable()]
        public struct NotificationListInfo
        {
            internal Guid _RootObjectID;
            internal RootObjectTypes _RootObjectType;
            /// <summary>
            /// Held as an int because it is compared against several event enums cast to int, such
            /// as MemoEvent.Created and UserEvent.QuickNotification.
            /// </summary>
            internal int _EventType;
            internal Guid _AppliesToUserID;
            internal Guid _NotifyEventID;
            internal Guid _GuidValue;
            
            internal string _Subject;
            internal string _Message;

            /// <summary>
            /// Taken from the delivery setting's user, so it can differ from _AppliesToUserID,
            /// which comes from the event row and is Guid.Empty for global events.
            /// </summary>
            internal Guid _DeliverToUserID;
            internal NotifyDeliveryMethods _DeliveryMethod;
            internal string _Address;
            public Guid NotifyEventID
            {
                get { return _NotifyEventID; }
            }
            public Guid RootObjectID
            {
                get { return _RootObjectID; }
            }
            public RootObjectTypes RootObjectType
            {
                get { return _RootObjectType; }
            }
            public int EventType
            {
                get { return _EventType; }
            }
            public Guid AppliesToUserID
            {
                get { return _AppliesToUserID; }
            }
            public Guid GuidValue
            {
                get { return _GuidValue; }
            }
            public NotifyDeliveryMethods DeliveryMethod
            {
                get { return _DeliveryMethod; }
            }
            public string Address
            {
                get { return _Address; }
            }
            public string Message
            {
                get { return _Message; }
            }
            public string Subject
            {
                get { return _Subject; }
            }
            public Guid DeliverToUserID
            {
                get { return _DeliverToUserID; }
            }

        }
        /// <summary>
        /// Carries no filter values; it exists only as the object DataPortal.Fetch is given.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public Criteria()
            {
            }
        }
	
		private NotifyDeliverySettings _DeliverySettings;
		/// <summary>
		/// The settings are fetched here once and then read for every subscription delivery in
		/// ProcessSubscription.
		/// </summary>
		protected NotificationList()
		{
			_DeliverySettings = NotifyDeliverySettings.GetItems(Guid.Empty);
		}
        /// <summary>
        /// Positional access; entries are stored boxed in the inner list and cast back.
        /// </summary>
        public NotificationListInfo this[int Item]
        {
            get { return (NotificationListInfo) List[Item]; }
        }
        /// <summary>
        /// Only allowed when AyaBizUtils.IsGenerator is true; otherwise a SecurityException is
        /// thrown with the localized not-authorized-to-change text.
        /// </summary>
        public static NotificationList GetList()
        {
            if (AyaBizUtils.IsGenerator)
                return (NotificationList)DataPortal.Fetch(new Criteria());
            else
                throw new SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.Notification")));
        }

        /// <summary>
        /// Notification list holds messages that have been
        /// built for the appropriate recipient to avoid constantly
        /// building the same message over and over
        /// This list keeps track of what user id, guid value, etc. each message was built for
        /// so that it can be utilized instead of rebuilding on a match request
        /// </summary>
        private List<NotifyMessageRequestData> listMessageCache = new List<NotifyMessageRequestData>();
        
        
        /// <summary>
        /// Keyed by subscription ID, so each subscription is loaded at most once per fetch, however
        /// many event rows match it.
        /// </summary>
        private Dictionary<Guid, NotifySubscription> listNotifySubscriptionCache = new Dictionary<Guid, NotifySubscription>();

        /// <summary>
        /// Clearing both caches first means nothing built during an earlier fetch is reused.
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            //Reset the message cache
            listMessageCache.Clear();
            //Reset the subscription cache
            listNotifySubscriptionCache.Clear();
            
            // Declared outside the try so the finally block can close whichever reader is open
            // when an exception occurs.
            SafeDataReader dr = null;
            try
            {
                // The first query needs the event's applies-to user to equal the subscription's
                // user. The explicit both-NULL test is needed because NULL = NULL is not true in
                // SQL, and a NULL guid value would otherwise never match.
                DBCommandWrapper cmd;
                //first load user specific notifications
                cmd = DBUtil.DB.GetSqlStringCommandWrapper("SELECT aNotifyEvent.*, aNotifySubscription.aID AS aSUBSCRIPTIONID " +
                    						    "FROM aNotifyEvent INNER JOIN aNotifySubscription " +
                    						    "     ON aNotifyEvent.AAPPLIESTOUSERID = aNotifySubscription.aUserID " +
												"     AND aNotifyEvent.aRootObjectType = aNotifySubscription.aRootObjectType " +
                                                "     AND aNotifyEvent.aEventType = aNotifySubscription.aEventType " +
                                                "   AND (   (ANOTIFYEVENT.AGUIDVALUE = ANOTIFYSUBSCRIPTION.AGUIDVALUE) OR ((ANOTIFYEVENT.AGUIDVALUE IS NULL AND ANOTIFYSUBSCRIPTION.AGUIDVALUE IS NULL )) " +
                                                "   ) "
                                                );                       
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));
                while (dr.Read())
                    ProcessSubscription(dr);
                // The first reader is closed here because dr is reassigned below; the finally
                // block closes only the reader held last.
                dr.Close();
                //next load global notifications
                cmd = DBUtil.DB.GetSqlStringCommandWrapper("SELECT aNotifyEvent.*, aNotifySubscription.aID AS aSUBSCRIPTIONID " +
                											"FROM aNotifyEvent LEFT OUTER JOIN aNotifySubscription " +
												            "     ON aNotifyEvent.aRootObjectType = aNotifySubscription.aRootObjectType " +
                										    "     AND aNotifyEvent.aEventType = aNotifySubscription.aEventType " +
                                                            "     AND ((aNotifyEvent.aGuidValue = aNotifySubscription.aGuidValue) OR (aNotifyEvent.aGuidValue IS NULL AND aNotifySubscription.aGuidValue IS NULL)) " +
                                                            "WHERE (aNotifyEvent.AAPPLIESTOUSERID = @GUIDEMPTY) ");
                // The second query handles global events (applies-to user Guid.Empty). Its join
                // has no user condition, so one global event produces one row per matching
                // subscription of any user. Because the join is a LEFT OUTER join, events with no
                // subscription still come back, and ProcessSubscription drops them when the
                // subscription ID reads as Guid.Empty.
                cmd.AddInParameter("@GUIDEMPTY", DbType.Guid, Guid.Empty);
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));
                while (dr.Read())
                    ProcessSubscription(dr);
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }

        

        /// <summary>
        /// Turns one joined event row into zero or more list entries, one per delivery of the
        /// subscription whose setting is inside its event window at the current working time.
        /// </summary>
        private void ProcessSubscription(SafeDataReader dr)
        {
            //check that subscription still exists (legacy subscriptions may have no subscription ID in the format field)
            //so check first
            if (dr.GetGuid("aSUBSCRIPTIONID") == Guid.Empty)
                return;
            //fetch subscription
            Guid subscriptionID = dr.GetGuid("aSUBSCRIPTIONID");
            // Fills the cache on first sight of a subscription; later rows with the same ID reuse
            // the loaded object.
            if (!listNotifySubscriptionCache.ContainsKey(subscriptionID))
                listNotifySubscriptionCache[subscriptionID] = NotifySubscription.GetItem(subscriptionID);
            NotifySubscription subscription = listNotifySubscriptionCache[subscriptionID];
            //check eventdate here and skip if out of deliverable range
            SmartDate eventDate = DBUtil.ToLocal(dr.GetSmartDate("aEventDate"));
            // An empty event date skips the range check, so such events are always kept at this
            // step.
            if (!eventDate.IsEmpty && !subscription.EventDateIsWithinDeliverableRange(eventDate.Date))
                return;
            NotifyDeliverySetting deliverySetting;
            foreach (NotifySubscriptionDelivery delivery in subscription.Deliveries)
            {
                deliverySetting = _DeliverySettings[delivery.NotifyDeliveryMethodID];
                // The window is tested against DBUtil.CurrentWorkingDateTime, not the event date.
                if (!deliverySetting.EventWindows.InEventWindow(DBUtil.CurrentWorkingDateTime))
                    continue;

                //Build the item
                NotificationListInfo item = new NotificationListInfo();
                // Identity fields come from the event row, while address, recipient and method
                // come from the delivery setting.
                item._NotifyEventID = dr.GetGuid("aID");
                item._Address = deliverySetting.Address;
                item._DeliverToUserID = deliverySetting.UserID;
                item._AppliesToUserID = dr.GetGuid("AAPPLIESTOUSERID");
                item._DeliveryMethod = deliverySetting.DeliveryMethod;
                item._EventType = dr.GetInt16("aEventType");
                item._GuidValue = dr.GetGuid("aGuidValue");
                item._RootObjectID = dr.GetGuid("aRootObjectID");
                item._RootObjectType = (RootObjectTypes)dr.GetInt16("aRootObjectType");
                //skip memo delivery of a new memo since the memo itself is saved
                if (item.RootObjectType == RootObjectTypes.Memo && item.EventType == (int)MemoEvent.Created && deliverySetting.DeliveryMethod == NotifyDeliveryMethods.Memo)
                    continue;

                //Build Message and subject
                string userLanguage = User.GetUserLanguage(item.DeliverToUserID);
                // Language and time zone offset belong to the recipient, so the same event can
                // produce different cached messages for different recipients.
                double userOffset = User.GetUserTimeZoneOffset(item.DeliverToUserID);
                //temporary message holder
                NotifyMessage msg = null;
                // The request holds every input that shapes the text, including character limit
                // and format. Recipients who agree on all of them share one cached message through
                // Equals.
                NotifyMessageRequestData msgReq = new NotifyMessageRequestData(item.RootObjectType, item.EventType,
                                                                                item.RootObjectID, userLanguage, deliverySetting.MaxCharacters, deliverySetting.MessageFormat, item._GuidValue, userOffset);
                //See if message info has been cached first
                if (msgReq.RootObject == RootObjectTypes.User && msgReq.EventType == (int)UserEvent.QuickNotification)
                {//This is a quick notify user notification, get the saved message
                    //<SUBJECT>the subject here</SUBJECT>\r\nThe message here.  
                    string html = dr.GetString("ASAVEDMESSAGE");
                    // A saved quick message is split into subject and body only when it starts
                    // with the subject tag and matches rxQuickNotifySubject. Otherwise the whole
                    // saved text becomes the body under the subject "QuickNotification". Quick
                    // notifications are never cached, because each carries its own saved text.
                    if (html.StartsWith("<SUBJECT>"))
                    {
                        Match m = AyaBizUtils.rxQuickNotifySubject.Match(html);
                        if (m.Success)
                        {
                            string subject = m.Groups["subject"].Value;
                            string body = m.Groups["body"].Value;
                            // An empty subject group falls back to the fixed subject
                            // "QuickNotification".
                            if (string.IsNullOrEmpty(subject))
                                subject = "QuickNotification";
                            if (string.IsNullOrEmpty(body))
                                body = "";
                            msg = new NotifyMessage(subject, body);
                        }
                        else
                        {
                            //This probably means that a quick message was sent before the structure was changed
                            msg = new NotifyMessage("QuickNotification", html);
                        }
                    }
                    else
                    {
                        //This probably means that a quick message was sent before the structure was changed
                        msg = new NotifyMessage("QuickNotification", html);
                    }
                }
                else
                {
                    // The cache is a plain list, so this is a linear search comparing each entry
                    // with Equals.
                    foreach (NotifyMessageRequestData searchmsg in listMessageCache)
                    {
                        if (searchmsg.Equals(msgReq))
                        {
                            msg = searchmsg.Message;
                            break;
                        }
                    }
                    if (msg == null)
                    {
                        try
                        {
                            msg = NotifyEventUIHelper.GetNotificationMessage(msgReq);
                            // The cache keeps a new NotifyMessage holding the same subject and
                            // text, while msg is used for this entry.
                            msgReq.Message = new NotifyMessage(msg.Subject, msg.Message);
                            listMessageCache.Add(msgReq);
                        }
                        catch (Exception ex)
                        {
                            //log this error to NotifyDeliveryLog
                            Exception allEx = ex;
                            // Walks to the innermost exception, so only the deepest message is
                            // logged. LogDelivery keeps only the last 500 characters of the
                            // combined text.
                            while (allEx.InnerException != null)
                                allEx = allEx.InnerException;
                            NotifyDeliveryLog.LogDelivery(msgReq.RootObject, msgReq.RootObjectID, msgReq.EventType,
                                                            deliverySetting.UserID, false, msgReq.GuidValue, deliverySetting.DeliveryMethod, "Error in NotificationList building new notification message.  Full error is:\r\n" + allEx.Message, DateTime.Now);
                            continue; //continue to next subscription deliverable so this one error doesn't terminate notification delivery of the rest
                        }
                    }
                }
                // msg is non-null on every path that reaches here: the quick branch always assigns
                // it, and the cache branch either finds it, builds it, or continues.
                item._Message = msg.Message;
                item._Subject = msg.Subject;
                // Each delivery that survives adds its own entry, so one event row can yield
                // several.
                InnerList.Add(item);
            }

        }
    }
}
