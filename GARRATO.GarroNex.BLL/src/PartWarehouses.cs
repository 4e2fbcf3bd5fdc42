using System;
using System.Data;
using System.Data.SqlClient;
using GARRATO.Data;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// PartWarehouse  Editable  CHILDREN Collection
    /// </summary>
    [Serializable()]
    public class PartWarehouses : BusinessCollectionBase
    {

        #region Properties
        /// <summary>
        /// LocaleKey
        /// </summary>
        public string LocaleKey
        {
            get { return "PartWarehouse.Label.List"; }
        }
        #endregion
        #region Event handlers
        #endregion
        #region Constructors/Save/Clone etc.

        /// <summary>
        /// Constructor
        /// </summary>
        private PartWarehouses()
        {
            this.AllowSort = false;
            AllowFind = true;
            AllowEdit = true;
            AllowNew = true;
            AllowRemove = false;
        }

        #endregion

        #region Business Methods

        /// <summary>
        /// Return a specific list item. This is the DEFAULT COLLECTION!!
        /// </summary>
        public PartWarehouse this[int Item]
        {
            get { return (PartWarehouse)List[Item]; }
        }

        /// <summary>
        ///  Removes an item with ID==ID
        /// </summary>
        public void Remove(PartWarehouse obj)
        {
            List.Remove(obj);
        }

        /// <summary>
        /// Removes an item with ID==ID.
        /// </summary>
        public void Remove(System.Guid ID)
        {
            PartWarehouse Obj = null;

            foreach (PartWarehouse d in List)
            {
                if (d.ID == ID)
                {
                    Obj = d;
                    break;
                }
            }
            if (Obj != null)
                Remove(Obj);
        }

        /// <summary>
        /// Create a new instance and add it to the collection
        /// </summary>
        public PartWarehouse Add()
        {
            PartWarehouse obj = PartWarehouse.NewItem();
            List.Add(obj);
            return obj;
        }

        /// <summary>
        /// Add an object to the collection.
        /// </summary>
        public void Add(PartWarehouse obj)
        {
            List.Add(obj);
        }

        /// <summary>
        /// Used only internally to create a new object...could have been done with reflection based on type of object 
        /// stored in list but we don't like to couple so tightly with current architecture
        /// so we call this method to create the proper type which is overridden above
        /// </summary>
        protected override object OnAddNew()
        {
            PartWarehouse obj = PartWarehouse.NewItem();
            List.Add(obj);
            return obj;
        }

        /// <summary>
        /// Returns true if the ID exists in the list
        /// </summary>
        /// <param name="obj">Record to compare</param>
        public bool Contains(PartWarehouse obj)
        {
            foreach (PartWarehouse mobj in List)
                if (mobj.Equals(obj))
                    return true;
            return false;
        }

        /// <summary>
        /// Returns true if the ID exists in the list
        /// </summary>
        /// <param name="obj">Record to compare</param>
        public bool ContainsDeleted(PartWarehouse obj)
        {
            foreach (PartWarehouse mobj in deletedList)
                if (mobj.Equals(obj))
                    return true;
            return false;
        }
        #endregion

        #region Validation

        #endregion

        #region Factory Methods

        /// <summary>
        /// Factory method. Loads the collection of
        /// PartWarehouse objects, optionally limited by region.
        /// </summary>
        /// <returns>Reference to the new <see cref="PartWarehouses"/> list.</returns>
        public static PartWarehouses GetItems(bool Regional)
        {
            return (PartWarehouses)DataPortal.Fetch(new Criteria(Regional));
        }
        #endregion

        #region Data Access

        /// <summary>
        /// Load a GarroNex List
        /// </summary>
        /// <param name="Criteria">The selection criteria</param>
        protected override void DataPortal_Fetch(Object Criteria)
        {
            Criteria crit = (Criteria)Criteria;

            SafeDataReader dr = null;

            try
            {
                dr = DBUtil.GetReaderFromSQLString(DBUtil.AddRegionFilter("SELECT * FROM aPartWarehouse ORDER BY ANAME ", "aPartWarehouse", "", crit.Regional));
                while (dr.Read())
                    List.Add(PartWarehouse.GetItem(dr));
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }

        /// <summary>
        /// Update a list and all child objects
        /// </summary>
        protected override void DataPortal_Update()
        {
            using (IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction tr = cn.BeginTransaction();
                try
                {

                    foreach (PartWarehouse child in this.deletedList)
                        child.Update(tr);
                    //purge the deleted list
                    deletedList.Clear();
                    foreach (PartWarehouse obj in this.List)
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

        /// <summary>
        /// Criteria class for fetching list
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public bool Regional;
            public Criteria(bool _Regional) { Regional = _Regional; }
        }
    }
}
