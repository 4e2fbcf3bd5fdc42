/*
 * Represents one line of an inventory adjustment: a part, a warehouse, a signed quantity change
 * and the serial numbers tied to that line. New lines come from NewItem, which takes the parent's
 * ID and adjustment date. Stored lines come from GetItem, which also loads their serial numbers.
 * Saving goes through Update inside the parent's transaction: a new line is inserted, the stored
 * on-hand quantity of its part in its warehouse is read and rewritten with the adjustment added,
 * and its serial numbers are stamped with the line's data and saved. Lines that are already stored
 * are never written again.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// One line of a part inventory adjustment (child of PartInventoryAdjustment)
	/// </summary>
    [Serializable()]
	public class PartInventoryAdjustmentItem : BusinessBase
	{
        #region Fields

        private Guid mID;
        private Guid mCreator;
        private Guid mModifier;
        private SmartDate mCreated;
        private SmartDate mModified;

        private Guid mPartInventoryAdjustmentID;
        private Guid mPartID;
        private Guid mPartWarehouseID;
        private decimal mQuantityAdjustment;
        private PartSerials mSerialNumbers;
        //set by the parent when its date changes
        internal SmartDate mDateAdjusted;

        #endregion

        #region Business Methods

        public string Created { get { return mCreated.ToString(); } }
        public Guid Creator { get { return mCreator; } }
        public string Modified { get { return mModified.ToString(); } }
        public Guid Modifier { get { return mModifier; } }
        public Guid ID { get { return mID; } }
        public Guid PartInventoryAdjustmentID { get { return mPartInventoryAdjustmentID; } }
        public PartSerials SerialNumbers { get { return mSerialNumbers; } }

        public Guid PartID
        {
            get { return mPartID; }
            set
            {
                if (mPartID != value)
                {
                    mPartID = value;
                    // Setting the part back to Guid.Empty breaks the rule again; any other value
                    // clears it.
                    BrokenRules.Assert("PartRequired", "Error.Object.RequiredFieldEmpty,O.Part", "PartID", value == Guid.Empty);
                    MarkDirty();
                }
            }
        }

        public Guid PartWarehouseID
        {
            get { return mPartWarehouseID; }
            set
            {
                if (mPartWarehouseID != value)
                {
                    mPartWarehouseID = value;
                    BrokenRules.Assert("PartWarehouseRequired", "Error.Object.RequiredFieldEmpty,O.PartWarehouse", "PartWarehouseID", value == Guid.Empty);
                    MarkDirty();
                }
            }
        }

        public decimal QuantityAdjustment
        {
            get { return mQuantityAdjustment; }
            set
            {
                if (mQuantityAdjustment != value)
                {
                    mQuantityAdjustment = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// A line is valid only when both its own rules and its serial collection are valid.
        /// </summary>
        public override bool IsValid
        {
            get { return base.IsValid && mSerialNumbers.IsValid; }
        }

        /// <summary>
        /// A change to the serial numbers alone makes the line dirty, even when its own fields are
        /// unchanged.
        /// </summary>
        public override bool IsDirty
        {
            get { return base.IsDirty || mSerialNumbers.IsDirty; }
        }

        public override string ToString()
        {
            return "PartInventoryAdjustmentItem" + mID.ToString();
        }

		/// <summary>
		/// Equality rests on ID only, so two instances loaded from the same row are equal;
		/// GetHashCode uses the same ID string to stay consistent with it.
		/// </summary>
		public override bool Equals(object obj)
		{
			if ((obj == null) || (this.GetType() != obj.GetType()))
				return false;
			return mID == ((PartInventoryAdjustmentItem)obj).mID;
		}

		public override int GetHashCode()
		{
			return ("PartInventoryAdjustmentItem" + mID.ToString()).GetHashCode();
		}

        #endregion

        #region Systems

		/// <summary>
		/// A fresh line starts with a new ID, the current working time as its created and adjusted
		/// dates, and an empty serial collection. Both required-field rules start broken until
		/// PartID and PartWarehouseID are set to non-empty values.
		/// </summary>
		private PartInventoryAdjustmentItem()
		{
            MarkAsChild();
            mID = Guid.NewGuid();
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mDateAdjusted = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mSerialNumbers = PartSerials.NewItems();
            BrokenRules.Assert("PartRequired", "Error.Object.RequiredFieldEmpty,O.Part", "PartID", true);
            BrokenRules.Assert("PartWarehouseRequired", "Error.Object.RequiredFieldEmpty,O.PartWarehouse", "PartWarehouseID", true);
		}

        internal static PartInventoryAdjustmentItem NewItem(PartInventoryAdjustment obj)
        {
            // Creating a line needs a right above read-only on the adjustment object; otherwise a
            // localized SecurityException is thrown.
            if (AyaBizUtils.Right("Object.PartInventoryAdjustment") > (int)SecurityLevelTypes.ReadOnly)
                return new PartInventoryAdjustmentItem() { mPartInventoryAdjustmentID = obj.ID, mDateAdjusted = obj.sdDateAdjusted };
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.PartInventoryAdjustment")));
        }

        internal static PartInventoryAdjustmentItem GetItem(SafeDataReader dr)
        {
            // The constructor's defaults, including the new ID and the empty serial collection,
            // are overwritten below by the stored values.
            PartInventoryAdjustmentItem i = new PartInventoryAdjustmentItem();
            i.mID = dr.GetGuid("aID");
            i.mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            i.mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            i.mCreator = dr.GetGuid("aCreator");
            i.mModifier = dr.GetGuid("aModifier");
            i.mPartInventoryAdjustmentID = dr.GetGuid("aPartInventoryAdjustmentID");
            i.mPartID = dr.GetGuid("aPartID");
            i.mPartWarehouseID = dr.GetGuid("aPartWarehouseID");
            i.mQuantityAdjustment = dr.GetDecimal("aQuantityAdjustment");
            // Serial numbers are loaded with one more query per line, keyed by this line's ID.
            i.mSerialNumbers = PartSerials.GetItems(RootObjectTypes.PartInventoryAdjustment, i.mID);
            // Stored rows are taken to have both IDs, so the rules broken by the constructor are
            // cleared without checking the values.
            i.BrokenRules.Assert("PartRequired", "", "PartID", false);
            i.BrokenRules.Assert("PartWarehouseRequired", "", "PartWarehouseID", false);
            // MarkOld makes the line non-new, which is what makes Update skip it later.
            i.MarkOld();
            return i;
        }

        //Adjustments are only ever inserted: the line is saved, the warehouse
        //on hand quantity moved by the adjustment and the serial numbers stored
        internal void Update(Guid PartInventoryAdjustmentID, IDbTransaction tr)
        {
            // Only new lines that are not deleted are written. An existing or removed line is just
            // marked old, so a stored adjustment line is never changed or deleted here.
            if (!IsNew || IsDeleted)
            {
                MarkOld();
                return;
            }
            DateTime dtNow = DBUtil.CurrentWorkingDateTime;
            // The line takes the ID passed in by the collection, which is the parent's ID at save
            // time.
            mPartInventoryAdjustmentID = PartInventoryAdjustmentID;

            DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("INSERT INTO aPartInventoryAdjustmentItem (aID, aPartInventoryAdjustmentID, aPartID, aPartWarehouseID, aQuantityAdjustment, aCreated, aModified, aCreator, aModifier) VALUES (@ID, @PartInventoryAdjustmentID, @PartID, @PartWarehouseID, @QuantityAdjustment, @Created, @Modified, @CurrentUserID, @CurrentUserID)");
            cmd.AddInParameter("@ID", DbType.Guid, mID);
            cmd.AddInParameter("@PartInventoryAdjustmentID", DbType.Guid, mPartInventoryAdjustmentID);
            cmd.AddInParameter("@PartID", DbType.Guid, mPartID);
            cmd.AddInParameter("@PartWarehouseID", DbType.Guid, mPartWarehouseID);
            cmd.AddInParameter("@QuantityAdjustment", DbType.Decimal, mQuantityAdjustment);
            cmd.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
            cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtNow));
            DBUtil.DB.ExecuteNonQuery(cmd, tr);

            // Runs inside the same transaction, before the read and the UPDATE below, which both
            // address the inventory row of this part and warehouse.
            PartByWarehouseInventoryManager.EnsureItem(mPartID, mPartWarehouseID, tr);
            // The value is read through tr, so it includes writes made earlier in the same
            // transaction, such as another line for the same part and warehouse. Example: on hand
            // 10 and QuantityAdjustment -3 store 7; a second line of +5 for the same pair then
            // reads 7 and stores 12.
            decimal onHand = PartByWarehouseInventoryValuesFetcher.GetItem(mPartID, mPartWarehouseID, tr).QuantityOnHand;
            DBCommandWrapper cmdInv = DBUtil.GetCommandFromSQL("UPDATE aPartByWarehouseInventory SET aQuantityOnHand=@NewOnHandQuantity, aModifier=@CurrentUserID, aModified=@Modified WHERE (aPartID = @PartID) AND (aPartWarehouseID = @PartWarehouseID)");
            cmdInv.AddInParameter("@NewOnHandQuantity", DbType.Decimal, onHand + mQuantityAdjustment);
            cmdInv.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            cmdInv.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtNow));
            cmdInv.AddInParameter("@PartID", DbType.Guid, mPartID);
            cmdInv.AddInParameter("@PartWarehouseID", DbType.Guid, mPartWarehouseID);
            DBUtil.DB.ExecuteNonQuery(cmdInv, tr);

            // Each serial gets this line's ID as its adjustment, the line's part and warehouse,
            // and the adjustment date as its received date, overriding any values set on it
            // before.
            foreach (PartSerial s in mSerialNumbers)
            {
                s.AdjustmentID = mID;
                s.PartID = mPartID;
                s.PartWarehouseID = mPartWarehouseID;
                s.DateReceived = mDateAdjusted.DBValue;
            }
            // Saved after the line insert, within the same transaction.
            mSerialNumbers.Update(tr);

            MarkOld();
            // Modified is set after the write so the in-memory value matches the value just
            // stored.
            mModified.Date = dtNow;
        }

        #endregion
	}
}
