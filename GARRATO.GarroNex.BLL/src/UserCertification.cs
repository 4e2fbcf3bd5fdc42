/*
 * Represents one user certification row as a CSLA child object, which only code in this assembly
 * creates or loads. It is saved through Update on a transaction that the caller supplies. Loaded
 * objects become read-only when the user's right is below ReadCreateModify, and the rules cap the
 * name and description at 255 characters. Update deletes, inserts or updates the row according to
 * the object's state and skips clean objects.
 */
using System;
using System.Collections.Generic;
using CSLA;
using CSLA.Data;
using System.Data;
using GARRATO.Data;
namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// User certification (a qualification a user can be assigned). Child of the UserCertifications list
    /// </summary>
    [Serializable()]
    public class UserCertification : BusinessBase
    {
        /// <summary>
        /// False for new objects; after a fetch it is set from the user's right.
        /// </summary>
        private bool bReadOnly;
        private Guid mID;
        private SmartDate mCreated;
        private SmartDate mModified;
        private Guid mCreator;
        private Guid mModifier;
        private string mName = "";
        private string mDescription = "";
        private bool mActive;

        /// <summary>
        /// MarkAsChild ties the object to a parent's save, so it cannot be saved on its own. Name
        /// goes through its setter, so the empty value breaks NameRequired and marks the object
        /// dirty until a real name is set.
        /// </summary>
        private UserCertification()
        {
            MarkAsChild();
            bReadOnly = false;
            mID = Guid.NewGuid();
            Name = "";
            mActive = true;
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;
        }

        #region Business properties
        public Guid ID { get { return mID; } }
        public string Created { get { return mCreated.ToString(); } }
        public string Modified { get { return mModified.ToString(); } }
        public Guid Creator { get { return mCreator; } }
        public Guid Modifier { get { return mModifier; } }

        /// <summary>
        /// Required, with at most 255 characters; the rules are re-checked only when the value
        /// actually changes.
        /// </summary>
        public string Name
        {
            get { return mName; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mName != value)
                {
                    mName = value;
                    BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,UserCertification.Label.Name", "Name", value.Length == 0);
                    BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,UserCertification.Label.Name", "Name", value.Length > 255);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Optional; 256 or more characters break DescriptionLength.
        /// </summary>
        public string Description
        {
            get { return mDescription; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mDescription != value)
                {
                    mDescription = value;
                    BrokenRules.Assert("DescriptionLength", "Error.Object.FieldLengthExceeded255,UserCertification.Label.Description", "Description", value.Length > 255);
                    MarkDirty();
                }
            }
        }

        public bool Active
        {
            get { return mActive; }
            set { if (bReadOnly) { ThrowSetError(); return; } if (mActive != value) { mActive = value; MarkDirty(); } }
        }

        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.UserCertification")));
        }

        public override string ToString() { return "UserCertification" + mID.ToString(); }

        public override bool Equals(object obj)
        {
            if (obj == null || GetType() != obj.GetType()) return false;
            return mID == ((UserCertification)obj).mID;
        }

        public override int GetHashCode() { return ("UserCertification" + mID.ToString()).GetHashCode(); }
        #endregion

        #region Factory methods
        /// <summary>
        /// Needs a right above ReadCreate; otherwise it throws a SecurityException with the
        /// localized create message.
        /// </summary>
        internal static UserCertification NewItem()
        {
            if (AyaBizUtils.Right("Object.UserCertification") > AyaBizUtils.AccessLevels.ReadCreate)
                return new UserCertification();
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.UserCertification")));
        }

        /// <summary>
        /// Any right above None lets a row be read; Fetch copies the row's columns in.
        /// </summary>
        internal static UserCertification GetItem(SafeDataReader dr)
        {
            if (AyaBizUtils.Right("Object.UserCertification") > AyaBizUtils.AccessLevels.None)
            {
                UserCertification obj = new UserCertification();
                obj.Fetch(dr);
                return obj;
            }
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.UserCertification")));
        }

        /// <summary>
        /// Looks up the ID by matching the ANAME column of AUSERCERTIFICATION through GuidFetcher.
        /// </summary>
        public static Guid GetIDFromName(string Name)
        {
            return GuidFetcher.GetItem("AUSERCERTIFICATION", "ANAME", Name);
        }
        #endregion

        #region Data access
        /// <summary>
        /// Runs while bReadOnly is still false from the constructor, because Name and Description
        /// are set through their setters. Those setters also mark the object dirty, which MarkOld
        /// then clears. bReadOnly is set last and is true when the right is below ReadCreateModify.
        /// </summary>
        private void Fetch(SafeDataReader dr)
        {
            mID = dr.GetGuid("aID");
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mCreator = dr.GetGuid("aCreator");
            mModifier = dr.GetGuid("aModifier");
            Name = dr.GetString("aName");
            Description = dr.GetString("aDescription");
            mActive = dr.GetBoolean("aActive");
            MarkOld();
            bReadOnly = AyaBizUtils.Right("Object.UserCertification") < AyaBizUtils.AccessLevels.ReadCreateModify;
        }

        /// <summary>
        /// A clean object writes nothing. For a stored one, CheckSafeToUpdate compares the modified
        /// date loaded earlier before any write. A deleted stored item is removed, a deleted new
        /// one writes nothing, and both are then marked new. Otherwise an INSERT or UPDATE runs on
        /// the caller's transaction, and committing or rolling back is left to the caller.
        /// </summary>
        internal void Update(IDbTransaction tr)
        {
            if (!IsDirty) return;

            if (!IsNew)
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aUserCertification");

            if (IsDeleted)
            {
                if (!IsNew)
                {
                    DBCommandWrapper cm = DBUtil.GetCommandFromSQL("DELETE FROM aUserCertification WHERE aID = @ID;");
                    cm.AddInParameter("@ID", DbType.Guid, mID);
                    DBUtil.DB.ExecuteNonQuery(cm, tr);
                }
                MarkNew();
                return;
            }

            // The save time is taken once and written as UTC. After the statement runs it is kept
            // in mModified, so the next save's concurrency check sees it.
            DateTime dtModified = DBUtil.CurrentWorkingDateTime;
            DBCommandWrapper cm2;
            // Created and Creator are written only on insert, and the current user fills both the
            // creator and the modifier columns then.
            if (IsNew)
                cm2 = DBUtil.GetCommandFromSQL("INSERT INTO aUserCertification (aID, aName, aDescription, aActive, aCreated, aModified, aCreator, aModifier) " +
                    "VALUES (@ID, @Name, @Description, @Active, @Created, @Modified, @CurrentUserID, @CurrentUserID)");
            else
                cm2 = DBUtil.GetCommandFromSQL("UPDATE aUserCertification SET aName=@Name, aDescription=@Description, aActive=@Active, " +
                    "aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");

            cm2.AddInParameter("@ID", DbType.Guid, mID);
            cm2.AddInParameter("@Name", DbType.String, mName);
            cm2.AddInParameter("@Description", DbType.String, mDescription);
            cm2.AddInParameter("@Active", DbType.Boolean, mActive);
            cm2.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            // Only the INSERT uses @Created; the UPDATE statement does not reference it.
            cm2.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
            cm2.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtModified));
            DBUtil.DB.ExecuteNonQuery(cm2, tr);

            MarkOld();
            mModified.Date = dtModified;
        }
        #endregion
    }
}
