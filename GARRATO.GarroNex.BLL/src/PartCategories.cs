using System;
using System.Data;
using System.Collections.Generic;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class PartCategories : CSLA.BusinessCollectionBase
    {
        #region Business Methods
        public PartCategory this[int Item]
        {
            get { return (PartCategory)List[Item]; }
        }

        public void Remove(PartCategory obj)
        {
            List.Remove(obj);
        }

        //Get object by ID instead of index, this is required for external callers to keep track of objects under RAD and where indexes can change
        //e.g. in a checkbox list of booleans from the collection based off the whole collection of say all object IDs
        public void Remove(Guid ID)
        {
            PartCategory ObjectToRemove = null;
            foreach (PartCategory obj in this.List)
            {
                if (obj.ID == ID)
                {
                    ObjectToRemove = obj;
                    break;
                }

            }
            //Remove it if and only if it was found
            if (ObjectToRemove != null)
            {
                Remove(ObjectToRemove);
            }
        }

        public PartCategory Add()
        {
            PartCategory obj = PartCategory.NewItem();
            this.List.Add(obj);
            return obj;
        }

        public void Add(PartCategory obj)
        {
            List.Add(obj);
        }

        protected override object OnAddNew()
        {
            PartCategory obj = PartCategory.NewItem();
            this.List.Add(obj);
            return obj;
        }

        #endregion

        #region Properties

        public List<string> DuplicateNames
        {
            get
            {
                List<string> duplicates = new List<string>();
                //loop through master list and build a unique list storing duplicates along the way
                List<string> uniqueNames = new List<string>();
                foreach (PartCategory c in this.List)
                {
                    //If name is already in the master list then it's already found a dupe
                    if (uniqueNames.Contains(c.Name))
                    {
                        duplicates.Add(c.Name);
                    }
                    else
                    {
                        //add to master list for later compare
                        uniqueNames.Add(c.Name);
                    }

                }
                return duplicates;
            }
        }

        #endregion

        #region Common

        public bool Contains(PartCategory obj)
        {
            foreach (PartCategory o in this.List)
            {
                if (o.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }

        public bool ContainsDeleted(PartCategory obj)
        {
            foreach (PartCategory o in this.deletedList)
            {
                if (o.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }

        public string LocaleKey
        {
            get
            {
                return "PartCategory.Label.List";
            }
        }

        #endregion

        #region Constructor

        // Force creation through factory method
        private PartCategories()
        {
            AllowSort = false;
            AllowFind = true;
            AllowEdit = true;
            AllowNew = true;
            AllowRemove = true;
        }

        #endregion

        #region Factory Methods

        [Serializable()]
        private class Criteria
        {
            public Criteria()
            {
            }
        }

        //This is a Get? because it is static
        public static PartCategories GetItems()
        {
            return (PartCategories)DataPortal.Fetch(new Criteria());
        }

        public static List<string> DuplicateNameCheck()
        {

            //this is an exposed static so don't require the right to run it
            //use the getter to check rights which will throw unless rights are there
            return GetItems().DuplicateNames;

        }

        #endregion

        #region Data Access

        //By not having attribute RunLocal this method is only called in the DAL and is skipped in stub client
        //unless none of the objects did something to disallow this (which they generally would do, when creating on the stub)
        //or they decided to name it with the Attribute to handle both sides a la Aya 4.x style
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;

            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aPartCategory ORDER BY ANAME;");
                while (dr.Read())
                    base.List.Add(PartCategory.GetItem(dr));
            }
            finally
            {
                //Close the reader if still open, can other wise result in exceptions
                if (dr != null)
                    dr.Close();
                //No need to do anything with connection since DBUtil does it's own Open/CloseConnection as needed
            }
        }

        protected override void DataPortal_Update()
        {
            //Open db connection
            //any exceptions will cause a rollback and the exception is rethrown tot he app form
            using (IDbConnection conn = DBUtil.DB.GetConnection())
            {
                conn.Open();
                IDbTransaction tr = conn.BeginTransaction();
                try
                {
                    //REQUIRED even if collection can't be added to by user
                    //objects need to be cleaned up after deletion
                    foreach (PartCategory obj in deletedList)
                    {
                        obj.Update(tr);
                    }
                    //NOTE: important -- call clear AFTER updates are made, otherwise a second consecutive udpate will fail
                    deletedList.Clear();

                    //Carry out updates
                    foreach (PartCategory obj in this.List)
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
            }//Connection object closed and disposed here

        }
        #endregion
    }
}
