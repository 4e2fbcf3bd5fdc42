/*
 * Keeps the custom-field settings of one object name as a list of ObjectCustomField items and
 * saves them together. GetItems goes through the data portal, which calls DataPortal_Fetch with a
 * Criteria holding the object name and loads every matching row. Callers add, remove or edit
 * items. DataPortal_Update then deletes the removed items and writes the remaining ones inside one
 * transaction.
 */
using GARRATO.Data;
using System;
using System.Data;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// ObjectCustomFields is child collection of ObjectCustomField business entities.
	/// </summary>
	[Serializable()]
	public class ObjectCustomFields : CSLA.BusinessCollectionBase
	{

		#region  Business Properties and Methods 

		public string LocaleKey
		{
			get{return "ObjectCustomField.Label.List";}
		}
		public ObjectCustomField this[int Item]
		{
			get
			{
				return (ObjectCustomField)List[Item];
			}
		}
		/// <summary>
		/// Returns the first item whose object name and field name both match, or null when none
		/// does.
		/// </summary>
		public ObjectCustomField this[string sObjectName, string sFieldName]
		{
			get
			{
				foreach (ObjectCustomField o in List)
				{
					if(o.ObjectName == sObjectName && o.FieldName==sFieldName)
						return o;
				}
				return null;
			}
		}

		public void Remove(ObjectCustomField obj)
		{
			List.Remove(obj);
		}
		/// <summary>
		/// Stops after the first match, because going on with the foreach after removing from List
		/// would break its enumeration.
		/// </summary>
		public void Remove(string sObjectName, string sFieldName)
		{
			foreach (ObjectCustomField o in List)
			{
				if(o.ObjectName == sObjectName && o.FieldName==sFieldName)
				{
					List.Remove(o);
					break;
				}
			}
		}

		/// <summary>
		/// Does not check for an existing item with the same names, so adding a pair already
		/// present gives two equal items.
		/// </summary>
		public ObjectCustomField Add(string ObjectName, string FieldName)
		{
			ObjectCustomField o=ObjectCustomField.NewItem(ObjectName, FieldName);
			List.Add(o);
			return o;
		}

		public bool Contains(ObjectCustomField obj)
		{
			foreach (ObjectCustomField o in List)
			{
				if(o.Equals(obj))
					return true;
			}
			return false;
		}
		public bool Contains(string sObjectName, string sFieldName)
		{
			foreach (ObjectCustomField o in List)
			{
				if (o.ObjectName == sObjectName && o.FieldName == sFieldName)
				return true;
			}
			return false;
		}

		/// <summary>
		/// Searches the removed items that are waiting for deletion, using ObjectCustomField
		/// equality by name pair.
		/// </summary>
		public bool ContainsDeleted(ObjectCustomField obj)
		{
			foreach (ObjectCustomField  o in deletedList)
			{
				if(o.Equals(obj))
					return true;
			}
			return false;
		}

				
		#endregion

		#region Factory Methods

		#region  Business Methods 
		public static ObjectCustomFields NewItems()
		{
			return new ObjectCustomFields();
		}

		/// <summary>
		/// The collection returned comes from DataPortal.Fetch, which runs DataPortal_Fetch with
		/// the given Criteria.
		/// </summary>
		public static ObjectCustomFields GetItems(string ObjectName)
		{
			ObjectCustomFields result=new ObjectCustomFields();
			result=(ObjectCustomFields)DataPortal.Fetch(new Criteria(ObjectName));
			return result;
		}

		#endregion // End of  Business Methods 

		#region  Constructor 

		/// <summary>
		/// Not marked as a child, unlike its items, so the collection is saved on its own through
		/// DataPortal_Update.
		/// </summary>
		private ObjectCustomFields()
		{	/* require use of factory methods */
			AllowSort=false;
			AllowFind=true;
			AllowEdit=true;
			AllowNew=true;
			AllowRemove=true;
		}

		#endregion //End Constructor 

		#endregion

		#region Criteria 

		/// <summary>
		/// Serializable because it is passed through the data portal to DataPortal_Fetch.
		/// </summary>
		[Serializable()]
		private class Criteria
		{
			public string ObjectName;

			public Criteria(string _ObjectName)
			{
				ObjectName=_ObjectName;
			}
		}

		#endregion //End of Criteria 

		#region Data Access - Fetch
		protected override void DataPortal_Fetch(object Criteria)
		{
			Criteria crit = (Criteria) Criteria;

			SafeDataReader dr=null;
			try
			{
				// Filters on object name only, so every field stored for that object is loaded.
				DBCommandWrapper dbWrapper = DBUtil.DB.GetSqlStringCommandWrapper("SELECT * FROM aObjectCustomField WHERE aObjectName=@ObjectName");
				dbWrapper.AddInParameter("@ObjectName", DbType.String,crit.ObjectName);

				dr = new SafeDataReader(DBUtil.DB.ExecuteReader(dbWrapper));
				while(dr.Read())
				{
					List.Add(ObjectCustomField.GetItem(dr));
				}
			}
			finally
			{
				// Closes the reader even when loading a row throws.
				if(dr!=null)
					dr.Close();
			}
		}

		#endregion

		#region Data Access - Update

		/// <summary>
		/// Used by the CSLA framework, for removed lists
		/// </summary>
		protected override void DataPortal_Update()
		{
			// All changes share one connection and transaction, so a failure in any item rolls
			// back the whole save.
			using(System.Data.IDbConnection cn=DBUtil.DB.GetConnection())
			{
				cn.Open();	
				System.Data.IDbTransaction tr= cn.BeginTransaction();
				try
				{
					//Process deletions
					foreach(ObjectCustomField o in deletedList)
						o.Update(tr);
					// Cleared after the deletes so a later save does not delete them again;
					// deletions run before inserts, so when a pair is removed and added again its
					// old row is gone before the new INSERT.
					deletedList.Clear();
					//now process updates and inserts
					foreach(ObjectCustomField o in List)
				    	o.Update(tr);
					//commit it
					tr.Commit();
				}
				catch
				{
					// Rethrows after the rollback so the caller still sees the original failure.
					tr.Rollback();
					throw;
				}
			}
		}

		#endregion

	}
}
