/*
 * Assembles the dashboard header in one call: the current user's formatted name, the company or
 * region name, whether schedulable-user details apply, and eight totals. Each total comes from a
 * separate count query on one of the dashboard list classes. Get fills the object directly instead
 * of going through a data portal fetch. Every call reruns all eight counts, and nothing is kept
 * between calls.
 */
using System;
namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class DashBoardInfoRI : CSLA.ReadOnlyBase
    {
        #region constructors and factory
        private DashBoardInfoRI() { }
        public static DashBoardInfoRI Get(string sMore)
        {
            DashBoardInfoRI obj = new DashBoardInfoRI();
            obj.More = sMore;
            // Starts true and is cleared for administrators and for any user whose type is not
            // Schedulable, so it stays true only for a non-admin schedulable user.
            obj.FetchScheduleableUserInfo = true;

            if (User.IsAdmin)
                obj.FetchScheduleableUserInfo = false;
            if (User.CurrentUserType != UserTypes.Schedulable)
                obj.FetchScheduleableUserInfo = false;
            obj.CurrentUserNameFormatted = UserPickList.GetListOfOneSpecificUser(User.CurrentThreadUserID)[0].Name;
            obj.CurrentCompanyOrRegionName = AyaBizUtils.REGTO;

            // Users outside the default region see their own region's record name in place of the
            // registered name.
            if (!User.CurrentUserIsInDefaultRegion)
            {
                obj.CurrentCompanyOrRegionName = NameFetcher.GetItem(new TypeAndID(RootObjectTypes.Region, User.CurrentUserRegionID)).RecordName;
            }

            // These names must match a case in the DashBoardScheduledUserListRI fetch switch,
            // which compares them case-sensitively; any other string throws
            // ArgumentOutOfRangeException.
            obj.myOverdueTotal = DashBoardScheduledUserListRI.GetCount("myOverdue");
            obj.myScheduledTotal = DashBoardScheduledUserListRI.GetCount("myScheduled");
            obj.myMemoTotal = DashBoardMemoListRI.GetCount();
            obj.myReminderTotal = DashboardReminderListRI.GetCount();

            obj.compNotAssignedTotal = DashBoardScheduledUserListRI.GetCount("compNotAssigned");
            obj.compOverdueTotal = DashBoardScheduledUserListRI.GetCount("compOverdue");
            obj.compScheduledTotal = DashBoardScheduledUserListRI.GetCount("compScheduled");
            obj.compCSRTotal = DashBoardClientServiceRequestListRI.GetCount();

            return obj;
        }
        #endregion

        #region properties
        /// <summary>
        /// Matches the default MaxRecords of 3 taken by the GetList methods of the dashboard list
        /// classes.
        /// </summary>
        public long defaultListCount { get { return 3; } }




        public string CurrentUserNameFormatted { get; private set; }
        public string CurrentCompanyOrRegionName { get; private set; }
        public string More { get; private set; }
        public bool FetchScheduleableUserInfo { get; private set; }

        //My
        public long myOverdueTotal { get; private set; }
        public long myScheduledTotal { get; private set; }
        public long compNotAssignedTotal { get; private set; }

        //Comp
        public long compOverdueTotal { get; private set; }
        public long compScheduledTotal { get; private set; }

        public long myMemoTotal { get; private set; }

        public long myReminderTotal { get; private set; }

        public long compCSRTotal { get; private set; }


        #endregion
    }
}
