/*
 * Represents one received line of a purchase order receipt as a CSLA child object. It is created
 * empty for a parent receipt through NewItem, or loaded from a reader row through GetItem, then
 * edited through guarded setters and written by Update inside the parent's transaction. Both
 * factory methods check the caller's right on the purchase order object first, and Fetch makes the
 * object read-only when that right is below read-write. Every setter marks the object dirty only
 * on a real change. Update inserts, updates or deletes the row, then saves the serial number
 * collection in the same transaction.
 */
using System;
using CSLA;
using System.Security;
using System.Data;
using GARRATO.Data;


namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// PurchaseOrderReceiptItem
    /// </summary>
    [Serializable()]
    public class PurchaseOrderReceiptItem : BusinessBase
    {


        #region Business Methods

        /// <summary>
        /// Private, so instances come only from NewItem or GetItem. bReadOnly is cleared before
        /// QuantityReceived is assigned because that assignment goes through the guarded setter,
        /// which would throw with the flag set. Since a decimal field already starts at 0,
        /// assigning 0 sees no change and MarkDirty is not called.
        /// </summary>
        private PurchaseOrderReceiptItem()
        {
            bReadOnly = false;
            MarkAsChild();
            // A fresh ID is generated here; Fetch overwrites it with the stored aID for loaded
            // rows.
            mID = Guid.NewGuid();
            mSerialNumbers = PartSerials.NewItems();
            // Created defaults to the current working date time, while Modified starts as an empty
            // SmartDate until Update sets it.
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;
            QuantityReceived = 0;
        }

        internal System.Guid mPartRequestID;

        /// <summary>
        /// Created and Modified are exposed as formatted text, not dates; Creator and Modifier stay
        /// Guid.Empty until Fetch reads them from the row.
        /// </summary>
        public string Created { get { return mCreated.ToString(); } }
        public System.Guid Creator { get { return mCreator; } }
        public string Modified { get { return mModified.ToString(); } }
        public System.Guid Modifier { get { return mModifier; } }
        public Guid ID { get { return mID; } }
        /// <summary>
        /// Returns the live serial number collection, which Update saves right after this item's
        /// row.
        /// </summary>
        public PartSerials SerialNumbers { get { return mSerialNumbers; } }



        //members
        private bool bReadOnly;
        private Guid mID;
        private Guid mCreator;
        private Guid mModifier;
        private SmartDate mCreated;
        private SmartDate mModified;
        private Guid mPurchaseOrderReceiptID;
        private Guid mPartID;
        private Guid mPartWarehouseID;
        private Guid mPurchaseOrderID;
        private Guid mPurchaseOrderItemID;
        private Decimal mReceiptCost;
        private Decimal mQuantityReceived;
        private PartSerials mSerialNumbers;
        /// <summary>
        /// Each setter below follows one pattern: throw through ThrowSetError when the object is
        /// read-only, otherwise store the value and call MarkDirty only when it differs, so
        /// assigning the same value leaves IsDirty untouched.
        /// </summary>
        public Guid PurchaseOrderReceiptID
        {
            get { return mPurchaseOrderReceiptID; }
            set
            {
                //SECURITY GUARD
                if (bReadOnly) ThrowSetError();
                if (mPurchaseOrderReceiptID != value)
                {
                    mPurchaseOrderReceiptID = value;
                    MarkDirty();
                }
            }
        }
        public Guid PartID
        {
            get { return mPartID; }
            set
            {
                //SECURITY GUARD
                if (bReadOnly) ThrowSetError();
                if (mPartID != value)
                {
                    mPartID = value;
                    MarkDirty();
                }
            }
        }
        public Guid PartWarehouseID
        {
            get { return mPartWarehouseID; }
            set
            {
                //SECURITY GUARD
                if (bReadOnly) ThrowSetError();
                if (mPartWarehouseID != value)
                {
                    mPartWarehouseID = value;
                    MarkDirty();
                }
            }
        }
        public Guid PurchaseOrderID
        {
            get { return mPurchaseOrderID; }
            set
            {
                //SECURITY GUARD
                if (bReadOnly) ThrowSetError();
                if (mPurchaseOrderID != value)
                {
                    mPurchaseOrderID = value;
                    MarkDirty();
                }
            }
        }
        public Guid PurchaseOrderItemID
        {
            get { return mPurchaseOrderItemID; }
            set
            {
                //SECURITY GUARD
                if (bReadOnly) ThrowSetError();
                if (mPurchaseOrderItemID != value)
                {
                    mPurchaseOrderItemID = value;
                    MarkDirty();
                }
            }
        }
        public Decimal ReceiptCost
        {
            get { return mReceiptCost; }
            set
            {
                //SECURITY GUARD
                if (bReadOnly) ThrowSetError();
                if (mReceiptCost != value)
                {
                    mReceiptCost = value;
                    MarkDirty();
                }
            }
        }
        /// <summary>
        /// A value below 1 makes the owning collection's RemoveZeroQuantityItems drop this item.
        /// </summary>
        public Decimal QuantityReceived
        {
            get { return mQuantityReceived; }
            set
            {
                //SECURITY GUARD
                if (bReadOnly) ThrowSetError();
                if (mQuantityReceived != value)
                {
                    mQuantityReceived = value;
                    MarkDirty();
                }
            }
        }


        /// <summary>
        /// Formats the localized not-authorized-to-change text with the localized object name and
        /// throws it as a SecurityException.
        /// </summary>
        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect( "O.PurchaseOrderReceiptItem")));
        }


        public override string ToString()
        {
            // No separator sits between the type name and the GUID; GetHashCode hashes this same
            // string.
            return "PurchaseOrderReceiptItem" + mID.ToString();
        }

        /// <summary>
        /// Identity is the ID alone: two instances with the same ID are equal even if their other
        /// fields differ, and runtime types must match exactly, so a subclass instance never equals
        /// a base one.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (obj == null)
            {
                return false;
            }
            if (this.GetType() != obj.GetType())
            {
                return false;
            }
            PurchaseOrderReceiptItem obj2 = (PurchaseOrderReceiptItem)obj;
            return this.mID == obj2.mID;
        }


        public override int GetHashCode()
        {
            // Built from the same ID-based string as ToString, so items equal under Equals always
            // share a hash code.
            return ("PurchaseOrderReceiptItem" + this.mID.ToString()).GetHashCode();
        }


        /// <summary>
        /// Creation needs more than read-only rights on the purchase order object, stricter than
        /// the more-than-no-access that GetItem needs. Only the receipt ID is copied from the
        /// parent; part, warehouse, order and order-item IDs stay Guid.Empty until the caller sets
        /// them.
        /// </summary>
        internal static PurchaseOrderReceiptItem NewItem(PurchaseOrderReceipt obj)
        {
            //SECURITY
            //Normally you don't need right for the object parent for security but
            //never create an item if you don't at least have rights to see the parent since that 
            //opens a way for users to THINK they have access and can edit parent
            if ((AyaBizUtils.Right("Object.PurchaseOrder") > ((int)SecurityLevelTypes.ReadOnly)))
            {
                PurchaseOrderReceiptItem NewObj = new PurchaseOrderReceiptItem();
                NewObj.mPurchaseOrderReceiptID = obj.ID;

                return NewObj;
            }
            else
            {
                throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.PurchaseOrderReceiptItem")));
            }
        }


        /// <summary>
        /// Loads one item from the reader's current row, so the caller must already have advanced
        /// the reader with Read, as the collection's Fetch does.
        /// </summary>
        internal static PurchaseOrderReceiptItem GetItem(CSLA.Data.SafeDataReader dr)
        {
            //SECURITY
            if ((AyaBizUtils.Right("Object.PurchaseOrder") > ((int)SecurityLevelTypes.NoAccess)))
            {
                PurchaseOrderReceiptItem obj = new PurchaseOrderReceiptItem();
                obj.Fetch(dr);
                return obj;
            }
            else
            {
                throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.PurchaseOrderReceiptItem")));
            }
        }


        private void Fetch(CSLA.Data.SafeDataReader dr)
        {
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mCreator = dr.GetGuid("aCreator");
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mModifier = dr.GetGuid("aModifier");
            mID = dr.GetGuid("aID");
            mPurchaseOrderReceiptID = dr.GetGuid("aPurchaseOrderReceiptID");
            mPartID = dr.GetGuid("aPartID");
            mPartWarehouseID = dr.GetGuid("aPartWarehouseID");
            mPurchaseOrderID = dr.GetGuid("aPurchaseOrderID");
            mPurchaseOrderItemID = dr.GetGuid("aPurchaseOrderItemID");
            mReceiptCost = dr.GetDecimal("aReceiptCost");
            mQuantityReceived = dr.GetDecimal("aQuantityReceived");

            // Serial numbers are looked up by the PurchaseOrder root type and this item's ID, so
            // this line must follow the read of mID above.
            mSerialNumbers = PartSerials.GetItems(GARRATO.GarroNex.BLL.RootObjectTypes.PurchaseOrder, mID);

            // Retrieval needs only more than no access, so a user with read-only rights gets an
            // object whose setters all throw.
            bReadOnly = false;
            if (AyaBizUtils.Right("Object.PurchaseOrder") < ((int)SecurityLevelTypes.ReadWrite))
                bReadOnly = true;

            // Marks the object as existing and clean, so the field assignments above do not count
            // as unsaved edits.
            MarkOld();
        }


        /// <summary>
        /// Called by the collection for each deleted and each live item with the parent's open
        /// transaction; the flags checked below decide which SQL runs.
        /// </summary>
        internal void Update(PurchaseOrderReceipt obj, System.Data.IDbTransaction tr)
        {
            // For rows already stored, the last-known modified date, ID and table name go to
            // CheckSafeToUpdate before any write, including a delete.
            if (!this.IsNew)
                GARRATO.GarroNex.BLL.DBUtil.CheckSafeToUpdate(this.mModified.Date, this.mID, "aPurchaseOrderReceiptItem");

            // A deleted item that was never saved has no row, so only MarkNew runs; a saved one
            // gets a DELETE first. Either way the method returns before the insert or update.
            if (this.IsDeleted)
            {
                if (!this.IsNew)
                {
                    DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aPurchaseOrderReceiptItem WHERE aID = @ID;");
                    cmd.AddInParameter("@ID", DbType.Guid, mID);
                    DBUtil.DB.ExecuteNonQuery(cmd, tr);
                }
                MarkNew();
                return;
            }


            // Read once so the stored aModified and the in-memory mModified set at the end carry
            // the same moment.
            DateTime Now = DBUtil.CurrentWorkingDateTime;

            DBCommandWrapper cmdTemp = null;

            if (this.IsNew)
            {
                // On insert the current user fills both creator and modifier, and Created comes
                // from mCreated, the constructor's working date.
                cmdTemp = DBUtil.GetCommandFromSQL("INSERT INTO aPurchaseOrderReceiptItem (aID, aPurchaseOrderReceiptID, aPartID, aPartWarehouseID, aPurchaseOrderID, aPurchaseOrderItemID, aReceiptCost, aQuantityReceived, aCreated,aModified,aCreator, aModifier) VALUES (@ID,@PurchaseOrderReceiptID, @PartID, @PartWarehouseID, @PurchaseOrderID,@PurchaseOrderItemID, @ReceiptCost, @QuantityReceived,@Created,@Modified,@CurrentUserID,@CurrentUserID)");
            }
            else
            {
                // The update leaves aCreated and aCreator as stored and rewrites only the modifier
                // and modified columns besides the data fields.
                cmdTemp = DBUtil.GetCommandFromSQL("UPDATE aPurchaseOrderReceiptItem SET aID=@ID, aPurchaseOrderReceiptID=@PurchaseOrderReceiptID, aPartID=@PartID, aPartWarehouseID=@PartWarehouseID, aPurchaseOrderID=@PurchaseOrderID, aPurchaseOrderItemID=@PurchaseOrderItemID, aReceiptCost=@ReceiptCost, aQuantityReceived=@QuantityReceived, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
            }
            cmdTemp.AddInParameter("@ID", DbType.Guid, mID);
            cmdTemp.AddInParameter("@PurchaseOrderReceiptID", DbType.Guid, mPurchaseOrderReceiptID);
            cmdTemp.AddInParameter("@PartID", DbType.Guid, mPartID);
            cmdTemp.AddInParameter("@PartWarehouseID", DbType.Guid, mPartWarehouseID);
            cmdTemp.AddInParameter("@PurchaseOrderID", DbType.Guid, mPurchaseOrderID);
            cmdTemp.AddInParameter("@PurchaseOrderItemID", DbType.Guid, mPurchaseOrderItemID);
            cmdTemp.AddInParameter("@ReceiptCost", DbType.Decimal, mReceiptCost);
            cmdTemp.AddInParameter("@QuantityReceived", DbType.Decimal, mQuantityReceived);
            cmdTemp.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            // Dates are converted to UTC for storage; Fetch converts them back with ToLocal.
            cmdTemp.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
            cmdTemp.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(Now));
            DBUtil.DB.ExecuteNonQuery(cmdTemp, tr);

            //also update grandchilds recursively
            mSerialNumbers.Update(tr);

            // MarkOld runs only after the row and the serial numbers are saved, so if either
            // throws, the item keeps its new or dirty state.
            MarkOld();
            mModified.Date = Now;
        }
        #endregion
    }
}
