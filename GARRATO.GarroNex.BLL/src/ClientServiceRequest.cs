/*
 * Client service requests are loaded, edited, saved and deleted here as a CSLA business object
 * stored in the ACLIENTSERVICEREQUEST table. Factory methods check the user's right level and then
 * call DataPortal, which runs DataPortal_Fetch, DataPortal_Update or DataPortal_Delete. Fetch sets
 * bReadOnly, and every property setter checks that flag before it changes a field and calls
 * MarkDirty. Accepting a request copies its data into a workorder item, saves the workorder, then
 * saves this object with status Accepted; Reject saves it as Declined, and each save refreshes
 * keywords and notify events. ClosedFlagger works on the table directly for all requests linked to
 * one workorder's items.
 */
#region "using"

using System;
using System.Collections.Generic;
using System.Text;
using CSLA;
using CSLA.Data;
using GARRATO.Data;


#endregion
namespace GARRATO.GarroNex.BLL
{
	[Serializable()]
	public class ClientServiceRequest : BusinessBase
	{
		#region "Business Properties & Methods"
		/// <summary>
		/// Set false by the constructor and at the start of a fetch; after a fetch it becomes true
		/// when the user's right is at or below ReadOnly, or when status is Accepted or Closed.
		/// While true, every setter throws through ThrowSetError instead of changing the field.
		/// </summary>
		private bool bReadOnly;
		
		#region "Attributes"
		
		private Guid mID;
		public Guid ID
		{
			get{return mID;}
		}
				
		private SmartDate mCreated;
		public string Created
		{
			get{return mCreated.ToString();}
		}
				
		private SmartDate mModified;
		public string Modified
		{
			get{return mModified.ToString();}
		}
				
		private Guid mCreator;
		public Guid Creator
		{
			get{return mCreator;}
		}
				
		private Guid mModifier;
		public Guid Modifier
		{
			get{return mModifier;}
		}
				
		private string mDetails = "";
		public string Details
		{
			get{return mDetails;}
			set
			{
			    if (bReadOnly)
					this.ThrowSetError();
				else
				{
				    // A field changes and MarkDirty runs only when the new value differs, so
				    // assigning the current value leaves IsDirty as it was; the other setters
				    // follow the same pattern.
				    if (mDetails != value)
					{
						mDetails = value;
						base.MarkDirty();
					}
				}
			}
		}


		
		private string mTitle;
		public string Title
		{
			get{return mTitle;}
			set
			{
			    if (bReadOnly)
					this.ThrowSetError();
				else
				{
				    if (mTitle != value)
					{
						mTitle = value;
                        // The rules are checked only when the title changes. An empty title breaks
                        // TitleRequired and a 256-character title breaks TitleLength, and either
                        // makes IsValid false until a later assignment clears it. Assigning null
                        // throws, because value.Length is read.
                        BrokenRules.Assert("TitleRequired", "Error.Object.RequiredFieldEmpty,ClientServiceRequest.Label.Title", "Title", value.Length == 0);
                        BrokenRules.Assert("TitleLength", "Error.Object.FieldLengthExceeded255,ClientServiceRequest.Label.Title", "Title", (value.Length > 255));
						base.MarkDirty();
					}
				}
			}
		}
		private string mClientRef = "";
		public string ClientRef
		{
			get{return mClientRef;}
			set
			{
			    if (bReadOnly)
					this.ThrowSetError();
				else
				{
				    if (mClientRef != value)
					{
						mClientRef = value;
						base.MarkDirty();
					}
				}
			}
		}

		private string mRequestedBy = "";
        public string RequestedBy
        {
            get { return mRequestedBy; }
            set
            {
                if (bReadOnly)
                    this.ThrowSetError();
                else
                {
                    if (mRequestedBy != value)
                    {
                        mRequestedBy = value;
                        base.MarkDirty();
                    }
                }
            }
        }

		private Guid mClientID;
		public Guid ClientID
		{
			get{return mClientID;}
			set
			{
			    if (bReadOnly)
					this.ThrowSetError();
				else
				{
				    if (this.mClientID != value)
					{
						this.mClientID = value;
						base.MarkDirty();
					}
				}
			}
		}
				
		private Guid mUnitID;
		public Guid UnitID
		{
			get{return mUnitID;}
			set
			{
			    if (bReadOnly)
					this.ThrowSetError();
				else
				{
				    if (mUnitID != value)
					{
						mUnitID = value;
						base.MarkDirty();
					}
				}
			}
		}
				
		private Guid mWorkorderItemID;
		public Guid WorkorderItemID
		{
			get{return mWorkorderItemID;}
		}
				
		private ClientServiceRequestStatus mStatus;
		public ClientServiceRequestStatus Status
		{
			get{return mStatus;}
			set
			{
			    if (bReadOnly)
					this.ThrowSetError();
				else
				{
				    // Once the status is Accepted, any assignment is silently ignored and no
				    // exception is raised, so an accepted request cannot be moved back through
				    // this property.
				    if (mStatus != ClientServiceRequestStatus.Accepted)
					{
                        if (mStatus != value)
                        {
                            mStatus = value;
                            base.MarkDirty();
                        }
					}
				}
			}
		}
		
		private ClientServiceRequestPriority mPriority;
		public ClientServiceRequestPriority Priority
		{
			get{return mPriority;}
			set
			{
			    if (bReadOnly)
					this.ThrowSetError();
				else
				{
				    // Unlike the other setters, this one has no equality test, so assigning the
				    // same priority still marks the object dirty.
				    mPriority = value;
					base.MarkDirty();
				}
			}
		}
        /// <summary>
        /// The delete paths use this to refuse deletion. The status test is repeated here because
        /// bReadOnly is only set during a fetch, so an unsaved object that becomes Accepted still
        /// reports false.
        /// </summary>
        public bool IsEditable
        {
            get
            {
                if(Status == ClientServiceRequestStatus.Accepted || Status == ClientServiceRequestStatus.Closed)
                    return false;
                if(bReadOnly)
                    return false;
                return true;
            }
        }

        /// <summary>
        /// Fills the localized "not authorized to change" template with the localized object name
        /// and throws it as a SecurityException.
        /// </summary>
        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.ClientServiceRequest")));
        }

        #endregion

        #region "Core Methods"

		public override string ToString()
		{
			return "ClientServiceRequest" + mID.ToString();
		}

		/// <summary>
		/// Two objects are equal only when their runtime types match exactly and their mID values
		/// match; no other field is compared.
		/// </summary>
		public override bool Equals(System.Object obj)
		{
			//check if null
			if(obj == null)
				return false;
			if (this.GetType() != obj.GetType()) return false;
            ClientServiceRequest o = (ClientServiceRequest)obj;
			return this.mID == o.mID;
		}

		/// <summary>
		/// Hashes the same prefix-plus-ID string that ToString returns, so objects that are equal
		/// by ID always get the same hash.
		/// </summary>
		public override int GetHashCode()
		{
			return ("ClientServiceRequest" + mID.ToString()).GetHashCode();
		}
        #endregion
        #region "Search"


        /// <summary>
        /// Returns an empty SearchResult, not null, when the user's right is below ReadOnly, when
        /// no row matches the ID, or when the client's region is not one of the user's regions.
        /// Otherwise it joins title, details and client reference with spaces, trims the text and
        /// passes it to ExtractAndRank with the search terms.
        /// </summary>
        public static SearchResult GetSearchResult(Guid ID, string[] searchTerms)
        {
            if (AyaBizUtils.Right("Object.ClientServiceRequest") < (int)SecurityLevelTypes.ReadOnly)
                return new SearchResult();
            SearchResult oResult = new SearchResult();
            StringBuilder text = new StringBuilder();
            // The LEFT JOIN still returns a row for a request whose client row is missing;
            // aRegionID is read only to run the region check.
            using (SafeDataReader sdr = DBUtil.GetReaderFromSQLString("SELECT aClient.aRegionID, aClientServiceRequest.aCreated, aClientServiceRequest.aModified, aClientServiceRequest.aCreator, aClientServiceRequest.aModifier, aClientServiceRequest.aTitle,  aClientServiceRequest.aDetails, aClientServiceRequest.aClientRef FROM aClientServiceRequest " +
                " LEFT JOIN aClient ON aClientServiceRequest.aClientID = aClient.aID WHERE (aClientServiceRequest.aID = @ID)", ID))
            {
                if (!sdr.Read())
                    return new SearchResult();
                //Check if in territory by fetching Client.RegionID, if exists, and if region is part of user's set of assigned territories contine
                //if not, no readup so return null
                if (!AyaBizUtils.InYourRegion(sdr.GetGuid("aRegionID")))
                    return new SearchResult();
                oResult.Description = sdr.GetString("aTitle");
                text.Append(oResult.Description);
                text.Append(" ");
                text.Append(sdr.GetString("aDetails"));
                text.Append(" ");
                text.Append(sdr.GetString("aClientRef"));
                oResult.Created = DBUtil.ToLocal(sdr.GetSmartDate("aCreated"));
                oResult.Modified = DBUtil.ToLocal(sdr.GetSmartDate("aModified"));
                oResult.Creator = sdr.GetGuid("aCreator");
                oResult.Modifier = sdr.GetGuid("aModifier");
            }
            ExtractAndRank e = new ExtractAndRank();
            e.Process(text.ToString().Trim(), searchTerms);

            oResult.Extract = e.Extract;
            oResult.Rank = e.Ranking;
            oResult.AncestorRootObjectID = ID;
            oResult.AncestorRootObjectType = RootObjectTypes.ClientServiceRequest;
            return oResult;
        }

        #endregion
        #region "Workorder Functions"

    	#region "Accept to this workorder"

    	/// <summary>
    	/// Loads the existing workorder and adds a new item for this request to it through accept.
    	/// </summary>
    	public Workorder AcceptToWorkorder(Guid workorderID)
    	{
    		return accept(Workorder.GetItem(workorderID));
    	}

    	#endregion

    	#region "Accept to new workorder"

    	public Workorder AcceptToNewWorkorder()
    	{
    		Workorder w = null;
			// When a template is resolved for this client, the new workorder is built from that
			// template for the client; when the result is Guid.Empty, a plain Service workorder is
			// created instead.
			Guid newWOTemplateID = TemplateServiceResolver.ResolveTemplate(this.mClientID, Guid.Empty);
			if(newWOTemplateID != Guid.Empty)
				w = Workorder.NewItem(newWOTemplateID, this.mClientID);
			else
				w = Workorder.NewItem(WorkorderTypes.Service);
	        return accept(w);
		}

		#endregion
	    
		#region "Workorder Accept Common Code"

		/// <summary>
		/// For a new workorder, the client, summary, reference and contact name are copied onto the
		/// header and its first item is used. For an existing workorder, a new item is added.
		/// Fields are written directly rather than through the setters, so neither bReadOnly nor
		/// the Accepted lock on Status stops them. The workorder is saved before this object;
		/// MarkDirty makes sure this object's save writes the new status and item link.
		/// </summary>
		private Workorder accept(Workorder w)
		{
			WorkorderItem wi;
			if (w.IsNew)//new workorder, set info from csr
			{
				w.ClientID = this.mClientID;
				w.Summary = this.mTitle;
				w.CustomerReferenceNumber = this.mClientRef;
				if(!string.IsNullOrEmpty(this.mRequestedBy))
					w.CustomerContactName = this.mRequestedBy;
				wi = w.WorkorderItems[0]; //This always relates
			}
			else//existing workorder just add a wo item to it
				wi = w.WorkorderItems.Add(w);
			
			//now set up the wo item with info from csr
			wi.UnitID = mUnitID;
			wi.Summary = mTitle;
			// Example TechNotes text: the localized reference label + ": ABC1" + CRLF + the
			// localized priority + CRLF, then the localized requested-by label + ": Name" + CRLF
			// only when RequestedBy is not empty, and finally the details.
			StringBuilder sb = new StringBuilder();
			sb.Append(LocalizedTextTable.GetLocalizedTextDirect("ClientServiceRequest.Label.CustomerReferenceNumber"));
			sb.Append(": ");
			sb.Append(this.mClientRef);
			sb.Append("\r\n");
			sb.Append(ClientServiceRequest.PriorityLocalized(this.mPriority));
			sb.Append("\r\n");
			if(!string.IsNullOrEmpty(this.mRequestedBy))
			{
				sb.Append(LocalizedTextTable.GetLocalizedTextDirect("ClientServiceRequest.Label.RequestedBy"));
				sb.Append(": ");
				sb.Append(this.mRequestedBy);
				sb.Append("\r\n");
			}
			
			sb.Append(this.mDetails);

			wi.TechNotes = sb.ToString();


			// The item ID is read before the workorder is saved, so it is the ID the in-memory
			// item already holds; it is stored in AWORKORDERITEMID on the next save.
			this.mWorkorderItemID = wi.ID;
			this.mStatus = ClientServiceRequestStatus.Accepted;
            w = (Workorder)w.Save();
			this.MarkDirty();
			this.Save();
			return w;
		}
		/// <summary>
		/// Returns the localized text for NotUrgent, ASAP or Emergency, and an empty string for any
		/// other value.
		/// </summary>
		public static string PriorityLocalized(ClientServiceRequestPriority p)
		{
			switch(p)
			{
				case ClientServiceRequestPriority.NotUrgent:
					return LocalizedTextTable.GetLocalizedTextDirect("ClientServiceRequestPriority.NotUrgent");
				case ClientServiceRequestPriority.ASAP:
					return LocalizedTextTable.GetLocalizedTextDirect("ClientServiceRequestPriority.ASAP");
				case ClientServiceRequestPriority.Emergency:
					return LocalizedTextTable.GetLocalizedTextDirect("ClientServiceRequestPriority.Emergency");
			}
			return "";
		}
		#endregion
		#region "Reject"
		/// <summary>
		/// Bypasses the Status setter and saves at once. When notification is enabled, the save
		/// removes the Created event and sends the CSRRejected client notification.
		/// </summary>
		public void Reject()
		{
			this.mStatus = ClientServiceRequestStatus.Declined;
			this.MarkDirty();
			this.Save();
		}
		#endregion
		

		#endregion
        #region "Factory Methods"
        /// <summary>
        /// An empty client ID throws before any rights check. Creating requires a right above
        /// ReadOnly, and the object initializer replaces the Guid.Empty that the private
        /// constructor put in mClientID.
        /// </summary>
        public static ClientServiceRequest NewItem(Guid clientID)
        {
            if (clientID == Guid.Empty)
                throw new ApplicationException("CLIENT ID NOT VALID");

            if (AyaBizUtils.Right("Object.ClientServiceRequest") > (int)SecurityLevelTypes.ReadOnly)
                return new ClientServiceRequest() { mClientID = clientID };
            else
                throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.ClientServiceRequest")));
        }
        public static ClientServiceRequest GetItem(Guid _ID)
        {
            return GetItemMRU(_ID, true);
        }
        public static ClientServiceRequest GetItemNoMRU(Guid _ID)
        {
            return GetItemMRU(_ID, false);
        }
        /// <summary>
        /// Retrieval needs any right above NoAccess. TrackMRU travels in Criteria so that
        /// DataPortal_Fetch can decide whether to add the ID to the MRU list.
        /// </summary>
        public static ClientServiceRequest GetItemMRU(Guid _ID, bool TrackMRU)
        {
            if (AyaBizUtils.Right("Object.ClientServiceRequest") > (int)SecurityLevelTypes.NoAccess)
                return (ClientServiceRequest)DataPortal.Fetch(new Criteria(_ID, TrackMRU));
            else
                throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.ClientServiceRequest")));

        }
        /// <summary>
        /// Deleting needs a right greater than ReadOnly + 1, which is stricter than creating or
        /// editing. DataPortal_Delete then also refuses requests that are not editable.
        /// </summary>
        public static void DeleteItem(Guid _ID)
        {
            if (AyaBizUtils.Right("Object.ClientServiceRequest") > (int)SecurityLevelTypes.ReadOnly + 1)
                DataPortal.Delete(new Criteria(_ID, true));
            else
                throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDelete"), LocalizedTextTable.GetLocalizedTextDirect("O.ClientServiceRequest")));
        }

		#endregion
		
        #region "Flaggers"
        /// <summary>
        /// The ID is passed on as a workorder ID; ClosedFlagger uses it to find requests linked to
        /// that workorder's items.
        /// </summary>
        public static void CloseFlag(Guid _ID)
        {
            ClosedFlagger.Flag(_ID);
        }
        #endregion

        #region Notification
        /// <summary>
        /// Brief format gives "&lt;created text&gt;-&lt;client name&gt; &lt;priority&gt;" as the
        /// second argument and an empty first argument; it is cut when MaxCharacters is positive,
        /// so a 35-character text with a limit of 20 keeps its first 20 characters. Full format
        /// puts ": client priority" after the created text in the first argument, and the title, a
        /// CRLF and the details in the second.
        /// </summary>
        internal new static NotifyMessage GetNotificationMessage(NotifyMessageRequestData d)
        {
            ClientServiceRequest l = GetItemNoMRU(d.RootObjectID);
            string ClientName = NameFetcher.GetItem("CLIENT", "NAME", l.ClientID).RecordName;

            string texttemplate;
            string fulltext = texttemplate = LocalizedTextTable.GetLocalizedTextDirect("ClientServiceRequest.Label.Event.Created", d.Language);
            NotifyMessage returnMessage = null;
            if (d.Format == NotifyDeliveryMessageFormats.Brief)
            {
                texttemplate = texttemplate + "-" + ClientName + " " + PriorityLocalized(l.Priority);
                if (d.MaxCharacters > 0 && texttemplate.Length > d.MaxCharacters)
                    returnMessage = new NotifyMessage("", texttemplate.Substring(0, d.MaxCharacters));
                else
                    returnMessage = new NotifyMessage("", texttemplate);
            }
            else
            {
                fulltext = fulltext + ": " + ClientName + " " + PriorityLocalized(l.Priority);
                texttemplate = texttemplate + ": " + l.Title + "\r\n" + l.Details;
                returnMessage = new NotifyMessage(fulltext, texttemplate);
            }
            return returnMessage;
        }
        #endregion


        #region "Data Access"

        #region "Fetch"

        /// <summary>
        /// bReadOnly is cleared first so that assigning Title through its property does not throw;
        /// that assignment runs the title rules and marks the object dirty, and MarkOld afterwards
        /// marks it as existing and clean.
        /// </summary>
        protected override void DataPortal_Fetch(Object Criteria)
		{
            bReadOnly = false;
			Criteria crit = (Criteria) Criteria;
            using (SafeDataReader dr = DBUtil.GetReaderFromSQLString("SELECT * FROM ACLIENTSERVICEREQUEST WHERE AID=@ID;", crit.ID))
            {
                // When no row exists, DBUtil.ThrowFetchError is called with the requested ID.
                if (!dr.Read())
                    DBUtil.ThrowFetchError("ClientServiceRequest ID: " + crit.ID.ToString());
                
                mID = dr.GetGuid("AID");
                mCreated = DBUtil.ToLocal(dr.GetSmartDate("ACREATED"));
                mModified = DBUtil.ToLocal(dr.GetSmartDate("AMODIFIED"));
                mCreator = dr.GetGuid("ACREATOR");
                mModifier = dr.GetGuid("AMODIFIER");
                mDetails = dr.GetString("ADETAILS");
                Title = dr.GetString("ATITLE");
                mClientRef = dr.GetString("ACLIENTREF");
                mClientID = dr.GetGuid("ACLIENTID");
                mUnitID = dr.GetGuid("AUNITID");
                mWorkorderItemID = dr.GetGuid("AWORKORDERITEMID");
                // Status and priority are stored as Int16 values and cast straight to the enums.
                mStatus = (ClientServiceRequestStatus)dr.GetInt16("ASTATUS");
                mPriority = (ClientServiceRequestPriority)dr.GetInt16("APRIORITY");
                mRequestedBy = dr.GetString("AREQUESTEDBY");
            }
            MarkOld();
            if (crit.TrackMRU && AyaBizUtils.AllowAutomaticMRUOnUpdate)
                AyaBizUtils.MRU.Add(RootObjectTypes.ClientServiceRequest, mID);
            // Rights are read after loading so that the status checks below can also make the
            // object read-only.
            bReadOnly = (AyaBizUtils.Right("Object.ClientServiceRequest") <= (int)SecurityLevelTypes.ReadOnly);
            if (!bReadOnly)
            {
                if (mStatus == ClientServiceRequestStatus.Accepted || mStatus == ClientServiceRequestStatus.Closed)
                    bReadOnly = true;
            }
		}
		#endregion
		#region Update/Insert
        /// <summary>
        /// For existing rows, DBUtil.CheckSafeToUpdate is given the loaded modified date before
        /// anything is written. A deleted object that was never saved skips the SQL and is only
        /// marked new.
        /// </summary>
        protected override void DataPortal_Update()
        {
            if (!IsNew)
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "ACLIENTSERVICEREQUEST");
            if (IsDeleted)
            {
                if (!IsEditable)
                    throw new ApplicationException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Object.NotDeleteable"), LocalizedTextTable.GetLocalizedTextDirect("O.ClientServiceRequest")));

                // The row and its keywords are deleted in one transaction, so either both go or
                // neither does; notify events are cleared only after the commit.
                if (!IsNew)
                {
                    DBCommandWrapper cmdDel = DBUtil.GetCommandFromSQL("DELETE FROM aClientServiceRequest WHERE aID = @ID;");
                    cmdDel.AddInParameter("@ID", System.Data.DbType.Guid, mID);
                    using (System.Data.IDbConnection cn = DBUtil.DB.GetConnection())
                    {
                        cn.Open();
                        System.Data.IDbTransaction tr = cn.BeginTransaction();
                        try
                        {
                            DBUtil.DB.ExecuteNonQuery(cmdDel, tr);
                            DBUtil.RemoveKeywords(tr, RootObjectTypes.ClientServiceRequest, mID);
                            tr.Commit();
                        }
                        catch
                        {
                            tr.Rollback();
                            throw;
                        }
                        finally
                        {
                            cn.Close();
                        }
                    }
                    if (AyaBizUtils.GlobalSettings.UseNotification)
                        NotifyEvent.RemoveAllEventsForObject(mID);
                }
                MarkNew();
                return;
            }
            // The same moment is written to AMODIFIED as UTC and, after the commit, stored in
            // mModified, so the object holds the value it just wrote.
            DateTime now = DBUtil.CurrentWorkingDateTime;
            DBCommandWrapper cmd = null;
            // The insert sets both creator and modifier to the current user. The update never
            // touches ACREATED or ACREATOR, so the @CREATED parameter is used only by the insert.
            if (IsNew)
                cmd = DBUtil.GetCommandFromSQL(
                    "INSERT INTO ACLIENTSERVICEREQUEST (AID, ATITLE, ADETAILS, ACLIENTID, ACLIENTREF, AREQUESTEDBY, ASTATUS, APRIORITY, AWORKORDERITEMID, AUNITID, ACREATED,AMODIFIED,ACREATOR,AMODIFIER" +
                    " ) VALUES (" +
                    "@ID,@TITLE,@DETAILS,@CLIENTID,@CLIENTREF, @REQUESTEDBY, @STATUS, @PRIORITY, @WORKORDERITEMID, @UNITID, @CREATED,@MODIFIED,@CURRENTUSERID,@CURRENTUSERID" +
                    " )");
            else
                cmd = DBUtil.GetCommandFromSQL(
                    "UPDATE ACLIENTSERVICEREQUEST SET " +
                    "AID=@ID, ATITLE=@TITLE, ADETAILS=@DETAILS, ACLIENTID=@CLIENTID, ACLIENTREF=@CLIENTREF, AREQUESTEDBY=@REQUESTEDBY, ASTATUS=@STATUS,APRIORITY=@PRIORITY, AWORKORDERITEMID=@WORKORDERITEMID, AUNITID=@UNITID, AMODIFIER=@CURRENTUSERID, AMODIFIED=@MODIFIED " +
                    "WHERE AID=@ID"
                );
            cmd.AddInParameter("@ID", System.Data.DbType.Guid, mID);
            cmd.AddLargeStringInParameter("@DETAILS", mDetails);
            cmd.AddInParameter("@TITLE", System.Data.DbType.String, mTitle);
            cmd.AddInParameter("@CLIENTREF", System.Data.DbType.String, mClientRef);
            cmd.AddInParameter("@STATUS", System.Data.DbType.Int16, (int)mStatus);
            cmd.AddInParameter("@PRIORITY", System.Data.DbType.Int16, (int)mPriority);
            cmd.AddInParameter("@CLIENTID", System.Data.DbType.Guid, mClientID);
            cmd.AddInParameter("@UNITID", System.Data.DbType.Guid, mUnitID);
            cmd.AddInParameter("@WORKORDERITEMID", System.Data.DbType.Guid, mWorkorderItemID);
            cmd.AddInParameter("@REQUESTEDBY", System.Data.DbType.String, mRequestedBy);
            cmd.AddInParameter("@CURRENTUSERID", System.Data.DbType.Guid, CurrentUserID);
            cmd.AddInParameter("@CREATED", System.Data.DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
            cmd.AddInParameter("@MODIFIED", System.Data.DbType.DateTime, DBUtil.ToUTC(now));
            using (System.Data.IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                System.Data.IDbTransaction tr = cn.BeginTransaction();
                try
                {
                    DBUtil.DB.ExecuteNonQuery(cmd, tr);
                    // IsNew is read here, before MarkOld, so the keyword step learns whether this
                    // was an insert; reversing these two lines would always pass false. The
                    // keywords come from details, title and client reference.
                    DBUtil.ProcessKeywords(tr, mID, RootObjectTypes.ClientServiceRequest, IsNew, AyaBizUtils.Break(false, mDetails, mTitle, mClientRef));
                    MarkOld();
                    tr.Commit();
                }
                catch 
                { 
                    tr.Rollback();
                    throw;
                }
                finally 
                { 
                    cn.Close();
                }
                mModified.Date = now;
                if (AyaBizUtils.GlobalSettings.UseNotification)
                {
                	// Accepted and Declined requests drop their pending Created event, and any
                	// other status adds or refreshes it. The client notification for either status
                	// is sent on every save made while the request holds that status.
                	if(mStatus == ClientServiceRequestStatus.Accepted || mStatus == ClientServiceRequestStatus.Declined)
                		NotifyEvent.RemoveSpecificEventForObject(mID, (int)ClientServiceRequestEvent.Created);
                	else
                    	NotifyEvent.AddOrUpdateEvent(RootObjectTypes.ClientServiceRequest, mID, (int)ClientServiceRequestEvent.Created);
                	
                	
                	if(mStatus == ClientServiceRequestStatus.Accepted)
                		ClientNotifyEvent.ProcessEvent(ClientNotifyEventType.CSRAccepted, mClientID, Guid.Empty, "", "", this.ClientRef, this.mDetails, Guid.Empty, "", this.mTitle);
                	if(mStatus == ClientServiceRequestStatus.Declined)
                		ClientNotifyEvent.ProcessEvent(ClientNotifyEventType.CSRRejected, mClientID, Guid.Empty, "", "", this.ClientRef, this.mDetails, Guid.Empty, "", this.mTitle);
                	
                }
            }
            if (AyaBizUtils.AllowAutomaticMRUOnUpdate)
                AyaBizUtils.MRU.Add(RootObjectTypes.ClientServiceRequest, mID);
        }
		#endregion
		#region "Delete"
		/// <summary>
		/// The request is loaded first, which needs the retrieve right, so that IsEditable can
		/// refuse Accepted, Closed or read-only requests. The row and keyword deletes share one
		/// transaction, and the MRU entry and notify events are removed afterwards.
		/// </summary>
		protected override void DataPortal_Delete(object Criteria)
		{
			Criteria crit = (Criteria)Criteria;
            //check if deletable
            ClientServiceRequest l = ClientServiceRequest.GetItemNoMRU(crit.ID);
            if (!l.IsEditable)
                throw new ApplicationException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Object.NotDeleteable"), LocalizedTextTable.GetLocalizedTextDirect("O.ClientServiceRequest")));


			DBCommandWrapper cmdDel = DBUtil.GetCommandFromSQL("DELETE FROM aClientServiceRequest WHERE aID = @ID;");
			cmdDel.AddInParameter("@ID", System.Data.DbType.Guid, crit.ID);
            using (System.Data.IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                System.Data.IDbTransaction tr = cn.BeginTransaction();
                try
                {
                    DBUtil.DB.ExecuteNonQuery(cmdDel, tr);
                    DBUtil.RemoveKeywords(tr, RootObjectTypes.ClientServiceRequest, crit.ID);
                    tr.Commit();
                }
                catch
                {
                    tr.Rollback();
                    throw;
                }
                finally
                {
                    cn.Close();
                }
				AyaBizUtils.MRU.Remove(RootObjectTypes.ClientServiceRequest, crit.ID);
                if (AyaBizUtils.GlobalSettings.UseNotification)
                    NotifyEvent.RemoveAllEventsForObject(crit.ID);
			}
		}
		#endregion
        /// <summary>
        /// Serializable because DataPortal carries it to the fetch and delete methods; the delete
        /// path ignores TrackMRU.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            #region "Foreign Criteria"
            public Guid ID;
            public bool TrackMRU;
            public Criteria(Guid _ID, bool _TrackMRU) { ID = _ID; TrackMRU = _TrackMRU; }
            #endregion
        }
        #endregion

        #region "Flaggers"

		/// <summary>
		/// Serializable because DataPortal.Update carries it and then calls its DataPortal_Update.
		/// The query starts from the workorder and left-joins requests by AWORKORDERITEMID, so
		/// items without a request give rows whose AID is read as Guid.Empty. Those rows are
		/// skipped.
		/// </summary>
		[Serializable()]
		[System.ComponentModel.Browsable(false)]
        public class ClosedFlagger
        {
            private Guid _WorkorderID;
            public ClosedFlagger(Guid WorkorderID)
            {
                _WorkorderID = WorkorderID;
            }
            public static void Flag(Guid WorkorderID)
            {
                DataPortal.Update(new ClosedFlagger(WorkorderID));
            }
            public void DataPortal_Update()
            {
                DBCommandWrapper cmd = DBUtil.DB.GetSqlStringCommandWrapper(
                    "SELECT ACLIENTSERVICEREQUEST.AID FROM AWORKORDERITEM " +
                    "RIGHT OUTER JOIN AWORKORDER ON (AWORKORDERITEM.AWORKORDERID = AWORKORDER.AID) " +
                    "LEFT OUTER JOIN ACLIENTSERVICEREQUEST ON (AWORKORDERITEM.AID = ACLIENTSERVICEREQUEST.AWORKORDERITEMID) " +
                    "WHERE AWORKORDER.AID=@WorkorderID "
                );
                cmd.AddInParameter("@WorkorderID", System.Data.DbType.Guid, _WorkorderID);
                List<Guid> clientserviceids = new List<Guid>();
                // All IDs are collected and the reader is closed before any updates run, so the
                // updates do not share the open reader. Each update then runs on its own, outside
                // any transaction.
                using (SafeDataReader sdr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd)))
                {
                    while (sdr.Read())
                        clientserviceids.Add(sdr.GetGuid("AID"));
                }
                foreach (Guid ID in clientserviceids)
                {
                    if (ID != Guid.Empty)
                    {
                        DBCommandWrapper uc = DBUtil.GetCommandFromSQL("UPDATE   ACLIENTSERVICEREQUEST  " +
                            "SET  ACLIENTSERVICEREQUEST.ASTATUS='3' " +
                            "WHERE AID=@CSRID "
                        );
                        uc.AddInParameter("@CSRID", System.Data.DbType.Guid, ID);
                        DBUtil.DB.ExecuteNonQuery(uc);
                    }
                }
            }
        }

		#endregion


		#region "Rules"

		#region "Shared"
		public override bool IsValid
		{
			get {return base.IsValid;}
		}
		public override bool IsDirty
		{
			get {return base.IsDirty;}
		}
		#endregion

		
		
		#endregion


		#region "Constructors"
		/// <summary>
		/// Assigning Title through the setter changes the field from null to "", which runs the
		/// rules and breaks TitleRequired, so a new object is invalid until a title is given.
		/// </summary>
		private ClientServiceRequest()
		{
            bReadOnly = false;
			mID = Guid.NewGuid();
			mCreated = new CSLA.SmartDate(DBUtil.CurrentWorkingDateTime);
			mModified = new CSLA.SmartDate();
			mCreator = Guid.Empty;
			mModifier = Guid.Empty;
			mClientID = Guid.Empty;
			this.Title = "";
		}
		#endregion
		#endregion
	}
}
