using System;
using System.Collections.Generic;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// PartAssemblies (collection).<br/>
	/// A collection of PartAssembly objects.
	/// </summary>
	[Serializable]
	public class PartAssemblies : BusinessCollectionBase
	{
		private PartAssemblies() 
		{
			AllowSort = false;
			AllowFind = true;
			AllowEdit = true;
			AllowNew = true;
			AllowRemove = true;
		}

		/// <summary>
		/// Get the Locale Key for this collection object.
		/// </summary>
		public string LocaleKey
		{
			get
			{
				return "PartAssembly.Label.List";
			}
		}


		/// <summary>
		/// Returns a PartAssembly item from the collection.
		/// </summary>
		/// <value>A PartAssembly.</value>
		public PartAssembly this[int Item]
		{
			get 
			{
				return (PartAssembly) List[Item];
			}
		}

		/// <summary>
		/// Removes a PartAssembly item from the collection.
		/// </summary>
		/// <param name="obj">PartAssembly</param> 
		public void Remove(PartAssembly obj)
		{
			List.Remove(obj);
		}


		public void Remove(Guid ID)
		{
			PartAssembly obj = null;
			foreach (PartAssembly item in List)
			{
				if(item.ID == ID)
				{
					obj = item;
					break;
				}
			}
			if(obj != null) Remove(obj);
		}




		/// <summary>
		/// Creates and adds a PartAssembly item to the collection.
		/// </summary>
		/// <returns>PartAssembly</returns>
		public PartAssembly Add() 
		{
			PartAssembly obj = PartAssembly.NewItem();
			List.Add(obj);
			return obj;
		}


		/// <summary>
		/// Adds a PartAssembly item to the collection.
		/// </summary>
		/// <returns>PartAssembly</returns>
		public void Add(PartAssembly obj) 
		{
			List.Add(obj);
		}

		protected override object OnAddNew() {
			PartAssembly item = PartAssembly.NewItem();
			List.Add(item);
			return item;
		}


		public List<string> DuplicateNames
		{
			get
			{
				List<string> dupNames = new List<string>();
				List<string> names = new List<string>();
				foreach(PartAssembly obj in List)
				{
					if(names.Contains(obj.Name))
						dupNames.Add(obj.Name);
					else
						names.Add(obj.Name);
				}
				return dupNames;
			}
		}

		#region Implementation
        


		/// <summary>
		/// Test for PartAssembly existence in collection.
		/// </summary>
		/// <param name="obj">PartAssembly</param>
		/// <returns>True if PartAssembly is in the collection.</returns> 
		public bool Contains(PartAssembly obj) 
		{
			foreach (PartAssembly element in List) 
			{
				if (element.Equals(obj)) 
					return true;
			}
			return false;
		}

		/// <summary>
		/// Test for PartAssembly existence in delete list.
		/// </summary>
		/// <param name="obj">PartAssembly</param>
		/// <returns>True if PartAssembly is in the delete list.</returns> 
		public bool ContainsDeleted(PartAssembly obj) {
			foreach (PartAssembly element in deletedList) {
				if (element.Equals(obj)) 
					return true;
			}
			return false;
		}



		/// <summary>
		/// Fetches all PartAssembly items from the database.
		/// </summary>
		public static PartAssemblies GetItems()
		{
			new PartAssemblies();
			return (PartAssemblies)DataPortal.Fetch(new Criteria());
		}


		public static List<string> DuplicateNameCheck()
		{
			PartAssemblies objs = GetItems();
			return objs.DuplicateNames;
		}


		



		#endregion

		#region Data Access

		[Serializable()]
		private class Criteria
		{
		}
		/// <summary>
		/// Gets the List collection items from database.
		/// </summary>
		protected override void DataPortal_Fetch(object Criteria)
		{
			Criteria crit = (Criteria)Criteria; 
			SafeDataReader dr = null;
			try
			{
				dr = DBUtil.GetReaderFromSQLString(
					@"SELECT * FROM aPartAssembly ORDER BY ANAME;");
				while (dr.Read())
				{
					List.Add(PartAssembly.GetItem(dr));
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
					foreach (PartAssembly obj in deletedList)
						obj.Update(tr);
					deletedList.Clear();
					foreach (PartAssembly obj in List)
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
