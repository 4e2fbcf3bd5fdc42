using System;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// NotifySubscriptionDeliveries (editable collection object).<br/>
	/// </summary>
    /// <remarks>
	/// This is a collection object type that contains NotifySubscriptionDelivery
    ///  <br/>
	/// </remarks>
	[Serializable]
	public class NotifySubscriptionDeliveries : BusinessCollectionBase
	{
		#region Business Properties and Methods

        /// <summary>
        /// Gets the NotifySubscriptionDelivery item at the specified index for this collection.
        /// </summary>
        /// <value>A NotifySubscriptionDelivery object.</value>
        public NotifySubscriptionDelivery this[int Item]
		{
            get { return (NotifySubscriptionDelivery)List[Item]; }
		}

        public void Remove(Guid NotifySubscriptionID, Guid NotifyDeliveryMethodID)
        {
            foreach (NotifySubscriptionDelivery ns in List)
            {
                if (ns.NotifyDeliveryMethodID == NotifyDeliveryMethodID && ns.NotifySubscriptionID == NotifySubscriptionID)
                {
                    List.Remove(ns);
                    break;
                }
            }
        }
        public NotifySubscriptionDelivery Add(Guid NotifySubscriptionID, Guid NotifyDeliveryMethodID)
        {
            NotifySubscriptionDelivery ns = NotifySubscriptionDelivery.NewItem(NotifySubscriptionID, NotifyDeliveryMethodID);

            List.Add(ns);
            return ns;
        }


        public bool Contains(Guid NotifySubscriptionID, Guid NotifyDeliveryMethodID)
        {
            foreach (NotifySubscriptionDelivery ns in List)
            {
                if (ns.NotifyDeliveryMethodID == NotifyDeliveryMethodID && ns.NotifySubscriptionID == NotifySubscriptionID)
                {
                    return true;
                }
            }
            return false;

        }

        /// <summary>
        /// Return true if collection contains a deleted item of specific compound values
        /// </summary>
        /// <param name="NotifySubscriptionID"></param>
        /// <param name="NotifyDeliveryMethodID"></param>
        /// <returns></returns>
        public bool ContainsDeleted(Guid NotifySubscriptionID, Guid NotifyDeliveryMethodID)
        {
            foreach (NotifySubscriptionDelivery ns in deletedList)
            {
                if (ns.NotifyDeliveryMethodID == NotifyDeliveryMethodID && ns.NotifySubscriptionID == NotifySubscriptionID)
                {
                    return true;
                }
            }

            return false;
        }
		#endregion //Business Methods

		#region Factory Methods
        private NotifySubscriptionDeliveries()
		{
			/* Require use of factory methods */
			MarkAsChild();
            AllowSort = false;
            AllowFind = true;
            AllowEdit = true;
            AllowNew = true;
            AllowRemove = true;
		}

		/// <summary>
		/// Factory method. Creates a new "empty new" NotifySubscriptionDeliveries collection ready to add items to.
		/// </summary>
		/// <returns>An NotifySubscriptionDeliveries collection.</returns>
		internal static NotifySubscriptionDeliveries NewItems()
		{
			return new NotifySubscriptionDeliveries();
		}


		/// <summary>
		/// Factory method. Loads a NotifySubscriptionDeliveries collection for the specified NotifySubscription.
		/// </summary>
		/// <param name="obj">The parent NotifySubscription for this linked item.</param>
		/// <returns>A reference to the fetched NotifySubscriptionDeliveries collection.</returns>
		internal static NotifySubscriptionDeliveries GetItems(NotifySubscription obj)
		{
			NotifySubscriptionDeliveries child = new NotifySubscriptionDeliveries();
            child.Fetch(obj);
			return child;
		}

		#endregion //Factory Methods

		#region Data Access


		/// <summary>
		/// Loads a collection of NotifySubscriptionDelivery* objects for the specified NotifySubscription.
		/// </summary>
		private void Fetch(NotifySubscription obj)
		{
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aNotifySubscriptionDelivery WHERE aNotifySubscriptionID=@ID", obj.ID);
                while (dr.Read())
                {
                    List.Add(NotifySubscriptionDelivery.GetItem(dr));
                }
            }
            finally
            {
                if (dr != null) { dr.Close(); }
            }

		}

		/// <summary>
		/// Loops through each NotifySubscriptionDelivery* child object in this collection and tells each object to post any changes 
		/// to the database.
		/// </summary>
        internal void Update(IDbTransaction tr)
        {
            //for delete ones

            foreach (NotifySubscriptionDelivery delObj in deletedList)
            {
                delObj.Update(tr);
            }

            deletedList.Clear();


            //for types added or updated
            foreach (NotifySubscriptionDelivery obj in List)
            {
                obj.Update(tr);
            }
        }
        /// <summary>
        /// delete all the deliveries for a subscription
        /// </summary>
        /// <param name="NotifySubscriptionID"></param>
        /// <param name="transaction"></param>
        internal static void DeleteItems(Guid NotifySubscriptionID, IDbTransaction transaction)
        {
            DBCommandWrapper cm = DBUtil.GetCommandFromSQL("DELETE FROM aNotifySubscriptionDelivery WHERE aNotifySubscriptionID=@ID;");
            cm.AddInParameter("@ID", System.Data.DbType.Guid, NotifySubscriptionID);
            DBUtil.DB.ExecuteNonQuery(cm, transaction);
        }
		#endregion //Data Access
	}
}
