/*
 * Holds an editable root list of every task. GetItems loads all task rows through the data portal.
 * Items are added and removed in memory, and DataPortal_Update writes all changes in one
 * transaction: first the items in the deleted list, then each remaining item. Any failure rolls
 * the whole save back.
 */
using System;
using System.Collections.Generic;
using System.Data;
using CSLA;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>Editable list of Task items (the pick list editor); written after ClientGroups.</summary>
	[Serializable()] public class Tasks : BusinessCollectionBase
	{
		#region Business Methods

		//required private constructor to enforce Factory method creation
		private Tasks()
		{
			//this collection does not require new items in progress features
			AllowSort=false;
			AllowFind=true;
			AllowEdit=true;  
			AllowNew=true;
			AllowRemove=true;
		}
		
		
		public string LocaleKey{get{	return "Task.Label.List";} }
		
		public Task this[int Item]
		{
			get 
			{
				return (Task)List[Item];
			}
		}
		
		
		
		/// <summary>
		/// Returns null for an unknown ID; TaskPickList's ID indexer throws instead.
		/// </summary>
		public Task this[Guid Id]
		{
			get 
			{
				foreach (Task item in List)
				{
					if (item.ID.Equals(Id))
						return item;
				}
				return null;
			}
		}

		public void Remove(Task obj)
		{
			List.Remove(obj);
		}

		/// <summary>
		/// Stops at the first task with the ID, so at most one item is removed per call.
		/// </summary>
		public void Remove(Guid ID)
		{
			Task item=null;
			foreach (Task de in List)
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

		public Task Add()
		{
			Task obj = Task.NewItem();
			List.Add(obj);
			return obj;
		}
		
		public void Add(Task obj)
		{
			List.Add(obj);
		}
		
		/// <summary>
		/// Called when a bound control asks for a new row; the new task is appended and returned to
		/// that control.
		/// </summary>
		protected override object OnAddNew()
		{
			Task item = Task.NewItem();
			List.Add(item);
			return item;
		}

		//Implement Contains-type methods
		public bool Contains(Task obj)
		{
			foreach (Task item in List)
			{
				if (item.Equals(obj))
					return true;
			}
			return false;
		}

		
		public bool Contains(Guid Id)
		{
			foreach (Task item in List)
			{
				if (item.ID.Equals(Id))
					return true;
			}
			return false;
		}

		/// <summary>
		/// Searches only items removed but not yet saved, which stay in deletedList until
		/// DataPortal_Update.
		/// </summary>
		public bool ContainsDeleted(Task obj)
		{
			foreach (Task item in deletedList)
			{
				if (item.Equals(obj))
					return true;
			}
			return false;
		}
		#endregion

		#region  Factory Methods

		public static Tasks GetItems()
		{			
			//Properties used to create a new collection object are in Private Nested Criteria Class below
            Tasks Items = new Tasks();   
	       	return (Tasks)DataPortal.Fetch(new Criteria());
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
			using (CSLA.Data.SafeDataReader dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aTask ORDER BY ANAME;"))
            {  
                  while (dr.Read())
                  {
                  	// Each row is turned into a Task by Task.GetItem, in name order.
                  	List.Add(Task.GetItem(dr));
                  }
            }
		}

		protected override void DataPortal_Update()
		{
			using (IDbConnection connection = DBUtil.DB.GetConnection())
			{
				connection.Open();
				// One transaction covers deletes and saves alike, so they commit or fail together.
				IDbTransaction tr = connection.BeginTransaction();
				try
				{
					//Delete
		            foreach (Task item in this.deletedList)
		                 item.Update(tr);
					// The deleted list is emptied once its deletes are issued, before the
					// remaining items are written.
					deletedList.Clear();
					
					//Save
		            foreach (Task item in this)
		            {
		            	 // Each item gets the same transaction and decides from its own state what
		            	 // to write.
		            	 item.Update(tr);
		            }
		            tr.Commit();
			 	}
				catch
				{
					// The rollback undoes every statement sent in this save, and the exception is
					// rethrown to the caller.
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
