/*
 * Defines an editable unit-of-measure record and a collection that loads and saves all such
 * records together. The collection's GetItems runs DataPortal_Fetch, which reads every row ordered
 * by name and builds each item through GetItem and Fetch. Edits go through property setters that
 * check a per-object read-only flag, record broken rules and mark the object dirty. On save,
 * DataPortal_Update opens one transaction and calls each child's Update, deleted children first,
 * so that every insert, update and delete commits or rolls back together. Permission levels from
 * AyaBizUtils.Right decide who may create, read or change items.
 */
using System;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    ///<summary>
    ///UnitOfMeasure object
    ///<para>CANT CHANGE WITHOUT PERMISSION Role.Object.UnitOfMeasure</para>
    ///</summary>
    [Serializable()]
    public class UnitOfMeasure : CSLA.BusinessBase
    {
        /// <summary>
        /// Set from the user's right at the end of Fetch; when true, both setters throw instead of
        /// changing anything.
        /// </summary>
        private bool bReadOnly;
        private Guid mID;
        private string mName;
        private bool mActive;
        /// <summary>
        /// Created gets the working time at construction, while Modified stays an empty SmartDate
        /// until Fetch or a successful Update fills it.
        /// </summary>
        private CSLA.SmartDate mCreated;
        private CSLA.SmartDate mModified;
        private Guid mCreator;
        private Guid mModifier;


        /// <summary>
        /// Items are child objects created only by NewItem or GetItem. Name is assigned through its
        /// setter so that the validation rules run: mName starts as null, so "" counts as a change,
        /// NameRequired is recorded as broken and the object is marked dirty. A new item therefore
        /// stays invalid until it is given a name.
        /// </summary>
        private UnitOfMeasure()
        {
            //creation
            MarkAsChild();
            bReadOnly = false;
            //properties defaults
            mID = Guid.NewGuid();
            Name = "";
            Active = true;
            mCreated = new CSLA.SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new CSLA.SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;
        }

        public Guid ID { get { return mID; } }
        public string Created { get { return this.mCreated.ToString(); } }
        public string Modified { get { return this.mModified.ToString(); } }
        public Guid Creator { get { return mCreator; } }
        public Guid Modifier { get { return mModifier; } }

        public string Name
        {
            get
            {
                return mName;
            }
            set
            {
                // Each assertion is recorded as broken while its condition is true, so a
                // 300-character name breaks NameLength and an empty one breaks NameRequired. The
                // value must not be null, because the checks read value.Length.
                if (bReadOnly)
                    ThrowSetError();
                else
                    if (mName != value)
                    {
                        mName = value;
                        BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,UnitOfMeasure.Label.Name", "Name", value.Length == 0);
                        BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,UnitOfMeasure.Label.Name", "Name", value.Length > 255);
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
                    ThrowSetError();
                else
                    if (mActive != value)
                    {
                        mActive = value;
                        MarkDirty();
                    }
            }
        }

        /// <summary>
        /// Builds the message from two localized texts, the not-authorized format and the object's
        /// display name.
        /// </summary>
        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(
                string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.UnitOfMeasure")));
        }


        public override string ToString()
        {
            return "UnitOfMeasure" + mID.ToString();
        }
        /// <summary>
        /// Identity is the ID alone, so two instances loaded from the same row are equal even if
        /// their names differ. GetHashCode is derived from the same ID and stays consistent with
        /// this.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (obj == null || GetType() != obj.GetType())
                return false;
            UnitOfMeasure tmp = (UnitOfMeasure)obj;
            return mID == tmp.mID;
        }
        public override int GetHashCode()
        {
            return ("UnitOfMeasure" + mID.ToString()).GetHashCode();
        }

        //client side factory methods
        internal static UnitOfMeasure NewItem()
        {
            // Creating needs a right above 2 and retrieving needs one above 1. Fetch makes a
            // level-2 user read-only, so that user can read items but cannot change them.
            if (AyaBizUtils.Right("Object.UnitOfMeasure") > 2)
                return new UnitOfMeasure();
            else
                throw new System.Security.SecurityException(
                    string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.UnitOfMeasure")));
        }

        internal static UnitOfMeasure GetItem(CSLA.Data.SafeDataReader dr)
        {
            if (AyaBizUtils.Right("Object.UnitOfMeasure") > 1)
            {
                UnitOfMeasure obj = new UnitOfMeasure();
                obj.Fetch(dr);
                return obj;
            }
            else
                throw new System.Security.SecurityException(
                    string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"),
                    LocalizedTextTable.GetLocalizedTextDirect("O.UnitOfMeasure")));
        }

        /// <summary>
        /// Looks up the ID of the row whose ANAME matches the given name, through the shared
        /// GuidFetcher helper.
        /// </summary>
        public static Guid GetIDFromName(string Name)
        {
            return GuidFetcher.GetItem("AUNITOFMEASURE", "ANAME", Name);
        }

        /// <summary>
        /// Name and Active are loaded through their setters while bReadOnly is still false from the
        /// constructor, so stored values get the same rule checks as edits. The read-only flag is
        /// set only afterwards, because setting it first would make loading throw for read-only
        /// users. MarkOld then clears the new and dirty state that these setters produced.
        /// </summary>
        private void Fetch(CSLA.Data.SafeDataReader dr)
        {
            mID = dr.GetGuid("aID");
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mCreator = dr.GetGuid("aCreator");
            mModifier = dr.GetGuid("aModifier");
            Name = dr.GetString("aName");
            Active = dr.GetBoolean("AACTIVE");

            MarkOld();

            bReadOnly = AyaBizUtils.Right("Object.UnitOfMeasure") < 3;
        }

        /// <summary>
        /// Called by the collection inside its transaction. An object that is new and also deleted
        /// never touches the database and is only flagged new again.
        /// </summary>
        internal void Update(System.Data.IDbTransaction tr)
        {
            if (!IsDirty)
                return;
            // Uses the modified time this object last loaded or wrote. The line that refreshes
            // mModified at the end keeps a second save of the same instance consistent with the
            // row it just updated.
            if (!IsNew)
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aUnitOfMeasure");
            if (IsDeleted)
            {
                if (!IsNew)
                {
                    //delete
                    GARRATO.Data.DBCommandWrapper cm = DBUtil.GetCommandFromSQL("DELETE FROM aUnitOfMeasure WHERE aID = @ID;");
                    cm.AddInParameter("@ID", System.Data.DbType.Guid, mID);
                    DBUtil.DB.ExecuteNonQuery(cm, tr);
                }
                //flip the isdelete and isnew flags
                MarkNew();
            }
            else
            {
                //insert or update
                DateTime dtNow = DBUtil.CurrentWorkingDateTime;
                GARRATO.Data.DBCommandWrapper cm = null;
                if (IsNew)
                {
                    // Both the creator and modifier columns get the current user on insert. The
                    // update statement leaves the created and creator columns untouched.
                    cm = DBUtil.GetCommandFromSQL("INSERT INTO aUnitOfMeasure (aID, aName,  AACTIVE, aCreated,aModified,aCreator,aModifier) VALUES (@ID,@Name,@Active,@Created,@Modified,@CurrentUserID,@CurrentUserID)");
                }
                else
                {
                    cm = DBUtil.GetCommandFromSQL("UPDATE aUnitOfMeasure SET aID=@ID, aName=@Name, AACTIVE=@Active, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
                }
                // Parameters are bound by name, so the order they are added in need not match the
                // SQL. Times are stored as UTC, and Fetch converts them back with ToLocal.
                cm.AddInParameter("@Name", System.Data.DbType.String, mName);
                cm.AddInParameter("@Active", System.Data.DbType.Boolean, mActive);
                cm.AddInParameter("@ID", System.Data.DbType.Guid, mID);
                cm.AddInParameter("@CurrentUserID", System.Data.DbType.Guid, CurrentUserID);
                cm.AddInParameter("@Created", System.Data.DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
                cm.AddInParameter("@Modified", System.Data.DbType.DateTime, DBUtil.ToUTC(dtNow));
                DBUtil.DB.ExecuteNonQuery(cm, tr);

                MarkOld();

                // Keeps the in-memory modified time equal to what was just written, in local time.
                mModified.Date = dtNow;
            }
        }


    }//class






    ///<summary>
    ///UnitOfMeasures object
    ///<para>CANT CHANGE WITHOUT PERMISSION Role.Object.UnitOfMeasure</para>
    ///</summary>
    [Serializable()]
    public class UnitOfMeasures : CSLA.BusinessCollectionBase
    {
        /// <summary>
        /// Casts entries back to UnitOfMeasure. Every entry is added through the Add methods,
        /// OnAddNew or the fetch.
        /// </summary>
        public UnitOfMeasure this[int Item] { get { return (UnitOfMeasure)List[Item]; } }

        public string LocaleKey { get { return "UnitOfMeasure.Label.List"; } }

        /// <summary>
        /// Constructor
        /// </summary>
        private UnitOfMeasures()
        {
            //startup
            AllowSort = false;
            AllowFind = true;
            AllowEdit = true;
            AllowNew = true;
            AllowRemove = true;
        }

        /// <summary>
        /// Remove the object from the list
        /// </summary>
        public void Remove(UnitOfMeasure obj)
        {
            List.Remove(obj);
        }
        /// <summary>
        /// Remove the unit of measure with the given id from the list
        /// </summary>
        /// <param name="ID"></param>
        public void Remove(Guid ID)
        {
            // Linear search that stops at the first matching ID. If no item matches, nothing
            // happens.
            UnitOfMeasure tmp = null;
            foreach (UnitOfMeasure impTmp in List)
            {
                if (impTmp.ID == ID)
                {
                    tmp = impTmp;
                    break;
                }
            }
            if (tmp != null)
                Remove(tmp);
        }
        /// <summary>
        /// Add a new unit of measure to the list
        /// </summary>
        public UnitOfMeasure Add()
        {
            // Goes through NewItem, so the caller needs create rights. The Add(UnitOfMeasure)
            // overload below skips that check.
            UnitOfMeasure objUnitOfMeasure = UnitOfMeasure.NewItem();
            List.Add(objUnitOfMeasure);
            return objUnitOfMeasure;
        }
        public void Add(UnitOfMeasure obj)
        {
            List.Add(obj);
        }

        /// <summary>
        /// Runs when a bound grid asks for a new row and applies the same create-rights check as
        /// Add().
        /// </summary>
        protected override object OnAddNew()
        {
            UnitOfMeasure objUnitOfMeasure = UnitOfMeasure.NewItem();
            List.Add(objUnitOfMeasure);
            return objUnitOfMeasure;
        }
        /// <summary>
        /// Does this list contain the object
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public bool Contains(UnitOfMeasure obj)
        {
            // Matches by ID through UnitOfMeasure.Equals, not by reference.
            foreach (UnitOfMeasure impTmp in List)
            {
                if (impTmp.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Does the list of deleted items contain the specified item
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public bool ContainsDeleted(UnitOfMeasure obj)
        {
            // Same ID comparison as Contains, applied to the items held for deletion.
            foreach (UnitOfMeasure impTmp in deletedList)
            {
                if (impTmp.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }


        [Serializable()]
        private class Criteria
        {
            public Criteria()
            {
            }

        }//criteria
        /// <summary>
        /// Criteria carries no filter, because the fetch always loads the whole table.
        /// </summary>
        public static UnitOfMeasures GetItems()
        {
            UnitOfMeasures obj = new UnitOfMeasures();
            return (UnitOfMeasures)CSLA.DataPortal.Fetch(new Criteria());
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            CSLA.Data.SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aUnitOfMeasure ORDER BY ANAME;");
                while (dr.Read())
                {
                    // GetItem checks the retrieve right for each row. A user without it fails on
                    // the first row, while an empty table returns an empty list without any check.
                    List.Add(UnitOfMeasure.GetItem(dr));
                }
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }

        /// <summary>
        /// Deletes run before inserts and updates, all on one transaction. Any exception rolls back
        /// every change and is rethrown to the caller.
        /// </summary>
        protected override void DataPortal_Update()
        {
            using (System.Data.IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                System.Data.IDbTransaction tr = cn.BeginTransaction();
                try
                {
                    foreach (UnitOfMeasure obj in deletedList)
                        obj.Update(tr);
                    deletedList.Clear();
                    foreach (UnitOfMeasure obj in List)
                        obj.Update(tr);
                    tr.Commit();
                }
                catch
                {
                    tr.Rollback();
                    throw;
                }
            }
        }


    }//class
}
