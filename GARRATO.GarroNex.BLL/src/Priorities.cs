/*
 * Holds the editable list of Priority child objects and moves it to and from the aPriority table.
 * GetItems sends an empty Criteria through DataPortal, which lands in DataPortal_Fetch and builds
 * one Priority per row through Priority.GetItem, so the read-rights check runs for every row.
 * DataPortal_Update writes the whole list in one transaction: items in deletedList first, then the
 * live items, each through Priority.Update with the shared transaction.
 */
using System;
using CSLA;
using CSLA.Data;
using System.Data;
using System.Data.Common;
using Newtonsoft.Json;
namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class Priorities : BusinessCollectionBase
    {

        [Serializable()]
        private class Criteria
        {
            public Criteria()
            {
                
            }
        }
        public string LocaleKey { get { return "Priority.Label.List"; } } 		


    #region "Collection Base overrides"

        private Priorities()
        {
            AllowSort = false;
            AllowFind = true;
            AllowEdit = true;
            AllowNew = true;
            AllowRemove = true;
        }

        public Priority this[int Item]
        {
            get
            {
                return (Priority)List[Item];
            }
        }

        public void Remove(Priority obj)
        {
            List.Remove(obj);
        }

        /// <summary>
        /// Linear scan by ID; only the first match is removed, and an unknown ID is a silent no-op.
        /// </summary>
        public void Remove(System.Guid ID)
        {
            Priority obj = null;
            foreach (Priority priority in List)
            {
                if (priority.ID == ID)
                {
                    obj = priority;
                    break;
                }
            }
            if (obj != null)
            {
                Remove(obj);
            }
        }

        /// <summary>
        /// Priority.NewItem throws a SecurityException unless the user's right exceeds ReadCreate,
        /// so in that case nothing is added to the list.
        /// </summary>
        public Priority Add()
        {
            Priority obj = Priority.NewItem();
            List.Add(obj);
            return obj;
        }

        public void Add(Priority obj)
        {
            List.Add(obj);
        }
        protected override object OnAddNew()
        {
            Priority obj = Priority.NewItem();
            List.Add(obj);
            return obj;
        }

        /// <summary>
        /// The match goes through Priority.Equals, which compares IDs, so a separate instance with
        /// the same ID counts as contained.
        /// </summary>
        public bool Contains(Priority obj)
        {
            foreach (Priority priority in List)
            {
                if (priority.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Same ID test, run against the items waiting in deletedList for DataPortal_Update.
        /// </summary>
        public bool ContainsDeleted(Priority obj)
        {
            foreach (Priority priority in deletedList)
            {
                if (priority.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }

        #endregion " Collection Base overrides "

        public static Priorities GetItems()
        {

            return (Priorities)DataPortal.Fetch(
                new Priorities.Criteria());
        }


        protected override void DataPortal_Fetch(object Criteria)
        {

            Priorities.Criteria crit = (Priorities.Criteria)Criteria;


            SafeDataReader dr = null;
            try
            {
                // Rows arrive sorted by ANAME, so the list is in name order; GetItem throws if the
                // user has no rights, and the finally block still closes the reader.
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aPriority ORDER BY ANAME;");
                while (dr.Read())
                {
                    List.Add(Priority.GetItem(dr));
                }
            }
            finally
            {
                if ((dr != null))
                {
                    dr.Close();
                }
            }
        }

        protected override void DataPortal_Update()
        {
  
            using (IDbConnection connection = DBUtil.DB.GetConnection())
            {
                connection.Open();
                IDbTransaction tr = connection.BeginTransaction();
                try
                {
                    // Deletes run before inserts and updates; each deleted item issues a DELETE
                    // only if its row already exists, and deletedList is then cleared so a later
                    // save does not repeat it.
                    foreach (Priority rule in deletedList)
                    {
                        rule.Update(tr);
                    }
                    deletedList.Clear();
                    foreach (Priority obj in List)
                    {
                        // Clean items return at once inside Update, so only new or changed rows
                        // reach the database.
                        obj.Update(tr);
                    }
                    tr.Commit();
                }
                catch
                {
                    // Any failure undoes every write of this save, and the exception goes back to
                    // the caller.
                    tr.Rollback();
                    throw;
                }
            }
        }
    }
}
