/*
 * Editable collection of ClientGroup children, loaded and saved through the CSLA DataPortal.
 * GetItems reads the whole table ordered by name and turns each row into a child through
 * ClientGroup.GetItem, where retrieve rights are checked. Add and OnAddNew create children through
 * ClientGroup.NewItem, so create rights apply there. DataPortal_Update opens one transaction, runs
 * Update on deleted items first and then on every current item, and rolls back and rethrows on any
 * failure. Lookups by Guid and Contains scan the list in order.
 */
using System;
using System.Collections.Generic;
using System.Data;
using CSLA;

namespace GARRATO.GarroNex.BLL
{
	[Serializable()] public class ClientGroups : BusinessCollectionBase
	{
		#region Business Methods

		//required private constructor to enforce Factory method creation
		private ClientGroups()
		{
			//this collection does not require new items in progress features
			AllowSort=false;
			AllowFind=true;
			AllowEdit=true;  
			AllowNew=true;
			AllowRemove=true;
		}
		
		
		public string LocaleKey{get{	return "ClientGroup.Label.List";} }
		
		public ClientGroup this[int Item]
		{
			get 
			{
				return (ClientGroup)List[Item];
			}
		}
		
		
		
		/// <summary>
		/// Returns the first item whose ID matches, or null when none does.
		/// </summary>
		public ClientGroup this[Guid Id]
		{
			get 
			{
				foreach (ClientGroup item in List)
				{
					if (item.ID.Equals(Id))
						return item;
				}
				return null;
			}
		}

		public void Remove(ClientGroup obj)
		{
			List.Remove(obj);
		}

		/// <summary>
		/// Finds the first matching item and removes it through Remove(ClientGroup); an unknown ID
		/// does nothing.
		/// </summary>
		public void Remove(Guid ID)
		{
			ClientGroup item=null;
			foreach (ClientGroup de in List)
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

		public ClientGroup Add()
		{
			ClientGroup obj = ClientGroup.NewItem();
			List.Add(obj);
			return obj;
		}
		
		public void Add(ClientGroup obj)
		{
			List.Add(obj);
		}
		
		/// <summary>
		/// Runs when a bound list requests a new row, creating it through NewItem just as Add()
		/// does.
		/// </summary>
		protected override object OnAddNew()
		{
			ClientGroup item = ClientGroup.NewItem();
			List.Add(item);
			return item;
		}

		//Implement Contains-type methods
		public bool Contains(ClientGroup obj)
		{
			foreach (ClientGroup item in List)
			{
				// Uses ClientGroup.Equals, so a match means the same type and the same ID, not the
				// same instance.
				if (item.Equals(obj))
					return true;
			}
			return false;
		}

		
		public bool Contains(Guid Id)
		{
			foreach (ClientGroup item in List)
			{
				if (item.ID.Equals(Id))
					return true;
			}
			return false;
		}

		public bool ContainsDeleted(ClientGroup obj)
		{
			foreach (ClientGroup item in deletedList)
			{
				if (item.Equals(obj))
					return true;
			}
			return false;
		}
		#endregion

		#region  Factory Methods

		public static ClientGroups GetItems()
		{			
			//Properties used to create a new collection object are in Private Nested Criteria Class below
            ClientGroups Items = new ClientGroups();   
	       	// Criteria carries no filter, so the fetch always returns every client group.
	       	return (ClientGroups)DataPortal.Fetch(new Criteria());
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
			// The selected columns must include everything ClientGroup.Fetch reads. Rows come back
			// sorted by ANAME.
			using (CSLA.Data.SafeDataReader dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aClientGroup ORDER BY ANAME;"))
            {  
                  while (dr.Read())
                  {
                  	List.Add(ClientGroup.GetItem(dr));
                  }
            }
		}

		protected override void DataPortal_Update()
		{
			using (IDbConnection connection = DBUtil.DB.GetConnection())
			{
				connection.Open();
				// This single transaction is passed to each child's Update, so deletes and saves
				// commit or roll back together.
				IDbTransaction tr = connection.BeginTransaction();
				try
				{
					//Delete
		            foreach (ClientGroup item in this.deletedList)
		                 item.Update(tr);
					deletedList.Clear();
					
					//Save
		            foreach (ClientGroup item in this)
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
