/*
 * Holds one part's stock figures in one warehouse as a CSLA editable child of a row in
 * aPartByWarehouseInventory, kept in the PartByWarehouseInventories collection. New instances come
 * from NewItem, with a fresh GUID and the default warehouse. Loaded instances come from GetItem,
 * which reads a reader positioned on a row. Both factory methods check the user's right on
 * "Object.PartByWarehouseInventory". Setters throw when the object was loaded without ReadWrite
 * right, and mark it dirty only on a real change. The collection calls Update with its shared
 * transaction, which deletes, inserts or updates the row by the CSLA state flags and refreshes the
 * modified stamp used for the update check.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Security;


namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// PartByWarehouseInventory (editable child object).<br/>
    /// This is a generated <see cref="PartByWarehouseInventory"/> business object.
    /// </summary>
    /// <remarks>
    /// This class is an item of <see cref="PartByWarehouseInventories"/> collection.
    /// </remarks>
    [Serializable]
    public class PartByWarehouseInventory : BusinessBase
    {
        /// <summary>
        /// Set by Fetch when the user's right is below ReadWrite. New objects stay writable, and
        /// every setter checks this flag first.
        /// </summary>
        bool bReadOnly = false;

        private Guid mID;
        // Metadata - DB tracking fields
        private SmartDate mCreated;
        /// <summary>
        /// Last saved time. Update passes it to CheckSafeToUpdate, then replaces it with the save
        /// time, so a second save compares against the newest stamp.
        /// </summary>
        private SmartDate mModified;
        // Database audit trail ID values
        private Guid mCreator;
        /// <summary>
        /// Creator and modifier stay Guid.Empty on a new object. Update writes the current user to
        /// the database but does not refresh these fields; only Fetch does.
        /// </summary>
        private Guid mModifier;

        public Guid ID
        {
            get { return mID; }
        }
        public string Created
        {
            get { return mCreated.ToString(); }
        }
        /// <summary>
        /// Text of the SmartDate; for a new object this is the empty SmartDate set in the
        /// constructor.
        /// </summary>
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

        #region Business Methods

		/// <summary>
		/// Maintains metadata about <see cref="PartWarehouseID"/> property.
		/// </summary>
		private Guid mPartWarehouseID = PartWarehouse.DefaultWarehouseID;

        /// <summary>
        /// Defaults to PartWarehouse.DefaultWarehouseID, so a new row names a warehouse unless the
        /// caller sets another.
        /// </summary>
        public Guid PartWarehouseID
        {
            get { return mPartWarehouseID; }
            set
            {
                // The read-only check comes before the comparison, so on a read-only object even
                // assigning the current value throws.
                if(bReadOnly)
                    ThrowSetError();

                // Assigning an unchanged value does not mark the object dirty, so Update can skip
                // it.
                if (mPartWarehouseID != value)
                {
                    mPartWarehouseID = value;
                    MarkDirty();
                }
            }
        }
 
		/// <summary>
		/// Maintains metadata about <see cref="PartID"/> property.
		/// </summary>
		private Guid mPartID = Guid.Empty;

        /// <summary>
        /// Guid.Empty until set. The collection's Add and OnAddNew set it to the owning part's ID.
        /// </summary>
        public Guid PartID
        {
            get { return mPartID; }
            set
            {
                if(bReadOnly)
                    ThrowSetError();

                if (mPartID != value)
                {
                    mPartID = value;
                    MarkDirty();
                }
            }
        }
        

		/// <summary>
		/// Maintains metadata about <see cref="QuantityOnHand"/> property.
		/// </summary>

		private decimal mQuantityOnHand;
        
        /// <summary>
        /// No sign or range check is made here; the value is stored and saved as given.
        /// </summary>
        public decimal QuantityOnHand
        {
            get { return mQuantityOnHand; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();

                if (mQuantityOnHand != value)
                {
                    mQuantityOnHand = value;
                    MarkDirty();
                }
            }
        }
        

		/// <summary>
		/// Maintains metadata about <see cref="QuantityOnOrder"/> property.
		/// </summary>

		private decimal mQuantityOnOrder;
        
        public decimal QuantityOnOrder
        {
            get { return mQuantityOnOrder; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();

                if (mQuantityOnOrder != value)
                {
                    mQuantityOnOrder = value;
                    MarkDirty();
                }
            }
        }
        

		/// <summary>
		/// Maintains metadata about <see cref="QtyOnOrderCommitted"/> property.
		/// </summary>

		private decimal mQtyOnOrderCommitted;
        
        
        public decimal QtyOnOrderCommitted
        {
            get { return mQtyOnOrderCommitted; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();

                if (mQtyOnOrderCommitted != value)
                {
                    mQtyOnOrderCommitted = value;
                    MarkDirty();
                }
            }
        }
        

		/// <summary>
		/// Maintains metadata about <see cref="MinStockLevel"/> property.
		/// </summary>

		private decimal mMinStockLevel;
        
        public decimal MinStockLevel
        {
            get { return mMinStockLevel; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();

                if (mMinStockLevel != value)
                {
                    mMinStockLevel = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Fills the localized "not authorized to change" format with the localized object name and
        /// throws it as a SecurityException.
        /// </summary>
        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.PartByWarehouseInventory")));
        }
        #endregion

        #region Object methods

        public override string ToString()
        {
            return "PartByWarehouseInventory" + mID.ToString();
        }

        /// <summary>
        /// Equality rests on mID alone, so two instances loaded from the same row are equal. The
        /// collection's Contains and ContainsDeleted depend on this.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (obj == null || this.GetType() != obj.GetType())
                return false;

            PartByWarehouseInventory p = (PartByWarehouseInventory) obj;
            return (mID == p.mID);
        }

        public override int GetHashCode()
        {
            // Hashes the same type prefix plus ID that ToString returns, which keeps it consistent
            // with Equals.
            return ("PartByWarehouseInventory" + mID.ToString()).GetHashCode();
        }
        #endregion

        #region Factory Methods
        /// <summary>
        /// No direct creation, this class is a child of the owner
        /// </summary>
        private PartByWarehouseInventory()
        { 
            /* require use of factory methods */
            MarkAsChild();
            // MarkAsChild makes the object save through its parent collection rather than on its
            // own.
            bReadOnly = false;
            // The primary key is known as soon as the object exists, before any insert. Fetch
            // overwrites it for loaded rows.
            mID = System.Guid.NewGuid();
            mPartWarehouseID = PartWarehouse.DefaultWarehouseID;
            //Metadata defaults
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            // An empty stamp is never checked, because CheckSafeToUpdate runs only for objects
            // that are not new.
            mModified = new SmartDate();
            mCreator = System.Guid.Empty;
            mModifier = System.Guid.Empty;
        }

        /// <summary>
        /// Factory method. Creates a new PartByWarehouseInventory object.
        /// </summary>
        /// <returns>A reference to the created <see cref="PartByWarehouseInventory"/> object.</returns>
        internal static PartByWarehouseInventory NewItem()
        {
            // Creating needs a right strictly above ReadOnly, while loading in GetItem needs only
            // a right above NoAccess. A read-only user can therefore load rows but not create
            // them.
            if (AyaBizUtils.Right("Object.PartByWarehouseInventory") > (long)SecurityLevelTypes.ReadOnly)
                return new PartByWarehouseInventory();
            else
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.PartByWarehouseInventory")));
        }

        /// <summary>
        /// Factory method. Loads a PartByWarehouseInventory object from the given SafeDataReader.
        /// </summary>
        /// <param name="dr">The SafeDataReader to use.</param>
        /// <returns>A reference to the fetched <see cref="PartByWarehouseInventory"/> object.</returns>
        internal static PartByWarehouseInventory GetItem(SafeDataReader dr)
        {
            if (AyaBizUtils.Right("Object.PartByWarehouseInventory") > (long)SecurityLevelTypes.NoAccess)
            {
                // Built through the private constructor, so its placeholder GUID, warehouse and
                // creation date are set and then overwritten by Fetch.
                PartByWarehouseInventory obj = new PartByWarehouseInventory();
                obj.Fetch(dr);
                return obj;
            }
            else
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.PartByWarehouseInventory")));

        }
        #endregion

        #region Data Access

        /// <summary>
        /// Loads a <see cref="PartByWarehouseInventory"/> object from the given SafeDataReader.
        /// </summary>
        /// <param name="dr">The SafeDataReader to use.</param>
        private void Fetch(SafeDataReader dr)
        {
            // value properties
            mID = dr.GetGuid("aID");
            // Stored dates are converted with DBUtil.ToLocal; Update applies DBUtil.ToUTC when
            // writing them back.
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mCreator = dr.GetGuid("aCreator");
            mModifier = dr.GetGuid("aModifier");
			// Fields are assigned directly rather than through the setters, so loading neither
			// marks the object dirty nor hits the read-only check.
			mPartID = dr.GetGuid("aPartID");     
            mQuantityOnHand = dr.GetDecimal("aQuantityOnHand");
            mQuantityOnOrder = dr.GetDecimal("aQuantityOnOrder");
            mPartWarehouseID = dr.GetGuid("aPartWarehouseID");
            mQtyOnOrderCommitted = dr.GetDecimal("aQtyOnOrderCommitted");
            mMinStockLevel = dr.GetDecimal("aMinStockLevel");
            // MarkOld clears the new and dirty flags, so an untouched loaded row is skipped by
            // Update.
            MarkOld();

            // The read-only flag is decided after every field is loaded, so the assignments above
            // are never blocked by it.
            bReadOnly = AyaBizUtils.Right("Object.PartByWarehouseInventory") < (long)SecurityLevelTypes.ReadWrite;
        }

        /// <summary>
        /// Inserts, updates or deletes this <see cref="PartByWarehouseInventory"/> object in the database.
        /// </summary>
        /// <param name="tr">The SqlTransaction to use.</param>
        internal void Update(IDbTransaction tr)
        {
            // Clean objects write nothing.
            if (!IsDirty)
                return;

            // Rows that already exist are checked with DBUtil.CheckSafeToUpdate against the last
            // known modified date. New rows skip this, since they are not yet stored.
            if (!IsNew)
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aPartByWarehouseInventory");

            if (IsDeleted)
            {
                // A deleted object that was never saved has no row, so only its state flag
                // changes.
                if (!IsNew)
                {
                    DBCommandWrapper cm = DBUtil.GetCommandFromSQL(
                        @"DELETE FROM aPartByWarehouseInventory WHERE aID = @ID;");
                    cm.AddInParameter("@ID", DbType.Guid, mID);
                    DBUtil.DB.ExecuteNonQuery(cm, tr);
                }
                // Marked new after deletion, so a later save of the same object would insert
                // rather than update.
                MarkNew();
            }
            else
            {
                // One timestamp serves this save. It is written to aModified through ToUTC and
                // then kept as mModified, so the two stay in step.
                DateTime thisDate = DBUtil.CurrentWorkingDateTime;
                DBCommandWrapper cm = null;
                if (IsNew)
                {   //INSERT
                    // On insert, the creator and modifier columns both get the current user.
                    cm = DBUtil.GetCommandFromSQL(@"INSERT INTO aPartByWarehouseInventory ( aID, aPartID, aPartWarehouseID, aQuantityOnHand, aQuantityOnOrder, aQtyOnOrderCommitted, aMinStockLevel, aCreated,aModified,aCreator,aModifier) VALUES (@ID,@PartID,@PartWarehouseID,@QuantityOnHand,@QuantityOnOrder, @QtyOnOrderCommitted, @MinStockLevel, @Created,@Modified,@CurrentUserID,@CurrentUserID)");
                }
                else
                {//UPDATE
                    // The update leaves aCreated and aCreator unchanged.
                    cm = DBUtil.GetCommandFromSQL(
                        @"UPDATE aPartByWarehouseInventory SET aID=@ID, aPartID=@PartID, aPartWarehouseID=@PartWarehouseID, aQuantityOnHand=@QuantityOnHand, aQuantityOnOrder=@QuantityOnOrder, aQtyOnOrderCommitted=@QtyOnOrderCommitted, aMinStockLevel=@MinStockLevel, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
                }
                //Value properties
                cm.AddInParameter("@ID", DbType.Guid, mID);
                // Parameters are added by name, so their order need not match the SQL text.
                cm.AddInParameter("@PartID", DbType.Guid, mPartID);   
                cm.AddInParameter("@QuantityOnHand", DbType.Decimal, mQuantityOnHand);
                cm.AddInParameter("@QuantityOnOrder", DbType.Decimal, mQuantityOnOrder);
                cm.AddInParameter("@PartWarehouseID", DbType.Guid, mPartWarehouseID);
                cm.AddInParameter("@QtyOnOrderCommitted", DbType.Decimal, mQtyOnOrderCommitted);
                cm.AddInParameter("@MinStockLevel", DbType.Decimal, mMinStockLevel);
                cm.AddInParameter("@CurrentUserID", System.Data.DbType.Guid, base.CurrentUserID);
                // The creation date is converted with ToUTC and passed as the SmartDate's DBValue.
                cm.AddInParameter("@Created", System.Data.DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
                cm.AddInParameter("@Modified", System.Data.DbType.DateTime, DBUtil.ToUTC(thisDate)); 

                // Runs on the caller's transaction. The collection's DataPortal_Update rolls back
                // every row in the save if any statement throws.
                DBUtil.DB.ExecuteNonQuery(cm, tr);

                // Reached only after the statement succeeds. If it throws, the flags and the stamp
                // keep their earlier values.
                MarkOld();
                // Refreshing the stamp lets the next CheckSafeToUpdate compare against this save's
                // time.
                mModified.Date = thisDate;
            }
        }
        #endregion

    }
}
