/*
 * Wraps one dashboard entry as a display string paired with a TypeAndID, so a caller can open the
 * referenced record. Plain text gets no target. The second constructor takes an explicit type and
 * id. The third builds both values from one of four list-info row types, mapping each to a fixed
 * RootObjectTypes value and a space-joined text.
 */
using System;

namespace GARRATO.GarroNex.BLL
{
    public class DashBoardInfoItem
    {


        //ID of thing its referring to in case a find is needed and type (required to open find maintenance screen)
        public TypeAndID id { get; set; }


        // the display / text value of dashboard item
        public string item { get; set; }




        //Constructors
        //Default
        public DashBoardInfoItem(string itemDescription)
        {
            // A Nothing type with an empty Guid marks a text-only item that has no record to open.
            id = new TypeAndID(RootObjectTypes.Nothing, System.Guid.Empty);
            item = itemDescription;
        }

        //Overload for specific id and string
        public DashBoardInfoItem(RootObjectTypes objectType, System.Guid objectId, string itemDescription)
        {
            id = new TypeAndID(objectType, objectId);
            item = itemDescription;
        }

        //overload for a list info thing which will construct itself
        public DashBoardInfoItem(object listInfoObject)
        {
            // The type checks run in order, and each returns after setting both properties. An
            // object of any other type, or null, matches no branch and leaves id and item null.
            if (listInfoObject is WorkorderServiceScheduledUserList.WorkorderServiceScheduledUserListInfo)
            {
                WorkorderServiceScheduledUserList.WorkorderServiceScheduledUserListInfo RI = (WorkorderServiceScheduledUserList.WorkorderServiceScheduledUserListInfo)listInfoObject;
                id = new TypeAndID(RootObjectTypes.WorkorderItemScheduledUser, RI.LT_WorkorderItemScheduledUser_Label_ID);
                // Carriage returns become spaces and line feeds are dropped, so the summary stays
                // on one line. For example, "Fix pump\r\nasap" becomes "Fix pump\n asap" and then
                // "Fix pump asap".
                item = RI.LT_WorkorderItemScheduledUser_Label_StartDate.ToString() +  " " + RI.LT_O_Workorder.Display + " " + RI.LT_O_Client.Display + " " + RI.LT_WorkorderItem_Label_Summary.Replace('\r', ' ').Replace("\n", "");
                return;
            }
            if (listInfoObject is MemoList.MemoListInfo)
            {
                MemoList.MemoListInfo RI = (MemoList.MemoListInfo)listInfoObject;
                id = new TypeAndID(RootObjectTypes.Memo, RI.ID);
                item = RI.LT_Memo_Label_Sent.ToString() + " " + RI.LT_Memo_Label_FromID.Display + " " + RI.LT_Memo_Label_Subject;
                return;
            }
            if (listInfoObject is DashboardReminderList.DashboardReminderListInfo)
            {
                DashboardReminderList.DashboardReminderListInfo RI = (DashboardReminderList.DashboardReminderListInfo)listInfoObject;
                // A reminder points at a ScheduleMarker through the row's SourceObjectID rather
                // than an ID of its own.
                id = new TypeAndID(RootObjectTypes.ScheduleMarker, RI.SourceObjectID);
                item = RI.StartDateTime.ToString() + " " + RI.Subject;
                return;
            }
            if (listInfoObject is ClientClientServiceRequestList.ClientClientServiceRequestListInfo)
            {
                ClientClientServiceRequestList.ClientClientServiceRequestListInfo RI = (ClientClientServiceRequestList.ClientClientServiceRequestListInfo)listInfoObject;
                id = new TypeAndID(RootObjectTypes.ClientServiceRequest, RI.ID);
                // The client and request columns are concatenated as objects, so their ToString
                // output is what appears in the text.
                item = RI.LT_Common_Label_Created.ToString() + " " + RI.LT_O_Client + " " + RI.LT_O_ClientServiceRequest + " " + RI.LT_ClientServiceRequest_Label_RequestedBy;
                return;
            }
        }
    }
}
