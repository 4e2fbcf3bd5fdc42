using System;
using CSLA;
using System.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Helper functions for notification event UI
    /// </summary>
    [Serializable()]
    public class NotifyEventUIHelper
    {
        #region Display Events from Subscriber Object
        /// <summary>
        /// This is, at this time, the master list of Message events that can occure in the system.
        /// If a new message event needs to be added, it is here, the switch ui label in server gets an updated lable
        /// and the UI client validates that the text key has a bound usage to display the events in the UI
        /// NOTE ON this routine as currently written:
        /// It presumes a 0 event type for a general event with no EventType subscription bitmask
        /// THIS IS SORTA DICEY because if a 0 value event type is added to a "generic" message in the future this
        /// will break and show it with that.  Safe options:
        /// 1) do not change or add to these events
        /// 2) modify this routine with the special handling for an event
        /// if(o.RootObject = 23 && o.EventType=0)
        /// 
        /// </summary>
        /// <param name="ns"></param>
        /// <returns></returns> 
        public static DataTable GetEventsTable(NotifySubscriber ns)
        {
            //Relations between text key values and database values are done here
            //the UI needs to know helper text e.g. "Select notification events to be set" no checkbox
            DataTable dt = new DataTable();
            //Add columns: ID,Selected,EventType,LocalizedTextKey "string",String
            dt.Columns.Add("ID", typeof(Guid));
            dt.Columns.Add("Selected", typeof(bool));
            dt.Columns.Add("RootObjectType", typeof(RootObjectTypes));
            dt.Columns.Add("EventType", typeof(Int32));
            dt.Columns.Add("LTKEY", typeof(string));

            dt.Rows.Add(AddRow(RootObjectTypes.Memo, 1));

            dt.Rows.Add(AddRow(RootObjectTypes.ScheduleMarker, 1));
            dt.Rows.Add(AddRow(RootObjectTypes.ScheduleMarker, 0x100));

            dt.Rows.Add(AddRow(RootObjectTypes.WorkorderItemScheduledUser, 1));
            dt.Rows.Add(AddRow(RootObjectTypes.WorkorderItemScheduledUser, 0x100));

            dt.Rows.Add(AddRow(RootObjectTypes.Workorder, 1));
            dt.Rows.Add(AddRow(RootObjectTypes.Workorder, 2));
            dt.Rows.Add(AddRow(RootObjectTypes.Workorder, 3));

            dt.Rows.Add(AddRow(RootObjectTypes.WorkorderItemOutsideService, 1));
            dt.Rows.Add(AddRow(RootObjectTypes.WorkorderItemOutsideService, 2));

            dt.Rows.Add(AddRow(RootObjectTypes.WorkorderItemPartRequest, 1));

            dt.Rows.Add(AddRow(RootObjectTypes.Client, 0x100));

            dt.Rows.Add(AddRow(RootObjectTypes.ClientServiceRequest, 1));

            dt.Rows.Add(AddRow(RootObjectTypes.ServiceBank, 3));
            dt.Rows.Add(AddRow(RootObjectTypes.ServiceBank, 2));
            dt.Rows.Add(AddRow(RootObjectTypes.ServiceBank, 1));

            //USERS quicknote
            if (AyaBizUtils.PluginSubscriptionExists("QuickNotification"))
            {
                dt.Rows.Add(AddRow(RootObjectTypes.User, 1));
            }


            foreach (DataRow dr in dt.Rows)
            {
                //Don't set for workorder status itself, it's off by itself for UI
                if ((RootObjectTypes)dr["RootObjectType"] != RootObjectTypes.Workorder || (int)dr["EventType"] != 1)
                    if (ns.Subscriptions.Contains((RootObjectTypes)dr["RootObjectType"], (int)dr["EventType"]))
                        dr["Selected"] = true;

            }

            return dt;
        }

        private static object[] AddRow(RootObjectTypes RootObject, int EventType)
        {

            return new object[] { Guid.NewGuid(), false, RootObject, EventType, GetEventLocalizedTextKey(RootObject, EventType) };
        }

        internal static string GetEventLocalizedTextKey(RootObjectTypes RootObject, int EventType)
        {
            //Lookup text key for this o/e type
            switch (RootObject)
            {
                case RootObjectTypes.Memo:
                    switch (EventType)
                    {
                        case 1:
                            return "Memo.Label.Event.Created";
                    }
                    break;

                case RootObjectTypes.ScheduleMarker:
                    switch (EventType)
                    {
                        case 1:
                            return "ScheduleMarker.Label.Event.Created";
                        case 0x100:
                            return "ScheduleMarker.Label.Event.PendingAlert";
                    }
                    break;

                case RootObjectTypes.WorkorderItemScheduledUser:
                    switch (EventType)
                    {
                        case 1:
                            return "WorkorderItemScheduledUser.Label.Event.CreatedUpdated";
                        case 0x100:
                            return "WorkorderItemScheduledUser.Label.Event.PendingAlert";
                    }
                    break;

                case RootObjectTypes.User:
                    switch (EventType)
                    {
                        case 1:
                            return "User.Label.Event.QuickNotification";
                    }
                    break;
                case RootObjectTypes.Workorder:
                    switch (EventType)
                    {
                        case 1:
                            return "Workorder.Label.Event.Status";
                        case 2:
                            return "Workorder.Label.Event.CloseByDatePassed";
                        case 3:
                            return "Workorder.Label.Event.QuoteUpdated";
                    }
                    break;

                case RootObjectTypes.WorkorderItemOutsideService:
                    switch (EventType)
                    {
                        case 1:
                            return "WorkorderItemOutsideService.Label.Event.UnitBackFromService";
                        case 2:
                            return "WorkorderItemOutsideService.Label.Event.UnitNotBackFromServiceByETA";
                    }
                    break;

                case RootObjectTypes.WorkorderItemPartRequest:
                    switch (EventType)
                    {
                        case 1:
                            return "WorkorderItemPartRequest.Label.Event.PartsReceived";
                    }
                    break;
                case RootObjectTypes.Client:
                    switch ((EventType))
                    {
                        case 0x100:
                            return "Client.Label.Event.ContractExpire";
                    }
                    break;

                case RootObjectTypes.ClientServiceRequest:
                    switch ((EventType))
                    {
                        case 1:
                            return "ClientServiceRequest.Label.Event.Created";
                    }
                    break;

                case RootObjectTypes.ServiceBank:
                    switch ((EventType))
                    {

                        case 3:
                            return "ServiceBank.Label.Event.CurrencyBalanceZero";
                        case 2:
                            return "ServiceBank.Label.Event.HoursBalanceZero";
                        case 1:
                            return "ServiceBank.Label.Event.IncidentsBalanceZero";
                    }
                    break;

                case RootObjectTypes.Nothing:
                    return "SMTP";
            }
            return "NotifyEventUIHelper.GetEventLocalizedTextKey() missing event for " + RootObject.ToString() + " Event:" + EventType.ToString();
        }


        #endregion

        #region Notification Message Functions
        /// <summary>
        /// Routine to get notification message
        /// NOTE:  this must be also updated when new message formats added!
        /// </summary>
        /// <param name="d"></param>
        /// <returns></returns>
        internal static NotifyMessage GetNotificationMessage(NotifyMessageRequestData d)
        {

            switch (d.RootObject)
            {
                case RootObjectTypes.Memo:
                    return Memo.GetNotificationMessage(d);
                case RootObjectTypes.ScheduleMarker:
                    return ScheduleMarker.GetNotificationMessage(d);
                case RootObjectTypes.WorkorderItemScheduledUser:
                    return WorkorderItemScheduledUser.GetNotificationMessage(d);
                case RootObjectTypes.Workorder:
                    return Workorder.GetNotificationMessage(d);
                case RootObjectTypes.WorkorderItemOutsideService:
                    return WorkorderItemOutsideService.GetNotificationMessage(d);
                case RootObjectTypes.WorkorderItemPartRequest:
                    return WorkorderItemPartRequest.GetNotificationMessage(d);
                case RootObjectTypes.Client:
                    return Client.GetNotificationMessage(d);
                case RootObjectTypes.ClientServiceRequest:
                    return ClientServiceRequest.GetNotificationMessage(d);
                case RootObjectTypes.ServiceBank:
                    return ServiceBank.GetNotificationMessage(d);
                case RootObjectTypes.User:
                    return User.GetNotificationMessage(d);

                default:
                    return new NotifyMessage("", "Error: Unable to retrieve notification message");
            }
        }




        #endregion

    }


}
