/*
 * Holds every UnitModelCategory row in one editable collection. GetItems fetches them all in name
 * order through the DataPortal, and the list can then be searched by index or ID, added to and
 * removed from. Saving sends the removed items first and then every remaining item, all on one
 * transaction that is rolled back and rethrown on any failure.
 */
using System;
using System.Collections.Generic;
using System.Data;
using CSLA;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>Editable list of UnitModelCategory items (the pick list editor); written after ClientGroups.</summary>
	[Serializable()] public class UnitModelCategories : BusinessCollectionBase
	{
		#region Business Methods

		//required private constructor to enforce Factory method creation
		private UnitModelCategories()
		{
			//this collection does not require new items in progress features
			AllowSort=false;
			// Bound controls may find, edit, add and remove items, but sorting is turned off.
			AllowFind=true;
			AllowEdit=true;  
			AllowNew=true;
			AllowRemove=true;
		}
		
		
		public string LocaleKey{get{	return "UnitModelCategory.Label.List";} }
		
		public UnitModelCategory this[int Item]
		{
			get 
			{
				return (UnitModelCategory)List[Item];
			}
		}
		
		
		
		/// <summary>
		/// Linear search by ID; it returns null when no item matches.
		/// </summary>
		public UnitModelCategory this[Guid Id]
		{
			get 
			{
				foreach (UnitModelCategory item in List)
				{
					if (item.ID.Equals(Id))
						return item;
				}
				return null;
			}
		}

		public void Remove(UnitModelCategory obj)
		{
			List.Remove(obj);
		}

		/// <summary>
		/// The first match is remembered, then removed after the loop through
		/// Remove(UnitModelCategory); an unknown ID does nothing.
		/// </summary>
		public void Remove(Guid ID)
		{
			UnitModelCategory item=null;
			foreach (UnitModelCategory de in List)
			{
				if (de.ID==ID)
				{
					item=de;
					break;
				}
			}
			if (item!=null)
				Remove(item);
		}

		public UnitModelCategory Add()
		{
			UnitModelCategory obj = UnitModelCategory.NewItem();
			List.Add(obj);
			return obj;
		}
		
		public void Add(UnitModelCategory obj)
		{
			List.Add(obj);
		}
		
		/// <summary>
		/// Backs data binding's add-new by building the item through UnitModelCategory.NewItem, the
		/// same way Add() does.
		/// </summary>
		protected override object OnAddNew()
		{
			UnitModelCategory item = UnitModelCategory.NewItem();
			List.Add(item);
			return item;
		}

		//Implement Contains-type methods
		public bool Contains(UnitModelCategory obj)
		{
			foreach (UnitModelCategory item in List)
			{
				if (item.Equals(obj))
					return true;
			}
			return false;
		}

		
		public bool Contains(Guid Id)
		{
			foreach (UnitModelCategory item in List)
			{
				if (item.ID.Equals(Id))
					return true;
			}
			return false;
		}

		public bool ContainsDeleted(UnitModelCategory obj)
		{
			// Looks only at removed items that are still waiting to be deleted by
			// DataPortal_Update.
			foreach (UnitModelCategory item in deletedList)
			{
				if (item.Equals(obj))
					return true;
			}
			return false;
		}
		#endregion

		#region  Factory Methods

		public static UnitModelCategories GetItems()
		{			
			//Properties used to create a new collection object are in Private Nested Criteria Class below
            UnitModelCategories Items = new UnitModelCategories();   
	       	return (UnitModelCategories)DataPortal.Fetch(new Criteria());
		}

		#endregion

		
		#region Data Access
		
		/// <summary>
		/// BO collection DataPortal Fetch
		/// </summary>
		/// <param name="Criteria"></param>
		protected override void DataPortal_Fetch(object Criteria)
		{
			Criteria crit = (Criteria) Criteria;
			// Reads all category rows, with no filter, ordered by name, and turns each row into a
			// child through UnitModelCategory.GetItem.
			using (CSLA.Data.SafeDataReader dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aUnitModelCategory ORDER BY ANAME;"))
            {  
                  while (dr.Read())
                  {
                  	List.Add(UnitModelCategory.GetItem(dr));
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
					//Delete
		            foreach (UnitModelCategory item in this.deletedList)
		                 item.Update(tr);
					// Cleared right after the delete pass and before the remaining items are
					// saved.
					deletedList.Clear();
					
					//Save
		            foreach (UnitModelCategory item in this)
		            {
		            	 item.Update(tr);
		            }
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
	
		#region Criteria
		[Serializable()] private class Criteria
		{
			public Criteria()
			{
			}
		}

		#endregion

	}
}
