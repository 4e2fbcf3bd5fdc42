/*
 * Represents a named category for client notes as a CSLA child object that its owning collection
 * creates, loads and saves inside one transaction. Its only editable value is Name, guarded by a
 * required rule and a 255-character limit. Access follows the "Object.Client" right: 3 or more to
 * create and edit, at least 2 to fetch, with fetched items read-only below 3. Update writes or
 * deletes the aClientNoteType row, with the same modified-time check and UTC conversion used for
 * client notes.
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
    /// Summary description for ClientNoteType.
    /// </summary>
    [Serializable()]
    public class ClientNoteType : BusinessBase
    {

        #region Business Properties and Methods

        //local vars
        private bool bReadOnly;
        /// <summary>
        /// Identity used by Equals, GetHashCode, ToString and every UPDATE or DELETE.
        /// </summary>
        private Guid mID;
        private string mName;
        private SmartDate mCreated;
        private SmartDate mModified;
        private Guid mCreator;
        private Guid mModifier;

        //constructors
        private ClientNoteType()
        { /* require use of factory method */
            // bReadOnly is cleared before Name is set because the setter throws on read-only
            // objects. Assigning the empty name to the null field counts as a change, so a new
            // type starts dirty with NameRequired broken until a name is given.
            MarkAsChild();
            bReadOnly = false;
            mID = Guid.NewGuid();

            Name = "";

            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            // A new type records no creator in memory; the insert still writes the current user to
            // aCreator.
            mCreator = System.Guid.Empty;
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

        public string Name
        {
            get
            {
                return mName;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }

                // Rules are re-checked only on a real change: a 256-character name breaks
                // NameLength, an empty one breaks NameRequired, and a valid name clears both, each
                // tied to the Name property.
                if (mName != value)
                {
                    mName = value;

                    BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,ClientNoteType.Label.Name", "Name", (value.Length == 0));
                    BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,ClientNoteType.Label.Name", "Name", (value.Length > 255));
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Uses the ClientNoteType object label in the not-authorized-to-change message.
        /// </summary>
        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(
                string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"),
                    LocalizedTextTable.GetLocalizedTextDirect("O.ClientNoteType")));
        }

        public override string ToString()
        {
            return "ClientNoteType" + mID.ToString();
        }

        /// <summary>
        /// Equal only when both objects are exactly ClientNoteType and share an ID; the name is not
        /// compared.
        /// </summary>
        public override bool Equals(object obj)
        {
            if ((obj == null) || (this.GetType() != obj.GetType()))
            {
                return false;
            }
            ClientNoteType b = ((ClientNoteType)(obj));
            return (this.mID == b.mID);
        }

        public override int GetHashCode()
        {
            return ("ClientNoteType" + mID.ToString()).GetHashCode();
        }

        #endregion

        #region Factory Methods

        /// <summary>
        /// Internal, for the collection's Add and OnAddNew; a right of 3 or more is needed,
        /// otherwise it throws.
        /// </summary>
        internal static ClientNoteType NewItem()
        {
            if (AyaBizUtils.Right("Object.Client") > 2)
            {
                return new ClientNoteType();
            }
            else
            {
                throw new System.Security.SecurityException(
                    string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"),
                        LocalizedTextTable.GetLocalizedTextDirect("O.ClientNoteType")));
            }
        }


        /// <summary>
        /// Needs a right of at least 2 and a reader already positioned on a row.
        /// </summary>
        public static ClientNoteType GetItem(SafeDataReader dr)
        {
            if (AyaBizUtils.Right("Object.Client") > 1)
            {
                ClientNoteType clientnotetype = new ClientNoteType();
                clientnotetype.Fetch(dr);
                return clientnotetype;
            }
            else
            {
                throw new System.Security.SecurityException(
                    string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"),
                        LocalizedTextTable.GetLocalizedTextDirect("O.ClientNoteType")));
            }
        }


        /// <summary>
        /// Name goes through its setter, which re-runs the name rules and marks the item dirty.
        /// MarkOld then flags it stored and clean, and only after that is bReadOnly set, since
        /// setting it first would make the setter throw for users with a right of 2.
        /// </summary>
        private void Fetch(SafeDataReader dr)
        {
            mID = dr.GetGuid("aID");
            mCreated = (SmartDate)DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mModified = (SmartDate)DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mCreator = dr.GetGuid("aCreator");
            mModifier = dr.GetGuid("aModifier");
            Name = dr.GetString("aName");

            MarkOld();

            bReadOnly = (AyaBizUtils.Right("Object.Client") < 3);

        }


        /// <summary>
        /// Same flow as a client note's save: clean items are skipped, stored ones are checked
        /// against their loaded modified time, deleted ones lose their row, and the rest are
        /// inserted or updated, with no keyword step.
        /// </summary>
        internal void Update(IDbTransaction tr)
        {
            if(!IsDirty)
            {
                return;
            }

            if(!IsNew)
            {
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aClientNoteType");    
            }

            if(IsDeleted)
            {
                if(!IsNew)
                {
                    DBCommandWrapper cm = DBUtil.GetCommandFromSQL("DELETE FROM aClientNoteType WHERE aID = @ID;");

                    cm.AddInParameter("@ID", DbType.Guid, mID);

                    DBUtil.DB.ExecuteNonQuery(cm, tr);
                    
                }
                // Marked new whether or not a row was removed, so the object no longer counts as
                // stored.
                MarkNew();
                return;
            }

            DateTime now = DBUtil.CurrentWorkingDateTime;

            DBCommandWrapper cmd = null;

            if (IsNew)
            {
                cmd = DBUtil.GetCommandFromSQL("INSERT INTO aClientNoteType (" +
                    "aID, " +
                    "aName, " +
                    "aCreated,aModified,aCreator,aModifier" +
                    ") VALUES ("
                    + "@ID,"
                    + "@Name,"
                    + "@Created,"
                    + "@Modified,"
                    + "@CurrentUserID,"
                    + "@CurrentUserID"
                    + ")");
            }
            else
            {
                // The update leaves aCreated and aCreator as stored.
                cmd = DBUtil.GetCommandFromSQL("UPDATE aClientNoteType SET " +
                    "aID=@ID, " +
                    "aName=@Name, " +
                    "aModifier=@CurrentUserID, " +
                    "aModified=@Modified " +
                    "WHERE aID=@ID");
            }

            cmd.AddInParameter("@Name", DbType.String, mName);
            
            cmd.AddInParameter("@ID", DbType.Guid, mID);
            cmd.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
            cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(now));

            DBUtil.DB.ExecuteNonQuery(cmd, tr);

            MarkOld();

            // Keeps the in-memory modified time equal to the time just written, in local form, for
            // the next save's check.
            mModified.Date = now;
        }

        #endregion



    }
}
