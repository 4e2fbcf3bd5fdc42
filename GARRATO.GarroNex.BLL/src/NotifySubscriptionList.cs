using System;
using System.Collections;
using CSLA;

namespace GARRATO.GarroNex.BLL
{

    /// <summary>
    /// Summary description for NotifySubscriptionList.
    /// </summary>
    [Serializable]
    public class NotifySubscriptionList : CollectionBase
    {
        #region ListItem class

        /// <summary>
        /// A strongly-typed member of the NotifySubscriptionList collection.
        /// </summary>
        [Serializable()]
        public struct SubscriptionListInfo
        {

            internal Guid mID;
            internal SmartDate mCreated;
            internal string mEventDescription;
            internal Guid mGuidValue;


            public Guid ID { get { return mID; } }
            public object LT_NotifySubscription_Label_Created { get { return mCreated.DBValue; } } //return db value here because the result is used in a sorting operation in the ui
            public string LT_NotifySubscription_Label_EventDescription { get { return mEventDescription; } }

            public Guid GuidValue { get { return mGuidValue; } }

            /// <summary>
            /// Determines whether the specified <see cref="SubscriptionListInfo"/> is equal to the current <see cref="SubscriptionListInfo"/>.
            /// </summary>
            /// <param name="obj">The <see cref="SubscriptionListInfo"/> to compare with the current <see cref="SubscriptionListInfo"/>.</param>
            /// <returns>
            /// <c>true</c> if the specified <see cref="SubscriptionListInfo"/> is equal to the current <see cref="SubscriptionListInfo"/>; otherwise, <c>false</c>.
            /// </returns>
            public bool Equals(SubscriptionListInfo obj)
            {
                return this.ID.Equals(obj.ID);
            }


        }

        #endregion //Subscription ListItem class

        /// <summary>
        /// Initializes a new instance of the <see cref="NotifySubscriptionList"/> class.
        /// </summary>
        public NotifySubscriptionList() { }

        /// <summary>
        /// Gets or sets the <see cref="NotifySubscriptionList.SubscriptionListInfo"/> at the specified index.
        /// </summary>
        /// <value>
        /// A <see cref="NotifySubscriptionList.SubscriptionListInfo"/>.
        /// </value>
        public SubscriptionListInfo this[int index]
        {
            get { return (SubscriptionListInfo)this.List[index]; }
            set { this.List[index] = value; }
        }
        /// <summary>
        /// Adds the specified subscription list info.
        /// </summary>
        /// <param name="subscriptionListInfo">The subscription list info.</param>
        public void Add(SubscriptionListInfo subscriptionListInfo)
        {
            List.Add(subscriptionListInfo);
        }
        /// <summary>
        /// Gets the report key.
        /// </summary>
        /// <value>
        /// The report key.
        /// </value>
        public static string ReportKey { get { return "NotifySubscriptionList"; } }


        /// <summary>
        /// Gets the list.
        /// </summary>
        /// <param name="ns">The ns.</param>
        /// <returns></returns>
        public static NotifySubscriptionList GetList(NotifySubscriber ns)
        {
            NotifySubscriptionList list = new NotifySubscriptionList();


            foreach (NotifySubscription sub in ns.Subscriptions)
            {
                SubscriptionListInfo listitem = new SubscriptionListInfo();
                listitem.mID = sub.ID;
                listitem.mCreated = sub.CreatedSD;
                listitem.mEventDescription = NotifyEventUIHelper.GetEventLocalizedTextKey(sub.RootObjectType, sub.EventType);
                listitem.mGuidValue = sub.GuidValue;
                list.Add(listitem);
            }
            return list;

        }
        /// <summary>
        /// Gets an empty list.
        /// </summary>
        /// <returns></returns>
        public static NotifySubscriptionList GetEmptyList()
        {
            return new NotifySubscriptionList();
        }

    }
}
