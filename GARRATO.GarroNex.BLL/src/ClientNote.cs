/*
 * Represents one note attached to a client as a CSLA child object. The owning collection creates
 * it through NewItem or loads it through GetItem, edits go through setters that mark it dirty, and
 * the collection's transaction later calls Update to insert, update or delete its aClientNote row.
 * Access depends on the numeric "Object.Client" right: 3 or more allows creating and editing, 2
 * allows fetching but leaves the note read-only, and below 2 fetching and searching are refused.
 * Dates are turned to local time when read and back to UTC when written, and each save or delete
 * also rebuilds or removes the note's search keywords.
 */
using System;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Data;
using System.Data.SqlClient;
using System.Security.Principal;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Summary description for ClientNote.
    /// </summary>
    [Serializable()]
    public class ClientNote : BusinessBase
    {

        #region Business Properties and Methods

        //local vars
        private bool bReadOnly;
        /// <summary>
        /// Identity of the note: Equals, GetHashCode and ToString all rest on it, and it is the key
        /// for every UPDATE and DELETE.
        /// </summary>
        private Guid mID;
        private SmartDate mCreated;
        /// <summary>
        /// Empty until the first save; Update sets it after each write so the next
        /// CheckSafeToUpdate call gets the time just written.
        /// </summary>
        private SmartDate mModified;
        private Guid mCreator;
        private Guid mModifier;
        private string mNotes = "";
        /// <summary>
        /// Held in local time; Update converts it to UTC for the aNoteDate column and Fetch
        /// converts it back.
        /// </summary>
        private SmartDate mNoteDate;
        private Guid mClientID;
        private Guid mRootObjectID;
        private RootObjectTypes mRootObjectType;
        /// <summary>
        /// Guid.Empty until a type is chosen, and written to aClientNoteTypeID as it stands.
        /// </summary>
        private Guid mClientNoteTypeID = Guid.Empty;

        //constructors
        private ClientNote()
        { /* require use of factory method */
            // Marking the note as a child means it is saved through its owning collection's
            // transaction. The defaults are a fresh ID, note date and created date set to the
            // working date and time, an empty modified date, the current thread's user as creator
            // and no modifier.
            MarkAsChild();
            bReadOnly = false;
            mID = Guid.NewGuid();
            mNoteDate = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = User.CurrentThreadUserID;
            mModifier = System.Guid.Empty;

        }

        public Guid ID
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

        public Guid Creator
        {
            get
            {
                return mCreator;
            }
        }

        public Guid Modifier
        {
            get
            {
                return mModifier;
            }
        }

        public string Notes
        {
            get
            {
                return mNotes;
            }
            set
            {
                // Read-only notes, fetched with a right below 3, refuse every change by throwing a
                // SecurityException rather than ignoring it.
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }

                // Only a real change marks the note dirty, so assigning the same text gives Update
                // nothing to do.
                if (mNotes != value)
                {
                    mNotes = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Typed as object so the SmartDate's database form passes in and out directly; the setter
        /// compares through SmartDateEquals first, so writing an equal date does not mark the note
        /// dirty.
        /// </summary>
        public object NoteDate
        {
            get { return mNoteDate.DBValue; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }

                if (!AyaBizUtils.SmartDateEquals(mNoteDate, value))
                {
                    mNoteDate.DBValue = value;
                    MarkDirty();
                }
            }
        }

        public Guid ClientID
        {
            get { return mClientID; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }

                if (mClientID != value)
                {
                    mClientID = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Kept as a 16-bit integer in aRootObjectType; Fetch casts it back from GetInt16.
        /// </summary>
        public RootObjectTypes RootObjectType
        {
            get { return mRootObjectType; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
 
                if (mRootObjectType != value)
                {
                    mRootObjectType = value;
                    MarkDirty();
                }
            }
        }

        public Guid RootObjectID
        {
            get { return mRootObjectID; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }

                if (mRootObjectID != value)
                {
                    mRootObjectID = value;
                    MarkDirty();
                }
            }
        }

        public Guid ClientNoteTypeID
        {
            get
            {
                return mClientNoteTypeID;

            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }

                if (mClientNoteTypeID != value)
                {
                    mClientNoteTypeID = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// The message joins two localized texts, the not-authorized-to-change template filled with
        /// the client note list label.
        /// </summary>
        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(
                string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"),
                    LocalizedTextTable.GetLocalizedTextDirect("ClientNote.Label.List")));
        }

        public override string ToString()
        {
            return "ClientNote" + mID.ToString();
        }

        /// <summary>
        /// Equal only when both objects are exactly ClientNote and share an ID; other fields are
        /// not compared, so Contains in the collection finds an edited copy of the same note.
        /// </summary>
        public override bool Equals(object obj)
        {
            if ((obj == null) || (this.GetType() != obj.GetType()))
            {
                return false;
            }
            ClientNote b = ((ClientNote)(obj));
            return (this.mID == b.mID);
        }

        public override int GetHashCode()
        {
            // Hashes the same string ToString returns, so notes that are Equals by ID also share a
            // hash code.
            return ("ClientNote" + mID.ToString()).GetHashCode();
        }

        /// <summary>
        /// Returns an empty SearchResult, not null, when the right is below 2, when no note has
        /// that ID, or when the owning client's region fails InYourRegion. Otherwise the hit is
        /// described by the client's name, points to the client as its ancestor, and carries an
        /// extract and rank for the search terms.
        /// </summary>
        public static SearchResult GetSearchResult(Guid ID, string[] searchTerms)
        {
            if (AyaBizUtils.Right("Object.Client") < 2)
            {
                return new SearchResult();
            }
   
            SearchResult tmp = new SearchResult();
            System.Text.StringBuilder bigS = new System.Text.StringBuilder();
   
            SafeDataReader dr = null;
   
            try
            {
                // The left join fetches the client's name and region with the note, so one query
                // serves both the region check and the description.
                dr = DBUtil.GetReaderFromSQLString("SELECT aClientNote.aCreated, aClientNote.aModified, " + " aClientNote.aCreator, aClientNote.aModifier, " + " aClientNote.aNotes, aClient.aID AS aClientID, aClient.aRegionID, " + " aClient.aName FROM aClientNote LEFT JOIN aClient ON aClientNote.aClientID = aClient.aID WHERE (aClientNote.aID = @ID)", ID);

                if(dr.Read())
                {
                    if(!AyaBizUtils.InYourRegion(dr.GetGuid("aRegionID")))
                    {
                        return new SearchResult();
                    }

                    tmp.Description = dr.GetString("aName");
                    bigS.Append(dr.GetString("aNotes"));
                    tmp.AncestorRootObjectID = dr.GetGuid("aClientID");
                    tmp.AncestorRootObjectType = RootObjectTypes.Client;
                    tmp.Created = (SmartDate)DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                    tmp.Modified = (SmartDate)DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                    tmp.Creator = dr.GetGuid("aCreator");
                    tmp.Modifier = dr.GetGuid("aModifier");
                }
                else
                {
                    return new SearchResult();
                }
            }
            finally
            {
                // Runs on every early return as well as on exceptions, so the reader is closed in
                // each case.
                if (!(dr == null))
                {
                    dr.Close();
                }
            }
      
            ExtractAndRank er = new ExtractAndRank();

            // Only the note text, trimmed, is searched; its Extract and Ranking are copied onto
            // the result.
            er.Process(bigS.ToString().Trim(), searchTerms);

            tmp.Extract = er.Extract;
            tmp.Rank = er.Ranking;
       
            return tmp;
    
        }

        #endregion

        #region Factory Methods

        /// <summary>
        /// Internal so that notes are created through the collection's Add; a right of 3 or more is
        /// needed, anything lower throws with the not-authorized-to-create text.
        /// </summary>
        internal static ClientNote NewItem()
        {
            if (AyaBizUtils.Right("Object.Client") > 2)
            {
                return new ClientNote();
            }
            else
            {
                throw new System.Security.SecurityException(
                    string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"),
                        LocalizedTextTable.GetLocalizedTextDirect("ClientNote.Label.List")));
            }
        }

        /// <summary>
        /// Needs a right of at least 2; the reader must already sit on a row, since Fetch reads the
        /// current row and never advances it.
        /// </summary>
        public static ClientNote GetItem(SafeDataReader dr)
        {
            if (AyaBizUtils.Right("Object.Client") > 1)
            {
                ClientNote clientnote = new ClientNote();
                clientnote.Fetch(dr);
                return clientnote;
            }
            else
            {
                throw new System.Security.SecurityException(
                    string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"),
                        LocalizedTextTable.GetLocalizedTextDirect("ClientNote.Label.List")));
            }
        }

        /// <summary>
        /// Fields are assigned directly rather than through the setters, so loading cannot trip the
        /// read-only check or mark the note dirty.
        /// </summary>
        private void Fetch(SafeDataReader dr)
        {
            mID = dr.GetGuid("aID");
            mCreated = (SmartDate)DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mModified = (SmartDate)DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mCreator = dr.GetGuid("aCreator");
            mModifier = dr.GetGuid("aModifier");
            mClientID = dr.GetGuid("aClientID");
            mClientNoteTypeID = dr.GetGuid("aClientNoteTypeID");
            mNoteDate = (SmartDate)DBUtil.ToLocal(dr.GetSmartDate("aNoteDate"));
            mNotes = dr.GetString("aNotes");
            mRootObjectID = dr.GetGuid("aRootObjectID");
            mRootObjectType = (RootObjectTypes)dr.GetInt16("aRootObjectType");
            
            // Set only after loading: with a right of 2 the note can be shown but its setters
            // throw.
            bReadOnly = (AyaBizUtils.Right("Object.Client") < 3);

            // Flags the note as stored, so its next Update issues an UPDATE rather than an INSERT.
            MarkOld();
        }

        /// <summary>
        /// Called by the owning collection inside its transaction. Clean notes are skipped, stored
        /// ones are first checked with the modified time they were loaded with, deleted ones lose
        /// their row and keywords, and the rest are inserted or updated with keywords rebuilt.
        /// </summary>
        internal void Update(IDbTransaction tr)
        {
            if (!IsDirty)
            {
                return;
            }
            // A new note has no stored row, so there is nothing to check against.
            if (!IsNew)
            {
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aClientNote");
            }

            if (IsDeleted)
            {
                if (!IsNew)
                {
                    DBCommandWrapper cm = DBUtil.GetCommandFromSQL("DELETE FROM aClientNote WHERE aID = @ID;");

                    cm.AddInParameter("@ID", DbType.Guid, mID);

                    DBUtil.DB.ExecuteNonQuery(cm, tr);

                    DBUtil.RemoveKeywords(tr, RootObjectTypes.ClientNote, mID);
                }
                // Marked new whether or not a row was removed, so the object no longer counts as
                // stored.
                MarkNew();
                return;
            }

            // One timestamp serves both the aModified column and mModified at the end, keeping the
            // two in step.
            DateTime now = DBUtil.CurrentWorkingDateTime;

            DBCommandWrapper cmd = null;

            if (IsNew)
            {
                // The single @CurrentUserID value fills both aCreator and aModifier on insert.
                cmd = DBUtil.GetCommandFromSQL("INSERT INTO aClientNote (aID, aNoteDate, aNotes, aClientNoteTypeID, aClientID, aRootObjectID," + "aRootObjectType, aCreated,aModified,aCreator,aModifier) VALUES (@ID,@NoteDate, @Notes,@ClientNoteTypeID,@ClientID,@RootObjectID, @RootObjectType,@Created,@Modified,@CurrentUserID,@CurrentUserID)");
            }
            else
            {
                // The update leaves aCreated and aCreator as stored and rewrites aModifier and
                // aModified.
                cmd = DBUtil.GetCommandFromSQL("UPDATE aClientNote SET aID=@ID, aNoteDate=@NoteDate, aNotes=@Notes, aClientNoteTypeID=@ClientNoteTypeID, aClientID=@ClientID, aRootObjectID=@RootObjectID, "
                    + " aRootObjectType=@RootObjectType, aModifier=@CurrentUserID, "
                    + " aModified=@Modified WHERE aID=@ID");
            }

            // The same parameter set is bound for both statements; the UPDATE text does not refer
            // to @Created.
            cmd.AddInParameter("@NoteDate", DbType.DateTime, DBUtil.ToUTC(mNoteDate).DBValue);
            cmd.AddLargeStringInParameter("@Notes", mNotes);
            cmd.AddInParameter("@ClientNoteTypeID", DbType.Guid, mClientNoteTypeID);
            cmd.AddInParameter("@ClientID", DbType.Guid, mClientID);
            cmd.AddInParameter("@RootObjectID", DbType.Guid, mRootObjectID);
            cmd.AddInParameter("@RootObjectType", DbType.Int16, (int)mRootObjectType);
            cmd.AddInParameter("@ID", DbType.Guid, mID);
            cmd.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
            cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(now));

            DBUtil.DB.ExecuteNonQuery(cmd, tr);

            // IsNew is read here, before MarkOld below clears it, so ProcessKeywords still learns
            // whether this save was an insert; the keywords come from the note text.
            DBUtil.ProcessKeywords(tr, mID, RootObjectTypes.ClientNote, IsNew,
                AyaBizUtils.Break(false, mNotes));

            MarkOld();

            // Kept in local time while the column received UTC, matching what Fetch would read
            // back through ToLocal.
            mModified.Date = now;

        }

        #endregion
    }
}
