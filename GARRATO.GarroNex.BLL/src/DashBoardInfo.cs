/*
 * Builds a read-only dashboard snapshot for the current thread's user. It holds a formatted user
 * name, a company or region caption, and ten short lists split into a personal set and a company
 * set. The static Get decides which lists to fill from the user's admin flag, user type,
 * per-object rights and the AyaBizUtils.Lite flag. It runs grid-criteria XML queries through
 * several list classes and copies at most three rows of each result into DashBoardInfoItem lists,
 * appending a shared "more" item when a query returned exactly three rows. For each filtered list
 * it also records that query's where-group XML in ListCriteria under a fixed key. The Has... and
 * ...PanelVisible properties then derive display flags purely from the list counts.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using CSLA;
namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Derives from the CSLA ReadOnlyBase and is marked serializable. Every property has a private
	/// setter and is assigned only inside the private constructor or Get, so callers cannot
	/// reassign them. The List and Dictionary instances they expose are still ordinary mutable
	/// collections.
	/// </summary>
	[Serializable()]
    public class DashBoardInfo : ReadOnlyBase
	{

		#region Properties

        #region Public properties

        /// <summary>
        /// Taken from the Name of the first entry that UserPickList returns for the current
        /// thread's user ID. It is also spliced as UICOMPAREVALUE text into the personal workorder
        /// criteria XML, so Get must set it before building those strings.
        /// </summary>
        public string CurrentUserNameFormatted { get; private set; }
        /// <summary>
        /// Starts as AyaBizUtils.REGTO and is replaced by the region's RecordName from NameFetcher
        /// when the current user is not in the default region.
        /// </summary>
        public string CurrentCompanyOrRegionName { get; private set; }

        /// <summary>
        /// Maps a list key such as "MyOverdue", "MyNewMemos" or "CompanyNext" to the where-group
        /// XML fragment that filtered that list. A key is present only when its rights check passed
        /// and its branch ran, so callers should test for it before reading. Each key is added at
        /// most once per Get, so Add never meets a duplicate.
        /// </summary>
        public Dictionary<string, string> ListCriteria { get; private set; }

        /***********************************************************/

        public bool HasMyOverdueList
        {
            // Each Has... flag is just Count > 0 on its backing list. The constructor creates
            // every list, so none of these getters sees null.
            get { return myOverdueList.Count > 0; }
        }
        public bool HasMyNewMemoList
        {
            get { return myNewMemosList.Count > 0; }
        }
        public bool HasMyReminderList
        {
            get { return myRemindersList.Count > 0; }
        }
        public bool HasMyServiceRateSummaryList
        {
            get { return myServiceRateSummaryList.Count > 0; }
        }
        public bool HasMyScheduledList
        {
            get { return myScheduledList.Count > 0; }
        }

        /// <summary>
        /// Get adds five summary lines to myServiceRateSummaryList whenever it takes the personal
        /// branch. This is therefore true exactly when that branch ran, and false for admins and
        /// non-schedulable users, whose my... lists all stay empty.
        /// </summary>
        public bool MyPanelVisible
        {
            get { return HasMyOverdueList || HasMyNewMemoList || HasMyReminderList || HasMyScheduledList || HasMyServiceRateSummaryList; }
        }

        /// <summary>
        /// These personal lists hold at most DASHBOARDMAXLISTITEMS query rows, plus an optional
        /// trailing "more" item. The exceptions are myRemindersList, which never gets the "more"
        /// item, and myServiceRateSummaryList, which holds five text lines.
        /// </summary>
        public List<DashBoardInfoItem> myOverdueList { get; private set; }
        public List<DashBoardInfoItem> myNewMemosList { get; private set; }
        public List<DashBoardInfoItem> myRemindersList { get; private set; }
        public List<DashBoardInfoItem> myServiceRateSummaryList { get; private set; }
        public List<DashBoardInfoItem> myScheduledList { get; private set; }
       
        /***********************************************************/

        public bool HasCompOverdueList
        {
            get { return compOverdueList.Count > 0; }
        }
        public bool HasCompNotAssignedList
        {
            get { return compNotAssignedList.Count > 0; }
        }
        public bool HasCompServiceRequestList
        {
            get { return compServiceRequestsList.Count > 0; }
        }
        public bool HasCompServiceRateSummaryList
        {
            get { return compServiceRateSummaryList.Count > 0; }
        }
        public bool HasCompScheduledList
        {
            get { return compScheduledList.Count > 0; }
        }

        /// <summary>
        /// compServiceRateSummaryList always receives five lines when AyaBizUtils.Lite is false.
        /// This flag is therefore true exactly when the company block ran, whatever the rights
        /// checks on the other company lists decided.
        /// </summary>
        public bool CompPanelVisible
        {
            get { return HasCompOverdueList || HasCompNotAssignedList || HasCompServiceRequestList || HasCompScheduledList || HasCompServiceRateSummaryList; }
        }

        /// <summary>
        /// These company lists are filled only when AyaBizUtils.Lite is false. They use the same
        /// three-rows-plus-"more" layout, except compServiceRateSummaryList, which holds five text
        /// lines.
        /// </summary>
        public List<DashBoardInfoItem> compOverdueList { get; private set; }
        public List<DashBoardInfoItem> compNotAssignedList { get; private set; }
        public List<DashBoardInfoItem> compServiceRequestsList { get; private set; }
        public List<DashBoardInfoItem> compServiceRateSummaryList { get; private set; }
        public List<DashBoardInfoItem> compScheduledList { get; private set; }

        #endregion Public properties
		#endregion Properties
		#region Constructors

        /// <summary>
        /// Creates the dictionary and all ten lists empty, so the Has... getters and the Add calls
        /// in Get never hit null.
        /// </summary>
        private DashBoardInfo()
        {
            // Capacity 10 covers the seven keys Get can add at most: two personal workorder keys,
            // one memo key and four company keys.
            ListCriteria = new Dictionary<string, string>(10);

            // Capacity DASHBOARDMAXLISTITEMS + 1 (3 + 1 = 4) fits three rows plus the "more" item
            // without regrowth. The summary lists, which take five entries, grow once.
            myOverdueList = new List<DashBoardInfoItem>(DASHBOARDMAXLISTITEMS + 1);
            myNewMemosList = new List<DashBoardInfoItem>(DASHBOARDMAXLISTITEMS + 1);
            myRemindersList = new List<DashBoardInfoItem>(DASHBOARDMAXLISTITEMS + 1);
            myServiceRateSummaryList = new List<DashBoardInfoItem>(DASHBOARDMAXLISTITEMS + 1);
            myScheduledList = new List<DashBoardInfoItem>(DASHBOARDMAXLISTITEMS + 1);

            compOverdueList = new List<DashBoardInfoItem>(DASHBOARDMAXLISTITEMS + 1);
            compNotAssignedList = new List<DashBoardInfoItem>(DASHBOARDMAXLISTITEMS + 1);
            compServiceRequestsList = new List<DashBoardInfoItem>(DASHBOARDMAXLISTITEMS + 1);
            compServiceRateSummaryList = new List<DashBoardInfoItem>(DASHBOARDMAXLISTITEMS + 1);
            compScheduledList = new List<DashBoardInfoItem>(DASHBOARDMAXLISTITEMS + 1);

        }

        /// <summary>
        /// Row cap used in three places that must agree: the count argument passed to each fetch,
        /// the limit in Max, and the equality test that adds the "more" item. Changing it moves all
        /// three together.
        /// </summary>
        private const int DASHBOARDMAXLISTITEMS = 3;
        #region Public Static
        /// <summary>
        /// Builds a new snapshot on every call; nothing is cached. The More text becomes the
        /// caption of the "more" item. Steps run in this order: decide personal access, construct,
        /// set the name and caption, fill the personal lists, fill the company lists when not Lite,
        /// then return. The criteria XML embeds DBUtil.CurrentWorkingDateTime as read during the
        /// call, so "overdue" and "scheduled" are split at that moment.
        /// </summary>
        public static DashBoardInfo Get(string More)
        {

            //user must have rights to service AND also be schedulable for personal data
            bool hasPersonalData = true;
            //no one gets personal data if an admin or not schedulable
            if (User.IsAdmin)//admin
                hasPersonalData = false;
            // The two tests are independent and each can only clear the flag, so a schedulable
            // admin still gets no personal data.
            if (!User.CurrentUserType.Equals(UserTypes.Schedulable))
                hasPersonalData = false;


            // Constructed before the name lookup because the results are stored straight into its
            // properties. Later criteria strings read dbi.CurrentUserNameFormatted back from it.
            DashBoardInfo dbi = new DashBoardInfo();
            // A single instance, built with RootObjectTypes.Nothing and Guid.Empty, is appended to
            // every list that needs a "more" entry. All those lists therefore share one object
            // reference, and a change to it would show in each of them.
            DashBoardInfoItem moreItem = new DashBoardInfoItem(RootObjectTypes.Nothing, Guid.Empty, More);

            //the current user name
            dbi.CurrentUserNameFormatted = UserPickList.GetListOfOneSpecificUser(User.CurrentThreadUserID)[0].Name;

            // Default caption. The next check overrides it only for users outside the default
            // region, looking up the region by User.CurrentUserRegionID.
            dbi.CurrentCompanyOrRegionName = AyaBizUtils.REGTO;
            if (!User.CurrentUserIsInDefaultRegion)
                dbi.CurrentCompanyOrRegionName = NameFetcher.GetItem(new TypeAndID(RootObjectTypes.Region, User.CurrentUserRegionID)).RecordName;


            // Everything in this block is skipped when hasPersonalData is false, including the
            // service-rate summary, which has no rights check of its own. In that case the my...
            // lists stay empty.
            if (hasPersonalData)
            {
                //Workorder scheduled and overdue for this user
                if (AyaBizUtils.Right("Object.WorkorderService") > 1)
                {

                #region my overdue
                // Full XML for the personal overdue query, with columns sorted ascending by
                // scheduled start date. Its three where groups are joined with And: service not
                // completed; scheduled user equal to the current user ID, uppercased and wrapped
                // in braces; and a start date that is not empty and no later than
                // DBUtil.CurrentWorkingDateTime, inserted via ToString().
                string overdueCriteria2 =
                @"<?xml version=""1.0"" encoding=""utf-16"" standalone=""yes""?> 
<GRIDCRITERIA> 
  <COLUMNITEM CM=""aWorkorderItemScheduledUser.aStartDate"" UI=""LT_WorkorderItemScheduledUser_Label_StartDate"" PIN=""0"" WIDTH=""210"" SORT=""ASC"" /> 
  <COLUMNITEM CM=""aUser.aLastName"" UI=""LT_WorkorderItemScheduledUser_Label_UserID"" PIN=""0"" WIDTH=""242"" /> 
  <COLUMNITEM CM=""aWorkorderService.aServiceNumber"" UI=""LT_O_Workorder"" PIN=""0"" WIDTH=""100"" /> 
  <COLUMNITEM CM=""aPriority.aName"" UI=""LT_WorkorderItem_Label_PriorityID"" PIN=""0"" WIDTH=""148"" /> 
  <COLUMNITEM CM=""aDispatchZone.aName"" UI=""LT_O_DispatchZone"" PIN=""0"" WIDTH=""120"" /> 
  <COLUMNITEM CM=""aWorkorder.aServiceCompleted"" UI=""LT_Workorder_Label_ServiceCompleted"" PIN=""0"" WIDTH=""143"" /> 
  <COLUMNITEM CM=""aUnit.aSerial"" UI=""LT_Unit_Label_Serial"" PIN=""0"" WIDTH=""120"" /> 
  <COLUMNITEM CM=""aWorkorder.aOnsite"" UI=""LT_Workorder_Label_Onsite"" PIN=""0"" WIDTH=""80"" /> 
  <COLUMNITEM CM=""aWorkorderItemStatus.aName"" UI=""LT_WorkorderItem_Label_WorkorderStatusID"" PIN=""0"" WIDTH=""158"" /> 
  <COLUMNITEM CM=""aWorkorderService.aServiceDate"" UI=""LT_WorkorderService_Label_ServiceDate"" PIN=""0"" WIDTH=""112"" /> 
  <COLUMNITEM CM=""aClient.aName"" UI=""LT_O_Client"" PIN=""0"" WIDTH=""76"" /> 
  <COLUMNITEM CM=""aWorkorderItemScheduledUser.aStopDate"" UI=""LT_WorkorderItemScheduledUser_Label_StopDate"" PIN=""0"" WIDTH=""136"" /> 
  <COLUMNITEM CM=""aWorkorderItem.aSummary"" UI=""LT_WorkorderItem_Label_Summary"" PIN=""0"" WIDTH=""121"" /> 
  <COLUMNITEM CM=""aWorkorder.aClosed"" UI=""LT_Workorder_Label_Closed"" PIN=""0"" WIDTH=""82"" /> 
  <COLUMNITEM CM=""aUnitModel.aName"" UI=""LT_O_UnitModel"" PIN=""0"" WIDTH=""101"" /> 
  <COLUMNITEM CM=""aRate.aName"" UI=""LT_WorkorderItemScheduledUser_Label_ServiceRateID"" PIN=""0"" WIDTH=""124"" /> 
  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""And"" UI=""LT_Workorder_Label_ServiceCompleted""> 
    <WHEREITEM COMPAREOPERATOR=""Equals"" CM=""aWorkorder.aServiceCompleted"" UI=""LT_Workorder_Label_ServiceCompleted"" TYPE=""System.Boolean"" UICOMPAREVALUE="""" COMPAREVALUE=""False"" /> 
  </WHEREITEMGROUP> 
  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""And"" UI=""LT_WorkorderItemScheduledUser_Label_UserID""> 
    <WHEREITEM COMPAREOPERATOR=""Equals"" CM=""aWorkorderItemScheduledUser.aUserID"" UICOMPAREVALUE=""" +
    dbi.CurrentUserNameFormatted +
    @""" TYPE=""System.Guid"" COMPAREVALUE=""{" +
    User.CurrentThreadUserID.ToString().ToUpper() +
    @"}"" /> 
  </WHEREITEMGROUP> 
  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""And"" UI=""LT_WorkorderItemScheduledUser_Label_StartDate""> 
    <WHEREITEM COMPAREOPERATOR=""NotEquals"" CM=""aWorkorderItemScheduledUser.aStartDate"" UI=""LT_WorkorderItemScheduledUser_Label_StartDate"" TYPE=""System.Object"" UICOMPAREVALUE="""" COMPAREVALUE="""" /> 
    <WHEREITEM COMPAREOPERATOR=""LessThanOrEqualTo"" CM=""aWorkorderItemScheduledUser.aStartDate"" UI=""LT_WorkorderItemScheduledUser_Label_StartDate"" TYPE=""System.Object"" UICOMPAREVALUE="""" COMPAREVALUE=""" +
    DBUtil.CurrentWorkingDateTime.ToString() + @""" /> 
  </WHEREITEMGROUP> 
</GRIDCRITERIA> ";


                // Holds only the where groups of overdueCriteria2, without the XML header or
                // columns. The two copies are kept in step by hand, so an edit to one filter needs
                // the same edit in the other. Otherwise a list reopened from ListCriteria would
                // not match the rows shown here.
                string overdueCriteriaFragment =
                    @"  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""And"" UI=""LT_Workorder_Label_ServiceCompleted""> 
    <WHEREITEM COMPAREOPERATOR=""Equals"" CM=""aWorkorder.aServiceCompleted"" UI=""LT_Workorder_Label_ServiceCompleted"" TYPE=""System.Boolean"" UICOMPAREVALUE="""" COMPAREVALUE=""False"" /> 
  </WHEREITEMGROUP> 
  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""And"" UI=""LT_WorkorderItemScheduledUser_Label_UserID""> 
    <WHEREITEM COMPAREOPERATOR=""Equals"" CM=""aWorkorderItemScheduledUser.aUserID"" UICOMPAREVALUE=""" +
    dbi.CurrentUserNameFormatted +
    @""" TYPE=""System.Guid"" COMPAREVALUE=""{" +
    User.CurrentThreadUserID.ToString().ToUpper() +
    @"}"" /> 
  </WHEREITEMGROUP> 
  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""And"" UI=""LT_WorkorderItemScheduledUser_Label_StartDate""> 
    <WHEREITEM COMPAREOPERATOR=""NotEquals"" CM=""aWorkorderItemScheduledUser.aStartDate"" UI=""LT_WorkorderItemScheduledUser_Label_StartDate"" TYPE=""System.Object"" UICOMPAREVALUE="""" COMPAREVALUE="""" /> 
    <WHEREITEM COMPAREOPERATOR=""LessThanOrEqualTo"" CM=""aWorkorderItemScheduledUser.aStartDate"" UI=""LT_WorkorderItemScheduledUser_Label_StartDate"" TYPE=""System.Object"" UICOMPAREVALUE="""" COMPAREVALUE=""" +
    DBUtil.CurrentWorkingDateTime.ToString() + @""" /> 
  </WHEREITEMGROUP> 
";

                // Stored under "MyOverdue" before the fetch, so the key exists even when the query
                // returns no rows.
                dbi.ListCriteria.Add("MyOverdue", overdueCriteriaFragment);

                // Fetched with the full XML, the row cap DASHBOARDMAXLISTITEMS and null as the
                // third argument.
                WorkorderServiceScheduledUserList WOSUL = WorkorderServiceScheduledUserList.Get(overdueCriteria2, DASHBOARDMAXLISTITEMS, null);
                // With zero rows nothing is added and HasMyOverdueList stays false.
                if (WOSUL.Count > 0)
                {
                    // Example: a count of 2 gives limit 2 and two items with no marker; a count of
                    // 3 gives three items plus the marker, four entries in all.
                    int limit = Max(WOSUL.Count);
                    for (int i = 0; i < limit; i++)
                        dbi.myOverdueList.Add(new DashBoardInfoItem(WOSUL[i]));
                    // The marker is appended only when the fetched count equals the cap exactly.
                    if (WOSUL.Count == DASHBOARDMAXLISTITEMS)
                        dbi.myOverdueList.Add(moreItem);
                }
                #endregion



                #region my scheduled
                // Personal upcoming query. It matches overdueCriteria2 except for the date group:
                // a single GreaterThan against the current working time, with no NotEquals test.
                // Rows whose start equals the working time fall into overdue, not here.
                string scheduledCriteria2 =
                @"<?xml version=""1.0"" encoding=""utf-16"" standalone=""yes""?> 
<GRIDCRITERIA> 
  <COLUMNITEM CM=""aWorkorderItemScheduledUser.aStartDate"" UI=""LT_WorkorderItemScheduledUser_Label_StartDate"" PIN=""0"" WIDTH=""210"" SORT=""ASC"" /> 
  <COLUMNITEM CM=""aUser.aLastName"" UI=""LT_WorkorderItemScheduledUser_Label_UserID"" PIN=""0"" WIDTH=""242"" /> 
  <COLUMNITEM CM=""aWorkorderService.aServiceNumber"" UI=""LT_O_Workorder"" PIN=""0"" WIDTH=""100"" /> 
  <COLUMNITEM CM=""aPriority.aName"" UI=""LT_WorkorderItem_Label_PriorityID"" PIN=""0"" WIDTH=""148"" /> 
  <COLUMNITEM CM=""aDispatchZone.aName"" UI=""LT_O_DispatchZone"" PIN=""0"" WIDTH=""120"" /> 
  <COLUMNITEM CM=""aWorkorder.aServiceCompleted"" UI=""LT_Workorder_Label_ServiceCompleted"" PIN=""0"" WIDTH=""143"" /> 
  <COLUMNITEM CM=""aUnit.aSerial"" UI=""LT_Unit_Label_Serial"" PIN=""0"" WIDTH=""120"" /> 
  <COLUMNITEM CM=""aWorkorder.aOnsite"" UI=""LT_Workorder_Label_Onsite"" PIN=""0"" WIDTH=""80"" /> 
  <COLUMNITEM CM=""aWorkorderItemStatus.aName"" UI=""LT_WorkorderItem_Label_WorkorderStatusID"" PIN=""0"" WIDTH=""158"" /> 
  <COLUMNITEM CM=""aWorkorderService.aServiceDate"" UI=""LT_WorkorderService_Label_ServiceDate"" PIN=""0"" WIDTH=""112"" /> 
  <COLUMNITEM CM=""aClient.aName"" UI=""LT_O_Client"" PIN=""0"" WIDTH=""76"" /> 
  <COLUMNITEM CM=""aWorkorderItemScheduledUser.aStopDate"" UI=""LT_WorkorderItemScheduledUser_Label_StopDate"" PIN=""0"" WIDTH=""136"" /> 
  <COLUMNITEM CM=""aWorkorderItem.aSummary"" UI=""LT_WorkorderItem_Label_Summary"" PIN=""0"" WIDTH=""121"" /> 
  <COLUMNITEM CM=""aWorkorder.aClosed"" UI=""LT_Workorder_Label_Closed"" PIN=""0"" WIDTH=""82"" /> 
  <COLUMNITEM CM=""aUnitModel.aName"" UI=""LT_O_UnitModel"" PIN=""0"" WIDTH=""101"" /> 
  <COLUMNITEM CM=""aRate.aName"" UI=""LT_WorkorderItemScheduledUser_Label_ServiceRateID"" PIN=""0"" WIDTH=""124"" /> 
  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""And"" UI=""LT_Workorder_Label_ServiceCompleted""> 
    <WHEREITEM COMPAREOPERATOR=""Equals"" CM=""aWorkorder.aServiceCompleted"" UI=""LT_Workorder_Label_ServiceCompleted"" TYPE=""System.Boolean"" UICOMPAREVALUE="""" COMPAREVALUE=""False"" /> 
  </WHEREITEMGROUP> 
  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""And"" UI=""LT_WorkorderItemScheduledUser_Label_UserID""> 
    <WHEREITEM COMPAREOPERATOR=""Equals"" CM=""aWorkorderItemScheduledUser.aUserID"" UICOMPAREVALUE=""" +
    dbi.CurrentUserNameFormatted +
    @""" TYPE=""System.Guid"" COMPAREVALUE=""{" +
    User.CurrentThreadUserID.ToString().ToUpper() +
    @"}"" /> 
  </WHEREITEMGROUP> 
  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""And"" UI=""LT_WorkorderItemScheduledUser_Label_StartDate""> 
    <WHEREITEM COMPAREOPERATOR=""GreaterThan"" CM=""aWorkorderItemScheduledUser.aStartDate"" UI=""LT_WorkorderItemScheduledUser_Label_StartDate"" TYPE=""System.Object"" UICOMPAREVALUE="""" COMPAREVALUE=""" +
    DBUtil.CurrentWorkingDateTime.ToString() + @""" /> 
  </WHEREITEMGROUP> 
</GRIDCRITERIA> ";


                // Where-group copy of scheduledCriteria2, kept in step with it by hand, like the
                // overdue fragment.
                string scheduledCriteria1 =
                    @"  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""And"" UI=""LT_Workorder_Label_ServiceCompleted""> 
    <WHEREITEM COMPAREOPERATOR=""Equals"" CM=""aWorkorder.aServiceCompleted"" UI=""LT_Workorder_Label_ServiceCompleted"" TYPE=""System.Boolean"" UICOMPAREVALUE="""" COMPAREVALUE=""False"" /> 
  </WHEREITEMGROUP> 
  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""And"" UI=""LT_WorkorderItemScheduledUser_Label_UserID""> 
    <WHEREITEM COMPAREOPERATOR=""Equals"" CM=""aWorkorderItemScheduledUser.aUserID"" UICOMPAREVALUE=""" +
    dbi.CurrentUserNameFormatted +
    @""" TYPE=""System.Guid"" COMPAREVALUE=""{" +
    User.CurrentThreadUserID.ToString().ToUpper() +
    @"}"" /> 
  </WHEREITEMGROUP> 
  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""And"" UI=""LT_WorkorderItemScheduledUser_Label_StartDate""> 
    <WHEREITEM COMPAREOPERATOR=""GreaterThan"" CM=""aWorkorderItemScheduledUser.aStartDate"" UI=""LT_WorkorderItemScheduledUser_Label_StartDate"" TYPE=""System.Object"" UICOMPAREVALUE="""" COMPAREVALUE=""" +
    DBUtil.CurrentWorkingDateTime.ToString() + @""" /> 
  </WHEREITEMGROUP> 
";

                // Stored under "MyScheduled", also before the fetch.
                dbi.ListCriteria.Add("MyScheduled", scheduledCriteria1);

                // Same fetch pattern as the overdue list, with the same cap and null third
                // argument.
                WorkorderServiceScheduledUserList WOSUL2 = WorkorderServiceScheduledUserList.Get(scheduledCriteria2, DASHBOARDMAXLISTITEMS, null);
                if (WOSUL2.Count > 0)
                {
                    // Same capping as the overdue list: at most three rows are copied.
                    int limit = Max(WOSUL2.Count);
                    for (int i = 0; i < limit; i++)
                        dbi.myScheduledList.Add(new DashBoardInfoItem(WOSUL2[i]));
                    // A "more" entry is added only at exactly three rows.
                    if (WOSUL2.Count == DASHBOARDMAXLISTITEMS)
                        dbi.myScheduledList.Add(moreItem);
                }
                #endregion
                }

                #region service rate summary
                // Passing true here, and false for the company summary further down, is the only
                // difference between the two fetches. This one runs for every user who reached the
                // personal branch, with no rights check.
                DashboardServiceRateBalanceFetcher Dsrlf = DashboardServiceRateBalanceFetcher.GetItem(User.CurrentThreadUserID, true);
                // Each summary line is the localized label, " = ", and the fetched value's
                // ToString(). The five are added in the fixed order Today, Yesterday, ThisWeek,
                // ThisMonth, ThisYear.
                dbi.myServiceRateSummaryList.Add(new DashBoardInfoItem(LocalizedTextTable.GetLocalizedTextDirect("UI.Label.DateRange.Today") + " = " + Dsrlf.Today.ToString()));
                dbi.myServiceRateSummaryList.Add(new DashBoardInfoItem(LocalizedTextTable.GetLocalizedTextDirect("UI.Label.DateRange.Yesterday") + " = " + Dsrlf.Yesterday.ToString()));
                dbi.myServiceRateSummaryList.Add(new DashBoardInfoItem(LocalizedTextTable.GetLocalizedTextDirect("UI.Label.DateRange.ThisWeek") + " = " + Dsrlf.ThisWeek.ToString()));
                dbi.myServiceRateSummaryList.Add(new DashBoardInfoItem(LocalizedTextTable.GetLocalizedTextDirect("UI.Label.DateRange.ThisMonth") + " = " + Dsrlf.ThisMonth.ToString()));
                dbi.myServiceRateSummaryList.Add(new DashBoardInfoItem(LocalizedTextTable.GetLocalizedTextDirect("UI.Label.DateRange.ThisYear") + " = " + Dsrlf.ThisYear.ToString()));
                #endregion

                #region memos
                //Memos for this user
                if (AyaBizUtils.Right("Object.Memo") > 1)
                {
                    // Memo query: only memos whose Viewed flag is False, sorted newest first (DESC
                    // on created). Unlike the workorder queries, it has no where group on a user
                    // ID.
                    string memoCriteria2 =
                    @"<?xml version=""1.0"" encoding=""utf-16"" standalone=""yes""?> 
<GRIDCRITERIA> 
  <COLUMNITEM CM=""aMemo.aCreated"" UI=""LT_Memo_Label_Sent"" PIN=""0"" WIDTH=""158"" SORT=""DESC"" /> 
  <COLUMNITEM CM=""aMemo.aReplied"" UI=""LT_Memo_Label_Replied"" PIN=""0"" WIDTH=""86"" /> 
  <COLUMNITEM CM=""aUser.aLastName"" UI=""LT_Memo_Label_FromID"" PIN=""0"" WIDTH=""274"" /> 
  <COLUMNITEM CM=""aMemo.aSubject"" UI=""LT_Memo_Label_Subject"" PIN=""0"" WIDTH=""85"" /> 
  <COLUMNITEM CM=""grid"" UI=""LT_Memo_Label_Sent_Relative"" PIN=""0"" WIDTH=""158"" /> 
  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""And"" UI=""LT_Memo_Label_Viewed""> 
    <WHEREITEM COMPAREOPERATOR=""Equals"" CM=""aMemo.aViewed"" UI="""" TYPE=""System.Boolean"" UICOMPAREVALUE="""" COMPAREVALUE=""False"" /> 
  </WHEREITEMGROUP> 
</GRIDCRITERIA> ";


                    // Where-group copy of memoCriteria2, kept in step with it.
                    string memoCriteriaFragment =
                        @"  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""And"" UI=""LT_Memo_Label_Viewed""> 
    <WHEREITEM COMPAREOPERATOR=""Equals"" CM=""aMemo.aViewed"" UI="""" TYPE=""System.Boolean"" UICOMPAREVALUE="""" COMPAREVALUE=""False"" /> 
  </WHEREITEMGROUP> 
";

                    // Added only when the Object.Memo right is above 1, so the "MyNewMemos" key is
                    // absent otherwise.
                    dbi.ListCriteria.Add("MyNewMemos", memoCriteriaFragment);

                    // Same cap and null third argument as the workorder fetches.
                    MemoList ML = MemoList.Get(memoCriteria2, DASHBOARDMAXLISTITEMS, null);
                    if (ML.Count > 0)
                    {
                        // Capped to three rows; the "more" entry follows only at exactly three.
                        int limit = Max(ML.Count);
                        for (int i = 0; i < limit; i++)
                            dbi.myNewMemosList.Add(new DashBoardInfoItem(ML[i]));
                        if (ML.Count == DASHBOARDMAXLISTITEMS)
                            dbi.myNewMemosList.Add(moreItem);
                    }
                }

                #endregion



                #region reminders

                //Reminders for this user
                if (AyaBizUtils.Right("Object.ScheduleMarker") > 1)
                {
                    // Reminders come from DashboardReminderList with only the cap and no criteria
                    // XML. No ListCriteria key is recorded for them.
                    DashboardReminderList DRL = DashboardReminderList.GetList(DASHBOARDMAXLISTITEMS);
                    if (DRL.Count > 0)
                    {
                        // Only the capped rows are copied. Unlike every other item list, no "more"
                        // entry is appended even when three rows come back.
                        int limit = Max(DRL.Count);
                        for (int i = 0; i < limit; i++)
                            dbi.myRemindersList.Add(new DashBoardInfoItem(DRL[i]));
                    }
                }
                #endregion
            }


            //GARRONEX SERVER ONLY
            if (!AyaBizUtils.Lite)
            {
                #region aNewCompany_Begin
                //Company items
                //=============================================================================================
                //Company Workorders not assigned
                if (AyaBizUtils.Right("Object.WorkorderService") > 1)
                {
                    // Company not-assigned query, run only when AyaBizUtils.Lite is false and the
                    // WorkorderService right is above 1. Both where groups use "Or" as their
                    // logical operator: service not completed, and user last name equal to an
                    // empty string. It sorts descending by start date, while the other workorder
                    // queries sort ascending.
                    string wocNAaCriteria3 =
                    @"<?xml version=""1.0"" encoding=""utf-16"" standalone=""yes""?> 
<GRIDCRITERIA> 
  <COLUMNITEM CM=""aWorkorderItemScheduledUser.aStartDate"" UI=""LT_WorkorderItemScheduledUser_Label_StartDate"" PIN=""0"" WIDTH=""210"" SORT=""DESC"" /> 
  <COLUMNITEM CM=""aUser.aLastName"" UI=""LT_WorkorderItemScheduledUser_Label_UserID"" PIN=""0"" WIDTH=""242"" /> 
  <COLUMNITEM CM=""aWorkorderService.aServiceNumber"" UI=""LT_O_Workorder"" PIN=""0"" WIDTH=""100"" /> 
  <COLUMNITEM CM=""aPriority.aName"" UI=""LT_WorkorderItem_Label_PriorityID"" PIN=""0"" WIDTH=""148"" /> 
  <COLUMNITEM CM=""aDispatchZone.aName"" UI=""LT_O_DispatchZone"" PIN=""0"" WIDTH=""120"" /> 
  <COLUMNITEM CM=""aWorkorder.aServiceCompleted"" UI=""LT_Workorder_Label_ServiceCompleted"" PIN=""0"" WIDTH=""143"" /> 
  <COLUMNITEM CM=""aUnit.aSerial"" UI=""LT_Unit_Label_Serial"" PIN=""0"" WIDTH=""120"" /> 
  <COLUMNITEM CM=""aWorkorder.aOnsite"" UI=""LT_Workorder_Label_Onsite"" PIN=""0"" WIDTH=""80"" /> 
  <COLUMNITEM CM=""aWorkorderItemStatus.aName"" UI=""LT_WorkorderItem_Label_WorkorderStatusID"" PIN=""0"" WIDTH=""158"" /> 
  <COLUMNITEM CM=""aWorkorderService.aServiceDate"" UI=""LT_WorkorderService_Label_ServiceDate"" PIN=""0"" WIDTH=""112"" /> 
  <COLUMNITEM CM=""aClient.aName"" UI=""LT_O_Client"" PIN=""0"" WIDTH=""76"" /> 
  <COLUMNITEM CM=""aWorkorderItemScheduledUser.aStopDate"" UI=""LT_WorkorderItemScheduledUser_Label_StopDate"" PIN=""0"" WIDTH=""136"" /> 
  <COLUMNITEM CM=""aWorkorderItem.aSummary"" UI=""LT_WorkorderItem_Label_Summary"" PIN=""0"" WIDTH=""121"" /> 
  <COLUMNITEM CM=""aWorkorder.aClosed"" UI=""LT_Workorder_Label_Closed"" PIN=""0"" WIDTH=""82"" /> 
  <COLUMNITEM CM=""aUnitModel.aName"" UI=""LT_O_UnitModel"" PIN=""0"" WIDTH=""101"" /> 
  <COLUMNITEM CM=""aRate.aName"" UI=""LT_WorkorderItemScheduledUser_Label_ServiceRateID"" PIN=""0"" WIDTH=""124"" /> 
  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""Or"" UI=""LT_Workorder_Label_ServiceCompleted""> 
    <WHEREITEM COMPAREOPERATOR=""Equals"" CM=""aWorkorder.aServiceCompleted"" UI=""LT_Workorder_Label_ServiceCompleted"" TYPE=""System.Boolean"" UICOMPAREVALUE="""" COMPAREVALUE=""False"" /> 
  </WHEREITEMGROUP> 
  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""Or"" UI=""LT_WorkorderItemScheduledUser_Label_UserID""> 
    <WHEREITEM COMPAREOPERATOR=""Equals"" CM=""aUser.aLastName"" UICOMPAREVALUE="""" TYPE=""System.String"" COMPAREVALUE="""" /> 
  </WHEREITEMGROUP> 
</GRIDCRITERIA> ";


                    // Where-group copy of wocNAaCriteria3, including the "Or" operators, kept in
                    // step by hand.
                    string wocNAaCriteria3Fragment =
                    @"  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""Or"" UI=""LT_Workorder_Label_ServiceCompleted""> 
    <WHEREITEM COMPAREOPERATOR=""Equals"" CM=""aWorkorder.aServiceCompleted"" UI=""LT_Workorder_Label_ServiceCompleted"" TYPE=""System.Boolean"" UICOMPAREVALUE="""" COMPAREVALUE=""False"" /> 
  </WHEREITEMGROUP> 
  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""Or"" UI=""LT_WorkorderItemScheduledUser_Label_UserID""> 
    <WHEREITEM COMPAREOPERATOR=""Equals"" CM=""aUser.aLastName"" UICOMPAREVALUE="""" TYPE=""System.String"" COMPAREVALUE="""" /> 
  </WHEREITEMGROUP> 
";

                    // Stored under "CompanyNotAssigned".
                    dbi.ListCriteria.Add("CompanyNotAssigned", wocNAaCriteria3Fragment);

                    // Same fetch pattern, with cap and null third argument.
                    WorkorderServiceScheduledUserList WOSUL3 = WorkorderServiceScheduledUserList.Get(wocNAaCriteria3, DASHBOARDMAXLISTITEMS, null);
                    if (WOSUL3.Count > 0)
                    {
                        // Capped to three rows; the "more" entry follows only at exactly three.
                        int limit = Max(WOSUL3.Count);
                        for (int i = 0; i < limit; i++)
                            dbi.compNotAssignedList.Add(new DashBoardInfoItem(WOSUL3[i]));
                        if (WOSUL3.Count == DASHBOARDMAXLISTITEMS)
                            dbi.compNotAssignedList.Add(moreItem);
                    }
                }


                //***********

                //Company overdue
                if (AyaBizUtils.Right("Object.WorkorderService") > 1)
                {
                    // Company overdue query. It is the personal overdue filter without the
                    // scheduled-user group, so it covers scheduled items for all users: not
                    // completed, with a start date set and no later than the current working time.
                    string wocOverPastaCriteria4 =
                    @"<?xml version=""1.0"" encoding=""utf-16"" standalone=""yes""?> 
<GRIDCRITERIA> 
  <COLUMNITEM CM=""aWorkorderItemScheduledUser.aStartDate"" UI=""LT_WorkorderItemScheduledUser_Label_StartDate"" PIN=""0"" WIDTH=""210"" SORT=""ASC"" /> 
  <COLUMNITEM CM=""aUser.aLastName"" UI=""LT_WorkorderItemScheduledUser_Label_UserID"" PIN=""0"" WIDTH=""242"" /> 
  <COLUMNITEM CM=""aWorkorderService.aServiceNumber"" UI=""LT_O_Workorder"" PIN=""0"" WIDTH=""100"" /> 
  <COLUMNITEM CM=""aPriority.aName"" UI=""LT_WorkorderItem_Label_PriorityID"" PIN=""0"" WIDTH=""148"" /> 
  <COLUMNITEM CM=""aDispatchZone.aName"" UI=""LT_O_DispatchZone"" PIN=""0"" WIDTH=""120"" /> 
  <COLUMNITEM CM=""aWorkorder.aServiceCompleted"" UI=""LT_Workorder_Label_ServiceCompleted"" PIN=""0"" WIDTH=""143"" /> 
  <COLUMNITEM CM=""aUnit.aSerial"" UI=""LT_Unit_Label_Serial"" PIN=""0"" WIDTH=""120"" /> 
  <COLUMNITEM CM=""aWorkorder.aOnsite"" UI=""LT_Workorder_Label_Onsite"" PIN=""0"" WIDTH=""80"" /> 
  <COLUMNITEM CM=""aWorkorderItemStatus.aName"" UI=""LT_WorkorderItem_Label_WorkorderStatusID"" PIN=""0"" WIDTH=""158"" /> 
  <COLUMNITEM CM=""aWorkorderService.aServiceDate"" UI=""LT_WorkorderService_Label_ServiceDate"" PIN=""0"" WIDTH=""112"" /> 
  <COLUMNITEM CM=""aClient.aName"" UI=""LT_O_Client"" PIN=""0"" WIDTH=""76"" /> 
  <COLUMNITEM CM=""aWorkorderItemScheduledUser.aStopDate"" UI=""LT_WorkorderItemScheduledUser_Label_StopDate"" PIN=""0"" WIDTH=""136"" /> 
  <COLUMNITEM CM=""aWorkorderItem.aSummary"" UI=""LT_WorkorderItem_Label_Summary"" PIN=""0"" WIDTH=""121"" /> 
  <COLUMNITEM CM=""aWorkorder.aClosed"" UI=""LT_Workorder_Label_Closed"" PIN=""0"" WIDTH=""82"" /> 
  <COLUMNITEM CM=""aUnitModel.aName"" UI=""LT_O_UnitModel"" PIN=""0"" WIDTH=""101"" /> 
  <COLUMNITEM CM=""aRate.aName"" UI=""LT_WorkorderItemScheduledUser_Label_ServiceRateID"" PIN=""0"" WIDTH=""124"" /> 
  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""And"" UI=""LT_Workorder_Label_ServiceCompleted""> 
    <WHEREITEM COMPAREOPERATOR=""Equals"" CM=""aWorkorder.aServiceCompleted"" UI=""LT_Workorder_Label_ServiceCompleted"" TYPE=""System.Boolean"" UICOMPAREVALUE="""" COMPAREVALUE=""False"" /> 
  </WHEREITEMGROUP> 
  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""And"" UI=""LT_WorkorderItemScheduledUser_Label_StartDate""> 
    <WHEREITEM COMPAREOPERATOR=""NotEquals"" CM=""aWorkorderItemScheduledUser.aStartDate"" UI=""LT_WorkorderItemScheduledUser_Label_StartDate"" TYPE=""System.Object"" UICOMPAREVALUE="""" COMPAREVALUE="""" /> 
    <WHEREITEM COMPAREOPERATOR=""LessThanOrEqualTo"" CM=""aWorkorderItemScheduledUser.aStartDate"" UI=""LT_WorkorderItemScheduledUser_Label_StartDate"" TYPE=""System.Object"" UICOMPAREVALUE="""" COMPAREVALUE=""" +
    DBUtil.CurrentWorkingDateTime.ToString() + @""" /> 
  </WHEREITEMGROUP> 
</GRIDCRITERIA> ";


                    // Where-group copy of wocOverPastaCriteria4, kept in step with it.
                    string wocOverPastaCriteria4Fragment =
            @"  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""And"" UI=""LT_Workorder_Label_ServiceCompleted""> 
    <WHEREITEM COMPAREOPERATOR=""Equals"" CM=""aWorkorder.aServiceCompleted"" UI=""LT_Workorder_Label_ServiceCompleted"" TYPE=""System.Boolean"" UICOMPAREVALUE="""" COMPAREVALUE=""False"" /> 
  </WHEREITEMGROUP> 
  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""And"" UI=""LT_WorkorderItemScheduledUser_Label_StartDate""> 
    <WHEREITEM COMPAREOPERATOR=""NotEquals"" CM=""aWorkorderItemScheduledUser.aStartDate"" UI=""LT_WorkorderItemScheduledUser_Label_StartDate"" TYPE=""System.Object"" UICOMPAREVALUE="""" COMPAREVALUE="""" /> 
    <WHEREITEM COMPAREOPERATOR=""LessThanOrEqualTo"" CM=""aWorkorderItemScheduledUser.aStartDate"" UI=""LT_WorkorderItemScheduledUser_Label_StartDate"" TYPE=""System.Object"" UICOMPAREVALUE="""" COMPAREVALUE=""" +
                    DBUtil.CurrentWorkingDateTime.ToString() + @""" /> 
  </WHEREITEMGROUP> 
";

                    // Stored under "CompanyOverdue" before the fetch.
                    dbi.ListCriteria.Add("CompanyOverdue", wocOverPastaCriteria4Fragment);
                    WorkorderServiceScheduledUserList WOSUL4 = WorkorderServiceScheduledUserList.Get(wocOverPastaCriteria4, DASHBOARDMAXLISTITEMS, null);
                    if (WOSUL4.Count > 0)
                    {
                        // Capped to three rows; the "more" entry follows only at exactly three.
                        int limit = Max(WOSUL4.Count);
                        for (int i = 0; i < limit; i++)
                            dbi.compOverdueList.Add(new DashBoardInfoItem(WOSUL4[i]));
                        if (WOSUL4.Count == DASHBOARDMAXLISTITEMS)
                            dbi.compOverdueList.Add(moreItem);
                    }
                }

                //***********

                //Company scheduled upcoming
                if (AyaBizUtils.Right("Object.WorkorderService") > 1)
                {
                    // Company upcoming query: not completed, and start date strictly after the
                    // current working time. It has no user group and sorts ascending by start
                    // date.
                    string wocScheduledCriteria5 =
                    @"<?xml version=""1.0"" encoding=""utf-16"" standalone=""yes""?> 
<GRIDCRITERIA> 
  <COLUMNITEM CM=""aWorkorderItemScheduledUser.aStartDate"" UI=""LT_WorkorderItemScheduledUser_Label_StartDate"" PIN=""0"" WIDTH=""210"" SORT=""ASC"" /> 
  <COLUMNITEM CM=""aUser.aLastName"" UI=""LT_WorkorderItemScheduledUser_Label_UserID"" PIN=""0"" WIDTH=""242"" /> 
  <COLUMNITEM CM=""aWorkorderService.aServiceNumber"" UI=""LT_O_Workorder"" PIN=""0"" WIDTH=""100"" /> 
  <COLUMNITEM CM=""aPriority.aName"" UI=""LT_WorkorderItem_Label_PriorityID"" PIN=""0"" WIDTH=""148"" /> 
  <COLUMNITEM CM=""aDispatchZone.aName"" UI=""LT_O_DispatchZone"" PIN=""0"" WIDTH=""120"" /> 
  <COLUMNITEM CM=""aWorkorder.aServiceCompleted"" UI=""LT_Workorder_Label_ServiceCompleted"" PIN=""0"" WIDTH=""143"" /> 
  <COLUMNITEM CM=""aUnit.aSerial"" UI=""LT_Unit_Label_Serial"" PIN=""0"" WIDTH=""120"" /> 
  <COLUMNITEM CM=""aWorkorder.aOnsite"" UI=""LT_Workorder_Label_Onsite"" PIN=""0"" WIDTH=""80"" /> 
  <COLUMNITEM CM=""aWorkorderItemStatus.aName"" UI=""LT_WorkorderItem_Label_WorkorderStatusID"" PIN=""0"" WIDTH=""158"" /> 
  <COLUMNITEM CM=""aWorkorderService.aServiceDate"" UI=""LT_WorkorderService_Label_ServiceDate"" PIN=""0"" WIDTH=""112"" /> 
  <COLUMNITEM CM=""aClient.aName"" UI=""LT_O_Client"" PIN=""0"" WIDTH=""76"" /> 
  <COLUMNITEM CM=""aWorkorderItemScheduledUser.aStopDate"" UI=""LT_WorkorderItemScheduledUser_Label_StopDate"" PIN=""0"" WIDTH=""136"" /> 
  <COLUMNITEM CM=""aWorkorderItem.aSummary"" UI=""LT_WorkorderItem_Label_Summary"" PIN=""0"" WIDTH=""121"" /> 
  <COLUMNITEM CM=""aWorkorder.aClosed"" UI=""LT_Workorder_Label_Closed"" PIN=""0"" WIDTH=""82"" /> 
  <COLUMNITEM CM=""aUnitModel.aName"" UI=""LT_O_UnitModel"" PIN=""0"" WIDTH=""101"" /> 
  <COLUMNITEM CM=""aRate.aName"" UI=""LT_WorkorderItemScheduledUser_Label_ServiceRateID"" PIN=""0"" WIDTH=""124"" /> 
  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""And"" UI=""LT_Workorder_Label_ServiceCompleted""> 
    <WHEREITEM COMPAREOPERATOR=""Equals"" CM=""aWorkorder.aServiceCompleted"" UI=""LT_Workorder_Label_ServiceCompleted"" TYPE=""System.Boolean"" UICOMPAREVALUE="""" COMPAREVALUE=""False"" /> 
  </WHEREITEMGROUP> 
  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""And"" UI=""LT_WorkorderItemScheduledUser_Label_StartDate""> 
    <WHEREITEM COMPAREOPERATOR=""GreaterThan"" CM=""aWorkorderItemScheduledUser.aStartDate"" UI=""LT_WorkorderItemScheduledUser_Label_StartDate"" TYPE=""System.Object"" UICOMPAREVALUE="""" COMPAREVALUE=""" +
                DBUtil.CurrentWorkingDateTime.ToString() + @""" /> 
  </WHEREITEMGROUP> 
</GRIDCRITERIA> ";


                    // Where-group copy of wocScheduledCriteria5, kept in step with it.
                    string wocScheduledCriteria5Fragment =
                    @"  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""And"" UI=""LT_Workorder_Label_ServiceCompleted""> 
    <WHEREITEM COMPAREOPERATOR=""Equals"" CM=""aWorkorder.aServiceCompleted"" UI=""LT_Workorder_Label_ServiceCompleted"" TYPE=""System.Boolean"" UICOMPAREVALUE="""" COMPAREVALUE=""False"" /> 
  </WHEREITEMGROUP> 
  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""And"" UI=""LT_WorkorderItemScheduledUser_Label_StartDate""> 
    <WHEREITEM COMPAREOPERATOR=""GreaterThan"" CM=""aWorkorderItemScheduledUser.aStartDate"" UI=""LT_WorkorderItemScheduledUser_Label_StartDate"" TYPE=""System.Object"" UICOMPAREVALUE="""" COMPAREVALUE=""" +
                    DBUtil.CurrentWorkingDateTime.ToString() + @""" /> 
  </WHEREITEMGROUP> 
";

                    // Stored under "CompanyNext".
                    dbi.ListCriteria.Add("CompanyNext", wocScheduledCriteria5Fragment);

                    WorkorderServiceScheduledUserList WOSUL5 = WorkorderServiceScheduledUserList.Get(wocScheduledCriteria5, DASHBOARDMAXLISTITEMS, null);
                    if (WOSUL5.Count > 0)
                    {
                        // Capped to three rows; the "more" entry follows only at exactly three.
                        int limit = Max(WOSUL5.Count);
                        for (int i = 0; i < limit; i++)
                            dbi.compScheduledList.Add(new DashBoardInfoItem(WOSUL5[i]));
                        if (WOSUL5.Count == DASHBOARDMAXLISTITEMS)
                            dbi.compScheduledList.Add(moreItem);
                    }
                }
                // Company summary, fetched with false. It runs whenever Lite is false, with no
                // rights check, and adds the same five labelled lines in the same order as the
                // personal summary.
                DashboardServiceRateBalanceFetcher DCsrlf = DashboardServiceRateBalanceFetcher.GetItem(User.CurrentThreadUserID, false);
                dbi.compServiceRateSummaryList.Add(new DashBoardInfoItem(LocalizedTextTable.GetLocalizedTextDirect("UI.Label.DateRange.Today") + " = " + DCsrlf.Today.ToString()));
                dbi.compServiceRateSummaryList.Add(new DashBoardInfoItem(LocalizedTextTable.GetLocalizedTextDirect("UI.Label.DateRange.Yesterday") + " = " + DCsrlf.Yesterday.ToString()));
                dbi.compServiceRateSummaryList.Add(new DashBoardInfoItem(LocalizedTextTable.GetLocalizedTextDirect("UI.Label.DateRange.ThisWeek") + " = " + DCsrlf.ThisWeek.ToString()));
                dbi.compServiceRateSummaryList.Add(new DashBoardInfoItem(LocalizedTextTable.GetLocalizedTextDirect("UI.Label.DateRange.ThisMonth") + " = " + DCsrlf.ThisMonth.ToString()));
                dbi.compServiceRateSummaryList.Add(new DashBoardInfoItem(LocalizedTextTable.GetLocalizedTextDirect("UI.Label.DateRange.ThisYear") + " = " + DCsrlf.ThisYear.ToString()));

                //***********
                //Company service requests
                if (AyaBizUtils.Right("Object.ClientServiceRequest") > 1)
                {
                    // Open service request query: status equal to the integer 0, sorted ascending
                    // by creation time. It is gated on the ClientServiceRequest right rather than
                    // the WorkorderService right.
                    string wocOpenRequestsCriteria6 =
                    @"<?xml version=""1.0"" encoding=""utf-16"" standalone=""yes""?> 
<GRIDCRITERIA> 
  <COLUMNITEM CM=""aClientServiceRequest.aCreated"" UI=""LT_Common_Label_Created"" PIN=""0"" WIDTH=""226"" SORT=""ASC"" /> 
  <COLUMNITEM CM=""aClientServiceRequest.aStatus"" UI=""LT_ClientServiceRequest_Label_Status"" PIN=""0"" WIDTH=""153"" /> 
  <COLUMNITEM CM=""aClientServiceRequest.aPriority"" UI=""LT_ClientServiceRequest_Label_Priority"" PIN=""0"" WIDTH=""141"" /> 
  <COLUMNITEM CM=""aClientServiceRequest.aTitle"" UI=""LT_O_ClientServiceRequest"" PIN=""0"" WIDTH=""156"" /> 
  <COLUMNITEM CM=""aClient.aName"" UI=""LT_O_Client"" PIN=""0"" WIDTH=""98"" /> 
  <COLUMNITEM CM=""aWorkorderService.aServiceNumber"" UI=""LT_O_Workorder"" PIN=""0"" WIDTH=""100"" /> 
  <COLUMNITEM CM=""aClientServiceRequest.ACLIENTREF"" UI=""LT_ClientServiceRequest_Label_CustomerReferenceNumber"" PIN=""0"" WIDTH=""143"" /> 
  <COLUMNITEM CM=""aUser.aInitials"" UI=""LT_Common_Label_Creator"" PIN=""0"" WIDTH=""143"" /> 
  <COLUMNITEM CM=""aUnit.aSerial"" UI=""LT_Unit_Label_Serial"" PIN=""0"" WIDTH=""120"" /> 
  <COLUMNITEM CM=""aHeadOffice.aName"" UI=""LT_O_HeadOffice"" PIN=""0"" WIDTH=""107"" /> 
  <COLUMNITEM CM=""aRegion.aName"" UI=""LT_O_Region"" PIN=""0"" WIDTH=""83"" /> 
  <COLUMNITEM CM=""aClientServiceRequest.AREQUESTEDBY"" UI=""LT_ClientServiceRequest_Label_RequestedBy"" PIN=""0"" WIDTH=""122"" /> 
  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""And"" UI=""LT_ClientServiceRequest_Label_Status""> 
  <WHEREITEM COMPAREOPERATOR=""Equals"" CM=""aClientServiceRequest.aStatus"" UI=""LT_ClientServiceRequest_Label_Status"" TYPE=""System.Int32"" UICOMPAREVALUE="""" COMPAREVALUE=""0"" /> 
  </WHEREITEMGROUP> 
</GRIDCRITERIA> ";


                    // Where-group copy of wocOpenRequestsCriteria6, kept in step with it.
                    string wocOpenRequestsCriteria6Fragment =
                    @"  <WHEREITEMGROUP GROUPLOGICALOPERATOR=""And"" UI=""LT_ClientServiceRequest_Label_Status""> 
  <WHEREITEM COMPAREOPERATOR=""Equals"" CM=""aClientServiceRequest.aStatus"" UI=""LT_ClientServiceRequest_Label_Status"" TYPE=""System.Int32"" UICOMPAREVALUE="""" COMPAREVALUE=""0"" /> 
  </WHEREITEMGROUP> 
";

                    // Stored under "CompanyNewServiceRequests" before the fetch.
                    dbi.ListCriteria.Add("CompanyNewServiceRequests", wocOpenRequestsCriteria6Fragment);
                    // Same cap and null third argument as the other fetches, through the service
                    // request list class.
                    ClientClientServiceRequestList CSRL = ClientClientServiceRequestList.Get(wocOpenRequestsCriteria6, DASHBOARDMAXLISTITEMS, null);
                    if (CSRL.Count > 0)
                    {
                        // Capped to three rows; the "more" entry follows only at exactly three.
                        int limit = Max(CSRL.Count);
                        for (int i = 0; i < limit; i++)
                            dbi.compServiceRequestsList.Add(new DashBoardInfoItem(CSRL[i]));
                        if (CSRL.Count == DASHBOARDMAXLISTITEMS)
                            dbi.compServiceRequestsList.Add(moreItem);
                    }
                }
                #endregion aNewCompany_Begin
            }


            // Returns the snapshot even when every list is empty. That happens for an admin or
            // non-schedulable user running with Lite on, and leaves both panel flags false.
            return dbi;
        }
        #endregion
        // Number of list items to show, capped at the dashboard maximum
        private static int Max(int listCount)
        {
            // Example with the cap of 3: a count of 5 gives 3, a count of 2 gives 2, and a count
            // of 0 gives 0. Get's loops therefore never index past the fetched list or past the
            // cap.
            return listCount < DASHBOARDMAXLISTITEMS ? listCount : DASHBOARDMAXLISTITEMS;
        }
        #endregion Constructors

    }
}
