/*
 * Holds one part category row from aPartCategory as an editable child object that its owning
 * collection loads and saves. Instances come from NewItem, which needs a right above 2, or from
 * GetItem, which needs a right above 1 and fills the object from a reader row through Fetch. Fetch
 * marks the object read-only when the right is below 3, and from then on both setters throw
 * instead of changing anything. Update runs inside the caller's transaction: it skips clean
 * objects, checks concurrency for rows already stored, and then deletes, inserts or updates.
 * Equality and hashing depend only on the ID.
 */
using System;
using System.Data;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class PartCategory : CSLA.BusinessBase
    {
        private PartCategory()
        {
            // MarkAsChild means this object is saved only through its owning collection, which
            // calls Update with a shared transaction.
            MarkAsChild();
            bReadOnly = false;
            //set default values here
            mActive = true;
            mID = System.Guid.NewGuid();
            // Name is set through the property rather than the field, so the validation rules run.
            // mName starts as null, so "" counts as a change, NameRequired is asserted as broken,
            // and a new item stays invalid until it is given a name.
            Name = "";
            mCreated = new CSLA.SmartDate(GarroNex.BLL.DBUtil.CurrentWorkingDateTime);
            mModified = new CSLA.SmartDate();
            mCreator = System.Guid.Empty;
            mModifier = System.Guid.Empty;
        }


        #region Fields

        bool mActive;
        //Business manager override for read only access (also determined by right)
        bool bReadOnly;
        /// <summary>
        /// mID is the key used by Equals, GetHashCode and ToString, and by every SQL statement
        /// below.
        /// </summary>
        System.Guid mID;
        string mName;
        CSLA.SmartDate mCreated;
        CSLA.SmartDate mModified;
        System.Guid mCreator;
        System.Guid mModifier;
        #endregion

        #region Properties
        public System.Guid ID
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
        public System.Guid Creator
        {
            get { return mCreator; }
        }
        public System.Guid Modifier
        {
            get { return mModifier; }
        }

        public bool Active
        {
            get { return mActive; }
            set
            {
                // ThrowSetError always throws, so a read-only object never stores the new value.
                if (this.bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                // Assigning the same value leaves IsDirty alone, so Update will skip the object.
                if (mActive != value)
                {
                    mActive = value;
                    MarkDirty();
                }
            }
        }
        public string Name
        {
            get { return mName; }
            set
            {
                if (this.bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mName != value)
                {
                    mName = value;
                    // An empty name breaks NameRequired, and a name of 256 or more characters
                    // breaks NameLength. Each rule clears again once a valid value is assigned.
                    this.BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,PartCategory.Label.Name", "Name", (value.Length == 0));
                    this.BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,PartCategory.Label.Name", "Name", value.Length > 255);
                    MarkDirty();
                }
            }
        }
        #endregion
        #region Common

        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(string.Format(BLL.LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), BLL.LocalizedTextTable.GetLocalizedTextDirect("O.PartCategory")));
        }
        public override string ToString()
        {
            return "PartCategory" + mID.ToString();
        }
        public override bool Equals(System.Object obj)
        {
            // Two separately loaded instances with the same aID compare equal;
            // PartCategories.Contains and ContainsDeleted rely on this.
            if (obj == null || this.GetType() != obj.GetType())
                return false;
            PartCategory castObj = (PartCategory)obj;
            return (mID == castObj.mID);
        }

        public override int GetHashCode()
        {
            // The hash is built from the same string as ToString, so objects that are equal also
            // hash equal.
            return ("PartCategory" + mID.ToString()).GetHashCode();
        }
        #endregion
        #region Factory Methods
        /// <summary>
        /// The rights thresholds form a ladder: 3 or more can create and edit, 2 can only retrieve
        /// (Fetch then makes the object read-only), and 1 or less is refused.
        /// </summary>
        internal static PartCategory NewItem()
        {
            //check role permission for creation
            if (AyaBizUtils.Right("Object.PartCategory") > 2)
                return new PartCategory();
            else
                throw new System.Security.SecurityException(string.Format(BLL.LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), BLL.LocalizedTextTable.GetLocalizedTextDirect("O.PartCategory")));
        }

        internal static PartCategory GetItem(SafeDataReader dr)
        {
            //check right to create/get an item of this type
            if (AyaBizUtils.Right("Object.PartCategory") > 1)
            {
                PartCategory returnvalue = new PartCategory();
                returnvalue.Fetch(dr);
                return returnvalue;
            }
            else
                throw new System.Security.SecurityException(string.Format(BLL.LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), BLL.LocalizedTextTable.GetLocalizedTextDirect("O.PartCategory")));
        }

        public static Guid GetIDFromName(string Name)
        {
            return GuidFetcher.GetItem("APARTCATEGORY", "ANAME", Name);
        }
        #endregion
        #region Data Access
        private void Fetch(SafeDataReader dr)
        {
            mID = dr.GetGuid("aID");
            //dates are stored in db as UTC and always should be delivered via UTC
            mCreated = GarroNex.BLL.DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mModified = GarroNex.BLL.DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mCreator = dr.GetGuid("aCreator");
            mModifier = dr.GetGuid("aModifier");

            // Name is set while bReadOnly is still false from the constructor, so the setter does
            // not throw. This also applies the rules to the stored value; the MarkDirty it causes
            // is undone by MarkOld below.
            Name = dr.GetString("aName");
            mActive = dr.GetBoolean("AACTIVE");

            // MarkOld must come after the property sets so that a freshly loaded row is not
            // treated as dirty and written back.
            MarkOld();
            //Manage record locking concurrency and record level rights assignment
            this.bReadOnly = AyaBizUtils.Right("Object.PartCategory") < 3;
        }

        internal void Update(IDbTransaction tr)
        {
            // Clean objects, including untouched loaded rows, cause no database work.
            if (!this.IsDirty)
                return;
            //Check for concurrency only when needed
            if (!this.IsNew)
            {
                //ensure record is not modified since being fetched
                //throw an error if it has been modified
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aPartCategory");
            }

            // The concurrency check above also runs before a delete. An item that was never
            // inserted needs no DELETE, and either way the method returns before the insert or
            // update code.
            if (this.IsDeleted)
            {
                if (!this.IsNew)
                {
                    //Delete
                    DBCommandWrapper command = DBUtil.GetCommandFromSQL("DELETE FROM aPartCategory WHERE aID = @ID;");
                    command.AddInParameter("@ID", DbType.Guid, mID);
                    DBUtil.DB.ExecuteNonQuery(command, tr);
                }
                MarkNew();
                return;
            }

            //assign time once so it can be used for update and for object
            System.DateTime udt = DBUtil.CurrentWorkingDateTime;

            DBCommandWrapper command2 = null;
            // Only the insert writes aCreated and aCreator; the update leaves both columns
            // unchanged, so @Created is unused there.
            if (this.IsNew)
            {
                //Get Insert command
                command2 = DBUtil.GetCommandFromSQL(
                "INSERT INTO aPartCategory (aID, aName,  AACTIVE, aCreated,aModified,aCreator,aModifier) VALUES (@ID,@Name,@Active,@Created,@Modified,@CurrentUserID,@CurrentUserID)");
            }
            else
            {
                //Get Update command
                command2 = DBUtil.GetCommandFromSQL("UPDATE aPartCategory SET aID=@ID, aName=@Name, AACTIVE=@Active, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
            }

            command2.AddInParameter("@Name", DbType.String, mName);
            command2.AddInParameter("@Active", DbType.Boolean, mActive);
            command2.AddInParameter("@ID", DbType.Guid, mID);
            command2.AddInParameter("@CurrentUserID", DbType.Guid, this.CurrentUserID);
            //Notice that created is set back to the orginal object's value
            //but that Modified is set to the new date just used
            command2.AddInParameter("@Created", System.Data.DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
            command2.AddInParameter("@Modified", System.Data.DbType.DateTime, DBUtil.ToUTC(udt));
            DBUtil.DB.ExecuteNonQuery(command2, tr);
            //ensure this knows it's not changed and needs no I/U/D
            MarkOld();
            mModified.Date = udt;
        }


        #endregion
    }
}
