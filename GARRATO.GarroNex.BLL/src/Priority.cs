/*
 * Represents one priority row (name, colour value, active flag and audit fields) as a child
 * business object whose edits are tracked and checked against the user's rights. Instances come
 * only from NewItem for a fresh row or GetItem for a fetched row, and both check the
 * "Object.Priority" right before calling the private constructor. Setters refuse changes when the
 * object was fetched read-only, and they mark it dirty only on a real change. The owning
 * collection calls Update with its transaction, and Update turns the object's state flags into a
 * DELETE, INSERT or UPDATE on aPriority.
 */
using System;
using CSLA;
using CSLA.Data;
using System.Data;
using System.Data.Common;
using GARRATO.Data;
using Newtonsoft.Json;
namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class Priority : BusinessBase
    {

        private Priority()
        {
            // Child objects are saved by their parent collection, not on their own.
            MarkAsChild();
            // Must be false before the Name assignment below, or the setter would throw.
            bReadOnly = false;
            mID = Guid.NewGuid();
            // Goes through the setter on purpose: mName starts null, so "" differs from it, the
            // NameRequired rule is recorded as broken and the object is marked dirty, so a new
            // item is not valid until a name is set.
            this.Name = "";
            mActive = true;
            mARGB = 0;
            // Creation time is stamped now in local working time; mModified stays empty until the
            // first save.
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;

        }


        #region "Business Code"



        /// <summary>
        /// Set at fetch time from the user's rights; when true, every setter throws.
        /// </summary>
        private bool bReadOnly;

        private System.Guid mID;
        private SmartDate mCreated;
        private SmartDate mModified;
        private System.Guid mCreator;
        private System.Guid mModifier;
        private string mName;
        private Int32 mARGB;
        private bool mActive;

        public Guid ID
        {
            get { return mID; }
        }

        public string Created
        {
            get { return mCreated.ToString(); }
        }

        public string Modified
        {
            get { return mModified.ToString(); }
        }

        public Guid Creator
        {
            get { return mCreator; }
        }

        public Guid Modifier
        {
            get { return mModifier; }
        }

        public string Name
        {
            get { return mName; }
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
                    // Rules are re-evaluated on each change: "" breaks NameRequired, 256
                    // characters break NameLength, and a value of 1 to 255 characters clears both.
                    BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,Priority.Label.Name", "Name", value.Length == 0);

                    //MAX LENGTH
                    BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,Priority.Label.Name", "Name", value.Length > 255);

                    MarkDirty();
                }
            }
        }



        public Int32 Color
        {
            get { return mARGB; }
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
            get { return mActive; }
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
        /// Raised as a SecurityException with localized text, so the caller sees a rights failure
        /// rather than a validation error.
        /// </summary>
        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.Priority")));
        }
        public override System.String ToString()
        {
            return "Priority" + mID.ToString();
        }



        /// <summary>
        /// Identity is the ID alone, so two instances loaded from the same row are equal;
        /// GetHashCode hashes the same ID-based string so that it stays consistent with Equals.
        /// </summary>
        public override bool Equals(object obj)
        {
            if ((obj == null) || (this.GetType() != obj.GetType()))
            {
                return false;
            }
            Priority cobj = (Priority)obj;
            return (mID == cobj.mID);
        }
        public override int GetHashCode()
        {
            return ("Priority" + mID.ToString()).GetHashCode();
        }
        internal static Priority NewItem()
        {
            // Creating requires a right above ReadCreate; anything lower throws before any object
            // is built.
            if (AyaBizUtils.Right("Object.Priority") > AyaBizUtils.AccessLevels.ReadCreate)
            {
                return new Priority();
            }
            else
            {
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.Priority")));
            }
        }

        internal static Priority GetItem(SafeDataReader dr)
        {

            // Any right above None allows reading; the edit right is decided later, in Fetch.
            if (AyaBizUtils.Right("Object.Priority") > AyaBizUtils.AccessLevels.None)
            {
                Priority obj = new Priority();
                obj.Fetch(dr);
                return obj;
            }
            else
            {
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.Priority")));
            }
        }

        public static System.Guid GetIDFromName(string Name)
        {
            return GuidFetcher.GetItem("APRIORITY", "ANAME", Name);
        }


        private void Fetch(SafeDataReader dr)
        {
            mID = dr.GetGuid("aID");
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mCreator = dr.GetGuid("aCreator");
            mModifier = dr.GetGuid("aModifier");
            // Assigned through the setter so the name rules are checked against the stored value;
            // this works only because bReadOnly is still false at this point.
            Name = dr.GetString("aName");

            mARGB = dr.GetInt32("AARGB");
            mActive = dr.GetBoolean("AACTIVE");

            // Marks the object as existing and clean, which undoes the dirty flag the Name setter
            // just raised.
            MarkOld();
            // Users below ReadCreateModify get a read-only object; this line must come after the
            // Name assignment above.
            bReadOnly = AyaBizUtils.Right("Object.Priority") < AyaBizUtils.AccessLevels.ReadCreateModify;
        }
        internal void Update(IDbTransaction tr)
        {
            if (!this.IsDirty)
            {
                return;
            }



            //check that main record modified date is still the same, if two users happen to edit it's 
            //possible it could have changed since last fetch
            if (!IsNew)
            {
                DBUtil.CheckSafeToUpdate(this.mModified.Date, this.mID, "aPriority");
            }

            //DELETE?
            if (IsDeleted)
            {
                // A deleted item that was never saved has no row, so it skips the DELETE; MarkNew
                // afterwards stops a repeated save from deleting again.
                if (!IsNew)
                {
                    DBCommandWrapper cm = DBUtil.GetCommandFromSQL("DELETE FROM aPriority WHERE aID = @ID;");
                    cm.AddInParameter("@ID", DbType.Guid, this.mID);
                    DBUtil.DB.ExecuteNonQuery(cm, tr);
                }
                MarkNew();
                return;
            }
            // One timestamp serves as the new modified date both in the database and in memory.
            DateTime dtModified = DBUtil.CurrentWorkingDateTime;

            DBCommandWrapper cm2 = null;
            //INSERT OR UPDATE?
            if (IsNew)
            {
                // The current user fills both creator and modifier on insert.
                cm2 = DBUtil.GetCommandFromSQL("INSERT INTO aPriority " + "(aID, " + "aName,  " + "AARGB, " + "AACTIVE, " + "aCreated,aModified,aCreator,aModifier) " + "VALUES " + "(@ID," + "@Name," + "@ARGB," + "@Active," + "@Created,@Modified,@CurrentUserID,@CurrentUserID)");
            }
            else
            {
                cm2 = DBUtil.GetCommandFromSQL("UPDATE aPriority SET " + "aID=@ID, " + "aName=@Name, " + "AARGB=@ARGB, " + "AACTIVE=@Active, " + "aModifier=@CurrentUserID, " + "aModified=@Modified " + "WHERE aID=@ID");
            }

            //Add parameters 
            cm2.AddInParameter("@Name", DbType.String, this.mName);
            cm2.AddInParameter("@Active", DbType.Boolean, this.mActive);
            cm2.AddInParameter("@ARGB", DbType.Int32, this.mARGB);
            cm2.AddInParameter("@ID", DbType.Guid, this.mID);
            cm2.AddInParameter("@CurrentUserID", DbType.Guid, this.CurrentUserID);
            cm2.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(this.mCreated.Date));
            // Dates are stored as UTC and converted back to local time in Fetch.
            cm2.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtModified));
            DBUtil.DB.ExecuteNonQuery(cm2, tr);

            // After the write, mModified holds the time just saved, so the next CheckSafeToUpdate
            // compares against this save rather than against the fetch.
            MarkOld();
            //Update the date modified
            this.mModified.Date = dtModified;
        }
        #endregion

    }
}
