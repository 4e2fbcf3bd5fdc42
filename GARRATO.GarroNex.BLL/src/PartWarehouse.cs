/*
 * Represents one warehouse where parts are stocked, with a name, description, active flag and
 * region, as a child object that its owner saves. NewItem and GetItem check the user's rights
 * before creating or loading one. A loaded warehouse becomes read-only for users below modify
 * rights, and every setter then throws a SecurityException. Update writes the row inside the
 * owner's transaction: for an existing row it first checks for a concurrent change, then deletes,
 * inserts or updates. Static helpers look up a warehouse ID by name and list the warehouses a user
 * may use by region and active flag.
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
    /// Part warehouse (inventory location). Child of the PartWarehouses list
    /// </summary>
    [Serializable()]
    public class PartWarehouse : BusinessBase
    {
        /// <summary>
        /// Set only by Fetch, from the user's rights; while true, every setter throws instead of
        /// changing the value.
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
        /// New warehouses start in the default region.
        /// </summary>
        private Guid mRegionID = Region.DefaultRegionID;

        /// <summary>
        /// New warehouses start active, with a fresh ID and the current working time as the created
        /// date. bReadOnly is false here, so Fetch can use the setters.
        /// </summary>
        private PartWarehouse()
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

        public string Name
        {
            get { return mName; }
            set
            {
                // The read-only check comes before the equality test, so even assigning the
                // current value throws while read-only.
                if (bReadOnly) { ThrowSetError(); return; }
                if (mName != value)
                {
                    mName = value;
                    // Both rules are evaluated on each change: an empty name breaks NameRequired,
                    // and a name over 255 characters breaks NameLength.
                    BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,PartWarehouse.Label.Name", "Name", value.Length == 0);
                    BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,PartWarehouse.Label.Name", "Name", value.Length > 255);
                    MarkDirty();
                }
            }
        }

        public string Description
        {
            get { return mDescription; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mDescription != value)
                {
                    mDescription = value;
                    BrokenRules.Assert("DescriptionLength", "Error.Object.FieldLengthExceeded255,PartWarehouse.Label.Description", "Description", value.Length > 255);
                    MarkDirty();
                }
            }
        }

        public bool Active
        {
            get { return mActive; }
            set { if (bReadOnly) { ThrowSetError(); return; } if (mActive != value) { mActive = value; MarkDirty(); } }
        }

        public Guid RegionID
        {
            get { return mRegionID; }
            set { if (bReadOnly) { ThrowSetError(); return; } if (mRegionID != value) { mRegionID = value; MarkDirty(); } }
        }

        /// <summary>
        /// Throws a SecurityException with the localized not-authorized-to-change message, naming
        /// the warehouse object.
        /// </summary>
        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.PartWarehouse")));
        }

        public override string ToString() { return "PartWarehouse" + mID.ToString(); }

        /// <summary>
        /// Equality rests on ID only, consistent with GetHashCode.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (obj == null || GetType() != obj.GetType()) return false;
            return mID == ((PartWarehouse)obj).mID;
        }

        public override int GetHashCode() { return ("PartWarehouse" + mID.ToString()).GetHashCode(); }
        #endregion

        #region Factory methods
        internal static PartWarehouse NewItem()
        {
            // Creating a warehouse requires a right above ReadCreate; lower rights get a
            // SecurityException.
            if (AyaBizUtils.Right("Object.PartWarehouse") > AyaBizUtils.AccessLevels.ReadCreate)
                return new PartWarehouse();
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.PartWarehouse")));
        }

        internal static PartWarehouse GetItem(SafeDataReader dr)
        {
            // Loading requires any right above None.
            if (AyaBizUtils.Right("Object.PartWarehouse") > AyaBizUtils.AccessLevels.None)
            {
                PartWarehouse obj = new PartWarehouse();
                obj.Fetch(dr);
                return obj;
            }
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.PartWarehouse")));
        }

        public static Guid GetIDFromName(string Name)
        {
            return GuidFetcher.GetItem("APARTWAREHOUSE", "ANAME", Name);
        }

        /// <summary>
        /// ID of the built in default warehouse
        /// </summary>
        public static Guid DefaultWarehouseID
        {
            // Returns the same fixed ID on every call, parsed anew each time.
            get { return new Guid("{FECD26B2-26A4-471B-B68B-54B642029943}"); }
        }

        /// <summary>
        /// IDs of the active warehouses the user may use: those in the default region and in the
        /// user's own region (all of them for a user of the default region), plus the ID given
        /// </summary>
        public static List<Guid> UserValidWarehouseIdList(Guid UserID, Guid IncludeID)
        {
            // The user's region decides the filter below.
            Guid userRegion = UserRegionIDFetcher.UserRegion(UserID);
            List<Guid> l = new List<Guid>();
            // Every warehouse row is read and filtered in code rather than in the SQL.
            using (SafeDataReader dr = DBUtil.GetReaderFromSQLString("SELECT aID, aActive, aRegionID FROM aPartWarehouse"))
            {
                while (dr.Read())
                {
                    Guid id = dr.GetGuid("aID");
                    Guid region = dr.GetGuid("aRegionID");
                    // A warehouse qualifies when it is active and the user is in the default
                    // region, or the warehouse is in the default region, or both share a region.
                    // Example: a user in region R sees the active warehouses of R and of the
                    // default region but not those of region S; a user in the default region sees
                    // every active warehouse.
                    bool valid = dr.GetBoolean("aActive") &&
                        (userRegion == Region.DefaultRegionID || region == Region.DefaultRegionID || region == userRegion);
                    // IncludeID is added whatever its active flag or region, but only if a row
                    // with that ID exists.
                    if (valid || id == IncludeID)
                        l.Add(id);
                }
            }
            return l;
        }
        #endregion

        #region Data access
        private void Fetch(SafeDataReader dr)
        {
            mID = dr.GetGuid("aID");
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mCreator = dr.GetGuid("aCreator");
            mModifier = dr.GetGuid("aModifier");
            // Name and Description go through their setters, which also evaluate their rules; this
            // works because bReadOnly stays false until the last line.
            Name = dr.GetString("aName");
            Description = dr.GetString("aDescription");
            mActive = dr.GetBoolean("aActive");
            mRegionID = dr.GetGuid("aRegionID");
            // MarkOld clears the dirty flag set by the setters above.
            MarkOld();
            // Read-only is decided last, after the setters have run; users below ReadCreateModify
            // get a warehouse they cannot change.
            bReadOnly = AyaBizUtils.Right("Object.PartWarehouse") < AyaBizUtils.AccessLevels.ReadCreateModify;
        }

        internal void Update(IDbTransaction tr)
        {
            // A clean object causes no database work, not even the concurrency check.
            if (!IsDirty) return;

            // An existing row is checked against its stored modified time before either a delete
            // or an update.
            if (!IsNew)
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aPartWarehouse");

            if (IsDeleted)
            {
                // A warehouse that was never stored has nothing to delete.
                if (!IsNew)
                {
                    DBCommandWrapper cm = DBUtil.GetCommandFromSQL("DELETE FROM aPartWarehouse WHERE aID = @ID;");
                    cm.AddInParameter("@ID", DbType.Guid, mID);
                    DBUtil.DB.ExecuteNonQuery(cm, tr);
                }
                // After the delete the object is marked new, matching a row that no longer exists.
                MarkNew();
                return;
            }

            DateTime dtModified = DBUtil.CurrentWorkingDateTime;
            DBCommandWrapper cm2;
            if (IsNew)
                cm2 = DBUtil.GetCommandFromSQL("INSERT INTO aPartWarehouse (aID, aName, aDescription, aActive, aRegionID, aCreated, aModified, aCreator, aModifier) " +
                    "VALUES (@ID, @Name, @Description, @Active, @RegionID, @Created, @Modified, @CurrentUserID, @CurrentUserID)");
            else
                cm2 = DBUtil.GetCommandFromSQL("UPDATE aPartWarehouse SET aName=@Name, aDescription=@Description, aActive=@Active, aRegionID=@RegionID, " +
                    "aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");

            // The same parameters are added for both statements; the UPDATE does not use @Created.
            cm2.AddInParameter("@ID", DbType.Guid, mID);
            cm2.AddInParameter("@Name", DbType.String, mName);
            cm2.AddInParameter("@Description", DbType.String, mDescription);
            cm2.AddInParameter("@Active", DbType.Boolean, mActive);
            cm2.AddInParameter("@RegionID", DbType.Guid, mRegionID);
            cm2.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            cm2.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
            cm2.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtModified));
            DBUtil.DB.ExecuteNonQuery(cm2, tr);

            MarkOld();
            // mModified takes the time just written, so the next concurrency check compares
            // against the stored value.
            mModified.Date = dtModified;
        }
        #endregion
    }
}
