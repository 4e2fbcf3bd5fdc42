/*
 * Lists the IDs of the users in a scheduleable user group, read through the data portal.
 * DataPortal_Fetch picks one of two queries: the reserved all-users ID reads users straight from
 * aUser, and any other ID reads the group's membership rows. Contains then answers membership by
 * scanning the loaded IDs.
 */
using System;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// IDs of the users in a scheduleable user group
    /// (the all users group holds every scheduleable user)
    /// </summary>
    [Serializable()]
    public class ScheduleableUserGroupUsersList : ReadOnlyCollectionBase
    {
        protected ScheduleableUserGroupUsersList()
        {
        }

        public Guid this[int Item] { get { return (Guid)List[Item]; } }

        /// <summary>
        /// Linear scan of the loaded IDs, so each call costs time in proportion to the group size.
        /// </summary>
        public bool Contains(Guid UserID)
        {
            foreach (Guid g in List)
            {
                if (g == UserID) return true;
            }
            return false;
        }

        public static ScheduleableUserGroupUsersList GetList(Guid ScheduleableUserGroupID)
        {
            return (ScheduleableUserGroupUsersList)DataPortal.Fetch(new Criteria(ScheduleableUserGroupID));
        }

        [Serializable()]
        private class Criteria
        {
            public Guid ScheduleableUserGroupID;
            public Criteria(Guid _ScheduleableUserGroupID)
            {
                ScheduleableUserGroupID = _ScheduleableUserGroupID;
            }
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                // The all-users ID has no membership rows, so every user of the Schedulable type
                // is read instead, active or not. The ID is aliased to aUserID so the read loop
                // below serves both queries.
                if (crit.ScheduleableUserGroupID == ScheduleableUserGroup.AllUsersGroupID)
                    dr = DBUtil.GetReaderFromSQLString("SELECT aID AS aUserID FROM aUser WHERE aUserType=" + ((int)UserTypes.Schedulable).ToString());
                else
                    dr = DBUtil.GetReaderFromSQLString("SELECT aUserID FROM aScheduleableUserGroupUser WHERE aScheduleableUserGroupID=@ID", crit.ScheduleableUserGroupID);
                while (dr.Read())
                    InnerList.Add(dr.GetGuid("aUserID"));
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }
    }
}
