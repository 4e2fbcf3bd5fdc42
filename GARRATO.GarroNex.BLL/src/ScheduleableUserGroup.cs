using System;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Scheduleable user group: a named set of scheduleable users (aScheduleableUserGroup / aScheduleableUserGroupUser)
    /// </summary>
    [Serializable()]
    public class ScheduleableUserGroup
    {
        /// <summary>
        /// ID of the built in pseudo group that holds every scheduleable user
        /// </summary>
        public static readonly Guid AllUsersGroupID = new Guid("{FFFFFFFF-FFFF-FFFF-FFFF-FFFFFFFFFFFF}");

        private ScheduleableUserGroup()
        {
        }
    }
}
