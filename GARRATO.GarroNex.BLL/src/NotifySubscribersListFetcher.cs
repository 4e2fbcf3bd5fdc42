using System;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Collections.Generic;
namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Fetches a list of users to notify given criteria
    /// </summary>
    [Serializable()]
    public class NotifySubscribersListFetcher : ReadOnlyBase
    {

        #region Properties

        private List<Guid> mSubscriberList;

        /// <summary>
        /// Exposes subscriber list as List of Guids
        /// </summary>
        public List<Guid> SubscriberList
        {
            get { return mSubscriberList; }
        }
        #endregion


        /// <summary>
        /// Hide parameterless constructor since all access is by factory
        /// </summary>
        /// <remarks></remarks>
        private NotifySubscribersListFetcher() { }


        #region Factory Methods

        /// <summary>
        /// Returns a list of userguid's to notify given the criteria
        /// </summary>
        /// <remarks>Return type is a select from table named 'aNotifySubscription' (ayaNotifySubscription)</remarks>
        public static List<Guid> GetItem(int EventType, RootObjectTypes RootObjectType, Guid GuidValue)
        {
            var criteria = new Criteria(EventType, RootObjectType, GuidValue);
              return ((NotifySubscribersListFetcher)DataPortal.Fetch(criteria)).SubscriberList;
        }
        #endregion




        #region DataPortal

        [Serializable()]
        private class Criteria
        {
            public int EventType;
            public RootObjectTypes RootObjectType;
            public Guid GuidValue;
            public Criteria(int _EventType, RootObjectTypes _RootObjectType, Guid _GuidValue)
            {
                EventType = _EventType;
                RootObjectType = _RootObjectType;
                GuidValue = _GuidValue;
            }
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            var crit = (Criteria)Criteria;

            mSubscriberList = new List<Guid>();
            DBCommandWrapper cmd = DBUtil.DB.GetSqlStringCommandWrapper("SELECT aUserID FROM aNotifySubscription WHERE (aRootObjectType = @RootObjectType) AND (aEventType = @EventType) " + (crit.GuidValue == Guid.Empty ? "" : "AND (aGuidValue = @GuidValue)"));
            if (crit.GuidValue != Guid.Empty)
            {
                cmd.AddInParameter("@GuidValue", DbType.Guid, crit.GuidValue);
            }
            cmd.AddInParameter("@RootObjectType", DbType.Int16, (int)crit.RootObjectType);
            cmd.AddInParameter("@EventType", DbType.Int16, crit.EventType);
            SafeDataReader dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));

            while (dr.Read())
            {
                Guid UserID = dr.GetGuid("AUSERID");
                //ignore duplicates
                if (!mSubscriberList.Contains(UserID))
                {
                    mSubscriberList.Add(UserID);
                }
            }
            dr.Close();

        }

        #endregion

    }
}
