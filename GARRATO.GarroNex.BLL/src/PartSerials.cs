/*
 * Holds the serial numbers attached to one owning line, which is either a purchase order receipt
 * item or an inventory adjustment item. GetItems loads them by the owner's ID and picks the
 * foreign key column from the object type; Add creates new serials for a given type.
 * CheckForDuplicateSerialNumbers flags repeats within the list and against other stored serials of
 * the same part. Update saves removed entries first and then the current ones, inside the caller's
 * transaction.
 */
using System;
using System.Data;
using System.Collections.Generic;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Collection of the part serial numbers of one purchase order receipt item or inventory adjustment item
    /// </summary>
    [Serializable()]
    public class PartSerials : BusinessCollectionBase
    {
        #region Business Methods

        public PartSerial this[int Item]
        {
            get { return (PartSerial)List[Item]; }
        }

        /// <summary>
        /// Linear search by ID; returns null when no serial matches.
        /// </summary>
        public PartSerial this[Guid ID]
        {
            get
            {
                foreach (PartSerial x in List)
                {
                    if (x.ID == ID)
                        return x;
                }
                return null;
            }
        }

        private PartSerials()
        {
            MarkAsChild();
            AllowSort = false;
            AllowFind = true;
            AllowEdit = true;
            AllowNew = true;
            AllowRemove = true;
        }

        public void Remove(PartSerial obj)
        {
            List.Remove(obj);
        }

        public PartSerial Add(RootObjectTypes ObjectType)
        {
            PartSerial x = PartSerial.NewItem(ObjectType);
            List.Add(x);
            return x;
        }

        public bool Contains(PartSerial obj)
        {
            foreach (PartSerial x in List)
                if (x.Equals(obj))
                    return true;
            return false;
        }

        /// <summary>
        /// Looks only at entries removed since the last save.
        /// </summary>
        public bool ContainsDeleted(PartSerial obj)
        {
            foreach (PartSerial x in deletedList)
                if (x.Equals(obj))
                    return true;
            return false;
        }

        /// <summary>
        /// Flags each serial number that is entered twice for the same part
        /// here or already stored for the same part in another record
        /// </summary>
        public void CheckForDuplicateSerialNumbers()
        {
            List<string> seen = new List<string>();
            foreach (PartSerial x in List)
            {
                // The key pairs part and serial text, so the same text under two different parts
                // is not a duplicate.
                string key = x.PartID.ToString() + "|" + x.SerialNumber;
                bool dupe = seen.Contains(key);
                seen.Add(key);
                // A repeat within the list is flagged without a query, and an empty serial is
                // never checked against the database. Example, for one part with serials A, A,
                // empty, empty: the first A is checked in the database, the second A is flagged,
                // the first empty is not flagged and the second empty is flagged.
                if (!dupe && !string.IsNullOrEmpty(x.SerialNumber))
                {
                    // aID <> @ID excludes this serial's own stored row, so a saved serial is not
                    // counted against itself.
                    DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("SELECT COUNT(*) FROM aPartSerial WHERE (aPartID = @PartID) AND (aSerialNumber = @SerialNumber) AND (aID <> @ID)");
                    cmd.AddInParameter("@PartID", DbType.Guid, x.PartID);
                    cmd.AddInParameter("@SerialNumber", DbType.String, x.SerialNumber);
                    cmd.AddInParameter("@ID", DbType.Guid, x.ID);
                    dupe = DBUtil.ScalarToLong(DBUtil.DB.ExecuteScalar(cmd)) > 0;
                }
                x.DuplicateSerialNumber = dupe;
            }
        }

        #endregion

        #region Factory

        internal static PartSerials NewItems()
        {
            return new PartSerials();
        }

        /// <summary>
        /// The serial numbers of one owning record: a purchase order receipt item
        /// (ObjectType PurchaseOrder) or an inventory adjustment item
        /// </summary>
        internal static PartSerials GetItems(RootObjectTypes ObjectType, Guid ID)
        {
            PartSerials col = new PartSerials();
            // PurchaseOrder selects the receipt item column; any other type selects the adjustment
            // column.
            string column = (ObjectType == RootObjectTypes.PurchaseOrder) ? "aPurchaseOrderReceiptItemID" : "AADJUSTMENTID";
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aPartSerial WHERE " + column + "=@ID", ID);
                while (dr.Read())
                {
                    col.List.Add(PartSerial.GetItem(dr, ObjectType));
                }
            }
            finally
            {
                // dr is still null if the query itself throws, hence the null check.
                if (dr != null) dr.Close();
            }
            return col;
        }

        //called inside the parent's transaction
        internal void Update(IDbTransaction tr)
        {
            // Removed serials are processed before the current ones, within the same transaction.
            foreach (PartSerial x in deletedList)
            {
                x.Update(tr);
            }
            // Cleared so the same removed entries are not processed again on the next save.
            deletedList.Clear();
            foreach (PartSerial x in List)
            {
                x.Update(tr);
            }
        }

        #endregion
    }
}
