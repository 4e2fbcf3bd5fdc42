using System;
using CSLA;
using CSLA.Data;
using System.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// NotifySubscriptions is child collection of NotifySubscription business entities.
	/// </summary>
	[Serializable()]
	public class NotifySubscriptions : BusinessCollectionBase
	{
		#region Business Code
		#region Nested Classes
		//structure used to get contents of collection so we can iterate one list and change the original
		internal struct nsub {public Guid id; public RootObjectTypes rotype; public Int32 eventtype; public Guid guidvalue;};
		#endregion Nested Classes
		#endregion Business Code

		#region Constructor

		private NotifySubscriptions() 
		{
			MarkAsChild();
			AllowSort=false;
			AllowFind=true;
			AllowEdit=true;
			AllowNew=true;
			AllowRemove=true;
		}

		#endregion

#region  Added Custom Code 
		public NotifySubscription this[int Item]
		{
			get
			{
				return (NotifySubscription)List[Item];
			}
		}
		public NotifySubscription this[string NotifySubscriptionID]
		{
			get
			{
				Guid _id=new Guid(NotifySubscriptionID);
				foreach (NotifySubscription o in List)
				{
					if(o.ID==_id)
						return o;
				}
				return null;
			}
		}


		public void Remove(NotifySubscription obj)
		{
			List.Remove(obj);
		}
		public void Remove(string NotifySubscriptionID)
		{
			Guid _id=new Guid(NotifySubscriptionID);
			foreach (NotifySubscription o in List)
			{
				if(o.ID==_id)
				{
					List.Remove(o);
					break;
				}
			}
		}
		public void Remove(Guid NotifySubscriptionID)
		{
			foreach (NotifySubscription  o in List)
			{
				if(o.ID==NotifySubscriptionID)
				{
					List.Remove(o);
					break;
				}
			}
		}
		//Used for new since we have no ID yet
		/// <summary>
		/// Adds a new NotifySubscription to the NotifySubscription list.
		/// </summary>
		/// <returns>The new NotifySubscription.</returns>
		public NotifySubscription Add(NotifySubscriber obj)
		{
			NotifySubscription o=NotifySubscription.NewItemChild(obj);
			List.Add(o);
			return o;
		}
		//NotifySubscription management methods
		//Overloads are for contains tests that don't always have a guidvalue value for a particular object type
		public bool Contains(RootObjectTypes RootObject, int EventType)
		{
			foreach (NotifySubscription o in List)
			{
				if(o.RootObjectType==RootObject &&  o.EventType==EventType)
					return true;
			}
			return false;
		}
		public bool Contains(RootObjectTypes RootObject, int EventType, Guid GuidValue)
		{
			foreach (NotifySubscription o in List)
			{
				if(o.RootObjectType==RootObject && o.EventType==EventType && o.GuidValue==GuidValue)
					return true;
			}
			return false;
		}
		public bool Contains(string NotifySubscriptionID)
		{
			Guid _id=new Guid(NotifySubscriptionID);
			foreach (NotifySubscription o in List)
			{
				if(o.ID==_id)
					return true;
			}
			return false;
		}
		public bool ContainsDeleted(NotifySubscription obj)
		{
			foreach (NotifySubscription  o in deletedList)
			{
				if(o.Equals(obj))
					return true;
			}
			return false;
		}
		public bool ContainsDeleted(string NotifySubscriptionID)
		{
			Guid _id=new Guid(NotifySubscriptionID);
			foreach (NotifySubscription o in deletedList)
			{
				if(o.ID==_id)
					return true;
			}
			return false;
		}
#endregion



#region Static methods

		/// <summary>
		/// Creates a new NotifySubscription.
		/// </summary>
		/// <returns>The new NotifySubscription</returns>
		internal static NotifySubscriptions NewItems()
		{
			return new NotifySubscriptions();
		}
		/// <summary>
		/// Loads a NotifySubscription from the passed SafeDataReader.
		/// </summary>
		/// <returns>The loaded NotifySubscription.</returns>
		internal static NotifySubscriptions GetItems(SafeDataReader dr)
		{
			NotifySubscriptions l=new NotifySubscriptions();
			l.Fetch(dr);
			return l;
		}
#endregion

#region Fetch methods
		private void Fetch(SafeDataReader dr)
		{
			while (dr.Read())
			{
				List.Add(NotifySubscription.GetItemChild(dr));
			}
		}
		internal void Update(NotifySubscriber obj, System.Data.IDbTransaction tr)
		{
			foreach (NotifySubscription o in deletedList)
			{
				o.Update(obj, tr);
			}
			deletedList.Clear();
			foreach (NotifySubscription o in List)
			{
					o.Update(obj, tr);
			}
		}
		#endregion

		//I need this because the clever logic that uses a checkbox column doesn't work for deleting
		//from a business object layer so I need to delete and BO's (NotifySubscription) for a subscriber before
		//attempting deletion of the subscriber
		internal static void DeleteItems(System.Guid SubscriberID, System.Data.IDbTransaction transaction)
		{
			System.Collections.ArrayList idList=new System.Collections.ArrayList();
			SafeDataReader dr=null;
			try
			{
				dr=DBUtil.GetReaderFromSQLString("SELECT aID, aRootObjectType, aEventType, aGuidValue FROM aNotifySubscription WHERE aUserID=@ID"
					,SubscriberID);
				while(dr.Read())
				{
					nsub ns=new nsub();
					ns.id=dr.GetGuid("aID");
					ns.rotype=(RootObjectTypes)dr.GetInt16("aRootObjectType");
					ns.eventtype=dr.GetInt16("aEventType");
					ns.guidvalue=dr.GetGuid("aGuidValue");
					idList.Add(ns);					
				}
				dr.Close();
				foreach(nsub ns in idList)
				{
					NotifySubscription.DeleteItem(ns.id, ns.rotype, ns.eventtype, ns.guidvalue,SubscriberID,transaction);
				}
			}
			finally
			{
				if(dr!=null)
					dr.Close();
			}
		}





	}
}
