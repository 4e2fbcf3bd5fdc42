/*
 * Holds the lines of one inventory adjustment and passes saves through to them. Lines are added
 * through Add, which creates each one from the parent adjustment, or loaded in bulk from an open
 * reader. Update hands every line the parent's ID and transaction, and each line decides for
 * itself whether to write. GrandChildIsValid and GrandChildIsDirty look only at the serial
 * collections of the lines.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// The lines of a part inventory adjustment (child collection of PartInventoryAdjustment)
    /// </summary>
    [Serializable()]
    public class PartInventoryAdjustmentItems : BusinessCollectionBase
    {
        #region Business Methods

        public PartInventoryAdjustmentItem this[int Item]
        {
            get { return (PartInventoryAdjustmentItem)List[Item]; }
        }

        /// <summary>
        /// Linear search by ID; returns null when no line matches.
        /// </summary>
        public PartInventoryAdjustmentItem this[Guid ID]
        {
            get
            {
                foreach (PartInventoryAdjustmentItem x in List)
                    if (x.ID == ID)
                        return x;
                return null;
            }
        }

        private PartInventoryAdjustmentItems()
        {
            MarkAsChild();
            // Sorting is off, so the list keeps the order in which lines were added or read.
            AllowSort = false;
            AllowFind = true;
            AllowEdit = true;
            AllowNew = true;
            AllowRemove = true;
        }

        public PartInventoryAdjustmentItem Add(PartInventoryAdjustment obj)
        {
            PartInventoryAdjustmentItem x = PartInventoryAdjustmentItem.NewItem(obj);
            List.Add(x);
            return x;
        }

        public void Remove(PartInventoryAdjustmentItem obj)
        {
            List.Remove(obj);
        }

        /// <summary>
        /// True when the serial numbers of every line are valid
        /// </summary>
        public bool GrandChildIsValid()
        {
            foreach (PartInventoryAdjustmentItem x in List)
                if (!x.SerialNumbers.IsValid)
                    return false;
            return true;
        }

        /// <summary>
        /// True when the serial numbers of any line have changed
        /// </summary>
        public bool GrandChildIsDirty()
        {
            foreach (PartInventoryAdjustmentItem x in List)
                if (x.SerialNumbers.IsDirty)
                    return true;
            return false;
        }

        #endregion

        #region Factory

        internal static PartInventoryAdjustmentItems NewItems()
        {
            return new PartInventoryAdjustmentItems();
        }

        internal static PartInventoryAdjustmentItems GetItems(SafeDataReader dr)
        {
            PartInventoryAdjustmentItems col = new PartInventoryAdjustmentItems();
            // Consumes every remaining row of the reader; the caller positions the reader and
            // closes it.
            while (dr.Read())
                col.List.Add(PartInventoryAdjustmentItem.GetItem(dr));
            return col;
        }

        //called inside the parent's transaction
        internal void Update(Guid PartInventoryAdjustmentID, IDbTransaction tr)
        {
            // Removed lines are dropped from deletedList with no database call, so a stored line
            // taken out of the list stays in the database.
            deletedList.Clear();
            // Every remaining line is passed on; only new ones are inserted, and each of those
            // also adjusts stock and saves its serials.
            foreach (PartInventoryAdjustmentItem x in List)
                x.Update(PartInventoryAdjustmentID, tr);
        }

        #endregion
    }
}
