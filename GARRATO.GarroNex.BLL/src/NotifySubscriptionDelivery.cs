using System;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// NotifySubscription (editable child collection object).
	/// </summary>
    /// <remarks>
	/// This is a collection object type that is used in NotifySubscriptionDeliveries.
	/// </remarks>
	[Serializable]
	public class NotifySubscriptionDelivery : BusinessBase
	{
		#region Business Properties

        private Guid mNotifySubscriptionID;
        private Guid mNotifyDeliveryMethodID;
        private Guid mCreator;
        private Guid mModifier;
        private SmartDate mCreated;
        private SmartDate mModified;
        public string Created { get { return mCreated.ToString(); } }

        public Guid Creator { get { return mCreator; } }

        public string Modified { get { return mModified.ToString(); } }

        public Guid Modifier { get { return mModifier; } }

        public Guid NotifySubscriptionID { get { return mNotifySubscriptionID; } }
        public Guid NotifyDeliveryMethodID { get { return mNotifyDeliveryMethodID; } }

        #region overrides
        /// <summary>
        /// Returns a <see cref="System.string"/> that represents this instance.
        /// </summary>
        /// <returns>
        /// A <see cref="System.string"/> that represents this instance.
        /// </returns>
		public override string ToString()
		{
            return "NotifySubscriptionDelivery - SubscriptionID: " + mNotifySubscriptionID.ToString() + "DeliveryID: " + mNotifyDeliveryMethodID.ToString();
		}
        /// <summary>
        /// Determine if these objects are same type and contain same primary key (avoids reflection)
        /// </summary>
        /// <param name="obj">Other object to compare to</param>
        /// <returns>
        /// 	<c>true</c> if this instance is equal to the specified object; otherwise, <c>false</c>.
        /// </returns>
		public override bool Equals(object obj)
		{
			if (obj == null || GetType() != obj.GetType()) {
				return false;
			}

			NotifySubscriptionDelivery test = (NotifySubscriptionDelivery)obj;

            return this.mNotifySubscriptionID == test.mNotifySubscriptionID && this.mNotifyDeliveryMethodID == test.mNotifyDeliveryMethodID;
        }
		public override int GetHashCode()
		{
			return ToString().GetHashCode(); //Not really a good implementation but as this object is an intermediate it doesn't really matter for anything
		}
		#endregion //Overrides

		#endregion //Business Properties

		#region Constructors
        /// <summary>
        /// Constructor
        /// </summary>
        private NotifySubscriptionDelivery()
		{
			/* require child constructor use */
            MarkAsChild();
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;
		}
		#endregion //Constructors

		#region Factory Methods - Collection Child


        /// <summary>
        /// Factory method. Creates a new <see cref="NotifySubscriptionDelivery"/> collection.
        /// </summary>
        /// <returns>A reference to the created <see cref="NotifySubscriptionDelivery"/> collection.</returns>
        internal static NotifySubscriptionDelivery NewItem(Guid NotifySubscriptionID, Guid NotifyDeliveryMethodID)
        {
            if (AyaBizUtils.Right("Object.Notification") < 3)
            {
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.Notification")));
            }
            NotifySubscriptionDelivery child = new NotifySubscriptionDelivery();
            child.mNotifySubscriptionID = NotifySubscriptionID;
            child.mNotifyDeliveryMethodID = NotifyDeliveryMethodID;
            return child;
        }
        /// <summary>
        /// Factory method. Loads a <see cref="NotifySubscriptionDelivery"/> collection item object from the current reader record.
        /// </summary>
        /// <param name="dr">The SafeDataReader to load from.</param>
        /// <returns>A reference to the fetched <see cref="NotifySubscriptionDelivery"/> collection item object.</returns>
        internal static NotifySubscriptionDelivery GetItem(SafeDataReader dr)
        {
            if ((AyaBizUtils.Right("Object.Notification") < 2) && !AyaBizUtils.IsGenerator)
            {
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.Notification")));
            }

            NotifySubscriptionDelivery child = new NotifySubscriptionDelivery();
            child.Fetch(dr);
            return child;
        }
        #endregion //Factory Methods - Collection Child

        #region Data Access - Collection child

        /// <summary>
        /// Loads a <see cref="NotifySubscriptionDelivery"/> collection item from the current SafeDataReader record.
        /// </summary>
        /// <param name="dr">The SafeDataReader to load from.</param>
        private void Fetch(SafeDataReader dr)
        {
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mCreator = dr.GetGuid("aCreator");
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mModifier = dr.GetGuid("aModifier");
            mNotifySubscriptionID = dr.GetGuid("aNotifySubscriptionID");
            mNotifyDeliveryMethodID = dr.GetGuid("aNotifyDeliveryMethodID");


            MarkOld();
        }

        /// <summary>
        /// Inserts or modifies an item in the database based on whether it has been marked new or not
        /// </summary>
        internal void Update(IDbTransaction tr)
        {
            if (!IsDirty)
                return;

            if (base.IsDeleted)
            {
                if (!IsNew)
                {
                    DBCommandWrapper cm = DBUtil.GetCommandFromSQL("DELETE FROM aNotifySubscriptionDelivery WHERE aNotifySubscriptionID=@NotifySubscriptionID AND aNotifyDeliveryMethodID=@NotifyDeliveryMethodID;");
                    cm.AddInParameter("@NotifySubscriptionID", System.Data.DbType.Guid, mNotifySubscriptionID);
                    cm.AddInParameter("@NotifyDeliveryMethodID", System.Data.DbType.Guid, mNotifyDeliveryMethodID);
                    DBUtil.DB.ExecuteNonQuery(cm, tr);

                }
                MarkNew();
                return;
            }

            DBCommandWrapper cmd = null;
            if (base.IsNew)
            {
                cmd = DBUtil.GetCommandFromSQL("INSERT INTO aNotifySubscriptionDelivery (aNotifySubscriptionID, aNotifyDeliveryMethodID,  aCreated,aModified,aCreator, aModifier) VALUES (@NotifySubscriptionID, @NotifyDeliveryMethodID,@Created,@Modified,@CurrentUserID,@CurrentUserID)");
            }
            else
            {
                throw new ApplicationException("NotifySubscriptionDelivery can only be created or deleted, not modified");
            }

            cmd.AddInParameter("@NotifySubscriptionID", System.Data.DbType.Guid, mNotifySubscriptionID);
            cmd.AddInParameter("@NotifyDeliveryMethodID", System.Data.DbType.Guid, mNotifyDeliveryMethodID);
            cmd.AddInParameter("@CurrentUserID", System.Data.DbType.Guid, CurrentUserID);
            cmd.AddInParameter("@Created", System.Data.DbType.DateTime, DBUtil.ToUTC(DBUtil.CurrentWorkingDateTime));//Timestamps were checked in on the parent item
            cmd.AddInParameter("@Modified", System.Data.DbType.DateTime, DBUtil.ToUTC(DBUtil.CurrentWorkingDateTime));//Timestamps were checked in on the parent item

            DBUtil.DB.ExecuteNonQuery(cmd, tr);

            MarkOld();

        }





        #endregion //Data Access
    }
}
