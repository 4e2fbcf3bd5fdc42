using System;
using CSLA;
using CSLA.Data;
using System.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Lists Workorder status names and ID's for use in building the notifications table UI
    /// This is used to support special case for the Workorder status change event or any event that is akin to it
    /// i.e. a list of statuses the user should have the option to choose from and subscribe to
    /// 
    /// </summary>
    [Serializable()]
    public class NotifyEventWorkorderStatusPickList : ReadOnlyCollectionBase
    {
        public NotifyEventWorkorderStatusPickListInfo this[int Item]
        {
            get { return (NotifyEventWorkorderStatusPickListInfo)List[Item]; }
        }

        ///<summary>
        ///indexed by ID
        ///</summary>
        public NotifyEventWorkorderStatusPickListInfo this[Guid ItemID]
        {
            get
            {
                foreach (NotifyEventWorkorderStatusPickListInfo item in List)
                {
                    if (item.mID == ItemID)
                        return item;
                }
                throw new System.ArgumentException("NotifyEventWorkorderStatusPickList: ID not found:\r\n" + ItemID.ToString());
            }
        }

        public bool Contains(NotifyEventWorkorderStatusPickListInfo obj)
        {
            foreach (NotifyEventWorkorderStatusPickListInfo i in this.List)
                if (i.Equals(obj))
                    return true;
            return false;
        }

        protected NotifyEventWorkorderStatusPickList() { /* require use of factory methods */ }


        public static NotifyEventWorkorderStatusPickList GetList(NotifySubscriber ns)
        {
            return (NotifyEventWorkorderStatusPickList)DataPortal.Fetch(new Criteria(ns));
        }

        [Serializable()]
        public struct NotifyEventWorkorderStatusPickListInfo
        {
            internal System.Guid mID;
            internal string mName;

            public System.Guid ID { get { return mID; } }
            public string Name { get { return mName; } }

            public bool Equals(NotifyEventWorkorderStatusPickListInfo obj)
            {
                return this.mID.Equals(obj.mID);
            }
        }


        #region Criteria
        [Serializable()]
        private class Criteria
        {
            public NotifySubscriber Subscriber;
            public Criteria(NotifySubscriber _Subscriber)
            {
                Subscriber = _Subscriber;
            }
        }
        #endregion

        #region Data Access


        // called to load data from the database
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT aID, aName FROM aWorkorderStatus");
                while (dr.Read())
                {
                    if (!crit.Subscriber.Subscriptions.Contains(RootObjectTypes.Workorder, 1, dr.GetGuid("aID")))
                    {
                        NotifyEventWorkorderStatusPickListInfo info = new NotifyEventWorkorderStatusPickListInfo();
                        info.mID = dr.GetGuid("aID");
                        info.mName = dr.GetString("aName");
                        InnerList.Add(info);
                    }
                }
            }
            finally
            {
                if (dr != null) { dr.Close(); }
                dr = null;
            }
        }

        #endregion
    }
}
