using System;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.Data;


namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Summary description for WorkorderItemScheduledUser
    /// </summary>
    [Serializable()] 
    public class WorkorderItemScheduledUser : BusinessBase
    {
        //object members
            private bool bReadOnly;
            //Properties
            private System.Guid mID;
            //Fields
            private SmartDate mCreated;
            private SmartDate mModified;
            private System.Guid mCreator;
            private System.Guid mModifier;
            private decimal mEstimatedQuantity;
            private System.Guid mWorkorderItemID;
            private System.Guid mUserID;
            private SmartDate mStartDate;
            private SmartDate mStopDate;
            private System.Guid mServiceRateID;
            private bool mNotificationAffectingChangesMade;

        private WorkorderItemScheduledUser()
        {
            bReadOnly=false;
            //this is a child object
            MarkAsChild();
            mID = System.Guid.NewGuid();
            mStartDate = new SmartDate();
            mStopDate = new SmartDate();
            UserID = System.Guid.Empty;
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = System.Guid.Empty;
            mModifier = System.Guid.Empty;
        }

        public System.Guid ID 
        {
            get
            {
                return mID;
            }
        }
        public string Created 
        {
            get
            {
                return mCreated.ToString();
            }
        }
        public string Modified 
        {
            get
            {
                return mModified.ToString();
            }
        }
        public System.Guid Creator 
        {
            get
            {
                return mCreator;
            }
        }
        public System.Guid Modifier 
        {
            get
            {
                return mModifier;
            }
        }
		public System.Guid UserID
		{
			get{
					return mUserID; }
			set{ 
				if(bReadOnly)
				{
					ThrowSetError();
					return;	//no setting of read only data!
				}
				if(mUserID!=value)
				{
					mUserID=value; 
					CheckComplete();
		//Blank is ok but otherwise test that it's valid
		BrokenRules.Assert("ValidUserRequired", "User.Label.ErrorNotSelectable", "UserID", (IsNew && !ScheduleableUserCanSelect.GetItem(value)));
					MarkDirty(); 
					mNotificationAffectingChangesMade=true;
				     }
				   }
			 }

		public decimal EstimatedQuantity
		{
			get{
					return mEstimatedQuantity; }
			set{ 
				if(bReadOnly)
				{
					ThrowSetError();
					return;	//no setting of read only data!
				}
				if(mEstimatedQuantity!=value){ mEstimatedQuantity=value; MarkDirty(); }
			 }
		}

		public object StartDate 
		{
			get{
					return (Object) mStartDate.DBValue; }
			set{ 
				if(bReadOnly)
				{
					ThrowSetError();
					return;	//no setting of read only data!
				}
				if(!AyaBizUtils.SmartDateEquals(mStartDate,value))
				{
					mStartDate.DBValue=value; 
					//see if they have a non-today start and if this is new, then
					//automatically update the time
					SmartDate tST = new SmartDate();
					tST.Text = AyaBizUtils.GlobalSettings.SchedUserNonTodayStartTime;
					if(IsNew && !mStartDate.IsEmpty && !AyaBizUtils.DateIsToday(mStartDate) && !tST.IsEmpty)
					{
						//any old non-today start time?
						if(mStartDate.Date.TimeOfDay==DateTime.Today.TimeOfDay)
						{
							//Yep, is still all zero time, so let's update it
							mStartDate.Date = new DateTime(mStartDate.Date.Year, mStartDate.Date.Month, mStartDate.Date.Day, 
								tST.Date.Hour, tST.Date.Minute, tST.Date.Second);
						}
					}

					//no end date, but he's got a start date and there's a default time span defined
					//then update the end date
					if(!mStartDate.IsEmpty && mStopDate.IsEmpty && AyaBizUtils.GlobalSettings.LaborSchedUserDfltTimeSpan!=0)
					{
						//no stop date but a dflt time span cause stop date to be set
						mStopDate.Date = mStartDate.Date.AddMinutes(AyaBizUtils.GlobalSettings.LaborSchedUserDfltTimeSpan);
					}
					
					CheckComplete();//not nec beyond required test but looks consistent
					//syntax for required is method,letter and type because editor does some stuff based off of that like
					//to change the focus and all
		BrokenRules.Assert("StopDateRequired", 
        "Error.Object.RequiredFieldEmpty,WorkorderItemScheduledUser.Label.StopDate",
        "StartDate", (!mStartDate.IsEmpty && mStopDate.IsEmpty));
						
					BrokenRules.Assert("StartDateRequired", 
        "Error.Object.RequiredFieldEmpty,WorkorderItemScheduledUser.Label.StartDate",
        "StopDate", (!mStopDate.IsEmpty && mStartDate.IsEmpty));
						
					if(!mStopDate.IsEmpty && !mStartDate.IsEmpty)
						BrokenRules.Assert("StartDateBeforeStopDate", "Error.Object.StartDateAfterEndDate", "StartDate",(mStartDate.CompareTo(mStopDate)>-1));
					MarkDirty(); 
					mNotificationAffectingChangesMade=true;
				     }
				   }
			 }

		public object StopDate 
		{
			get{
					return (Object) mStopDate.DBValue; }
			set{ 
				if(bReadOnly)
				{
					ThrowSetError();
					return;	//no setting of read only data!
				}
				if(!AyaBizUtils.SmartDateEquals(mStopDate,value))
				{
					mStopDate.DBValue=value;
					

					//no start date, but he's got a end date and there's a default time span defined
					//then update the start date
					if(!mStopDate.IsEmpty && mStartDate.IsEmpty && AyaBizUtils.GlobalSettings.LaborSchedUserDfltTimeSpan!=0)
					{
						//no start date but a dflt time span cause start date to be set
						mStartDate.Date = mStopDate.Date.AddMinutes(-AyaBizUtils.GlobalSettings.LaborSchedUserDfltTimeSpan);
					}
					CheckComplete();//not nec beyond required test but looks consistent
					//syntax for required is method,letter and type because editor does some stuff based off of that like
					//to change the focus and all
		BrokenRules.Assert("StartDateRequired", 
        "Error.Object.RequiredFieldEmpty,WorkorderItemScheduledUser.Label.StartDate",
        "StopDate", (!mStopDate.IsEmpty && mStartDate.IsEmpty));
						
		BrokenRules.Assert("StopDateRequired", 
        "Error.Object.RequiredFieldEmpty,WorkorderItemScheduledUser.Label.StopDate",
        "StartDate", (!mStartDate.IsEmpty && mStopDate.IsEmpty));

					if(!mStopDate.IsEmpty && !mStartDate.IsEmpty)
						BrokenRules.Assert("StartDateBeforeStopDate", "Error.Object.StartDateAfterEndDate", "StartDate",(mStartDate.CompareTo(mStopDate)>-1));
					MarkDirty(); 
					mNotificationAffectingChangesMade=true;
				     }
				   }
			 	 }

		public bool StartOrStopDateIsEmpty
		{
			get{ return (mStopDate.IsEmpty || mStartDate.IsEmpty);}
		}



		internal DateTime dtStartDate
		{
			get{
					return mStartDate.Date; }
			set{ 
				if(mStartDate.Date!=value)
				{
					mStartDate.Date=value; 
					CheckComplete();//not nec beyond required test but looks consistent
					//syntax for required is method,letter and type because editor does some stuff based off of that like
					//to change the focus and all
		BrokenRules.Assert("StopDateRequired", 
        "Error.Object.RequiredFieldEmpty,WorkorderItemScheduledUser.Label.StopDate",
        "StartDate", (!mStartDate.IsEmpty && mStopDate.IsEmpty));
						
		BrokenRules.Assert("StartDateRequired", 
        "Error.Object.RequiredFieldEmpty,WorkorderItemScheduledUser.Label.StartDate",
        "StopDate", (!mStopDate.IsEmpty && mStartDate.IsEmpty));
						
					if(!mStopDate.IsEmpty && !mStartDate.IsEmpty)
						BrokenRules.Assert("StartDateBeforeStopDate", "Error.Object.StartDateAfterEndDate", "StartDate",(mStartDate.CompareTo(mStopDate)>-1));
					MarkDirty(); 
					mNotificationAffectingChangesMade=true;
				     }
				   }
			 }

		internal DateTime dtStopDate
		{
			get{
					return mStopDate.Date; }
			set{ 
				if(mStopDate.Date!=value)
				{
					mStopDate.Date=value; 
					CheckComplete();//not nec beyond required test but looks consistent
					//syntax for required is method,letter and type because editor does some stuff based off of that like
					//to change the focus and all
		BrokenRules.Assert("StartDateRequired", 
        "Error.Object.RequiredFieldEmpty,WorkorderItemScheduledUser.Label.StartDate",
        "StopDate", (!mStopDate.IsEmpty && mStartDate.IsEmpty));
						
		BrokenRules.Assert("StopDateRequired", 
        "Error.Object.RequiredFieldEmpty,WorkorderItemScheduledUser.Label.StopDate",
        "StartDate", (!mStartDate.IsEmpty && mStopDate.IsEmpty));
						
					if(!mStopDate.IsEmpty && !mStartDate.IsEmpty)
						BrokenRules.Assert("StartDateBeforeStopDate", "Error.Object.StartDateAfterEndDate", "StartDate",(mStartDate.CompareTo(mStopDate)>-1));
					MarkDirty(); 
					mNotificationAffectingChangesMade=true;
				     }
				   }
			 }

		public System.Guid ServiceRateID
		{
			get{
					return mServiceRateID; }
			set{ 
				if(bReadOnly)
				{
					ThrowSetError();
					return;	//no setting of read only data!
				}
				if(mServiceRateID!=value){ mServiceRateID=value; MarkDirty(); }
			 }
		}

		public System.Guid WorkorderItemID
		{
			get{
					return mWorkorderItemID; }
		}



        //business-centric
        private void CheckComplete()
        {
            if(mStartDate.IsEmpty && mUserID==Guid.Empty)
                BrokenRules.Assert("Incomplete", "WorkorderItemScheduledUser.Label.Error.RecordIncomplete", "IncompleteRecord", true);
            else
                BrokenRules.Assert("Incomplete", "WorkorderItemScheduledUser.Label.Error.RecordIncomplete", "IncompleteRecord", false);
        }

        //object centric
        //If an object allows itself to be changed it can call this to set the read only property


        public void SetReadOnly(bool RO)
        {
            bReadOnly=RO;
        }//eof method

		private void ThrowSetError()
		{
     		throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"),LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItemScheduledUser")));		
		}//eof method

        #region object boilerplate
        public override string ToString()
        {
            return "WorkorderItemScheduledUser" + mID.ToString();
        }//eof method


        public override bool Equals(object obj)
        {
            // If parameter cannot be cast to ThisType return false:
            if (obj == null || GetType() != obj.GetType())
                return false;

            // Return true if the fields match:
            WorkorderItemScheduledUser objWorkorderItemScheduledUser = (WorkorderItemScheduledUser)obj;
            return (mID == objWorkorderItemScheduledUser.mID);
        }//eof method


        public override int GetHashCode()
        {
            return ("WorkorderItemScheduledUser" + mID.ToString()).GetHashCode();
        }//eof method
        #endregion


        #region Factory and Constructors

        internal static WorkorderItemScheduledUser NewItem(WorkorderItem obj)
        {
            if(AyaBizUtils.IsGenerator || ((int)obj.mHeaderRights > 2 && AyaBizUtils.Right("Object.WorkorderItemScheduledUser")>2))
            {
                WorkorderItemScheduledUser objWorkorderItemScheduledUser = new WorkorderItemScheduledUser();
                objWorkorderItemScheduledUser.mWorkorderItemID = obj.ID;
			    return objWorkorderItemScheduledUser;
            }else
            {
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"),LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItemScheduledUser")));
            }
        }//eof new


        internal static WorkorderItemScheduledUser GetItem(CSLA.Data.SafeDataReader dr, WorkorderItem obj)
        {
            if((int)obj.mHeaderRights > 1 && AyaBizUtils.Right("Object.WorkorderItemScheduledUser")>1)
            {
                WorkorderItemScheduledUser objWorkorderItemScheduledUser = new WorkorderItemScheduledUser();
                objWorkorderItemScheduledUser.Fetch(dr);
                return objWorkorderItemScheduledUser;
            }else
            {
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"),LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItemScheduledUser")));
            }
        }//eof method

        internal static NotifyMessage GetNotificationMessage(NotifyMessageRequestData d)
        {
            //Retrieve fields needed to form the message content
            WorkorderItemScheduledUserDescriptionFetcher frd=WorkorderItemScheduledUserDescriptionFetcher.GetItemFromWorkorderItemScheduledUserID(d.RootObjectID);

            //Each message content can vary on object type as well as event type and language
            //must configure each of these situations in order to get a definitve message
            //This is much simpler because of our "always EMAIL" ruling
            //if things begin to vary by delivery method then this would need to be customized by method

            //message retreival is already language-aware
            //in preliminary tests with a phone and dumb pager they will accept the same number of characters
            //so that means that the only way it would ever get to 250 characters is if everything is
            //much friendlier and uses two lines with out a lot of commas.
            //This is complicated since on a dumb pager, the first two lines are actually walkthrough and expected
            //to be defined by the person using the system and not us so we need to take that into account too
            string msg="";
            //first part of the subject user is going to see on their device
            switch(d.EventType)
            {
                case (int)WorkorderItemScheduledUserEvent.CreatedUpdated:
                    msg=LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemScheduledUser.Label.Event.CreatedUpdated", d.Language);
                    break;
                case (int)WorkorderItemScheduledUserEvent.PendingAlert:
                    msg=LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemScheduledUser.Label.Event.PendingAlert", d.Language);
                    break;

            }

            string StartdateAdjusted="";
            string StopdateAdjusted="";
            //adjust startdate for client timezone
            if(d.TimeZoneOffset!=0)
            {
                DateTime dt=frd.StartDate.Date;
                if(!frd.StartDate.IsEmpty)//an empty date stays empty, as below
                {
                    dt=dt.ToUniversalTime(); //convert to utc by first telling it that what it is is local (which it is, it's from the database)
                    dt=dt.AddHours(d.TimeZoneOffset);//client time offset in hours from utc, can be fractional
                    StartdateAdjusted=dt.ToString();
                }

                dt=frd.StopDate.Date;
                if(!frd.StopDate.IsEmpty)
                {
                    dt=dt.ToUniversalTime(); //convert to utc by first telling it that what it is is local (which it is, it's from the database)
                    dt=dt.AddHours(d.TimeZoneOffset);//client time offset in hours from utc, can be fractional
                    StopdateAdjusted=dt.ToString();
                }


            }
            else
            {
                StartdateAdjusted=((CSLA.SmartDate)frd.StartDate).ToString();
                StopdateAdjusted=((CSLA.SmartDate)frd.StopDate).ToString();
            }

            string subject=msg;//normally subject for emails, for inbox messages it'll be the full message, for text it depends??
            string PlainTextevent=msg;

            NotifyMessage retVal=null;
            if(d.Format==NotifyDeliveryMessageFormats.Brief)//SMS, pager, apple push with unlimited chars
            {
                //use less punctuation like | instead of commas
                msg+=","+LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemScheduledUser.Label.StartDate", d.Language)+" "+StartdateAdjusted+
                    ","+LocalizedTextTable.GetLocalizedTextDirect("WorkorderService.Label.ServiceNumber", d.Language)+" "+frd.WorkorderNumber+
                    ","+frd.ClientName+", "+LocalizedTextTable.GetLocalizedTextDirect("WorkorderItem.Label.Summary", d.Language)+" "+frd.Summary;
                if(d.MaxCharacters > 0 && msg.Length > d.MaxCharacters)
                {
                    retVal=new NotifyMessage("",msg.Substring(0, d.MaxCharacters));
                }else
                {
                    retVal=new NotifyMessage("",msg);
                }
            }else
            {
                //everything or close to everything, no char limit (user defined item in urls for devices that implement urls (ie: apple))
                subject+=": "+
                         LocalizedTextTable.GetLocalizedTextDirect("WorkorderService.Label.ServiceNumber", d.Language)+" "+frd.WorkorderNumber;
                msg+=": "+
                     LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemScheduledUser.Label.StartDate", d.Language)+" "+StartdateAdjusted+
                    ", "+LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemScheduledUser.Label.StopDate", d.Language)+" "+StopdateAdjusted+
                    "\r\n"+LocalizedTextTable.GetLocalizedTextDirect("WorkorderService.Label.ServiceNumber", d.Language)+": "+frd.WorkorderNumber+
                    "\r\n"+LocalizedTextTable.GetLocalizedTextDirect("O.Client", d.Language)+": "+frd.ClientName+
                    "\r\n"+LocalizedTextTable.GetLocalizedTextDirect("WorkorderItem.Label.Summary", d.Language)+": "+frd.Summary+
                    "\r\n"+LocalizedTextTable.GetLocalizedTextDirect("WorkorderItem.Label.TechNotes", d.Language)+": "+frd.TechNotes+
                    "\r\n"+LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemScheduledUser.Label.ServiceRateID", d.Language)+": "+frd.RateName+
                    "\r\n"+LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemScheduledUser.Label.EstimatedQuantity", d.Language)+": "+frd.EstimatedQuantity.ToString()+
                    "\r\n";
                retVal=new NotifyMessage(subject,msg);
            }    
            return retVal;
        }//eof method





        #endregion

        #region DataAccess

        //called by GetItems()
        protected void Fetch(CSLA.Data.SafeDataReader dr)
        {
            mCreated=DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mModified=DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mCreator = dr.GetGuid("aCreator");
            mModifier = dr.GetGuid("aModifier");

            mID = dr.GetGuid("aID");
            mEstimatedQuantity = dr.GetDecimal("aEstimatedQuantity");
            mStartDate=DBUtil.ToLocal(dr.GetSmartDate("aStartDate"));
            mStopDate=DBUtil.ToLocal(dr.GetSmartDate("aStopDate"));
            mServiceRateID = dr.GetGuid("aServiceRateID");
            mUserID = dr.GetGuid("aUserID");
            mWorkorderItemID = dr.GetGuid("aWorkorderItemID");

            bReadOnly=AyaBizUtils.Right("Object.WorkorderItemScheduledUser") < 3;
            MarkOld();
        }//eof method



        //Internal so it can only be called by parent or self
        internal void Update(WorkorderItem obj, System.Data.IDbTransaction tr)
        {
            if(!IsDirty)
                return;

            //concurrency check
            if(!IsNew)
                DBUtil.CheckSafeToUpdateInsideTransaction(mModified.Date, mID, "aWorkorderItemScheduledUser", tr);






            if(IsDeleted)
            {
                if(!IsNew)
                {
                    DBCommandWrapper cmDelete = DBUtil.GetCommandFromSQL("DELETE FROM aWorkorderItemScheduledUser WHERE aID=@ID;");
                    cmDelete.AddInParameter("@ID", DbType.Guid, mID);
                    DBUtil.DB.ExecuteNonQuery(cmDelete,tr);
                    if(AyaBizUtils.GlobalSettings.UseNotification)
                        NotifyEvent.RemoveAllEventsForObject(mID);
                }
                MarkNew();
                return;
            }


            //Save path if we are not deleting the object
            DateTime currentDateTime = DBUtil.CurrentWorkingDateTime;


            //all savables must implement these next three lines
            //when actually writing sql <some timestamp> = @CurrentDateTime so the time is consistent
            DBCommandWrapper cmSave = null;
            if(IsNew)
            {
                    cmSave = DBUtil.GetCommandFromSQL("INSERT INTO aWorkorderItemScheduledUser (aWorkorderItemID, aID, aUserID, aEstimatedQuantity, aCreated,aModified,aCreator, aModifier, aStartDate, aStopDate, aServiceRateID) VALUES (@WorkorderItemID,@ID,@UserID,@EstimatedQuantity, @Created,@Modified,@CurrentUserID,@CurrentUserID, @StartDate, @StopDate,@ServiceRateID)");
            }else{
                    cmSave = DBUtil.GetCommandFromSQL("UPDATE aWorkorderItemScheduledUser SET aWorkorderItemID=@WorkorderItemID, aID=@ID, aUserID=@UserID, aEstimatedQuantity=@EstimatedQuantity, aStartDate=@StartDate, aStopDate=@StopDate, aServiceRateID=@ServiceRateID, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
            }
            	 cmSave.AddInParameter("@ID",DbType.Guid,mID);
		cmSave.AddInParameter("@WorkorderItemID", DbType.Guid, mWorkorderItemID);

		cmSave.AddInParameter("@EstimatedQuantity", DbType.Decimal , mEstimatedQuantity);

		cmSave.AddInParameter("@ServiceRateID",DbType.Guid,mServiceRateID);
		cmSave.AddInParameter("@StartDate",DbType.DateTime,DBUtil.ToUTC(mStartDate).DBValue);
		cmSave.AddInParameter("@StopDate",DbType.DateTime,DBUtil.ToUTC(mStopDate).DBValue);
		cmSave.AddInParameter("@UserID",DbType.Guid,mUserID);
		cmSave.AddInParameter("@CurrentUserID", DbType.Guid, base.CurrentUserID);//all savable must implement this
		cmSave.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));//all savable objects must implement
		cmSave.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(currentDateTime));//all savable objects must implement
        	 DBUtil.DB.ExecuteNonQuery(cmSave,tr);
            MarkOld();
            mModified.Date=currentDateTime;//so local copy reflects write to database
            
            //notification
            if(AyaBizUtils.GlobalSettings.UseNotification && mNotificationAffectingChangesMade && obj.mWorkorderType==WorkorderTypes.Service)
            {
                //notify, delete previous unsent notifications for this event if any
                if(!IsNew)
                    NotifyEvent.RemoveAllEventsForObject(mID);

                //technically he ALSO should remove it if they selected empty for user but
                //this has no practical import because they can't delete the user from the collection
                //so the logic below handles it all
                if(mUserID!=System.Guid.Empty)
                {
                    NotifyEvent.AddOrUpdateEvent(RootObjectTypes.WorkorderItemScheduledUser, mID , (int)WorkorderItemScheduledUserEvent.CreatedUpdated, mUserID, new CSLA.SmartDate(), System.Guid.Empty);
                    if(!mStartDate.IsEmpty)
                        NotifyEvent.AddOrUpdateEvent(RootObjectTypes.WorkorderItemScheduledUser, mID , (int)WorkorderItemScheduledUserEvent.PendingAlert, mUserID, mStartDate, System.Guid.Empty);
                }
            }
        }//eof method
        #endregion




    }//eof class



    //we put this in here because it used by multiple systems and it's a general util
    #region link description fetcher
    //support object to fetch a aWorkorderItem property description for link in notifications
    [Serializable()]
    public class WorkorderItemScheduledUserDescriptionFetcher : ReadOnlyBase
    {


        #region Constructor junk
        private WorkorderItemScheduledUserDescriptionFetcher()
        {
        }

        public static WorkorderItemScheduledUserDescriptionFetcher GetItemFromWorkorderItemScheduledUserID(System.Guid WorkorderItemScheduledUserID)
        {
            return (WorkorderItemScheduledUserDescriptionFetcher)DataPortal.Fetch(new Criteria(WorkorderItemScheduledUserID));
        }//eof GetRoot


        [Serializable()] 
        private class Criteria
        {
            public Guid WorkorderItemScheduledUserID;
            public Criteria(Guid _WorkorderItemScheduledUserID)
            {
                WorkorderItemScheduledUserID = _WorkorderItemScheduledUserID;
            }
        }//eof Criteria
        #endregion


        #region data
        private decimal mEstimatedQuantity=0;
		private string mWorkorderNumber="";
		private string mClientName="";
		private string mSummary="";
		private string mTechNotes="";
		private SmartDate mStartDate=new SmartDate();
		private SmartDate mStopDate=new SmartDate();
		private string mRateName="";
        #endregion


        #region properties
		public string WorkorderNumber
		{
			get{ return mWorkorderNumber; }
        }
        public string ClientName
		{
			get{ return mClientName; }
        }
        public string Summary
		{
			get{ return mSummary; }
        }
        public string TechNotes
		{
			get{ return mTechNotes; }
        }
		public SmartDate StartDate
		{
			get{ return mStartDate; }
        }
		public SmartDate StopDate
		{
			get{ return mStopDate; }
        }
		public decimal EstimatedQuantity
		{
			get{ return mEstimatedQuantity; }
        }
		public string RateName
		{
			get{ return mRateName; }
        }
        #endregion

        #region "internal" functS
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria criteria = (Criteria)Criteria;

            using(CSLA.Data.SafeDataReader dr=DBUtil.GetReaderFromSQLString(@"SELECT aWorkorderItemScheduledUser.aID, 
aWorkorderItemScheduledUser.aEstimatedQuantity, 
aWorkorderItemScheduledUser.aStartDate, 
aWorkorderItemScheduledUser.aStopDate, 
aWorkorderService.aServiceNumber, 
aClient.aName AS CLIENTNAME, 
aWorkorderItem.aTechNotes, aWorkorderItem.aSummary, 
aRate.aName AS RATENAME 
FROM
 AWORKORDERITEMSCHEDULEDUSER 
 LEFT OUTER JOIN AWORKORDERITEM ON (AWORKORDERITEMSCHEDULEDUSER.AWORKORDERITEMID=AWORKORDERITEM.AID) 
 LEFT OUTER JOIN AWORKORDER ON (AWORKORDERITEM.AWORKORDERID=AWORKORDER.AID) 
 LEFT OUTER JOIN AWORKORDERSERVICE ON (AWORKORDER.AID=AWORKORDERSERVICE.AWORKORDERID) 
 LEFT OUTER JOIN ACLIENT ON (AWORKORDER.ACLIENTID=ACLIENT.AID) 
 LEFT OUTER JOIN ARATE ON (AWORKORDERITEMSCHEDULEDUSER.ASERVICERATEID=ARATE.AID) WHERE (aWorkorderItemScheduledUser.aID = @ID)", criteria.WorkorderItemScheduledUserID))
 				{
  		            //should return one row.
		            if (dr.Read())
		            {
			            mClientName=dr.GetString("CLIENTNAME");
			            mWorkorderNumber=dr.GetInt32("aServiceNumber").ToString();
			            mEstimatedQuantity=dr.GetDecimal("aEstimatedQuantity");
			            mRateName=dr.GetString("RATENAME");
			            mStartDate=DBUtil.ToLocal(dr.GetSmartDate("aStartDate"));
			            mStopDate=DBUtil.ToLocal(dr.GetSmartDate("aStopDate"));
			            mSummary=dr.GetString("aSummary");
			            mTechNotes=dr.GetString("aTechNotes");
		
		            }//eof if haz data
		      }//eof using data reader
        }//eof method

        #endregion
    }//eof class
#endregion link description fetcher



}
