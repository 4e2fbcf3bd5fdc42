/*
 * Represents one line of a purchase order as an editable child object carrying the part,
 * warehouse, tax code, ordered and received quantities, cost and an optional link to a work order
 * part request. Items come from NewItem for new lines or from GetItem and Fetch for stored rows,
 * and the owning collection later calls Update inside the parent's transaction to insert, update
 * or delete the row. Setters refuse changes when bReadOnly is set, and the part, warehouse and
 * quantity-ordered setters also refuse them while IsLocked is true. Each accepted change marks the
 * object dirty, which is what Update checks before touching the database.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class PurchaseOrderItem : BusinessBase
    {
        /// <summary>
        /// Set from the user's rights in Fetch and switched for the whole collection by
        /// PurchaseOrderItems; while true, the guarded setters throw instead of assigning.
        /// </summary>
        internal bool bReadOnly;
        #region Variables and Business Properties

        private Guid mID;
        private Guid mCreator;
        private Guid mModifier;
        private SmartDate mCreated;
        private SmartDate mModified;
        //the parent purchaseorderID (needed for better updating)
        private Guid mPurchaseOrderID;

        private Guid mPartID;
        private Decimal mQuantityOrdered;
        private Decimal mPurchaseOrderCost;
        private Guid mPurchaseTaxCodeID;
        private Decimal mQuantityReceived;
        private bool mClosed;
        internal Guid mWorkorderItemPartRequestID;
        /// <summary>
        /// Starts at the default warehouse; the constructor assigns it again and Fetch replaces it
        /// with the stored value.
        /// </summary>
        private Guid mPartWarehouseID = PartWarehouse.DefaultWarehouseID;
        internal Guid mPartRequestedByID;
        /// <summary>
        /// Filled from the aServiceNumber column in Fetch; Update writes no column from it, and its
        /// setter assigns without any read-only or lock check.
        /// </summary>
        private Int32 mWorkorderNumber;

        public string Created
        {
            get { return mCreated.ToString(); }
        }

        public Guid Creator
        {
            get { return mCreator; }
        }

        /// <summary>
        /// Empty for a new item until Update stores a modification time.
        /// </summary>
        public string Modified
        {
            get { return mModified.ToString(); }
        }

        public Guid Modifier
        {
            get { return mModifier; }
        }

        public Guid ID
        {
            get { return mID; }
        }


        public Guid PartWarehouseID
        {
            get { return mPartWarehouseID; }
            set
            {
                // Also guarded by IsLocked, so an item linked to a work order part request keeps
                // its warehouse unless the internal override is on.
                if (bReadOnly || IsLocked)
                {
                    ThrowSetError();
                    return;
                }
                if (mPartWarehouseID != value)
                {
                    mPartWarehouseID = value;
                    // The rule stays broken while the warehouse is Guid.Empty and clears once a
                    // real ID is set, which feeds the object's validity.
                    BrokenRules.Assert("WarehouseRequired", "Error.Object.RequiredFieldEmpty,O.PartWarehouse", "PartWarehouseID", (value == Guid.Empty));
                    MarkDirty();
                }
            }
        }

        public Guid PurchaseTaxCodeID
        {
            get { return mPurchaseTaxCodeID; }
            set
            {
                // Only the read-only flag guards this setter, so a locked item can still change
                // its tax code.
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mPurchaseTaxCodeID != value)
                {
                    mPurchaseTaxCodeID = value;
                    // Same required-field rule as the warehouse, applied to the tax code.
                    BrokenRules.Assert("TaxCodeRequired", "Error.Object.RequiredFieldEmpty,O.TaxCode", "PurchaseTaxCodeID", (value == Guid.Empty));
                    MarkDirty();
                }
            }
        }

        public Guid PartID
        {
            get { return mPartID; }
            set
            {
                // Part changes are blocked on locked items as well as read-only ones.
                if(bReadOnly || IsLocked)
                {
                    ThrowSetError();
                    return;
                }
                if (mPartID != value)
                {
                    mPartID = value;
                    MarkDirty();
                }
            }
        }

        public bool Closed
        {
            get { return mClosed; }
            set
            {
                // Closing is allowed on locked items; only the read-only flag stops it.
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mClosed != value)
                {
                    mClosed = value;
                    MarkDirty();
                }
            }
        }

        public Decimal QuantityReceived
        {
            get { return mQuantityReceived; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mQuantityReceived != value)
                {
                    mQuantityReceived = value;
                    // Breaks the rule for any value below 1, so 0 and fractions such as 0.5 both
                    // fail while 1 or more passes.
                    BrokenRules.Assert("QuantityReceivedRequired", "Error.Object.RequiredFieldEmpty,PurchaseOrderItem.Label.QuantityReceived", "QuantityReceived", (value < 1));
                    MarkDirty();
                }
            }
        }

        public Decimal QuantityOrdered
        {
            get { return mQuantityOrdered; }
            set
            {
                // Like the part and warehouse, the ordered quantity is frozen once the item is
                // linked to a work order part request.
                if (bReadOnly || IsLocked)
                {
                    ThrowSetError();
                    return;
                }
                if (mQuantityOrdered != value)
                {
                    mQuantityOrdered = value;
                    MarkDirty();
                }
            }
        }

        public Decimal PurchaseOrderCost
        {
            get { return mPurchaseOrderCost; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mPurchaseOrderCost != value)
                {
                    mPurchaseOrderCost = value;
                    MarkDirty();
                }
            }
        }

        public void Receive(Decimal Quantity) { throw new ApplicationException("PurchaseOrderItem:Receive method not coded"); }

        public Int32 WorkorderNumber
        {
            get { return mWorkorderNumber; }
            set { mWorkorderNumber = value; }
        }

        public Guid WorkorderItemPartRequestID
        {
            get { return mWorkorderItemPartRequestID; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mWorkorderItemPartRequestID != value)
                {
                    mWorkorderItemPartRequestID = value;
                    MarkDirty();
                }

            }
        }

        public Guid PartRequestedByID
        {
            get { return mPartRequestedByID; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mPartRequestedByID != value)
                {
                    mPartRequestedByID = value;
                    MarkDirty();
                }

            }
        }



        /// <summary>
        /// ID of purchase order (needed for better update method)
        /// </summary>
        public Guid PurchaseOrderID
        {
            get { return mPurchaseOrderID; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mPurchaseOrderID != value)
                {
                    mPurchaseOrderID = value;
                    MarkDirty();
                }

            }
        }

        /// <summary>
        /// True when the item is linked to a work order part request, unless
        /// OverrideIsLockedForInternalUpdate is set, which forces false.
        /// </summary>
        public bool IsLocked
        {
            get
            {
                if (OverrideIsLockedForInternalUpdate)
                    return false;
                if (mWorkorderItemPartRequestID != Guid.Empty)//part on a workorder
                    return true;

                return false;
            }//get
        }

        /// <summary>
        /// Lets code in this assembly edit a locked item; the constructor clears it.
        /// </summary>
        internal bool OverrideIsLockedForInternalUpdate { get; set; }



        #endregion

        #region Standard Methods

        /// <summary>
        /// Throws a SecurityException whose message is built from two localized text lookups, so
        /// the guarded setter never reaches its assignment.
        /// </summary>
        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.PurchaseOrderItem")));
        }
        #endregion

        #region Common
        public override string ToString()
        {
            return "PurchaseOrderItem" + mID.ToString();
        }
        /// <summary>
        /// Two items are equal when their IDs match, whatever their other fields hold; GetHashCode
        /// hashes the same ID text so the two stay consistent.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (obj == null) return false;
            if (this.GetType() != obj.GetType()) return false;
            PurchaseOrderItem obj2 = (PurchaseOrderItem)obj;
            return (this.mID == obj2.mID);
        }
        public override int GetHashCode() { return ("PurchaseOrderItem" + mID.ToString()).GetHashCode(); }
        #endregion

        #region Factory Methods

        /// <summary>
        /// Gives a new item a fresh ID, the default warehouse, the global default purchase tax code
        /// and a creation time of now, with no modification time, creator or modifier yet; Fetch
        /// overwrites all of these for loaded items.
        /// </summary>
        private PurchaseOrderItem() //Used by NewItem method
        {
            //require use of factory methods
            bReadOnly = false;
            // Marks it as a child so it is saved through its parent collection rather than on its
            // own.
            MarkAsChild();
            mID = Guid.NewGuid();
            mWorkorderItemPartRequestID = Guid.Empty;
            mPartWarehouseID = PartWarehouse.DefaultWarehouseID;
            mPurchaseTaxCodeID = AyaBizUtils.GlobalSettings.TaxPartPurchaseID;
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;
            OverrideIsLockedForInternalUpdate = false;
        }

        internal static PurchaseOrderItem NewItem(PurchaseOrder obj)
        {
            // Creation needs a rights level above 2 on Object.PurchaseOrder; anything lower throws
            // a localized SecurityException.
            if (AyaBizUtils.Right("Object.PurchaseOrder") > 2)
            {
                PurchaseOrderItem NewObj = new PurchaseOrderItem();
                // Copies the parent's ID so Update can write aPurchaseOrderID.
                NewObj.mPurchaseOrderID = obj.ID;
                return NewObj;
            }
            else
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.PurchaseOrderItem")));
        }

        internal static PurchaseOrderItem GetItem(SafeDataReader dr)
        {
            // Loading needs only a rights level above 1, one less than creating.
            if (AyaBizUtils.Right("Object.PurchaseOrder") > 1)
            {
                PurchaseOrderItem NewObj = new PurchaseOrderItem();
                NewObj.Fetch(dr);
                return NewObj;
            }
            else
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.PurchaseOrderItem")));
        }

        /// <summary>
        /// Copies the row at the reader's current position; the caller advances the reader. Dates
        /// are converted to local time here and back to UTC in Update.
        /// </summary>
        private void Fetch(SafeDataReader dr)
        {
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mCreator = dr.GetGuid("aCreator");
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mModifier = dr.GetGuid("aModifier");
            mID = dr.GetGuid("aID");
            mPurchaseOrderID = dr.GetGuid("aPurchaseOrderID");
            mPartID = dr.GetGuid("aPartID");
            mClosed = dr.GetBoolean("aClosed");
            mPurchaseOrderCost = dr.GetDecimal("aPurchaseOrderCost");
            mPartWarehouseID = dr.GetGuid("aPartWarehouseID");
            mQuantityOrdered = dr.GetDecimal("aQuantityOrdered");
            mQuantityReceived = dr.GetDecimal("aQuantityReceived");
            mPurchaseTaxCodeID = dr.GetGuid("aPurchaseTaxCodeID");
            mWorkorderItemPartRequestID = dr.GetGuid("aWorkorderItemPartRequestID");
            mWorkorderNumber = dr.GetInt32("aServiceNumber");
            mPartRequestedByID = dr.GetGuid("aPartRequestedByID");
            mWorkorderNumber = dr.GetInt32("aServiceNumber");
            //rights
            bReadOnly = (AyaBizUtils.Right("Object.PurchaseOrder") < 3);
            // MarkOld leaves the item neither new nor dirty, so it is not written back unless a
            // setter changes it; a user at level 2 can load it but gets bReadOnly set, since 2 is
            // below 3.
            MarkOld();
        }

        #endregion

        #region Data Access - Update

        internal void Update(PurchaseOrder obj, IDbTransaction tr)
        {
            // Items left unchanged since loading or creation are skipped entirely.
            if (!this.IsDirty) return;
            // For existing rows the stored modification time, ID and table name go to
            // DBUtil.CheckSafeToUpdateInsideTransaction on the same transaction before any write,
            // whether the item is being deleted or updated.
            if (!this.IsNew) DBUtil.CheckSafeToUpdateInsideTransaction(mModified.Date, mID, "aPurchaseOrderItem", tr);
            if (this.IsDeleted)
            {
                // A deleted item that was never saved has no row, so only an existing one issues
                // the DELETE.
                if (!this.IsNew)
                {
                    //Delete it
                    DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aPurchaseOrderItem WHERE aID = @ID;");
                    cmd.AddInParameter("@ID", DbType.Guid, mID);
                    DBUtil.DB.ExecuteNonQuery(cmd, tr);
                }
                // After deletion the object is marked new, so a later Update would insert it
                // rather than update it.
                MarkNew();
                return;
            }
            // One timestamp serves both the stored modification time and the in-memory one, so
            // they agree.
            DateTime eDate = DBUtil.CurrentWorkingDateTime;
            DBCommandWrapper Cmd = null;
            if (this.IsNew)
            {
                // The insert writes the current user as both creator and modifier; the update
                // never touches aCreated or aCreator.
                Cmd = DBUtil.GetCommandFromSQL("INSERT INTO aPurchaseOrderItem (aPurchaseOrderID, aID, aPartID, aQuantityOrdered, aPurchaseOrderCost, aPurchaseTaxCodeID,  aQuantityReceived, aClosed, aWorkorderItemPartRequestID, aPartWarehouseID, aPartRequestedByID, aCreated,aModified,aCreator,aModifier) VALUES (@PurchaseOrderID,@ID,@PartID,@QuantityOrdered, @PurchaseOrderCost,@PurchaseTaxCodeID, @QuantityReceived,@Closed,@MasterID, @PartWarehouseID,@PartRequestedByID,@Created,@Modified,@CurrentUserID, @CurrentUserID)");
            }
            else
            {
                Cmd = DBUtil.GetCommandFromSQL("UPDATE aPurchaseOrderItem SET aPurchaseOrderID=@PurchaseOrderID, aID=@ID, aPartID=@PartID, aQuantityOrdered=@QuantityOrdered, aPurchaseOrderCost=@PurchaseOrderCost, aPurchaseTaxCodeID=@PurchaseTaxCodeID, aQuantityReceived=@QuantityReceived, aClosed=@Closed, aWorkorderItemPartRequestID=@MasterID, aPartWarehouseID=@PartWarehouseID, aPartRequestedByID = @PartRequestedByID, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
            }
            // Both SQL texts share this parameter set; @Created is bound on every save, while only
            // the insert text names it.
            Cmd.AddInParameter("@ID", DbType.Guid, mID);
            Cmd.AddInParameter("@PurchaseOrderID", DbType.Guid, mPurchaseOrderID);
            Cmd.AddInParameter("@PartID", DbType.Guid, mPartID);
            Cmd.AddInParameter("@Closed", DbType.Boolean, mClosed);
            Cmd.AddInParameter("@PurchaseOrderCost", DbType.Decimal, mPurchaseOrderCost);
            Cmd.AddInParameter("@PartWarehouseID", DbType.Guid, mPartWarehouseID);
            Cmd.AddInParameter("@QuantityOrdered", DbType.Decimal, mQuantityOrdered);
            Cmd.AddInParameter("@QuantityReceived", DbType.Decimal, mQuantityReceived);
            Cmd.AddInParameter("@PurchaseTaxCodeID", DbType.Guid, mPurchaseTaxCodeID);
            // The work order part request link reaches the aWorkorderItemPartRequestID column
            // under the @MasterID name.
            Cmd.AddInParameter("@MasterID", DbType.Guid, mWorkorderItemPartRequestID);
            Cmd.AddInParameter("@PartRequestedByID", DbType.Guid, mPartRequestedByID);
            Cmd.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            // Times are stored as UTC and converted back through DBUtil.ToLocal in Fetch.
            Cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
            Cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(eDate));
            DBUtil.DB.ExecuteNonQuery(Cmd, tr);
            // MarkOld runs only after the command succeeds, so an exception from ExecuteNonQuery
            // leaves the item dirty and, if new, still new.
            MarkOld();
            //We are in a transaction so it is safe to update this now
            mModified.Date = eDate;
        }

        #endregion

    }
}
