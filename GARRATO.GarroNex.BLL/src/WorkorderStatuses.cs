/*
 * An editable root collection of every work order status, loaded sorted by name and saved as one
 * batch. GetItems fetches through the data portal, which builds each element with
 * WorkorderStatus.GetItem and so applies that method's retrieve-right check to every row. New
 * elements come from WorkorderStatus.NewItem, either through Add() or through the data-binding
 * OnAddNew. Saving runs DataPortal_Update, which calls each element's Update inside one
 * transaction, deleted elements first.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    [Serializable]
    public class WorkorderStatuses : BusinessCollectionBase
    {

        #region Business Methods

        public string LocaleKey
        {
            get
            {
                return "WorkorderStatus.Label.List";
            }
        }

        //an Active Item in collection?
        public WorkorderStatus this[int Item]
        {
            get
            {
                return (WorkorderStatus)List[Item];
            }
        }
        public void Remove(WorkorderStatus obj)
        {
            List.Remove(obj);
        }

        /// <summary>
        /// Removes the first element with this ID; an unknown ID is ignored without error.
        /// </summary>
        public void Remove(Guid ID)
        {
            WorkorderStatus item = null;
            foreach (WorkorderStatus i in this.List)
            {
                if (i.ID == ID)
                {
                    item = i;
                    break;
                }
            }
            if (item != null)
                this.Remove(item);
        }

        /// <summary>
        /// If the user may not create statuses, NewItem throws a SecurityException and nothing is
        /// added.
        /// </summary>
        public WorkorderStatus Add()
        {
            WorkorderStatus obj = WorkorderStatus.NewItem();
            List.Add(obj);
            return obj;
        }


        public void Add(WorkorderStatus obj)
        {
            List.Add(obj);
        }

        protected override object OnAddNew()
        {
            WorkorderStatus obj = WorkorderStatus.NewItem();
            List.Add(obj);
            return obj;
        }

        public bool Contains(WorkorderStatus obj)
        {
            foreach (WorkorderStatus i in List)
            {
                if (i.Equals(obj))
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Searches the elements that were removed from the list and are waiting to be deleted on
        /// the next save, matching by ID through WorkorderStatus.Equals.
        /// </summary>
        public bool ContainsDeleted(WorkorderStatus obj)
        {
            foreach (WorkorderStatus i in deletedList)
            {
                if (i.Equals(obj))
                    return true;
            }
            return false;
        }

        #endregion

        #region Factory Methods

        private WorkorderStatuses()
        {
            /* require use of factory methods */
            AllowNew = true;
            AllowEdit = true;
            AllowRemove = true;
            // Sorting is off, while adding, editing, removing and finding stay allowed for bound
            // controls.
            AllowSort = false;
            AllowFind = true;
        }

        public static WorkorderStatuses GetItems()
        {
            return (WorkorderStatuses)DataPortal.Fetch(new Criteria());
        }

        #endregion

        #region Data Access
        [Serializable()]
        private class Criteria
        {
            public Criteria() { }
        }
        protected override void DataPortal_Fetch(object Criteria)
        {
            //this just to avoid warning
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aWorkorderStatus ORDER BY ANAME;");
                while (dr.Read())
                {
                    //add each returned status
                    this.List.Add(WorkorderStatus.GetItem(dr));
                }
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }

        /// <summary>
        /// Deleted elements are processed before live ones, and deletedList is emptied before the
        /// live saves run so those deletes are not repeated on the next save. Any exception rolls
        /// the whole transaction back and is rethrown to the caller, so the database receives
        /// either all of the changes or none.
        /// </summary>
        protected override void DataPortal_Update()
        {
            using (IDbConnection conn = DBUtil.DB.GetConnection())
            {
                conn.Open();
                IDbTransaction tr = conn.BeginTransaction();
                try
                {
                    //delete inactive items in deleted list
                    foreach (WorkorderStatus obj in deletedList)
                    {
                        obj.Update(tr);
                    }
                    //finalize any pending deletes
                    //so they don't get repeated next save
                    this.deletedList.Clear();

                    //then save any changes to the list and any 
                    //non-deleted items
                    foreach (WorkorderStatus obj in List)
                    {
                        obj.Update(tr);
                    }
                    tr.Commit();
                }
                catch
                {
                    tr.Rollback();
                    throw;
                }
            }//using
        }
        #endregion
    }
}
