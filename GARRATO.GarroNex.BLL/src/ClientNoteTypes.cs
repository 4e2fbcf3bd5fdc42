/*
 * Holds every client note type, read in name order by one query, as an editable CSLA collection.
 * New items come from ClientNoteType.NewItem, so adding needs the create right, and removed items
 * wait in the base class's deleted list until saved. Saving runs in one database transaction,
 * deleted items first and then the remaining ones, with a rollback and rethrow on any failure.
 */
using System;
using System.Collections.Generic;
using CSLA;
using CSLA.Data;
using System.Security.Principal;
using System.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// ClientNoteType collection business object (mini object).
    /// </summary>
    [Serializable()]
    public class ClientNoteTypes : BusinessCollectionBase
    {
        #region Criteria

        /// <summary>
        /// Carries no values; it exists only as the criteria object handed to DataPortal.Fetch.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public Criteria()
            {
            }
        }

        #endregion

        #region Business Properties and Methods

        public string LocaleKey
        {
            get { return "ClientNoteType.Label.List"; }
        }

        public ClientNoteType this[int Item]
        {
            get
            {
                return ((ClientNoteType)(List[Item]));
            }
        }

        public void Remove(ClientNoteType obj)
        {
            List.Remove(obj);
        }

        public ClientNoteType Add()
        {
            ClientNoteType obj = ClientNoteType.NewItem();
            List.Add(obj);
            return obj;
        }

        public void Add(ClientNoteType obj)
        {
            List.Add(obj);
        }

        /// <summary>
        /// Data binding's add-new hook; like Add it throws when the user lacks the create right.
        /// </summary>
        protected override object OnAddNew()
        {
            ClientNoteType obj = ClientNoteType.NewItem();
            List.Add(obj);
            return obj;
        }

        /// <summary>
        /// Compares through ClientNoteType.Equals, so a different instance with the same ID counts
        /// as contained.
        /// </summary>
        public bool Contains(ClientNoteType obj)
        {
            foreach (object o in List)
            {
                if ((((ClientNoteType)o).Equals(obj)))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Searches only items removed but not yet saved.
        /// </summary>
        public bool ContainsDeleted(ClientNoteType obj)
        {
            foreach (object o in deletedList)
            {
                if ((((ClientNoteType)o).Equals(obj)))
                {
                    return true;
                }
            }
            return false;
        }

        #endregion

        #region Factory Methods

        private ClientNoteTypes()
        /* require use of factory methods */
        {
            AllowSort = false;
            AllowFind = true;
            AllowEdit = true;
            AllowNew = true;
            AllowRemove = true;
        }

        /// <summary>
        /// Returns every type; there is no filter.
        /// </summary>
        public static ClientNoteTypes GetItems()
        {
            ClientNoteTypes tmp = new ClientNoteTypes();
            return (ClientNoteTypes)DataPortal.Fetch(new Criteria());
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
          
            try
            {

                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aClientNoteType ORDER BY ANAME;");

                while (dr.Read())
                {
                    // Each row passes through ClientNoteType.GetItem, so a right below 2 throws on
                    // the first row; with no rows the collection stays empty.
                    List.Add(ClientNoteType.GetItem(dr));
                }
            }
            finally
            {
                
                if (dr != null)
                {
                    dr.Close();
                }
            }

        }

        /// <summary>
        /// Deletions go first, then every remaining item's Update, which itself skips items that
        /// are not dirty.
        /// </summary>
        protected override void DataPortal_Update()
        {
            using (IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction tr = cn.BeginTransaction();

                try
                {
                    //process deletions
                    foreach (ClientNoteType obj in deletedList)
                    {
                        obj.Update(tr);
                    }

                    // Cleared once the deletions have run, so they are not issued again on a later
                    // save.
                    deletedList.Clear();

                    //process inserts and updates
                    foreach (ClientNoteType obj in this)
                    {
                        obj.Update(tr);
                    }

                    // Nothing is committed until every item has saved.
                    tr.Commit();

                }
                catch //exception will be handled by DataPortal
                {
                    tr.Rollback();
                    throw;
                }
            }
        }

        #endregion

    }
}
