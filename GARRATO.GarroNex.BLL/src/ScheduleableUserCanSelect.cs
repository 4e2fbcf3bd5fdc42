/*
 * Answers whether a user may be selected for scheduling. GetItem handles the empty ID itself;
 * otherwise it fetches the user's row through the data portal and returns the flag that
 * DataPortal_Fetch set.
 */
using System;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Whether a user may be selected (scheduled) on a work order:
    /// no user (Guid.Empty) or an active scheduleable user
    /// </summary>
    [Serializable()]
    public class ScheduleableUserCanSelect : ReadOnlyBase
    {
        private bool mCanSelect;

        private ScheduleableUserCanSelect()
        { }

        public static bool GetItem(Guid UserID)
        {
            // Having no user selected is always allowed and needs no database call.
            if (UserID == Guid.Empty)
                return true;
            return ((ScheduleableUserCanSelect)DataPortal.Fetch(new Criteria(UserID))).mCanSelect;
        }

        [Serializable()]
        private class Criteria
        {
            public Guid UserID;
            public Criteria(Guid _UserID)
            {
                UserID = _UserID;
            }
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT AACTIVE, aUserType FROM aUser WHERE aID=@ID", ((Criteria)Criteria).UserID);
                // A user ID with no row leaves mCanSelect false; a user that is found must be both
                // active and of the Schedulable type.
                if (dr.Read())
                    mCanSelect = dr.GetBoolean("AACTIVE") && dr.GetInt16("aUserType") == (short)UserTypes.Schedulable;
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }
    }
}
