/*
 * Holds the parts used on one workorder item as an editable child collection. GetItems loads rows
 * from aWorkorderItemPart when the user's rights allow it. Removing a child hands it to the base
 * collection's deletedList, and Update saves deleted children first and then the rest inside the
 * parent's transaction. DeleteItems removes every part of a workorder item through
 * WorkorderItemPart.DeleteItem, passing each part's inventory flag.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Data;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Children for each workorder item (e.g tasks) children
    /// </summary>
    [Serializable()]
    public class WorkorderItemParts : BusinessCollectionBase
    {
        #region Business Properties and Methods

        /// <summary>
        /// Private, so only NewItems and GetItems create it. It is marked as a child so its parent
        /// drives saving.
        /// </summary>
        private WorkorderItemParts()
        {
            MarkAsChild();
            AllowSort = false;
            AllowFind = true;
            AllowEdit = true;
            AllowNew = true;
            AllowRemove = true;
        }

        #region Accessors

        public WorkorderItemPart this[int Item]
        {
            get { return (WorkorderItemPart)List[Item]; }
        }

        public WorkorderItemPart this[string WorkorderItemPartID]
        {
            get
            {
                Guid id = new Guid(WorkorderItemPartID);
                foreach (WorkorderItemPart child in List)
                {
                    if (child.ID == id)
                    {
                        return child;
                    }
                }
                return null;
            }
        }
        public WorkorderItemPart this[Guid WorkorderItemPartID]
        {
            get
            {
                foreach (WorkorderItemPart child in List)
                {
                    if (child.ID == WorkorderItemPartID)
                    {
                        return child;
                    }
                }
                return null;
            }
        }

        #endregion
        #region Remove

        public void Remove(WorkorderItemPart obj)
        {
            List.Remove(obj);
        }

        public void Remove(string WorkorderItemPartID)
        {
            Guid id = new Guid(WorkorderItemPartID);
            Remove(id);
        }
        /// <summary>
        /// Stops at the first child with that ID; an unknown ID leaves the list unchanged.
        /// </summary>
        public void Remove(Guid WorkorderItemPartID)
        {
            WorkorderItemPart target = null;
            foreach (WorkorderItemPart child in List)
            {
                if (child.ID == WorkorderItemPartID)
                {
                    target = child;
                    break;
                }
            }
            if (target != null)
            {
                Remove(target);
            }
        }
        #endregion
        #region Add
        public WorkorderItemPart Add(WorkorderItem obj)
        {
            WorkorderItemPart item = WorkorderItemPart.NewItem(obj);
            List.Add(item);
            return item;
        }

        #endregion

        /// <summary>
        /// Set the readonly flag on contained
        /// </summary>
        /// <param name="RO">true for read only</param>
        public void SetReadOnly(bool RO)
        {
            // When RO is false, the user's right on Object.WorkorderItemPart decides: a level
            // below 3 makes the items read-only.
            foreach (WorkorderItemPart item in List)
            {
                if (!RO)//If it's not already set read only then we have to evaluate otherwise it's moot as socho
                    RO = AyaBizUtils.Right("Object.WorkorderItemPart") < 3;
                item.SetReadOnly(RO);
            }
        }
        #endregion
        #region Contains

        public bool Contains(WorkorderItemPart obj)
        {
            foreach (WorkorderItemPart fitem in List)
            {
                if (fitem.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }



        public bool Contains(string WorkorderItemPartID)
        {
            Guid id = new Guid(WorkorderItemPartID);
            foreach (WorkorderItemPart fitem in List)
            {
                if (fitem.ID == id)
                {
                    return true;
                }
            }
            return false;
        }

        #endregion

        #region Contains Deleted
        public bool ContainsDeleted(WorkorderItemPart obj)
        {
            foreach (WorkorderItemPart fitem in deletedList)
            {
                if (fitem.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }

        public bool ContainsDeleted(string WorkorderItemPartID)
        {
            Guid id = new Guid(WorkorderItemPartID);
            foreach (WorkorderItemPart fitem in deletedList)
            {
                if (fitem.ID == id)
                {
                    return true;
                }
            }
            return false;
        }
        #endregion


        #region Factory Methods

        internal static WorkorderItemParts NewItems()
        {
            return new WorkorderItemParts();
        }
        /// <summary>
        /// Loads rows only when the user's right on WorkorderItemPart exceeds 1; otherwise the
        /// collection stays empty.
        /// </summary>
        internal static WorkorderItemParts GetItems(WorkorderItem obj)
        {
            WorkorderItemParts coll = new WorkorderItemParts();
            if (AyaBizUtils.Right(RootObjectTypes.WorkorderItemPart) > 1)
                coll.Fetch(obj);
            return coll;
        }
        /// <summary>
        /// Fetch the workorder item's parts
        /// </summary>
        /// <param name="obj"></param>
        private void Fetch(WorkorderItem obj)
        {
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aWorkorderItemPart WHERE aWorkorderItemID=@ID", obj.ID);

                while (dr.Read())
                {
                    // Each part is built with the parent's workorder type as well as the parent
                    // itself.
                    this.List.Add(WorkorderItemPart.GetItem(dr,obj.mWorkorderType, obj));
                }
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }
        /// <summary>
        /// Order matters: deleted children are written and deletedList is cleared before the
        /// current children are saved, all within tr.
        /// </summary>
        internal void Update(WorkorderItem obj, IDbTransaction tr)
        {
            foreach (WorkorderItemPart item in this.deletedList)
                item.Update(obj, tr);
            this.deletedList.Clear();
            foreach (WorkorderItemPart item in List)
                item.Update(obj, tr);
        }

        /// <summary>
        /// ID and aHasAffectedInventory of one part, held so the reader can be closed before
        /// deletion starts.
        /// </summary>
        internal struct pinfo
        {
            public Guid id;
            public bool hasaffected;
        }

        /// <summary>
        /// Reads first and deletes afterwards. All part IDs and their inventory flags are collected
        /// into wparts and the reader is closed. Only then is WorkorderItemPart.DeleteItem called
        /// for each part, within the same transaction.
        /// </summary>
        internal static void DeleteItems(Guid WorkorderItemID, System.Data.IDbTransaction transaction)
        {
            SafeDataReader dr = null;
            ArrayList wparts = new ArrayList();
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT aID, aHasAffectedInventory FROM aWorkorderItemPart WHERE aWorkorderItemID=@ID", WorkorderItemID, transaction);
                while (dr.Read())
                {
                    pinfo pi = new pinfo();
                    pi.id = dr.GetGuid("aID");
                    pi.hasaffected = dr.GetBoolean("aHasAffectedInventory");
                    wparts.Add(pi);
                }
                dr.Close();//since we may need to read some inventory values here
                foreach (pinfo p in wparts)
                    WorkorderItemPart.DeleteItem(p.id, p.hasaffected, transaction);
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }
        #endregion
    }
}
