/*
 * Holds a purchase order's items as a child collection and passes each of them the parent and
 * transaction when saving. A lock flag, set by SetAllItemsReadOnly and cleared by
 * SetAllItemsWrite, blocks Add and every Remove overload and switches each item's bReadOnly along
 * with it. Lookups by string or Guid ID scan the list in order, and the string forms parse the
 * text as a Guid first. Update saves removed items before the remaining ones.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Data;
using System.Collections.Generic;
namespace GARRATO.GarroNex.BLL
{
   [Serializable()]
    public class PurchaseOrderItems : BusinessCollectionBase
    {
        /// <summary>
        /// Collection-wide lock, kept in step with each item's bReadOnly by the two Set methods.
        /// </summary>
        bool _Locked;


        private PurchaseOrderItems()//Used by NewList
        {
            //require use of factory methods
            MarkAsChild();
            // Sorting is turned off while find, edit, add and remove stay enabled.
            AllowSort = false;
            AllowFind = true;
            AllowEdit = true;
            AllowNew = true;
            AllowRemove = true;
        }
        //************************************************************
        public PurchaseOrderItem this[int Item]
        {
            get
            {
                return (PurchaseOrderItem)List[Item];
            }
        }

        public PurchaseOrderItem this[string PurchaseOrderItemID]
        {
            get
            {
                // new Guid throws a FormatException for text that isn't a GUID; a valid ID that
                // matches no item returns null.
                Guid gid = new Guid(PurchaseOrderItemID);
                foreach (PurchaseOrderItem item in List)
                    if (item.ID == gid)
                        return item;
                return null;
            }
        }

        public void Remove(PurchaseOrderItem obj)
        {
            if (_Locked)
                throw new ApplicationException(LocalizedTextTable.GetLocalizedTextDirect("PurchaseOrder.Label.Error.Locked"));
            // Goes through the base collection's List, the same path the ID-based overloads use
            // once they find the item.
            List.Remove(obj);
        }
        public void Remove(string PurchaseOrderItemID)
        {
            if (_Locked)
                throw new ApplicationException(LocalizedTextTable.GetLocalizedTextDirect("PurchaseOrder.Label.Error.Locked"));
            Guid gid = new Guid(PurchaseOrderItemID);
            PurchaseOrderItem remObj = null;
            foreach (PurchaseOrderItem item in List)
            {
                if (item.ID == gid)
                {
                    remObj = item;
                    break;
                }
            }
            // An ID that matches nothing is ignored rather than raising an error.
            if (remObj != null)
                List.Remove(remObj);
        }

        public void Remove(Guid PurchaseOrderItemID)
        {
            if (_Locked)
                throw new ApplicationException(LocalizedTextTable.GetLocalizedTextDirect("PurchaseOrder.Label.Error.Locked"));
            PurchaseOrderItem remObj = null;
            foreach (PurchaseOrderItem item in List)
            {
                if (item.ID == PurchaseOrderItemID)
                {
                    remObj = item;
                    break;
                }
            }
            if (remObj != null)
                List.Remove(remObj);
        }

        public PurchaseOrderItem Add(PurchaseOrder obj)
        {
            if (_Locked)
                throw new ApplicationException(LocalizedTextTable.GetLocalizedTextDirect("PurchaseOrder.Label.Error.Locked"));
            // NewItem checks rights and may throw before anything is added to the list.
            PurchaseOrderItem newObj = PurchaseOrderItem.NewItem(obj);
            List.Add(newObj);
            return newObj;
        }

        public void SetAllItemsReadOnly()
        {
            // While locked, Add throws, so no writable item can join the list until
            // SetAllItemsWrite runs.
            _Locked = true;
            foreach (PurchaseOrderItem obj in List)
                obj.bReadOnly = true;
        }

        internal bool IsLocked
        {
            get { return _Locked; }
        }
        internal void SetAllItemsWrite()
        {
            _Locked = false;
            foreach (PurchaseOrderItem obj in List)
                obj.bReadOnly = false;
        }


        public bool Contains(PurchaseOrderItem obj)
        {
            // Equality is by item ID, so a different instance with the same ID counts as
            // contained.
            foreach (PurchaseOrderItem item in List)
                if (item.Equals(obj))
                    return true;
            return false;
        }
        public bool Contains(string PurchaseOrderItemID)
        {
            Guid gid = new Guid(PurchaseOrderItemID);
            foreach (PurchaseOrderItem item in List)
                if (item.ID == gid)
                    return true;
            return false;
        }
        public bool ContainsDeleted(PurchaseOrderItem obj)
        {
            // Searches deletedList, the removed items awaiting deletion, rather than the live
            // list.
            foreach (PurchaseOrderItem item in deletedList)
                if (item.Equals(obj))
                    return true;
            return false;
        }
        public bool ContainsDeleted(string PurchaseOrderItemID)
        {
            Guid gid = new Guid(PurchaseOrderItemID);
            foreach (PurchaseOrderItem item in deletedList)
                if (item.ID == gid)
                    return true;
            return false;
        }

        #region Factory Methods

        internal static PurchaseOrderItems NewItems()
        {
            return new PurchaseOrderItems();
        }

        internal static PurchaseOrderItems GetItems(SafeDataReader dr)
        {
            PurchaseOrderItems NewObj = new PurchaseOrderItems();
            NewObj.Fetch(dr);
            return NewObj;
        }

        private void Fetch(SafeDataReader dr)
        {
            // Consumes every remaining row; each goes through GetItem, so one rights failure
            // aborts the whole load.
            while (dr.Read())
                List.Add(PurchaseOrderItem.GetItem(dr));
        }
        #endregion

        #region Data Access - Update
        internal void Update(PurchaseOrder obj, IDbTransaction tr)
        {
            // Removed items are saved first and the list is then cleared, so a second Update does
            // not process them again.
            foreach (PurchaseOrderItem obj2 in deletedList)
                obj2.Update(obj, tr);
            deletedList.Clear();
            // Each live item decides for itself whether to insert, update or do nothing.
            foreach (PurchaseOrderItem obj2 in List)
                obj2.Update(obj, tr);

        }
        #endregion
    }
}
