using System;
using System.Data;
using System.Collections.Generic;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// ContactTitles
	/// </summary>
	[Serializable()]
    public class ContactTitles: BusinessCollectionBase  
    {

        #region Constructors

        private ContactTitles()
        {/* require use of factory method */

            AllowSort = false;
            AllowFind = true;
            AllowNew = true;
            AllowEdit = true;
            AllowRemove = true;

        }
        #endregion
        #region Properties

        public string LocaleKey
        {
            get
            {
                return "ContactTitle.Label.List";
            }
        }
        #endregion

        #region List Accessors
        public ContactTitle this[int Item]
        {
            get
            {
                return (ContactTitle)List[Item];
            }
        }

        /// <summary>
        /// Returns a given title from id's (Fetcher method)
        /// </summary>
        /// <param name="ID">Targeted ID</param>
        public string TitleFromID(Guid ID)
        {

            foreach (ContactTitle ct in List)
            {
                if (ct.ID == ID)
                {
                    return ct.Name + " ";
                }
            }
            return "";
        }

        /// <summary>
        /// Remove an item
        /// </summary>
        /// <param name="obj">The object to delete</param>
        public void Remove(ContactTitle obj)
        {
            List.Remove(obj);
        }

        /// <summary>
        /// Remove an item
        /// </summary>
        /// <param name="ID">The id of the object to delete</param>
        public void Remove(Guid ID)
        {
            ContactTitle obj = null;
            foreach (ContactTitle depdtl in List)
            {
                if (depdtl.ID == ID)
                {
                    obj = depdtl;
                    break;
                }
            }
            if (obj != null)
            {
                Remove(obj);
            }
        }

        /// <summary>
        /// Add an item
        /// </summary>
        /// <returns></returns>
        public ContactTitle Add()
        {
            ContactTitle obj = ContactTitle.NewItem();
            List.Add(obj);
            return obj;
        }

        /// <summary>
        /// Add an object to the collection
        /// </summary>
        /// <param name="obj">The item to add</param>
        public void Add(ContactTitle obj)
        {
            List.Add(obj);
        }

        /// <summary>
        /// Provides access to add new to support DataSourceControl
        /// </summary>
        /// <returns></returns>
        protected override object OnAddNew()
        {
            ContactTitle obj = ContactTitle.NewItem();
            List.Add(obj);
            return obj;
        }

        /// <summary>
        /// Determines whether an item is in the collection.
        /// </summary>
        /// <returns>True if the item is in the collection</returns>
        public bool Contains(ContactTitle obj)
        {
            foreach (ContactTitle ct in List)
            {
                if (ct.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Determines whether an item is in the list of deletedLIst
        /// </summary>
        /// <returns>True if the item is in the deletedlist</returns>
        public bool ContainsDeleted(ContactTitle obj)
        {
            foreach (ContactTitle ct in deletedList)
            {
                if (ct.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }
        #endregion

        #region Factory Methods

        public static ContactTitles GetItems()
        {
            ContactTitles obj = new ContactTitles();
            return (ContactTitles)DataPortal.Fetch(new Criteria());
        }

        #endregion

        #region Data Access

        /// <summary>
        /// Used by the data portal to load the collection
        /// </summary>
        [Serializable()]
        private class Criteria
        {

            public Criteria()
            {

            }
        }
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;



            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aContactTitle ORDER BY ANAME;");

                while (dr.Read())
                {
                    this.List.Add(ContactTitle.GetItem(dr));
                }

            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }

        /// <summary>
        /// Updates the database based on any changes to the collection
        /// since the last data fetch.  Any child objects that have been
        /// flagged as deleted will be removed from the database.
        /// </summary>
        protected override void DataPortal_Update()
        {
            using (IDbConnection conn = DBUtil.DB.GetConnection())
            {
                conn.Open();
                IDbTransaction tr = conn.BeginTransaction();
                try
                {
                    // Delete any child objects that were removed
                    // from the collection
                    foreach (ContactTitle obj in this.deletedList)
                        obj.Update(tr);
                    deletedList.Clear();

                    // Save any child objects that were added
                    // to the collection 
                    foreach (ContactTitle obj in this.List)
                        obj.Update(tr);

                    tr.Commit();
                }
                catch
                {

                    tr.Rollback();
                    throw;
                }
            }


        }
        #endregion
    }
}
