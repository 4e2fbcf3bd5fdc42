/*
 * Keeps an editable, bindable collection of RateUnitChargeDescription items, loaded through the
 * CSLA data portal and sorted by name. GetItems fetches every row. Callers then edit, add and
 * remove items through the indexers and Add/Remove. Items removed from the list wait in
 * deletedList until a save. Saving runs DataPortal_Update, which hands the removed items and then
 * the remaining ones their shared transaction.
 */
using System;
using System.Collections.Generic;
using System.Data;
using CSLA;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>Editable list of RateUnitChargeDescription items (the pick list editor); written after ClientGroups.</summary>
	[Serializable()] public class RateUnitChargeDescriptions : BusinessCollectionBase
	{
		#region Business Methods

		//required private constructor to enforce Factory method creation
		private RateUnitChargeDescriptions()
		{
			//this collection does not require new items in progress features
			AllowSort=false;
			AllowFind=true;
			AllowEdit=true;  
			AllowNew=true;
			AllowRemove=true;
		}
		
		
		public string LocaleKey{get{	return "RateUnitChargeDescription.Label.List";} }
		
		public RateUnitChargeDescription this[int Item]
		{
			get 
			{
				return (RateUnitChargeDescription)List[Item];
			}
		}
		
		
		
		public RateUnitChargeDescription this[Guid Id]
		{
			get 
			{
				foreach (RateUnitChargeDescription item in List)
				{
					if (item.ID.Equals(Id))
						return item;
				}
				// A Guid not in the list gives null rather than an exception, so callers must
				// check for it.
				return null;
			}
		}

		public void Remove(RateUnitChargeDescription obj)
		{
			List.Remove(obj);
		}

		public void Remove(Guid ID)
		{
			// Only the first item with a matching ID is removed. An unknown ID leaves the list
			// unchanged.
			RateUnitChargeDescription item=null;
			foreach (RateUnitChargeDescription de in List)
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

		public RateUnitChargeDescription Add()
		{
			RateUnitChargeDescription obj = RateUnitChargeDescription.NewItem();
			List.Add(obj);
			return obj;
		}
		
		public void Add(RateUnitChargeDescription obj)
		{
			List.Add(obj);
		}
		
		/// <summary>
		/// Called when a bound grid asks the collection for a new row. The item is created through
		/// NewItem and added to the list before it is returned.
		/// </summary>
		protected override object OnAddNew()
		{
			RateUnitChargeDescription item = RateUnitChargeDescription.NewItem();
			List.Add(item);
			return item;
		}

		//Implement Contains-type methods
		public bool Contains(RateUnitChargeDescription obj)
		{
			foreach (RateUnitChargeDescription item in List)
			{
				if (item.Equals(obj))
					return true;
			}
			return false;
		}

		
		public bool Contains(Guid Id)
		{
			foreach (RateUnitChargeDescription item in List)
			{
				if (item.ID.Equals(Id))
					return true;
			}
			return false;
		}

		/// <summary>
		/// Looks only in deletedList, the items removed since the last save, and not in the live
		/// list.
		/// </summary>
		public bool ContainsDeleted(RateUnitChargeDescription obj)
		{
			foreach (RateUnitChargeDescription item in deletedList)
			{
				if (item.Equals(obj))
					return true;
			}
			return false;
		}
		#endregion

		#region  Factory Methods

		public static RateUnitChargeDescriptions GetItems()
		{			
			//Properties used to create a new collection object are in Private Nested Criteria Class below
            RateUnitChargeDescriptions Items = new RateUnitChargeDescriptions();   
	       	return (RateUnitChargeDescriptions)DataPortal.Fetch(new Criteria());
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
			// Every row of the table is loaded in name order. The criteria object carries no
			// filter.
			using (CSLA.Data.SafeDataReader dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aRateUnitChargeDescription ORDER BY ANAME;"))
            {  
                  while (dr.Read())
                  {
                  	List.Add(RateUnitChargeDescription.GetItem(dr));
                  }
            }
		}

		protected override void DataPortal_Update()
		{
			using (IDbConnection connection = DBUtil.DB.GetConnection())
			{
				connection.Open();
				// Deleted items are written before the live ones, all on one transaction. Any
				// exception rolls the whole save back and is rethrown.
				IDbTransaction tr = connection.BeginTransaction();
				try
				{
					//Delete
		            foreach (RateUnitChargeDescription item in this.deletedList)
		                 item.Update(tr);
					// Clearing here keeps a later save from writing the same removed items again.
					deletedList.Clear();
					
					//Save
		            foreach (RateUnitChargeDescription item in this)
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
