using System;
using System.Collections.Generic;
using System.Data;
using CSLA;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>Editable list of dispatch zones (the pick list editor); written after ClientGroups.</summary>
	[Serializable()] public class DispatchZones : BusinessCollectionBase
	{
		#region Business Methods

		//required private constructor to enforce Factory method creation
		private DispatchZones()
		{
			//this collection does not require new items in progress features
			AllowSort=false;
			AllowFind=true;
			AllowEdit=true;  
			AllowNew=true;
			AllowRemove=true;
		}
		
		
		public string LocaleKey{get{	return "DispatchZone.Label.List";} }
		
		public DispatchZone this[int Item]
		{
			get 
			{
				return (DispatchZone)List[Item];
			}
		}
		
		
		
		public DispatchZone this[Guid Id]
		{
			get 
			{
				foreach (DispatchZone item in List)
				{
					if (item.ID.Equals(Id))
						return item;
				}
				return null;
			}
		}

		public void Remove(DispatchZone obj)
		{
			List.Remove(obj);
		}

		public void Remove(Guid ID)
		{
			DispatchZone item=null;
			foreach (DispatchZone de in List)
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

		public DispatchZone Add()
		{
			DispatchZone obj = DispatchZone.NewItem();
			List.Add(obj);
			return obj;
		}
		
		public void Add(DispatchZone obj)
		{
			List.Add(obj);
		}
		
		protected override object OnAddNew()
		{
			DispatchZone item = DispatchZone.NewItem();
			List.Add(item);
			return item;
		}

		//Implement Contains-type methods
		public bool Contains(DispatchZone obj)
		{
			foreach (DispatchZone item in List)
			{
				if (item.Equals(obj))
					return true;
			}
			return false;
		}

		
		public bool Contains(Guid Id)
		{
			foreach (DispatchZone item in List)
			{
				if (item.ID.Equals(Id))
					return true;
			}
			return false;
		}

		public bool ContainsDeleted(DispatchZone obj)
		{
			foreach (DispatchZone item in deletedList)
			{
				if (item.Equals(obj))
					return true;
			}
			return false;
		}
		#endregion

		#region  Factory Methods

		/// <summary>All dispatch zones (zones carry no region, so Regional lists them all).</summary>
		public static DispatchZones GetItems(bool Regional)
		{			
			//Properties used to create a new collection object are in Private Nested Criteria Class below
            DispatchZones Items = new DispatchZones();   
	       	return (DispatchZones)DataPortal.Fetch(new Criteria());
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
			using (CSLA.Data.SafeDataReader dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aDispatchZone ORDER BY ANAME;"))
            {  
                  while (dr.Read())
                  {
                  	List.Add(DispatchZone.GetItem(dr));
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
		            foreach (DispatchZone item in this.deletedList)
		                 item.Update(tr);
					deletedList.Clear();
					
					//Save
		            foreach (DispatchZone item in this)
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
