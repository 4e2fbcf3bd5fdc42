using System;
using GARRATO.Profile;
using GARRATO.Data;
using System.Data;
using CSLA;
using CSLA.Data;
using System.Collections;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// NotifyEvent 
	/// </summary>
	[Serializable()] 
	public partial class NotifyEvent:BusinessBase
	{
		#region Business Methods
		
		private RootObjectTypes _RootObjectType;
		private Guid _RootObjectID;
		private int _EventType;
		private Guid _AppliesToUserID;
		private SmartDate _EventDate;
		private Guid _GuidValue;
		private bool _Remove;
        private bool _RemoveIsBecauseDelivered;
        private Guid _NotifyEventID;
        private bool _RemoveIsBecauseUnSubscribed;
		private string _SavedMessage;

		#endregion
		#region Private Constructor
        private NotifyEvent(RootObjectTypes RootObjectType, Guid RootObjectID, int EventType, Guid AppliesToUserID, SmartDate EventDate, Guid GuidValue, string SavedMessage)
		{
			_RootObjectType= RootObjectType;
			_RootObjectID= RootObjectID;
			_EventType= EventType;
			_AppliesToUserID=AppliesToUserID;
			_EventDate=EventDate;
			_Remove=false;
			_GuidValue=GuidValue;
	        _RemoveIsBecauseDelivered=false;
	        _RemoveIsBecauseUnSubscribed=false;
			_SavedMessage=SavedMessage;
		}
        //Remove all events for a specified object or specific event type
        private NotifyEvent(Guid RootObjectID, int EventType)
		{
			_RootObjectID=RootObjectID;
			_Remove=true;
	        _RemoveIsBecauseDelivered=false;
			_EventType=EventType;
	        _RemoveIsBecauseUnSubscribed=false;
		}
		//Remove a specific event because it was delivered
		private NotifyEvent(Guid NotifyEventID)
		{
			_NotifyEventID=NotifyEventID;
			_Remove=true;
	        _RemoveIsBecauseDelivered=true;
	        _RemoveIsBecauseUnSubscribed=false;
		}
        //Remove a specific event because the user unsubscribed
        private NotifyEvent(RootObjectTypes RootObjectType, int EventType, Guid AppliesToUserID ,Guid GuidValue)
		{
			_RootObjectType= RootObjectType;
			_EventType= EventType;
			_AppliesToUserID=AppliesToUserID;
			_GuidValue=GuidValue;
			_Remove=true;
	        _RemoveIsBecauseDelivered=false;
	        _RemoveIsBecauseUnSubscribed=true;
		}
		#endregion
		#region Static Methods
        //Add or update the even for specified users
        public static void AddOrUpdateEvent(RootObjectTypes RootObjectType, Guid RootObjectID, int EventType, 
                                            Guid AppliesToUserID, SmartDate EventDate, Guid GuidValue)
        {
            CSLA.DataPortal.Update(new NotifyEvent(RootObjectType, RootObjectID, EventType, AppliesToUserID, 
                                                   EventDate, GuidValue,""));
        }
        //Add or update the event for everyone subscribed
        public static void AddOrUpdateEvent(RootObjectTypes RootObjectType, Guid RootObjectID, int EventType)
        {
			CSLA.DataPortal.Update(new NotifyEvent(RootObjectType, RootObjectID, EventType, Guid.Empty, new SmartDate(),Guid.Empty,""));
        }
		public static void AddOrUpdateEvent(RootObjectTypes RootObjectType, Guid RootObjectID, int EventType, Guid AppliesToUserID, string sMessage)
		{
			if(RootObjectType==RootObjectTypes.User && EventType==1)
			{
				if(!AyaBizUtils.PluginSubscriptionExists("QuickNotification"))
                {
                    throw new NotSupportedException("A license for QuickNotification plugin is required to use this method");
                }
			}
			CSLA.DataPortal.Update(new NotifyEvent(RootObjectType, RootObjectID, EventType, AppliesToUserID, new SmartDate(),Guid.Empty,sMessage));
		}

        //Insert or update a pending event that is not ready to be sent until
        //the event date for the event is reached.
        public static void AddOrUpdatePendingEvent(RootObjectTypes RootObjectType, Guid RootObjectID, int EventType,
                                            Guid AppliesToUserID, SmartDate EventDate, Guid GuidValue)
        {
            CSLA.DataPortal.Update(new NotifyEvent(RootObjectType, RootObjectID, EventType, AppliesToUserID,
                                                   EventDate, GuidValue,""));
        }
		#region Remove events
        public static void RemoveAllEventsForObject(Guid RootObjectID)
        {
			CSLA.DataPortal.Update(new NotifyEvent(RootObjectID,0));
        }
        //Remove a specific event type for an object
        public static void RemoveSpecificEventForObject(Guid RootObjectID, int EventType)
        {
			CSLA.DataPortal.Update(new NotifyEvent(RootObjectID,EventType));
        }
        //When a user unsubscribes, remove their events
        public static void RemoveSpecificEventForUser(RootObjectTypes RootObjectType, int EventType, Guid AppliesToUserID ,Guid GuidValue)
        {
			CSLA.DataPortal.Update(new NotifyEvent(RootObjectType, EventType, AppliesToUserID, GuidValue));
		}
		public static void RemoveDeliveredEvent(Guid NotifyEventID)
		{
			CSLA.DataPortal.Update(new NotifyEvent(NotifyEventID));
		}
		#endregion//remove events
		#endregion
		#region Private Methods
		private static bool InUserRegion(Guid userID, TypeAndID tid)
		{
			//If this person is in the default region we don't need to do more checking
			//this is the "safe" default behavior
			//IF you are using regions you must take care to assign all users to a region or assume the risk that
			//they will get info about all kinds of objects.
			Guid userRegionID=UserRegionIDFetcher.UserRegion(userID);
			if(userRegionID==Region.DefaultRegionID)
				return true;
		    
			//There are a couple of special cases/exceptions:
		    //You can assign work on another servicers
		    //You can order parts from another region and get notifications on delivery of that part
		    //You can request outside service items from another service and get notified of their delivery of that order
		    if (tid.RootObjectType==RootObjectTypes.WorkorderItemScheduledUser)
		        return true;
		    if (tid.RootObjectType==RootObjectTypes.WorkorderItemOutsideService)
		        return true;
		    if (tid.RootObjectType==RootObjectTypes.WorkorderItemPartRequest)
		        return true;
		    
			if(AyaBizUtils.InYourRegion(userRegionID,ObjectRegionIDFetcher.ObjectRegion(tid)))
				return true;
		    
			return false;
		}
		#endregion

		/// <summary>
		/// Insert or Update NotifyEvent data into the db
		/// </summary>
		protected override void DataPortal_Update()
		{
			if(_Remove)
			{
                if(_RemoveIsBecauseDelivered)
                {
                    //Litmus test: was it removed because it was delivered?
						DBCommandWrapper DBC=DBUtil.GetCommandFromSQL("DELETE FROM aNotifyEvent WHERE aID=@ID");
						DBC.AddInParameter("@ID",DbType.Guid,_NotifyEventID);
						DBUtil.DB.ExecuteNonQuery(DBC);
                }
                else
                {
                    //Litmus test:
                    //Was it removed because the user unsubscribed?
                    if(_RemoveIsBecauseUnSubscribed)
                    {
                        //Unsubscribe so remove the events in question
						DBCommandWrapper DBC=null;
						DBC=DBUtil.GetCommandFromSQL("DELETE FROM aNotifyEvent WHERE aRootObjectType=@RootObjectType AND aEventType=@EventType AND AAPPLIESTOUSERID=@AppliesToUserID " + (_GuidValue==Guid.Empty ? "" : "AND (aGuidValue = @GuidValue)"));
						DBC.AddInParameter("@RootObjectType",DbType.Int16,(int)_RootObjectType);
						DBC.AddInParameter("@EventType",DbType.Int16,_EventType);
						DBC.AddInParameter("@AppliesToUserID",DbType.Guid,_AppliesToUserID);
						if(_GuidValue!=Guid.Empty)
							DBC.AddInParameter("@GuidValue",DbType.Guid,_GuidValue);
						DBUtil.DB.ExecuteNonQuery(DBC);
                    }
                    else
                    {
                        //Remove events for the object
						DBCommandWrapper DBC=null;
                        //Figure out if we remove all events for this object or just a specific event type
                        if(_EventType==0)
                        {
							DBC=DBUtil.GetCommandFromSQL("DELETE FROM aNotifyEvent WHERE aRootObjectID=@RootObjectID ");
                            //Also remove any pop-ups:
							DBCommandWrapper DBC2=DBUtil.GetCommandFromSQL("DELETE FROM aNotifyPopUp WHERE aRootObjectID=@RootObjectID ");
							DBC2.AddInParameter("@RootObjectID",DbType.Guid,_RootObjectID);
							DBUtil.DB.ExecuteNonQuery(DBC2);
                        }
                        else//specific event type
                        {
							DBC=DBUtil.GetCommandFromSQL("DELETE FROM aNotifyEvent WHERE (aRootObjectID=@RootObjectID) AND (aEventType = @EventType)");
							DBC.AddInParameter("@EventType",DbType.Int16,_EventType);
                        }
						DBC.AddInParameter("@RootObjectID",DbType.Guid,_RootObjectID);
						DBUtil.DB.ExecuteNonQuery(DBC);
                    }
                }
			}
			else //Normal Add/update
			{
				//First, check to see if this is a popup event, if it is, don't perform 
				//the deletion because it is an aggregate event.
				//For a regular event, just delete to avoid multiple notification of the same event
                DBCommandWrapper DeleteCmd=null;
                bool bPopUpEvent=_RootObjectType==RootObjectTypes.User && _EventType==1;
                if(_AppliesToUserID!=Guid.Empty)
                {
					DeleteCmd=DBUtil.GetCommandFromSQL("DELETE FROM aNotifyEvent WHERE aRootObjectType=@RootObjectType AND aRootObjectID=@RootObjectID AND aEventType=@EventType AND AAPPLIESTOUSERID=@AppliesToUserID");
					DeleteCmd.AddInParameter("@RootObjectType",DbType.Int16,(int)_RootObjectType);
					DeleteCmd.AddInParameter("@RootObjectID",DbType.Guid,_RootObjectID);
					DeleteCmd.AddInParameter("@EventType",DbType.Int16,_EventType);
					DeleteCmd.AddInParameter("@AppliesToUserID",DbType.Guid,_AppliesToUserID);
                }
                else
                {
					DeleteCmd=DBUtil.GetCommandFromSQL("DELETE FROM aNotifyEvent WHERE aRootObjectType=@RootObjectType AND aRootObjectID=@RootObjectID AND aEventType=@EventType" );
					DeleteCmd.AddInParameter("@RootObjectType",DbType.Int16,(int)_RootObjectType);
					DeleteCmd.AddInParameter("@RootObjectID",DbType.Guid,_RootObjectID);
					DeleteCmd.AddInParameter("@EventType",DbType.Int16,_EventType);	
                }
				if(!bPopUpEvent)
					DBUtil.DB.ExecuteNonQuery(DeleteCmd);

				//Event Of Interest
				//Exit if nobody on the system is interested in this event

				if(!NotifyEventOfInterestFetcher.IsEventInteresting(_RootObjectType,_EventType, _GuidValue))
					return;

				//Get a safe datareader to process who is subscribed AND also see if they should even get this event element
				//That is, are they in the right region to see this object or are they anRG or something where they shouldn't
				//see this object AND this type of event.
				//This will not be a performance problem as long as most customers are not using regions

				if(_AppliesToUserID!=Guid.Empty)
				{
					//This event applies only to one user so check to see if they want this event
					DBCommandWrapper DBC=DBUtil.DB.GetSqlStringCommandWrapper("SELECT aID FROM aNotifySubscription WHERE (aRootObjectType = @RootObjectType) AND (aEventType = @EventType) AND (aUserID=@AppliesToUserID) " + (_GuidValue==Guid.Empty ? "" : "AND (aGuidValue = @GuidValue)"));
					if(_GuidValue!=Guid.Empty)
						DBC.AddInParameter("@GuidValue",DbType.Guid,_GuidValue);
					DBC.AddInParameter("@RootObjectType",DbType.Int16,(int)_RootObjectType);
					DBC.AddInParameter("@EventType",DbType.Int16,_EventType);
					DBC.AddInParameter("@AppliesToUserID",DbType.Guid,_AppliesToUserID);
					if(DBUtil.ToGuid(DBUtil.DB.ExecuteScalar(DBC))==Guid.Empty)
						return;//The user doesn't subscribe to this event so exit
				}
				if(_AppliesToUserID==Guid.Empty)
				{
					DBCommandWrapper DBC=DBUtil.DB.GetSqlStringCommandWrapper("SELECT aUserID FROM aNotifySubscription WHERE (aRootObjectType = @RootObjectType) AND (aEventType = @EventType) " + (_GuidValue==Guid.Empty ? "" : "AND (aGuidValue = @GuidValue)"));
					DBC.AddInParameter("@RootObjectType",DbType.Int16,(int)_RootObjectType);
					DBC.AddInParameter("@EventType",DbType.Int16,_EventType);
					if(_GuidValue!=Guid.Empty)
						DBC.AddInParameter("@GuidValue",DbType.Guid,_GuidValue);
					SafeDataReader DR=new SafeDataReader(DBUtil.DB.ExecuteReader(DBC));
					//Because we're filtering out region specific events we have to set up an arraylist to cache the ids
					ArrayList SubscriberList=new ArrayList();
					while(DR.Read())
					{
						SubscriberList.Add(DR.GetGuid("aUserID"));
					}
					DR.Close();
					//Now go through the list and add the event elements
					foreach(Guid Item in SubscriberList)
					{
						if(InUserRegion(Item,new TypeAndID(_RootObjectType,_RootObjectID)))
						{
							DBCommandWrapper DBC2=DBUtil.GetCommandFromSQL("INSERT INTO aNotifyEvent (aID, aRootObjectType, aRootObjectID, aEventType,aGuidValue, AAPPLIESTOUSERID, aEventDate, ACREATED) VALUES (@ID,@RootObjectType,@RootObjectID,@EventType,@GuidValue,@AppliesToUserID,@EventDate, @CREATED)");
							DBC2.AddInParameter("@ID",DbType.Guid,Guid.NewGuid());
							DBC2.AddInParameter("@RootObjectID",DbType.Guid,_RootObjectID);
							DBC2.AddInParameter("@GuidValue",DbType.Guid,_GuidValue);
							DBC2.AddInParameter("@RootObjectType",DbType.Int16,(int)_RootObjectType);
							DBC2.AddInParameter("@EventType",DbType.Int16,_EventType);
							DBC2.AddInParameter("@AppliesToUserID",DbType.Guid,Item);
							DBC2.AddInParameter("@EventDate",DbType.DateTime,DBUtil.ToUTC(_EventDate).DBValue);
							DBC2.AddInParameter("@CREATED",DbType.DateTime,DBUtil.ToUTC(DBUtil.CurrentWorkingDateTime));
							DBUtil.DB.ExecuteNonQuery(DBC2);
						}
					}
				}
                else if(!bPopUpEvent)
                {
                    if(InUserRegion(_AppliesToUserID,new TypeAndID(_RootObjectType,_RootObjectID)))
                    {
						DBCommandWrapper DBC=DBUtil.GetCommandFromSQL("INSERT INTO aNotifyEvent (aID, aRootObjectType, aRootObjectID, aEventType,aGuidValue, AAPPLIESTOUSERID, aEventDate, ACREATED) VALUES (@ID,@RootObjectType,@RootObjectID,@EventType,@GuidValue,@AppliesToUserID,@EventDate, @CREATED)");
						DBC.AddInParameter("@ID",DbType.Guid,Guid.NewGuid());
						DBC.AddInParameter("@RootObjectID",DbType.Guid,_RootObjectID);
						DBC.AddInParameter("@GuidValue",DbType.Guid,_GuidValue);
						DBC.AddInParameter("@RootObjectType",DbType.Int16,(int)_RootObjectType);
						DBC.AddInParameter("@EventType",DbType.Int16,_EventType);
						DBC.AddInParameter("@AppliesToUserID",DbType.Guid,_AppliesToUserID);
						DBC.AddInParameter("@EventDate",DbType.DateTime,DBUtil.ToUTC(_EventDate).DBValue);
						DBC.AddInParameter("@CREATED",DbType.DateTime,DBUtil.ToUTC(DBUtil.CurrentWorkingDateTime));
						DBUtil.DB.ExecuteNonQuery(DBC);
                    }
                }
                else//pop up event
				{
					DBCommandWrapper DBC=DBUtil.GetCommandFromSQL("INSERT INTO aNotifyEvent (aID, aRootObjectType, aRootObjectID, aEventType,aGuidValue, AAPPLIESTOUSERID, aEventDate, ASAVEDMESSAGE, ACREATED) VALUES (@ID,@RootObjectType,@RootObjectID,@EventType,@GuidValue,@AppliesToUserID,@EventDate,@SAVEDMESSAGE, @CREATED)");
					DBC.AddInParameter("@ID",DbType.Guid,Guid.NewGuid());
					DBC.AddInParameter("@RootObjectID",DbType.Guid,_RootObjectID);
					DBC.AddInParameter("@GuidValue",DbType.Guid,_GuidValue);
					DBC.AddInParameter("@RootObjectType",DbType.Int16,(int)_RootObjectType);
					DBC.AddInParameter("@EventType",DbType.Int16,_EventType);
					DBC.AddInParameter("@AppliesToUserID",DbType.Guid,_AppliesToUserID);
					DBC.AddInParameter("@EventDate",DbType.DateTime,DBUtil.ToUTC(_EventDate).DBValue);
					DBC.AddInParameter("@SAVEDMESSAGE",DbType.String,_SavedMessage);
					DBC.AddInParameter("@CREATED",DbType.DateTime,DBUtil.ToUTC(DBUtil.CurrentWorkingDateTime));
					DBUtil.DB.ExecuteNonQuery(DBC);
                }
			}
		}
	}
}
