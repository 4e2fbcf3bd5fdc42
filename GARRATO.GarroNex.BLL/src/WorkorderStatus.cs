/*
 * Holds one work order status row (name, description, colour value, active flag and creation and
 * modification stamps) as an editable child object that a parent collection loads and saves.
 * Stored rows come in through GetItem, which checks the caller's right and then copies reader
 * columns in Fetch. New rows come from NewItem. Setters refuse changes once Fetch has marked the
 * object read-only; otherwise they record each real change with MarkDirty. The owner runs Update
 * inside its transaction, which deletes, inserts or updates the row depending on IsDeleted and
 * IsNew, then keeps the modified time it wrote.
 */
using System;
using System.Text;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Data;

namespace GARRATO.GarroNex.BLL
{
    [Serializable]
    public class WorkorderStatus : BusinessBase
    {

        #region Business methods
        //just in case we ever use the internal load/save methods
        private bool bReadOnly = false;
        private Guid mID;
        private SmartDate mCreated;
        private SmartDate mModified;
        private Guid mCreator;
        private Guid mModifier;
        private string mName;
        private int mARGB;
        private bool mActive;
        /// <summary>
        /// Starts empty, so a new status that never gets a description reaches Update with an empty
        /// string rather than null.
        /// </summary>
        private string mDescription = "";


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
                if (mName != value)
                {
                    mName = value;
                    // Both rules are asserted again on every real change, so a rule clears as soon
                    // as a later value passes it. Example: setting "" breaks NameRequired, and
                    // then setting "Open" clears it; a 256-character name breaks NameLength.
                    BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,WorkorderStatus.Label.Name", "Name", value.Length == 0);
                    BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,WorkorderStatus.Label.Name", "Name", value.Length > 255);
                    MarkDirty();
                }
            }
        }

        public string Description
        {
            get
            {
                return mDescription;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }

                if (mDescription != value)
                {
                    mDescription = value;
                    MarkDirty();
                }
            }
        }


        public int ARGB
        {
            get
            {
                return mARGB;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }

                if (mARGB != value)
                {
                    mARGB = value;
                    MarkDirty();
                }
            }
        }

        public bool Active
        {
            get
            {
                return mActive;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }

                if (mActive != value)
                {
                    mActive = value;
                    MarkDirty();
                }
            }
        }


        /// <summary>
        /// Builds a localized not-authorized-to-change message that names the work order status
        /// object and throws it as a SecurityException.
        /// </summary>
        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderStatus")));
        }


        #endregion

        #region Constructors
        /// <summary>
        /// Private, so objects come only from NewItem or GetItem. MarkAsChild makes this a child
        /// object that is saved through its parent. Name is assigned through the setter rather than
        /// the field so the name rules run: mName starts null and "" differs from it, so
        /// NameRequired is broken and a fresh status stays invalid until it is named. ARGB starts
        /// at -1, Active at false, and Modified stays empty until the first save.
        /// </summary>
        private WorkorderStatus()
        {
            MarkAsChild();

            bReadOnly = false;
            mID = Guid.NewGuid();
            Name = "";
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;
            mARGB = -1;

        }

        #endregion

    
        #region Overrides

        public override string ToString()
        {
            return "WorkorderStatus" + mID.ToString();
        }

        /// <summary>
        /// Identity is the ID alone, so two instances loaded separately for the same row are equal.
        /// GetHashCode hashes the same ID-based string, so equal objects share a hash code.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (obj == null || GetType() != obj.GetType()) return false;

            WorkorderStatus c = (WorkorderStatus)obj;
            return (mID == c.mID);
        }

        public override int GetHashCode()
        {
            return ("WorkorderStatus" + mID.ToString()).GetHashCode();
        }
        #endregion

        #region Factory Methods

        /// <summary>
        /// Creating a status requires a right above ReadOnly. Otherwise a SecurityException with a
        /// localized not-authorized-to-create message is thrown and no object is made.
        /// </summary>
        internal static WorkorderStatus NewItem()
        {
            //test security here cause no other way
            if (AyaBizUtils.Right("Object.WorkorderStatus") > (byte)SecurityLevelTypes.ReadOnly)
            {
                return new WorkorderStatus();
            }
            else
            {
                throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderStatus")));
            }
        }

        /// <summary>
        /// Reading needs any right above NoAccess. The reader must already be positioned on a row;
        /// only that current row is read and the reader is not advanced.
        /// </summary>
        public static WorkorderStatus GetItem(SafeDataReader dr)
        {
            //test security here cause no other way
            if (AyaBizUtils.Right("Object.WorkorderStatus") > (byte)SecurityLevelTypes.NoAccess)
            {
                WorkorderStatus i = new WorkorderStatus();
                i.Fetch(dr);
                return i;
            }
            else
            {
                throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderStatus")));
            }
        }

        public static bool Exists(Guid WorkorderStatusID)
        {
            return WorkorderStatusExistanceChecker.WorkorderStatusExists(WorkorderStatusID);
        }

        public static Guid GetIDFromName(String Name)
        {
            return GuidFetcher.GetItem("AWORKORDERSTATUS", "ANAME", Name);
        }

        #endregion

        #region Data Access

        /// <summary>
        /// Name and Description go through their setters, which runs the name rules on the stored
        /// value but also calls MarkDirty. MarkOld afterwards clears the new and dirty state, so a
        /// freshly loaded status is not saved again unchanged. bReadOnly must be set last, because
        /// setting it before the setters would make them throw for a user without write rights.
        /// Both stamps are converted to local time as they are read.
        /// </summary>
        private void Fetch(SafeDataReader dr)
        {
            mID = dr.GetGuid("aID");
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));//change to local time
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));//change to local time
            mCreator = dr.GetGuid("aCreator");
            mModifier = dr.GetGuid("aModifier");
            Name = dr.GetString("aName");
            Description = dr.GetString("aDescription");
            mARGB = dr.GetInt32("AARGB");
            mActive = dr.GetBoolean("AACTIVE");
            MarkOld();
            bReadOnly = (AyaBizUtils.Right("Object.WorkorderStatus") < (byte)SecurityLevelTypes.ReadWrite);
        }

        /// <summary>
        /// The owning collection calls this with its open transaction, and nothing is committed
        /// here. A clean object is skipped entirely. For an existing row the out-of-date check runs
        /// with the loaded modified time before either the delete path or the write path.
        /// </summary>
        internal void Update(IDbTransaction tr)
        {
            //is it dirty?
            if (!IsDirty)
                return;
            //check out of date
            if (!IsNew)
                DBUtil.CheckSafeToUpdate(mModified.Date, this.mID, "aWorkorderStatus");
            //If it's marked for deletion then delete it and return
            if (IsDeleted)
            {
                // A status that is deleted while still new was never inserted, so only its
                // in-memory state changes. MarkNew afterwards leaves the object new, so a later
                // Update would insert rather than update it.
                if (!IsNew) //not new so it's in the database already and needs to be deleted, if it is new then just forget it not in db yet
                {
                    DBCommandWrapper cmdDel = DBUtil.GetCommandFromSQL("DELETE FROM aWorkorderStatus WHERE aID = @ID;");
                    cmdDel.AddInParameter("@ID", DbType.Guid, mID);
                    DBUtil.DB.ExecuteNonQuery(cmdDel, tr);
                }
                MarkNew();//so it can be reused?
                return;
            }//if Delete
            // One timestamp serves the whole save: it is written to aModified after conversion to
            // UTC, and then it is kept in mModified.
            System.DateTime dtutcnow = DBUtil.CurrentWorkingDateTime;
            //not dirty and not deleted then must be an object modified, created,
            //If it's new it needs to be added so, cool
            DBCommandWrapper cmd = null;
            if (IsNew)
            {
                // On insert the current user is written as both creator and modifier, and the
                // created time comes from mCreated.
                cmd = DBUtil.GetCommandFromSQL("INSERT INTO aWorkorderStatus (aID, aName, aDescription,  AARGB, AACTIVE, aCreated,aModified,aCreator,aModifier) VALUES (@ID,@Name,@Description,@ARGB,@Active,@Created,@Modified,@CurrentUserID,@CurrentUserID)");
            }
            else
            {
                // The update statement leaves aCreated and aCreator untouched; the @Created
                // parameter added below is used only by the insert statement.
                cmd = DBUtil.GetCommandFromSQL("UPDATE aWorkorderStatus SET aID=@ID, aName=@Name, aDescription=@Description, AARGB=@ARGB, AACTIVE=@Active, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
            }
            cmd.AddInParameter("@Name", DbType.String, mName);
            cmd.AddInParameter("@Active", DbType.Boolean, mActive);
            cmd.AddInParameter("@ARGB", DbType.Int32, mARGB);
            cmd.AddLargeStringInParameter("@Description", mDescription);

            cmd.AddInParameter("@ID", DbType.Guid, mID);
            cmd.AddInParameter("@CurrentUserID", DbType.Guid, base.CurrentUserID);
            cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));//always update created to keep consistent with modified, won't hurt anything because modifies happen fast
            cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtutcnow));

            DBUtil.DB.ExecuteNonQuery(cmd, tr);

            //mark old
            MarkOld();
            // Keeping the new modified time lets the next Update's out-of-date check compare
            // against the value this save wrote, rather than the one loaded earlier.
            mModified.Date = dtutcnow;
        }//update

        #endregion

    }//WorkorderStatus
}//ns
