/*
 * Keeps one memo sent between users as an editable business object, with its own create, fetch,
 * save and delete paths through the DataPortal. Factory methods check the current user's Memo
 * right before building a new memo, fetching one by ID through the private Criteria, or deleting
 * one. DataPortal_Fetch loads the aMemo row, and DataPortal_Update writes an INSERT or UPDATE
 * together with search keywords in one transaction. Every setter reads the bReadOnly field, so
 * edits stop once a fetch decides the user may only read. MemoFlagger sets the viewed or replied
 * column directly without loading the memo, while GetSearchResult and GetNotificationMessage build
 * search hits and notification text from stored memos.
 */
using System;
using CSLA;
using CSLA.Data;
using System.Data;
using System.Security;
using System.Text;
using GARRATO.GarroNex.BLL;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Identity is the mID Guid alone: Equals and GetHashCode use only it, so two instances loaded
	/// from the same row compare equal even after different edits.
	/// </summary>
	[Serializable()]
		public class Memo : BusinessBase
	{

#region Business Properties and Methods

        /// <summary>
        /// When true, every setter throws through ThrowSetError instead of assigning. It is false
        /// for new memos and is set only at the end of DataPortal_Fetch, from the user's Memo
        /// right.
        /// </summary>
        private bool bReadOnly = false;

		private Guid mID;
		private SmartDate mCreated;
		private SmartDate mModified;
		private Guid mCreator;
		private Guid mModifier;
		private string mSubject;
		/// <summary>
		/// Starts as "" so the constructor's Message = "" finds no change and does not call
		/// MarkDirty through that setter.
		/// </summary>
		private string mMessage = "";		
		private Guid mFromID;
		private Guid mToID;
		private bool mViewed;
		private bool mReplied;

		/// <summary>
		/// Reachable only through NewItem or the DataPortal. The sender defaults to the current
		/// user and the created time to the working date and time, while mToID stays Guid.Empty
		/// until it is set.
		/// </summary>
		private Memo()
		{
			bReadOnly = false;
			mID = Guid.NewGuid();
			// Goes through the property so the required-subject rule runs. mSubject starts null,
			// null != "" is true, and Assert gets a zero length, so a new memo carries a broken
			// SubjectRequired rule until a subject is entered.
			Subject = "";
			Message = "";
			mViewed = false;
			mFromID = CurrentUserID;
			mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
			// An empty SmartDate stands for a memo never saved; DataPortal_Update fills it in
			// after a successful save.
			mModified = new SmartDate();
			mCreator = Guid.Empty;
			mModifier = Guid.Empty;
		}

		#region Standard Properties
		public Guid ID
		{
			get{ return mID; }
		}
		
		public string Created
		{
			get{ return mCreated.ToString();}
		}
		/// <summary>
		/// Write-only access to the creation date: a differing value replaces mCreated and marks
		/// the object dirty. It reaches aCreated only through the INSERT, because the UPDATE
		/// statement does not touch that column.
		/// </summary>
		public SmartDate zInternal
		{
			set
			{
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
				if (mCreated != value)
				{					
					mCreated=value;
					MarkDirty();
				}
			}
		}
		
		public string Modified
		{
			get{ return mModified.ToString();}
		}

		public Guid Creator
		{
			get{ return mCreator; }
		}
		public Guid Modifier
		{
			get{ return mModifier; }
		}
		#endregion


		//CUSTOM PROPERTIES

		public string Subject
		{
			get{ return mSubject;}
			set
			{
                // Every setter follows the same order. The read-only check throws before any
                // change, an equal value is ignored so the object stays clean, and only a real
                // change calls MarkDirty.
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
				if (mSubject!=value)
				{
					mSubject = value;
					// The rule is re-evaluated only when the value actually changes. An empty
					// string breaks it and any non-empty string clears it.
					BrokenRules.Assert("SubjectRequired", "Error.Object.RequiredFieldEmpty,Memo.Label.Subject", "Subject", value.Length == 0);
					MarkDirty();
				}
			}
		}

		public string Message
		{
			get{ return mMessage;}
			set
			{
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
				if (mMessage!=value)
				{
					mMessage = value;					
					MarkDirty();
				}
			}
		}

		public Guid FromID
		{
			get{ return mFromID;}
			set
			{
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
				if (mFromID!=value)
				{
					mFromID= value;					
					MarkDirty();
				}
			}
		}
		public Guid ToID
		{
			get{ return mToID;}
			set
			{
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
				if (mToID!=value)
				{
					mToID= value;					
					MarkDirty();
				}
			}
		}

		public bool Viewed
		{
			get{ return mViewed;}
			set
			{
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
				if (mViewed!=value)
				{
					mViewed = value;					
					MarkDirty();
				}
			}
		}


		/// <summary>
		/// Has no setter. The column changes only through FlagMessageReplied, which writes to the
		/// database directly, so this value reflects the last fetch.
		/// </summary>
		public bool Replied
		{
			get{ return mReplied;}			
		}
        
        /// <summary>
        /// Inserts the localized object name into the localized not-authorized-to-change format.
        /// Because this always throws, the return that follows each call in the setters is never
        /// reached.
        /// </summary>
        void ThrowSetError()
        {
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.Memo")));
        }

		public override string ToString()
		{
            return "Memo" + mID.ToString();
		}

		public override bool Equals(object obj)
		{
			if (obj==null || GetType()!= obj.GetType())
				return false;
			Memo t = (Memo) obj;
			return mID == t.mID;
		}

		public override int GetHashCode()
		{
            // Hashes the same text that ToString returns, so it agrees with Equals, which also
            // compares only mID.
            return ("Memo" + mID.ToString ()).GetHashCode ();
		}

		/// <summary>
		/// Returns a filled SearchResult only when the user has at least read access, the row
		/// exists, and the user is an administrator or matches the row's from or to column. Each
		/// failed condition returns an empty SearchResult instead of throwing.
		/// </summary>
		public static SearchResult GetSearchResult(Guid ID, string[] searchTerms)
		{

            SearchResult M = new SearchResult();
			//Check user right first of all
            if (AyaBizUtils.Right("Object.Memo") < (int)AyaBizUtils.AccessLevels.ReadAccess)
            {
                // An empty result, not an exception, lets the caller pass over items the user may
                // not read.
                return new SearchResult();
            }

            //Get the message with a datareader
            string sqlString = null;
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            SafeDataReader dr = null;
            Guid sentBy = System.Guid.Empty;
            Guid sentTo = System.Guid.Empty;



            sqlString = "SELECT aID, aCreated, aModified, aCreator, aModifier, aSubject,  aMessage, aFromID, aToID FROM aMemo WHERE (aID = @ID)";
            try
            {
                dr = DBUtil.GetReaderFromSQLString(sqlString, ID);
                if (dr.Read())
                {
                    M.Description = dr.GetString("aSubject");
                    // Subject and message are joined with a space into the text that
                    // ExtractAndRank searches. For example, subject "Hi" with an empty message
                    // gives "Hi ", which is trimmed to "Hi" before processing.
                    sb.Append(M.Description);
                    sb.Append(" ");
                    sb.Append(dr.GetString("aMessage"));
                    // These two values feed only the ownership check below. That check compares
                    // the user against each of them, so a match on either column grants access.
                    sentTo = dr.GetGuid("aFromID");
                    sentBy = dr.GetGuid("aToID");
                    // Stored dates are converted to local time for display.
                    M.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated")); 
                    M.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified")); 
                    M.Creator = dr.GetGuid("aCreator");
                    M.Modifier = dr.GetGuid("aModifier");
                }
                else
                {
                    //Invalid result, 
                    return new SearchResult();
                }
            }
            finally
            {
                // The reader is closed even on the early return in the else branch, because
                // finally still runs.
                if (dr != null)
                {
                    dr.Close();
                }
            }


            //Check ownership
            //If this is the owner or the recipient then allow otherwise return null object
            //System admin has access to all
            if (User.IsAdmin == false && User.CurrentThreadUserID != sentBy && User.CurrentThreadUserID != sentTo)
            {
                return new SearchResult();
            }

            //At this point this user is allowed to access this item, so we no longer worry about their access level
            ExtractAndRank ear = new ExtractAndRank();
            // Extract and Ranking come from the combined text matched against the caller's terms.
            // The ancestor fields point back to this memo so the hit can open it.
            ear.Process(sb.ToString().Trim(), searchTerms);
            M.Extract = ear.Extract;
            M.Rank = ear.Ranking;
            M.AncestorRootObjectID=ID;
            M.AncestorRootObjectType = RootObjectTypes.Memo;
            return M;

		}		


		#endregion
		
		#region Factory Methods

		/// <summary>
		/// A generator process, or a Memo right strictly above read access, may create a memo;
		/// other users get a SecurityException. The memo exists only in memory until it is saved.
		/// </summary>
		public static Memo NewItem()
		{
            if (AyaBizUtils.IsGenerator || AyaBizUtils.Right("Object.Memo") > (int)AyaBizUtils.AccessLevels.ReadAccess)
            {
                return new Memo();
            }
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.Memo")));
		}

		/// <summary>
		/// Fetches only when the second argument equals the fixed Guid below; any other value
		/// throws SecurityException before the database is touched. No right level is checked here.
		/// </summary>
		public static Memo GetItem(Guid _ID, Guid __ID)
		{            
            if (__ID == new Guid("{BD608E8A-820C-46D1-9D81-4CCB6E71B213}"))
			{
				return (Memo) DataPortal.Fetch(new Criteria(_ID));			
			}
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.Memo")));
		}

		public static void DeleteItem(Guid _ID)
		{
			
            // Deletion needs a Memo right value above 3. There is no sender or recipient check on
            // this path.
            if (AyaBizUtils.Right("Object.Memo") > 3)
            {
                //Drill for addtional rights to make sure user can delete this item
                //There are none, they either can or can't at this stage
                DataPortal.Delete(new Criteria(_ID));
                return;
            }
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDelete"), LocalizedTextTable.GetLocalizedTextDirect("O.Memo")));                		
		}		

        /// <summary>
        /// Both flag methods skip loading and saving a Memo and make no right check of their own. A
        /// Memo already loaded keeps its old mViewed or mReplied value until it is fetched again.
        /// </summary>
        public static void FlagMessageRead(System.Guid _MemoID)
        {
            MemoFlagger.SetMemoFlags(_MemoID, true, false);
        }
        public static void FlagMessageReplied(System.Guid _MemoID)
        {
            MemoFlagger.SetMemoFlags(_MemoID, false, true);
        }

		#endregion
		
		#region Data Access

		/// <summary>
		/// Carries only the memo ID to DataPortal_Fetch and DataPortal_Delete, and is serializable
		/// so it can travel with the DataPortal request.
		/// </summary>
		[Serializable()]
		private class Criteria
		{
			public Guid ID;			
			public Criteria(Guid _ID)
			{
				ID = _ID;
			}
		}


        /// <summary>
        /// A small object sent through DataPortal.Update. Its own DataPortal_Update runs a
        /// single-column UPDATE that sets aViewed or aReplied to true, and it never clears a flag.
        /// </summary>
        [Serializable()]
        [System.ComponentModel.Browsable(false)]
        public class MemoFlagger
        {
            private bool _SetRead;
            private bool _SetReplied;
            private Guid _MemoID;

            public MemoFlagger(Guid MemoID, bool SetRead, bool SetReplied)
            {
                _MemoID = MemoID;
                _SetRead = SetRead;
                _SetReplied = SetReplied;
            }

            public static void SetMemoFlags(Guid MemoID, bool SetRead, bool SetReplied)
            {
                DataPortal.Update(new MemoFlagger(MemoID, SetRead, SetReplied));
            }

            public void DataPortal_Update()
            {
                GARRATO.Data.DBCommandWrapper cm = null;
                // FlagMessageRead and FlagMessageReplied each pass exactly one true flag, which
                // selects one of the two statements.
                if (_SetRead)
                {
                    cm = DBUtil.GetCommandFromSQL("UPDATE aMemo SET aViewed=@TRUE WHERE aID=@ID;");
                }
                if (_SetReplied)
                {
                    cm = DBUtil.GetCommandFromSQL("UPDATE aMemo SET aReplied=@TRUE WHERE aID=@ID;");
                }


                // Parameters are added after the statement is chosen because both statements use
                // the same @ID and @TRUE names.
                cm.AddInParameter("@ID", DbType.Guid, _MemoID);
                cm.AddInParameter("@TRUE", DbType.Boolean, true);
                DBUtil.DB.ExecuteNonQuery(cm);
            }
        }

		/// <summary>
		/// Called by the server to retrieve field values
		/// </summary>
		protected override void DataPortal_Fetch(object Criteria)
		{
            // Cleared first so the Subject property assignment below does not throw when an object
            // is reloaded.
            bReadOnly = false;
			Criteria crit = (Criteria) Criteria;

			SafeDataReader dr = null;
			try
			{
				dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aMemo WHERE aID=@ID;",crit.ID);
				if(!dr.Read())
                {
                    DBUtil.ThrowFetchError("Memo ID: " + crit.ID.ToString());
                }

				mID = dr.GetGuid("aID");
				mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
				mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
				mCreator = dr.GetGuid("aCreator");
				mModifier = dr.GetGuid("aModifier");
				// Subject goes through its setter so the required-subject rule is evaluated for
				// the stored value. The other fields are assigned directly and raise no rules.
				Subject = dr.GetString("aSubject");
				mMessage = dr.GetString("aMessage");
				mFromID = dr.GetGuid("aFromID");
				mToID = dr.GetGuid("aToID");
				mViewed = dr.GetBoolean("aViewed");
				mReplied = dr.GetBoolean("aReplied");

			}
			finally
			{
				if(dr!=null)
                {
                    dr.Close();
                }
			}
			

			// Marks the object as existing and clean, so a later save takes the UPDATE path.
			MarkOld();

            // Applied last so the loading assignments above are not blocked. A Memo right value
            // below 3 makes every later setter throw.
            bReadOnly = (AyaBizUtils.Right("Object.Memo") < 3);
		}


		/// <summary>
		/// Saves through one transaction: the INSERT or UPDATE and the keyword indexing of subject
		/// and message are committed together or rolled back together.
		/// </summary>
		protected override void DataPortal_Update()
		{
			//check concurrency
			if(!IsNew)
            {
                // For an existing memo, passes the modified time loaded at fetch, along with the
                // ID and table name, to the concurrency check before writing. A new memo has
                // nothing to compare.
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aMemo");
            }

			// A deleted memo is not removed on this path; it throws instead, so deletion happens
			// only through DeleteItem.
			if (IsDeleted)
            {
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.Memo")));
            }
            
            
            //Save this value for return
            System.DateTime i_oDT = DBUtil.CurrentWorkingDateTime;
                        
#region Create the Save Command

			// The UPDATE leaves aCreated, aCreator and aReplied unchanged, so only the INSERT sets
			// those columns.
			GARRATO.Data.DBCommandWrapper cm = null;
			if(IsNew)
			{
				//Create the insert command
                cm = DBUtil.GetCommandFromSQL("INSERT INTO aMemo (aID, aSubject, aMessage, aFromID, aToID, aViewed, aReplied, aCreator,aModifier,aCreated, aModified) VALUES (@ID,@Subject,@Message,@FromID,@ToID,@Viewed,@Replied,@CurrentUserID,@CurrentUserID,@Created,@Modified);");

			}
			else
			{

				//Create the UPDATE statement  			
                cm = DBUtil.GetCommandFromSQL("UPDATE aMemo SET aID=@ID, aSubject=@Subject, aMessage=@Message, aFromID=@FromID, aToID=@ToID, aViewed=@Viewed, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID;");
			}


			//ADD PARAMETERS
			cm.AddInParameter("@ID", DbType.Guid, mID);
			cm.AddInParameter("@Subject", DbType.String, mSubject);
			cm.AddLargeStringInParameter("@Message", mMessage);
			cm.AddInParameter("@FromID", DbType.Guid, mFromID);
			cm.AddInParameter("@ToID", DbType.Guid, mToID);
			cm.AddInParameter("@Viewed", DbType.Boolean, mViewed);
			// Always false. Only the INSERT uses it, so a new memo starts unreplied and a later
			// save never changes the replied flag.
			cm.AddInParameter("@Replied", DbType.Boolean, false);
			// The same user ID fills both creator and modifier on insert, and only the modifier on
			// update.
			cm.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);		
			cm.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue); //UTC  
			// The working time captured above is written here and copied into mModified after the
			// commit, so the value in memory matches the stored one.
			cm.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(i_oDT)); //UTC  

#endregion

            using (IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction tx = cn.BeginTransaction();
                try
                {
                    DBUtil.DB.ExecuteNonQuery(cm, tx);

                    //Process keywords
                    DBUtil.ProcessKeywords(tx, mID, RootObjectTypes.Memo, IsNew, AyaBizUtils.Break(false, mSubject, mMessage));

                    MarkOld();
                    tx.Commit();
                }
                catch
                {
                    tx.Rollback();
                    throw;
                }
                finally
                {
                    cn.Close();
                }
                // Reached only after a successful commit, because any failure is rethrown from the
                // catch.
                mModified.Date = i_oDT;

                //NOTIFICATION
                //Add/Update notify event if appropriate
                if (AyaBizUtils.GlobalSettings.UseNotification)
                {
                    // Runs on every save, whether insert or update, and registers the created
                    // event against the recipient mToID.
                    NotifyEvent.AddOrUpdateEvent(RootObjectTypes.Memo, mID, (int)MemoEvent.Created, mToID, new SmartDate(), Guid.Empty);
                }

                //NOTE: no concurrency value update
                //BECAUSE WE'RE DONE WITH THIS OBJECT
            }//end using
		}


		/// <summary>
		/// Removes the row and its keywords in one transaction. Notify events are removed only
		/// after the commit, and only when notifications are on.
		/// </summary>
		protected override void DataPortal_Delete(object Criteria)
		{
			//NOTE: DONT call checkconcurrency because we might be deleting a datahaspendingupdates item
			//and it won't match because it was updated as part of the delete preprocess

			Criteria crit = (Criteria) Criteria;

            GARRATO.Data.DBCommandWrapper cm = DBUtil.GetCommandFromSQL("DELETE FROM aMemo WHERE aID = @ID;");
			cm.AddInParameter("@ID", DbType.Guid, crit.ID);

            using (IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction tx = cn.BeginTransaction();
                try
                {
                    DBUtil.DB.ExecuteNonQuery(cm, tx);
                    //Remove keywords after we are sure the save went through
                    DBUtil.RemoveKeywords(tx, RootObjectTypes.Memo, crit.ID);
                    tx.Commit();
                }
                catch
                {
                    tx.Rollback();
                    throw;
                }
                finally
                {
                    cn.Close();
                }

                //NOTIFICATION	- remove any notify event for this object	
                if (AyaBizUtils.GlobalSettings.UseNotification)
                {
                    NotifyEvent.RemoveAllEventsForObject(crit.ID);
                }

            }//end using




		}
		#endregion

        #region Notification
        /// <summary>
        /// Loads the memo through MemoFetcher in the request's language, which applies
        /// MemoFetcher's own right and recipient checks, then builds brief or full text.
        /// </summary>
        internal static NotifyMessage GetNotificationMessage(NotifyMessageRequestData d)
        {
            //Instantiate your item fetcher class (localized per user)
            MemoFetcher I = MemoFetcher.GetItem(d.RootObjectID, d.Language);

            //Fill in the name and other details as appropriate        
            string cname = LocalizedTextTable.GetLocalizedTextDirect("O.Memo", d.Language);

            NotifyMessage m = null;
            //Return the message in the format requested (optional)
            if (d.Format == NotifyDeliveryMessageFormats.Brief)
            {
                //Put fields together if applicable
                cname = cname + "-" + I.From + "-" + I.Subject;
                //validate it isn't too long (some will have no truncation)
                if (d.MaxCharacters > 0 && cname.Length > d.MaxCharacters)
                {
                    // Brief text is the localized type name, sender and subject joined by hyphens,
                    // cut down when MaxCharacters is positive. For example, a 40-character line
                    // with MaxCharacters 20 keeps the first 20 characters; zero or less means no
                    // limit.
                    m = new NotifyMessage("", cname.Substring(0, d.MaxCharacters));
                }
                else
                {
                    m = new NotifyMessage("", cname);
                }
            }
            else
            {
                //You can construct the long message format here too as appropriate
                cname = cname + "\r\n" + I.Header + "\r\n\r\n" + I.Message;
                // The full format uses the subject as the message title, and the type name, Header
                // block and body as the text.
                m = new NotifyMessage(I.Subject, cname);
            }
            return m;
        }
        #endregion

    }
}
