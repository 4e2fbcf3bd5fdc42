using System;
using System.Data;
using System.Text;

using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{

    /// <summary>
    /// The ClientNotifyEvent object, for snappy serial messaging through outbox database table
    /// </summary>
    [Serializable()]
    public class ClientNotifyEvent : BusinessBase
    {
        #region Business Methods

        private Guid mID;
        private SmartDate mCreated;
        private SmartDate mModified;
        //object creator and modifier
        private Guid mCreator;
        private Guid mModifier;

        private Guid mClientID=Guid.Empty;
        private SmartDate mDeliverAfter;
        private byte[] mContent;
        private int mObjectSize;

        #region utils

	internal static void ProcessEvent(ClientNotifyEventType type,Guid ClientID,Guid WorkorderStatusID,string wonumber, string contact,string cref,string csrdetails,Guid WorkorderID,string wosummary, string csrtitle)
	{
		ProcessEvent (type, ClientID, WorkorderStatusID, wonumber, contact, cref, csrdetails, WorkorderID, wosummary, csrtitle, WorkorderQuoteStatusTypes.NotSet);
	}
        //called from business rules to handle the decision making
        internal static void ProcessEvent(ClientNotifyEventType type,Guid ClientID,Guid WorkorderStatusID,string wonumber, string contact,string cref,string csrdetails,Guid WorkorderID,string wosummary, string csrtitle, WorkorderQuoteStatusTypes quoteStatus)
        {
            ClientList cl=ClientList.GetListForSingleItem(ClientID);
            if(cl.Count<1)
                return;//shouldn't happen - means we sent it the wrong ID


            //is client setup to be notified?
            if(!cl[0].LT_Client_Label_Notification)
                return;

            //got an email address?
            if(string.IsNullOrEmpty(cl[0].LT_Client_Label_Email))
                return;

            //is client region setup to be notified of this event?
            Region r=Region.GetItem(cl[0].LT_O_Region.Value);
            if(!r.ClientNotification)
                return;

            //it's on!
            string msg="";
            Guid report=Guid.Empty;
            switch(type)
                {
                case ClientNotifyEventType.CSRAccepted:
                    if(!r.NotifyCSRAccepted)
                        return;
                    msg=r.NotifyCSRMSG;
                    //CSR notifications can't send reports
                    break;
                case ClientNotifyEventType.CSRRejected:
                    if(!r.NotifyCSRRejected)
                        return;
                    msg=r.NotifyCSRRejectMSG;
                    break;
                case ClientNotifyEventType.NewWorkorder:
                    if(!r.NotifyNewWO)
                        return;
                    msg=r.NotifyNewWOMSG;
                    break;
                case ClientNotifyEventType.WorkorderClosed:
                    if(!r.NotifyWOClosed)
                        return;
                    msg=r.NotifyWOClosedMSG;
                    if(r.NotifyWOClosedAttachWO)
                        report=r.NotifyWOClosedRPT;
                    break;
                case ClientNotifyEventType.WorkorderFollowUp:
                    if(!r.NotifyWOFollowUp)
                        return ;
                    msg=r.NotifyWOFollowUpMSG;
                    //no report to attach on this type
                    break;
                case ClientNotifyEventType.WorkorderStatusSet:
                    if(WorkorderStatusID==Guid.Empty)
                        return ;//should NEVER happen

                    //is there a matching status event?
                    for(int i=0;i<r.WoStatusNotifyItems.Count;++i)
                        {
                        if(r.WoStatusNotifyItems[i].Active)
                            if(r.WoStatusNotifyItems[i].NotifyWOStatusID==WorkorderStatusID)
                            {
                            msg=r.WoStatusNotifyItems[i].NotifyWOStatMSG;
                            report=r.WoStatusNotifyItems[i].WoReportID;
                            break;//found it
                            }

                        }
                    break;
                case ClientNotifyEventType.QuoteStatusSet:
                    if(!r.NotifyQuoteStatus)
                        return ;//not available for notifications
                    //if the region isn't set to notify for this status, bail
                    if (r.NotifyQuoteStatusType != quoteStatus)
                            return;//only notify for specific status set for this region

                    msg = r.NotifyQuoteStatMSG;
                    if (r.NotifyQuoteStatusRPT != Guid.Empty)
                        report = r.NotifyQuoteStatusRPT;
                    break;
                }
            if(string.IsNullOrEmpty(msg))
                return ;

            //ok got something to do, finish up the build steps and format into string

            //LOOKUPS CACHED LISTS FOR USE
            WorkorderStatusPickList statList=WorkorderStatusPickList.GetList();



            //make replacements
            //message parsing using regex to speed it up since formulaic
            foreach (System.Text.RegularExpressions.Match m in System.Text.RegularExpressions.Regex.Matches(msg, "\\[(.|\\n)*?\\]", System.Text.RegularExpressions.RegexOptions.Compiled | System.Text.RegularExpressions.RegexOptions.IgnorePatternWhitespace))
                {
                switch(m.Value)
                    {
                    case "[WorkorderService.Label.ServiceNumber]":
                        msg = msg.Replace(m.Value, wonumber);
                        break;
                    case "[O.WorkorderStatus]":
                        if(statList.Contains(WorkorderStatusID))
                            msg=msg.Replace(m.Value,statList[WorkorderStatusID].Name);
                        else
                            msg = msg.Replace(m.Value, "");
                        break;
                    case "[Workorder.Label.CustomerContactName]":
                        msg = msg.Replace(m.Value, contact);
                        break;
                    case "[Workorder.Label.CustomerReferenceNumber]":
                        msg = msg.Replace(m.Value, cref);
                        break;
                    case "[Region.Label.WBIUrl]":
                        msg = msg.Replace(m.Value,r.WBIUrl);
                        break;
                    case "[Client.Label.Name]":
                        msg = msg.Replace(m.Value, cl[0].LT_O_Client.Display);
                        break;
                    case "[ClientServiceRequest.Label.Details]":
                        msg = msg.Replace(m.Value, csrdetails);
                        break;
                    case "[Workorder.Label.Summary]":
                        msg = msg.Replace(m.Value, wosummary);
                        break;
                    case "[ClientServiceRequest.Label.Title]":
                        msg = msg.Replace(m.Value, csrtitle);
                        break;
                    case "[WorkorderQuote.Label.QuoteNumber]":
                        msg = msg.Replace(m.Value, wonumber);
                        break;
                    default:
                        //don't do nothin
                        break;
                    }//switch
                }//foreach

            //content below is | delimited so the message text must not contain that character
            msg = msg.Replace("|", "¦");

            if (string.IsNullOrEmpty(msg))
                //done processing Nothing left?
                return;

            //Subject
            string sSubject="";
            if(msg.Length<101)
                sSubject=msg;
            else
                sSubject=msg.Substring(0,100);

            int PosLB=msg.IndexOfAny(new char[2]{'\n','\r'});
            if(PosLB != -1  && PosLB < 102 && PosLB >2)
                sSubject=msg.Substring(0,PosLB);

            //Compose the content object to send to the client notify processor
            //Text format with | delimiters
            //field			 data
            //[0] event type = CLIENTNOTIFYEVENT
            //[1] email message
            //[2] email subject
            //[3] recipient
            //[4] ReplyTo
            //[5] WorkorderID
            //[6] WorkorderReport
            StringBuilder sbContent=new StringBuilder();
            sbContent.Append("CLIENTNOTIFYEVENT|");
            sbContent.Append(msg);
            sbContent.Append("|");
            sbContent.Append(sSubject);
            sbContent.Append("|");
            sbContent.Append(cl[0].LT_Client_Label_Email);
            sbContent.Append("|");
            sbContent.Append(r.ReplyToEmail);//may or may not be set, it's optional and if not defined client processor uses env default

		//workorder id and report id are only appended when a report is to be attached
		if(report!=Guid.Empty)
		{
			sbContent.Append("|");
			sbContent.Append(WorkorderID.ToString());
			sbContent.Append("|");
			sbContent.Append(report.ToString());
		}

            ClientNotifyEvent cne = NewItem();
            cne.ClientID = ClientID;
		if(type==ClientNotifyEventType.WorkorderFollowUp)
			cne.DeliverAfter=cne.DeliverAfter+System.TimeSpan.FromDays((double)r.NotifyWOFollowUpDays);

            cne.SetContent(sbContent.ToString());
            cne.Save();
        }

        #endregion

        /// <summary>
        /// Get the object ID
        /// </summary>
        public Guid ID { get { return mID; } }

        /// <summary>
        /// Get the date the object was created
        /// </summary>
        public string Created { get { return mCreated.ToString(); } }

        /// <summary>
        /// Get the date the object was last modified 
        /// </summary>
        public string Modified { get { return mModified.ToString(); } }

        /// <summary>
        /// Get the GUID of the user who created the object 
        /// </summary>
        public Guid Creator { get { return mCreator; } }

        /// <summary>
        /// Get object modifier GUID
        /// </summary>
        public Guid Modifier { get { return mModifier; } }

        /// <summary>
        /// Get and Set The ID of the client to notify
        /// </summary>
        public Guid ClientID
        {
            get { return mClientID; }
            set
            {
                if (mClientID != value)
                {
                    mClientID = value;
                    BrokenRules.Assert("ClientID", "Error.Object.RequiredFieldEmpty,ClientNotifyEvent.Label.ClientID", "ClientID", value == Guid.Empty);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get/Set DeliverAfter
        /// </summary>
        public DateTime DeliverAfter
        {
            get 
	    {
		    return mDeliverAfter.Date;
		}
            set 
	    {
		    mDeliverAfter.Date=value;
	    }
        }

        /// <summary>
        /// Get Content of event
        /// </summary>
        public string GetContentAsString
        {
            get { return System.Text.Encoding.Unicode.GetString(mContent); }
        }

        /// <summary>
        /// Get the content of the object as a stream
        /// </summary>
        public System.IO.MemoryStream GetContent()
        { return new System.IO.MemoryStream(mContent); }

        /// <summary>
        /// Send an encoded string to the object content
        /// </summary>
        /// <param name="sContent">String to be encoded</param>
        public void SetContent(string sContent)
        {
            using (System.IO.MemoryStream mStream = new System.IO.MemoryStream(System.Text.Encoding.Unicode.GetBytes(sContent)))
            {
                SetContent(mStream);
            }
        }

        /// <summary>
        /// Send an encoded stream to the object content
        /// </summary>
        /// <param name="mStream">Stream to be encoded</param>
        public void SetContent(System.IO.Stream mStream)
        {
            mObjectSize = (int)mStream.Length;
            mStream.Position = 0;

            //read file in
            Byte[] bData = new Byte[mStream.Length];
            mStream.Read(bData, 0, (int)mStream.Length);

            mContent = bData;

            this.MarkDirty();
        }

        /// <summary>
        /// Send an encoded byte array to the object content
        /// </summary>
        public void SetContent(Byte[] bData)
        {
            mObjectSize = bData.Length;
            mContent = bData;

            this.MarkDirty();
        }

        //HELPER METHODS
        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.ClientNotifyEvent")));
        }
        public override string ToString()
        {
            return "ClientNotifyEvent" + mID.ToString();
        }

        #region Standard stuff
        public override bool Equals(object obj)
        {
            if (obj == null || this.GetType() != obj.GetType())
                return false;
            ClientNotifyEvent c = (ClientNotifyEvent)obj;
            return mID == c.mID;
        }

        public override int GetHashCode()
        {
            return ("ClientNotifyEvent" + mID.ToString()).GetHashCode();
        }

        #endregion
        #endregion

        //SHARED METHODS
        #region Shared

        /// <summary>
        /// Constructor
        /// </summary>
        private ClientNotifyEvent()
        {
            mID = Guid.NewGuid();
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;

            mDeliverAfter = new SmartDate(DBUtil.CurrentWorkingDateTime - TimeSpan.FromSeconds(30));
            this.ClientID=Guid.Empty;
            mObjectSize = 0;
        }

        /// <summary>
        /// Create a new instance of the object
        /// </summary>
        public static ClientNotifyEvent NewItem()
        {
            return new ClientNotifyEvent();
        }

        /// <summary>
        /// Criteria for object retreival, e.g. the object's ID
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public Guid ID { get; set; }
            public Guid ClientID { get; set; }
            public Criteria(Guid ID, Guid ClientID)
            {
                this.ID = ID;
                this.ClientID = ClientID;
            }
        }

        /// <summary>
        /// Retrieve a single item by it's ID
        /// </summary>
        /// <param name="ID">The ID of the object you wish to retreive</param>
        public static ClientNotifyEvent GetItem(Guid ID)
        {
            return (ClientNotifyEvent)DataPortal.Fetch(new Criteria(ID, Guid.Empty));
        }

        /// <summary>
        /// Delete a single item by it's ID
        /// </summary>
        /// <param name="ID">The ID of the object you wish to delete</param>
        public static void DeleteItem(Guid ID)
        {
            DataPortal.Delete(new Criteria(ID, Guid.Empty));
        }

        public static void DeleteAllNotifyEventsForClient(Guid ClientID)
        {
            DataPortal.Delete(new Criteria(Guid.Empty, ClientID));
        }

        #endregion

        #region CSLA required overrides (DataPortal_x methods)
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aClientNotifyEvent WHERE aID=@ID;", crit.ID);
                if (!dr.Read())
                    DBUtil.ThrowFetchError("ClientNotifyEvent ID: " + crit.ID.ToString());

                mID = dr.GetGuid("aID");
                mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                mDeliverAfter = DBUtil.ToLocal(dr.GetSmartDate("ADELIVERAFTER"));
                mCreator = dr.GetGuid("aCreator");
                mModifier = dr.GetGuid("aModifier");

                mObjectSize = dr.GetInt32("AOBJECTSIZE");
                ClientID = dr.GetGuid("aClientID");

                mContent = new byte[mObjectSize];
                //read into savebyte
                dr.GetBytes("AOBJECT", 0, mContent, 0, mContent.Length);

                if (dr != null)					//MUST close before doing any other db operation in here on same connection
                    dr.Close();
            }//END TRY
            finally
            {
                if (dr != null)
                    dr.Close();
            }
            MarkOld();
        }

        protected override void DataPortal_Update()
        {
            //CLEANUP AT EVERY UPDATE
            //Failed deliveries go after 7 days
            DBCommandWrapper cmdDEL7D = DBUtil.GetCommandFromSQL("DELETE FROM aClientNotifyEvent WHERE (aDeliverAfter < @SEVENDAYSAGO)");
            cmdDEL7D.AddInParameter("@SEVENDAYSAGO", System.Data.DbType.DateTime, DBUtil.ToUTC(DBUtil.CurrentWorkingDateTime.AddDays(-7)));
            DBUtil.DB.ExecuteNonQuery(cmdDEL7D);




            if (!this.IsNew)
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aClientNotifyEvent");//Throws DBConcurrencyException

            if (this.IsDeleted)
                throw new NotSupportedException("ClientNotifyEvent->Update->Delete: not supported for this object, call the static/shared ClientNotifyEvent.DeleteItem() method instead");

            DateTime dtNow = DBUtil.CurrentWorkingDateTime;
            //do an insert or an update depending on if item is new or not
            DBCommandWrapper cmd = null;
            if (this.IsNew)
            { cmd = DBUtil.GetCommandFromSQL("INSERT INTO aClientNotifyEvent (aID, aCreated,aModified,aCreator,aModifier, aClientID, aDeliverAfter, AOBJECT,AOBJECTSIZE) VALUES (@ID,@Created,@Modified,@CurrentUserID,@CurrentUserID, @ClientID, @DeliverAfter, @OBJECT,@OBJECTSIZE)"); }
            else
            { cmd = DBUtil.GetCommandFromSQL("UPDATE aClientNotifyEvent SET aID=@ID, aModified=@Modified,aModifier=@CurrentUserID, aClientID=@ClientID, aDeliverAfter=@DeliverAfter, AOBJECT=@OBJECT, AOBJECTSIZE=@OBJECTSIZE WHERE aID=@ID"); }
            cmd.AddInParameter("@ID", System.Data.DbType.Guid, mID);
            cmd.AddInParameter("@ClientID", System.Data.DbType.Guid, mClientID);
            cmd.AddInParameter("@DeliverAfter", System.Data.DbType.DateTime, DBUtil.ToUTC(mDeliverAfter.Date));
            cmd.AddInParameter("@OBJECT", System.Data.DbType.Object, this.mContent);
            cmd.AddInParameter("@OBJECTSIZE", System.Data.DbType.Int32, this.mContent.GetLength(0));
            
            cmd.AddInParameter("@CurrentUserID", System.Data.DbType.Guid, this.CurrentUserID);
            cmd.AddInParameter("@Created", System.Data.DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
            cmd.AddInParameter("@Modified", System.Data.DbType.DateTime, DBUtil.ToUTC(dtNow));

            //execute the SQL in a transaction and update object state
            using (System.Data.IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction tr = cn.BeginTransaction();
                try
                {
                    DBUtil.DB.ExecuteNonQuery(cmd, tr);//ExecuteNonQuery throws error if not successful
                    MarkOld();//Mark the business object old so it can be edited again
                    tr.Commit();
                }
                catch
                {
                    tr.Rollback();
                    //Exception causes object to remain new/dirty so it can be tried again
                    throw;
                }
                finally
                {
                    cn.Close();//close connection          
                }
                mModified.Date = dtNow;
            }//using
        }

        protected override void DataPortal_Delete(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;

            //delete either all events for a client or a single event by its record id
            DBCommandWrapper cmd = null;
            if (crit.ClientID != Guid.Empty)
            {
                cmd = DBUtil.GetCommandFromSQL("DELETE FROM aClientNotifyEvent WHERE aClientID = @ID");
                cmd.AddInParameter("@ID", System.Data.DbType.Guid, crit.ClientID);
            }
            else
            {
                cmd = DBUtil.GetCommandFromSQL("DELETE FROM aClientNotifyEvent WHERE aID = @ID;");
                cmd.AddInParameter("@ID", System.Data.DbType.Guid, crit.ID);
            }
            using (System.Data.IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction tr = cn.BeginTransaction();
                try
                {
                    DBUtil.DB.ExecuteNonQuery(cmd, tr);//ExecuteNonQuery throws error if not successful
                    tr.Commit();
                }
                catch
                {
                    tr.Rollback();
                    //Exception causes object to remain new/dirty so it can be tried again
                    throw;
                }
                finally
                {
                    cn.Close();//close connection
                }
            }//using
        }
        #endregion

        /// <summary>
        /// Overriding property return of broken rules base object because
        /// simple rule for class is not applicable because no parent passed
        /// to populate the foreign key fields, such as contract id on
        /// workorder objects
        /// These all need overridden due to weird behaviour
        /// if base.IsValid etc. are referred to directly rather
        /// than the return values of the virtual bases in the
        /// classes below this one for some reason.
        /// </summary>
        public override bool IsValid { get { return base.IsValid; } }
        public override bool IsDirty { get { return base.IsDirty; } }
    }//eoc
}
