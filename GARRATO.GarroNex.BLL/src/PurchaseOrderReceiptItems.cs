/*
 * Holds the receipt items of one purchase order receipt as a CSLA child collection, filled row by
 * row from a reader in Fetch or started empty through NewItems. Lookups and removals match items
 * by their GUID ID, parsing string IDs first. Update saves items pending deletion before the live
 * ones, all within the caller's transaction, and the grandchild checks look only at each item's
 * serial numbers.
 */
using System;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    ///	PurchaseOrderReceiptItems collection
    /// </summary>
    [Serializable()]
    public class PurchaseOrderReceiptItems : CSLA.BusinessCollectionBase
    {


        #region Business Methods

        /// <summary>
        /// Private, so only NewItems and GetItems create the collection; sorting is off while
        /// finding, editing, adding and removing are allowed.
        /// </summary>
        private PurchaseOrderReceiptItems()
        {
            MarkAsChild();
            AllowSort = false;
            AllowFind = true;
            AllowEdit = true;
            AllowNew = true;
            AllowRemove = true;
        }

        public PurchaseOrderReceiptItem this[int Item]
        {
            get
            {
                return (PurchaseOrderReceiptItem)List[Item];
            }
        }

        /// <summary>
        /// new Guid throws FormatException on a string that is not a GUID; a valid ID with no
        /// matching item returns null instead of throwing.
        /// </summary>
        public PurchaseOrderReceiptItem this[string PurchaseOrderReceiptItemID]
        {
            get
            {
                Guid id = new Guid(PurchaseOrderReceiptItemID);
                foreach (PurchaseOrderReceiptItem obj in List)
                {
                    if (obj.ID == id)
                        return obj;
                }
                return null;
            }
        }


        public void Remove(PurchaseOrderReceiptItem obj)
        {
            List.Remove(obj);
        }


        /// <summary>
        /// Walks backwards so removing an element does not shift the next one past the loop; every
        /// item with a matching ID is removed, not just the first.
        /// </summary>
        public void Remove(string PurchaseOrderReceiptItemID)
        {
            Guid id = new Guid(PurchaseOrderReceiptItemID);
            for (int x = List.Count - 1; x > -1; x--)
            {
                PurchaseOrderReceiptItem obj = (PurchaseOrderReceiptItem)List[x];
                if (obj.ID == id)
                    List.Remove(obj);
            }
        }

        public void Remove(System.Guid PurchaseOrderReceiptItemID)
        {
            for (int x = List.Count - 1; x > -1; x--)
            {
                PurchaseOrderReceiptItem res = (PurchaseOrderReceiptItem)List[x];
                if (res.ID == PurchaseOrderReceiptItemID)
                {
                    List.Remove(res);
                }
            }

        }



        /// <summary>
        /// NewItem throws SecurityException without enough rights, and in that case nothing is
        /// added to the list.
        /// </summary>
        public PurchaseOrderReceiptItem Add(PurchaseOrderReceipt obj)
        {
            PurchaseOrderReceiptItem NewObj = PurchaseOrderReceiptItem.NewItem(obj);
            List.Add(NewObj);
            return NewObj;
        }

        //true if anything in collection is dirty
        public bool GrandChildIsDirty()
        {
            // Only each item's SerialNumbers is checked, not the item's own fields.
            foreach (PurchaseOrderReceiptItem obj in List) if (obj.SerialNumbers.IsDirty) return true;
            return false;
        }

        //true if anything in collection not valid
        public bool GrandChildIsValid()
        {
            foreach (PurchaseOrderReceiptItem obj in List) if (!obj.SerialNumbers.IsValid) return false;
            return true;
        }

        //remove if qty to receive is zero - all other validation occurs at parent level
        public void RemoveZeroQuantityItems()
        {
            // The test is below 1 rather than equal to 0, so a fractional quantity such as 0.5 is
            // removed as well; backward iteration keeps removal from skipping items.
            for (int x = List.Count - 1; x > -1; x--)
            {
                PurchaseOrderReceiptItem obj = (PurchaseOrderReceiptItem)List[x];
                if (obj.QuantityReceived < 1) List.Remove(obj);
            }
        }

        //returns a list of unique purchase order guid values
        internal System.Collections.ArrayList UniquePurchaseOrderGuids
        {
            get
            {
                // ArrayList.Contains compares boxed GUIDs by value, so an order shared by several
                // items appears once; items on orders A, B, A give A, B in first-seen order.
                System.Collections.ArrayList Ret = new System.Collections.ArrayList();
                foreach (PurchaseOrderReceiptItem res in this.List)
                    if(!Ret.Contains(res.PurchaseOrderID))
                        Ret.Add(res.PurchaseOrderID);
                return Ret;
            }

        }

        public bool Contains(PurchaseOrderReceiptItem obj)
        {
            foreach (PurchaseOrderReceiptItem test in List)
                if (((PurchaseOrderReceiptItem)test).Equals(obj))
                    return true;

            return false;
        }

        public bool Contains(string PurchaseOrderReceiptItemID)
        {
            Guid id = new Guid(PurchaseOrderReceiptItemID);
            foreach (PurchaseOrderReceiptItem test in List)
                if (test.ID == id)
                    return true;

            return false;
        }

        /// <summary>
        /// Matches on the purchase order line rather than the item ID, telling whether any item
        /// already receives that line.
        /// </summary>
        public bool ContainsPurchaseOrderItem(Guid PurchaseOrderItemID)
        {
            foreach (PurchaseOrderReceiptItem test in List)
                if (test.PurchaseOrderItemID == PurchaseOrderItemID)
                    return true;

            return false;
        }



        /// <summary>
        /// Searches deletedList, the items pending deletion that Update processes.
        /// </summary>
        public bool ContainsDeleted(PurchaseOrderReceiptItem obj)
        {
            foreach (PurchaseOrderReceiptItem test in deletedList)
                if (((PurchaseOrderReceiptItem)test).Equals(obj))
                    return true;

            return false;
        }

        public bool ContainsDeleted(string PurchaseOrderReceiptItemID)
        {
            Guid id = new Guid(PurchaseOrderReceiptItemID);
            foreach (PurchaseOrderReceiptItem test in deletedList)
                if (test.ID == id)
                    return true;

            return false;
        }

        internal static PurchaseOrderReceiptItems NewItems()
        {
            return new PurchaseOrderReceiptItems();
        }

        /// <summary>
        /// Reads every remaining row of the reader; if GetItem throws SecurityException partway,
        /// the exception propagates and no collection is returned.
        /// </summary>
        internal static PurchaseOrderReceiptItems GetItems(CSLA.Data.SafeDataReader dr)
        {
            PurchaseOrderReceiptItems obj = new PurchaseOrderReceiptItems();
            obj.Fetch(dr);
            return obj;
        }

        private void Fetch(CSLA.Data.SafeDataReader dr)
        {
            while (dr.Read())
            {
                List.Add(PurchaseOrderReceiptItem.GetItem(dr));
            }
        }

        /// <summary>
        /// Deleted items go first so their rows are removed before live items are written; the list
        /// is cleared right after so a later Update does not resend the same deletes.
        /// </summary>
        internal void Update(PurchaseOrderReceipt obj, System.Data.IDbTransaction tr)
        {
            //handle deletions if any
            foreach (PurchaseOrderReceiptItem deletedItem in deletedList)
                deletedItem.Update(obj, tr);
            deletedList.Clear();

            //handle additions and changes
            foreach (PurchaseOrderReceiptItem item in this)
                item.Update(obj, tr);
        }
        #endregion


    }
}
