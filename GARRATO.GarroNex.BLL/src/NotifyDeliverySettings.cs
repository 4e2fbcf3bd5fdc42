using System;
using GARRATO.Profile;
using System.Data;
using CSLA;
using CSLA.Data;
using System.Xml.Serialization;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Notification delivery settings collection
	/// </summary>
	[Serializable()] 
	public partial class NotifyDeliverySettings:BusinessCollectionBase
	{
		#region Business Methods
		public NotifyDeliverySetting this[int Item]
		{
			get
			{
				return (NotifyDeliverySetting)List[Item];
			}
		}
		#endregion
		#region Constructor
		private NotifyDeliverySettings()
		{
			AllowSort=false;
			AllowFind=true;
			AllowEdit=true;
			AllowNew=true;
			AllowRemove=true;
		}
		#endregion
		#region Properties
		/// <summary>
		/// Locale Key for the list and columns
		/// </summary>
		public string LocaleKey
		{
			get
			{
				return "NotifyDeliverySetting.Label.List";
			}
		}
		#endregion
		#region Mostly template methods

		internal Guid mUserID;
		#region Pass through's to the list methods theper object-wise

		/// <summary>
		/// Return this[ID]
		/// </summary>
		/// <param name="ID">the ID</param>
		/// <returns>NotifyDeliverySetting with that ID</returns>
		public NotifyDeliverySetting this[Guid ID]
		{
			get
			{
				//Return the indexed item
				foreach(NotifyDeliverySetting Item in this.List)
				{
					if(Item.ID==ID)
						return Item;
				}
				return null;
			}
		}
				/// <summary>
		/// Remove one NotifyDeliverySetting 
		/// </summary>
		/// <param name="obj">The specific NotifyDeliverySetting</param>
		public void Remove(NotifyDeliverySetting obj)
		{
			//Just a regular remove
			this.List.Remove(obj);
		}
		/// <summary>
		/// Add a new NotifyDeliverySetting to list
		/// </summary>
		/// <returns>The newly added object</returns>
		public NotifyDeliverySetting Add()
		{
			NotifyDeliverySetting obj=NotifyDeliverySetting.NewItem(mUserID);
			this.List.Add(obj);
			return obj;
		}
		public void Add(NotifyDeliverySetting obj)
		{
			this.List.Add(obj);
		}
		protected override object OnAddNew()
		{
			NotifyDeliverySetting obj=NotifyDeliverySetting.NewItem(mUserID);
			this.List.Add(obj);
			return obj;
		}
		/// <summary>
		/// Test to see if this object is in the list
		/// </summary>
		/// <param name="obj">NotifyDeliverySetting to test for</param>
		/// <returns>true if the NotifyDeliverySetting is in the list</returns>
		public bool Contains(NotifyDeliverySetting obj)
		{
			//Just check to see if the object is in this collection
			foreach(NotifyDeliverySetting Item in this.List)
			{
				if(Item.Equals(obj))
					return true;
			}
			return false;
		}
		/// <summary>
		/// Test to see if this object is in the delete list
		/// </summary>
		/// <param name="obj">NotifyDeliverySetting to test for</param>
		/// <returns>true if the NotifyDeliverySetting is in the delete list</returns>
		public bool ContainsDeleted(NotifyDeliverySetting obj)
		{
			//Just check to see if the object is in this collection
			foreach(NotifyDeliverySetting Item in this.deletedList)
			{
				if(Item.Equals(obj))
					return true;
			}
			return false;
		}
		#endregion
		#region Factory Methods
		/// <summary>
		/// Get the delivery settings for a user
		/// </summary>
		/// <param name="UserID">User whose settings to fetch, or Guid.Empty for all users</param>
		/// <returns>Collection of requested items</returns>
		public static NotifyDeliverySettings GetItems(Guid UserID)
		{
			return (NotifyDeliverySettings)DataPortal.Fetch(new Criteria(UserID));
		}
		#endregion
		#region Data Access

		[Serializable()]
		private class Criteria
		{
			public Guid UserID;

			public Criteria(Guid _UserID)
			{
				UserID=_UserID;
			}
		}
		/// <summary>
		/// Fetch the children from the db
		/// </summary>
		/// <param name="Criteria">Which items to fetch</param>
		protected override void DataPortal_Fetch(object Criteria)
		{
			Criteria Crit=(Criteria)Criteria;
			mUserID=Crit.UserID;

			SafeDataReader Reader=null;
			try 
			{
				if(Crit.UserID==Guid.Empty)
					Reader = DBUtil.GetReaderFromSQLString("SELECT * FROM aNotifyDeliverySetting");
				else
					Reader= DBUtil.GetReaderFromSQLString("SELECT * FROM aNotifyDeliverySetting WHERE aUserID=@ID",Crit.UserID);
				while(Reader.Read()) 
				{
					List.Add(NotifyDeliverySetting.GetItem(Reader));
				}
			}
			finally 
			{
				if(Reader != null)
					Reader.Close();
			}
		}



		/// <summary>
		/// Update all entries
		/// </summary>
		protected override void DataPortal_Update()         
		{                         
			using(IDbConnection Conn=DBUtil.DB.GetConnection())
			{
				Conn.Open();                   
				IDbTransaction Trans =Conn.BeginTransaction();               
				try             
				{         
					//Deleted Children:
					foreach(NotifyDeliverySetting Item in this.deletedList) 
					{                             
						Item.Update(Trans);             
					}                      
					//Clear the ones we just deleted:
					this.deletedList.Clear();
						
					//Go through and update any altered or added items:
					foreach(NotifyDeliverySetting Item in List) 
					{                             
						Item.Update(Trans);             
					}         
					Trans.Commit();         
				}           
				catch               
				{             
					Trans.Rollback();             
					throw;             
				}         
			}
		}    

		#endregion
		#endregion
	}
}
