using System;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// PartByWarehouseInventories (collection).<br/>
	/// A collection of PartByWarehouseInventory objects.
	/// </summary>
	[Serializable]
	public class PartByWarehouseInventories : BusinessCollectionBase
	{

        Guid mPartID=Guid.Empty;

		private PartByWarehouseInventories() 
		{
			AllowSort = false;
			AllowFind = true;
			AllowEdit = true;
			AllowNew = true;
			AllowRemove = true;
		}

		/// <summary>
		/// Returns a PartByWarehouseInventory item from the collection.
		/// </summary>
		/// <value>A PartByWarehouseInventory.</value>
		public PartByWarehouseInventory this[int Item]
		{
			get 
			{
				return (PartByWarehouseInventory) List[Item];
			}
		}

		/// <summary>
		/// Removes a PartByWarehouseInventory item from the collection.
		/// </summary>
		/// <param name="obj">PartByWarehouseInventory</param> 
		public void Remove(PartByWarehouseInventory obj)
		{
			List.Remove(obj);
		}

		/// <summary>
		/// Creates and adds a PartByWarehouseInventory item to the collection.
		/// </summary>
		/// <returns>PartByWarehouseInventory</returns>
		public PartByWarehouseInventory Add() 
		{
			PartByWarehouseInventory obj = PartByWarehouseInventory.NewItem();
			obj.PartID=mPartID;//new records should have this set to owning id
			List.Add(obj);
			return obj;
		}


		/// <summary>
		/// Adds a PartByWarehouseInventory item to the collection.
		/// </summary>
		/// <returns>PartByWarehouseInventory</returns>
		public void Add(PartByWarehouseInventory obj) 
		{
			List.Add(obj);
		}

		protected override object OnAddNew() {
			PartByWarehouseInventory item = PartByWarehouseInventory.NewItem();
			item.PartID=mPartID;//new records should have this set to owning id
			List.Add(item);
			return item;
		}

		#region Implementation
        
		[Serializable()]
		private class Criteria
		{
            public Guid PartID;


            public Criteria(Guid _PartID)
            {
				PartID = _PartID;
				

		    }
		}


		/// <summary>
		/// Test for PartByWarehouseInventory existence in collection.
		/// </summary>
		/// <param name="obj">PartByWarehouseInventory</param>
		/// <returns>True if PartByWarehouseInventory is in the collection.</returns> 
		public bool Contains(PartByWarehouseInventory obj) 
		{
			foreach (PartByWarehouseInventory element in List) 
			{
				if (element.Equals(obj)) 
					return true;
			}
			return false;
		}

		/// <summary>
		/// Test for PartByWarehouseInventory existence in delete list.
		/// </summary>
		/// <param name="obj">PartByWarehouseInventory</param>
		/// <returns>True if PartByWarehouseInventory is in the delete list.</returns> 
		public bool ContainsDeleted(PartByWarehouseInventory obj) {
			foreach (PartByWarehouseInventory element in deletedList) {
				if (element.Equals(obj)) 
					return true;
			}
			return false;
		}

		/// <summary>
		/// Fetches the PartByWarehouseInventory items of the given part.
		/// </summary>
		public static PartByWarehouseInventories GetItems(Guid PartID)
		{
            PartByWarehouseInventories cl =new PartByWarehouseInventories();
            cl.mPartID = PartID;
            return (PartByWarehouseInventories)DataPortal.Fetch(new Criteria(PartID));
		}

		#endregion

		#region Data Access


		/// <summary>
		/// Gets the List collection items from database.
		/// </summary>
		protected override void DataPortal_Fetch(object Criteria)
		{
			Criteria crit = (Criteria)Criteria; 
			mPartID = crit.PartID;
			SafeDataReader dr = null;
			try
			{
				dr = DBUtil.GetReaderFromSQLString(
					@"SELECT * FROM aPartByWarehouseInventory WHERE aPartID=@ID;", crit.PartID);
				while (dr.Read())
				{
					List.Add(PartByWarehouseInventory.GetItem(dr));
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
		/// Update the collection of items in the database.
		/// </summary>
		protected override void DataPortal_Update()
		{
			using (System.Data.IDbConnection cn =DBUtil.DB.GetConnection())
			{
				cn.Open();
				// establish trasaction and save
				System.Data.IDbTransaction tr = cn.BeginTransaction();
				try
				{
					//delete
					foreach (PartByWarehouseInventory obj in deletedList)
						obj.Update(tr);
					deletedList.Clear();
					foreach (PartByWarehouseInventory obj in List)
					{
						obj.Update(tr);
					}
					tr.Commit();
				}
				catch
				{//Catch, rollback, rethrow
					tr.Rollback();
					throw;
				}
			}
		}

		#endregion
    }
}
