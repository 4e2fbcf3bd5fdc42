using System;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Security;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// NotifySubscription (editable root object).<br/>
	/// </summary>
    ///  <remarks>
	///  [![alt tag](../asset/objectmodels/NotifySubscription.svg)](../asset/objectmodels/NotifySubscription.svg)/// </remarks>
	/// <example>
    ///  1. Create the new Notifications (if first time for the given user) by calling NotifySubscriber.GetItem(CurrentUser.ID); <br/>
    ///  2. Create a new subscription by calling ns.AddSubscription method <br/>
	/// </example>
	[Serializable]
    public class NotifySubscription : BusinessBase
	{
		#region Business Properties

		bool bReadOnly;


        private Guid mID;
        private Guid mCreator;
        private Guid mModifier;
        private SmartDate mCreated;
        private SmartDate mModified;
        private Guid mUserID;
        private RootObjectTypes mRootObjectType;
        private int mEventType;
        private int mPendingSpan;
        private AyaUnitsOfTime mPendingSpanUnit;
        private Guid mGuidValue = Guid.Empty;
        public string Created { get { return mCreated.ToString(); } }
        /// <summary>
        /// Get Created date in SmartDate format
        /// </summary>
        public CSLA.SmartDate CreatedSD { get { return mCreated; } }
        public Guid Creator { get { return mCreator; } }
        public string Modified { get { return mModified.ToString(); } }
        public Guid Modifier { get { return mModifier; } }

        public Guid ID { get { return mID; } }
        public Guid UserID { get { return mUserID; } }
        public RootObjectTypes RootObjectType
        {
            get { return mRootObjectType; }
            set
            {
                if (bReadOnly || (!IsNew))
                {
                    ThrowSetError();
                    return;
                }
                if (mRootObjectType != value)
                {
                    mRootObjectType = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// The "event" for example 
        /// Workorder status events are kset where eventtype > 255
        /// </summary>
        public int EventType
        {
            get { return mEventType; }
            set
            {
                if ((bReadOnly) || (!IsNew))
                {
                    ThrowSetError();
                    return;
                }
                if (mEventType != value)
                {
                    mEventType = value;
                    MarkDirty();
                }
            }
        }


           
        /// <summary>
        /// How far out (back) before an event should this trigger
        /// </summary>
		/// <value>Integer value</value>
        public int PendingSpan
        {
            get { return mPendingSpan; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mPendingSpan != value)
                {
                    mPendingSpan = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Units for the pending span value
        /// </summary>
		/// <value>AyaUnitsOfTime value</value>
        public AyaUnitsOfTime PendingSpanUnit
        {
            get { return mPendingSpanUnit; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mPendingSpanUnit != value)
                {
                    mPendingSpanUnit = value;
                    MarkDirty();
                }
            }
        }





        /// <summary>
        /// Does the event date provided fall within the span for user selectable events
        /// </summary>
        public bool EventDateIsWithinDeliverableRange(DateTime EventDate)
        {
            if ((IsUserTimeFrameSelectableEvent) && (mPendingSpan != 0))
            {
                switch (PendingSpanUnit)
                {
                    case AyaUnitsOfTime.Minutes:
                        EventDate = EventDate.AddMinutes(0 - mPendingSpan);
                        break;
                    case AyaUnitsOfTime.Hours:
                        EventDate = EventDate.AddHours(0 - mPendingSpan);
                        break;
                    case AyaUnitsOfTime.Days:
                        EventDate = EventDate.AddDays(0 - mPendingSpan);
                        break;
                    case AyaUnitsOfTime.Months:
                        EventDate = EventDate.AddMonths(0 - mPendingSpan);
                        break;
                    case AyaUnitsOfTime.Years:
                        EventDate = EventDate.AddYears(0 - mPendingSpan);
                        break;
                    default:
                        throw new ApplicationException("INTERNAL ERROR: [" + PendingSpanUnit.ToString() + "] Is an invalid unit of time in: NotifySubscription.EventDateIsWithinPendingDateRange ");
                }
            }

            if (DBUtil.CurrentWorkingDateTime >= EventDate)
            {
                return true;
            }
            else
            {
                return false;
            }

        }




        /// <summary>
        /// Notify delivery methods
        /// </summary>
        public NotifySubscriptionDeliveries Deliveries
        {
            get { return mDeliveries; }
        }
        private NotifySubscriptionDeliveries mDeliveries;
        /// <summary>
        /// Returns description for display to user in the notify event ui dropdown box that they see for selecting their eveht of interest
        /// </summary>
        public string EventDescriptionLocalizedTextKey
        {
            get
            {
                if (mEventType > 0)
                {
                    return NotifyEventUIHelper.GetEventLocalizedTextKey(mRootObjectType, EventType);
                }
                else
                {
                    return "";
                }
            }
        }
        /// <summary>
        /// Returns true if this is an event that the user sets the timespan for off after the fact events, else false
        /// </summary>
        public bool IsUserTimeFrameSelectableEvent
        {
            get
            {
                //see NotifyHeart where I've hardcoded that off after the fact notifications 
                // for custom objects get values starting at 1000
                if (mEventType > 255) { return true; }
                else
                    return false;
            }
        }

        public bool IsWorkorderStatusEvent
        {
            get
            {
                if (mRootObjectType == RootObjectTypes.Workorder && mEventType == 1)
                {
                    return true;
                }
                else
                    return false;

            }
        }

        /// <summary>
        /// Additional value that is use to fetch NotifyEvents and find itself later on
        /// </summary>
        public Guid GuidValue
        {
            get { return mGuidValue; }
            set
            {
                if (bReadOnly || (!IsNew))
                {
                    ThrowSetError();
                    return;
                }
                if (mGuidValue != value)
                {
                    mGuidValue = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Throws the set error.
        /// </summary>
        private void ThrowSetError()
        {
            throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.Notification")));
        }

        /// <summary>
        /// Returns true if this subscription contains the given delivery method
        /// </summary>
        /// <param name="DeliverySettingID">The delivery method id.</param>
        public bool ContainsDelivery(Guid DeliverySettingID)
        {
            return mDeliveries.Contains(ID, DeliverySettingID);
        }

		/// <summary>
		/// Returns a <see cref="System.String"/> that represents this instance.
		/// </summary>
		/// <returns>
		/// A <see cref="System.String"/> that represents this instance.
		/// </returns>
		public override string ToString()
		{
           return "NotifySubscription" + mID.ToString();
		}

		#endregion //Business Properties

		#region Constructors

        /// <summary>
        /// Constructor
        /// </summary>
        private NotifySubscription()
        {
            bReadOnly = false;
            mID = Guid.NewGuid();
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;
            EventType = 0;
            mPendingSpanUnit = AyaUnitsOfTime.Days;
            mPendingSpan = 10;
            mDeliveries = NotifySubscriptionDeliveries.NewItems();
            mGuidValue = Guid.Empty;
        }

		#endregion //Constructors

		#region Overrides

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

			NotifySubscription test = (NotifySubscription)obj;

            return (this.mID == test.mID);
        }
		/// <summary>
		/// Serves as a hash function for a particular type. <see cref="M:System.Object.GetHashCode"/> is suitable for use in hashing algorithms and data structures like a hash table. This override gets hashcode based on primary key
		/// </summary>
		/// <returns>
		/// A hash code for this instance that is suitable for use in hashing algorithms and data structures such as a hash table.
		/// </returns>
		public override int GetHashCode()
        {
            return ("NotifySubscription" + mID.ToString()).GetHashCode();
		}
        #endregion //Overrides

        #region Criteria

        /// <summary>
        /// Used for DataPortal procedures (fetch, delete, insert, update)
        /// Can specify more specific properties such as tag and/or custom fields if appropriate
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public Guid ID;


            public Criteria(Guid _ID)
            {
                ID = _ID;
            }

        }
        #endregion //Criteria


		#region Factory Methods

		/// <summary>
        /// Creates the new item.
        /// </summary>
        /// <returns>The new item.</returns>
        public static NotifySubscription NewItem(Guid UserID)
        {
            if (AyaBizUtils.Right("Object.Notification") < 3)
            {
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.Notification")));
            }
            return new NotifySubscription() { mUserID = UserID };
        }

		/// <summary>
		/// Factory method. Gets the item.
		/// </summary>
        /// <param name="NotifySubscriptionID">The notifysubscription id.</param>
        /// <returns>A Notifysubscription object.</returns>
        public static NotifySubscription GetItem(Guid NotifySubscriptionID)
        {
            if ((AyaBizUtils.Right("Object.Notification") < 2) && !AyaBizUtils.IsGenerator)
            {
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.Notification")));
            }

            return (NotifySubscription)DataPortal.Fetch(new Criteria(NotifySubscriptionID));

        }



		/// <summary>
        /// Deletes the item.
        /// </summary>
        /// <param name="NotifySubscriptionID">The notifysubscription id.</param>
        public static void DeleteItem(Guid NotifySubscriptionID)
        {
            if (AyaBizUtils.Right("Object.Notification") < 4)
            {
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDelete"), LocalizedTextTable.GetLocalizedTextDirect("O.Notification")));
            }
            DataPortal.Delete(new Criteria(NotifySubscriptionID));
        }

		#endregion //Factory Methods

		#region Factory Methods - Child

		/// <summary>
		/// Factory method. Creates a new <see cref="NotifySubscription"/> collection.
		/// </summary>
        /// <returns>A reference to the created <see cref="NotifySubscription"/> collection.</returns>
        internal static NotifySubscription NewItemChild(NotifySubscriber obj)
		{
			if( AyaBizUtils.Right("Object.Notification") < 3)
			{
				throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"),LocalizedTextTable.GetLocalizedTextDirect("O.Notification")));
			}
			NotifySubscription child = new NotifySubscription();
			child.MarkAsChild();
			child.mUserID = obj.UserID;
			return child;
		}

		/// <summary>
		/// Factory method. Loads a <see cref="NotifySubscription"/> object, based on <paramref name="dr"/>.
		/// </summary>
		/// <param name="dr">The SafeDataReader to use.</param>
		/// <returns>A reference to the fetched <see cref="NotifySubscription"/> object.</returns>
		internal static NotifySubscription GetItemChild(SafeDataReader dr)
		{
			if( AyaBizUtils.Right("Object.Notification") < 2)
			{
				throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"),LocalizedTextTable.GetLocalizedTextDirect("O.Notification")));
			}
			NotifySubscription child = new NotifySubscription();
			child.Fetch(dr);
			return child;
		}
        #endregion //Factory Methods - Child

		#region Data Access

        /// <summary>
		/// Loads a <see cref="NotifySubscription"/> collection item from the current SafeDataReader record.
		/// </summary>
		/// <param name="dr">The SafeDataReader to load from.</param>
		private void Fetch(SafeDataReader dr)
		{
            MarkAsChild();
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mCreator = dr.GetGuid("aCreator");
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mModifier = dr.GetGuid("aModifier");
            mID = dr.GetGuid("aID");
            mUserID = dr.GetGuid("aUserID");
            mRootObjectType = (RootObjectTypes)dr.GetInt16("aRootObjectType");
            mEventType = dr.GetInt16("aEventType");
            mPendingSpan = dr.GetInt32("aPendingSpan");
            mPendingSpanUnit = (AyaUnitsOfTime)dr.GetInt16("aPendingSpanUnit");
            mGuidValue = dr.GetGuid("aGuidValue");
            mDeliveries = NotifySubscriptionDeliveries.GetItems(this);
            bReadOnly = AyaBizUtils.Right("Object.Notification") < 3;
            MarkOld();
		}

		/// <summary>
		/// Inserts or updates a <see cref="NotifySubscription"/> collection item.
		/// </summary>
        internal void Update(NotifySubscriber obj, IDbTransaction tr)
		{

            if (!IsDirty)
                return;

            DateTime timestamp = DBUtil.CurrentWorkingDateTime;


            if (!IsNew)
            {
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aNotifySubscription");
            }

            if (base.IsDeleted)
            {
                if (!IsNew)
                {
                    DeleteItem(mID, mRootObjectType, mEventType, mGuidValue, mUserID, tr);
                }
                MarkNew();
                return;
            }

            DBCommandWrapper cm = null;
            if (base.IsNew)
            {
                cm = DBUtil.GetCommandFromSQL("INSERT INTO aNotifySubscription (aID, aUserID, aRootObjectType, aEventType, aPendingSpan, aPendingSpanUnit, aGuidValue, aCreated, aModified, aCreator,aModifier) VALUES (@ID, @UserID,@RootObjectType,@EventType,@PendingSpan, @PendingSpanUnit, @GuidValue, @Created, @Modified, @CurrentUserID,@CurrentUserID)");
            }
            else
            {
                cm = DBUtil.GetCommandFromSQL("UPDATE aNotifySubscription SET aID=@ID, aUserID=@UserID, aPendingSpan=@PendingSpan, aPendingSpanUnit=@PendingSpanUnit, aGuidValue=@GuidValue, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
            }

            cm.AddInParameter("@ID", DbType.Guid, mID);
            cm.AddInParameter("@UserID", DbType.Guid, mUserID);
            cm.AddInParameter("@RootObjectType", DbType.Int16, (int)mRootObjectType);
            cm.AddInParameter("@EventType", DbType.Int16, mEventType);
            cm.AddInParameter("@PendingSpan", DbType.Int32, mPendingSpan);
            cm.AddInParameter("@PendingSpanUnit", DbType.Int16, (int)mPendingSpanUnit);
            cm.AddInParameter("@GuidValue", DbType.Guid, mGuidValue);
            cm.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            cm.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
            cm.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(timestamp));

            DBUtil.DB.ExecuteNonQuery(cm, tr);


            //Update NotifyEvent of interest fetch table to include this new potential event to watch for 
            if (IsNew)
            {
                NotifyEventOfInterestFetcher.Subscribe(RootObjectType, EventType, mGuidValue, true);
            }



            //Update deliveries
            mDeliveries.Update(tr);

            MarkOld();
            mModified.Date = timestamp;

		}

		/// <summary>
		/// Loads an item from the database based on some criteria (or a set of parameters).
		/// </summary>
		/// <param name="Criteria">Can be a specific Criteria class, specifying explicit arguments or some other custom arguments</param>
		protected override void DataPortal_Fetch(object Criteria)
		{
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                DBCommandWrapper cm = DBUtil.DB.GetSqlStringCommandWrapper
                ("SELECT * FROM aNotifySubscription WHERE aID=@ID");
                cm.AddInParameter("@ID", DbType.Guid, crit.ID);

                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cm));


                //fetch returns only 1 row                

                if (!dr.Read())
                    DBUtil.ThrowFetchError("NotifySubscription: " + crit.ID.ToString());

                mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                mCreator = dr.GetGuid("aCreator");
                mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                mModifier = dr.GetGuid("aModifier");
                mID = dr.GetGuid("aID");
                mUserID = dr.GetGuid("aUserID");
                mRootObjectType = (RootObjectTypes)dr.GetInt16("aRootObjectType");
                mEventType = dr.GetInt16("aEventType");
                mPendingSpan = dr.GetInt32("aPendingSpan");
                mPendingSpanUnit = (AyaUnitsOfTime)dr.GetInt16("aPendingSpanUnit");
                mGuidValue = dr.GetGuid("aGuidValue");
                mDeliveries = NotifySubscriptionDeliveries.GetItems(this);
            }
            finally
            {
                if (dr != null) { dr.Close(); }
            }

            MarkOld();

            bReadOnly = AyaBizUtils.Right("Object.Notification") < 3;

		}

		/// <summary>
		/// Inserts, updates or deletes an item in the database.
		/// </summary>
		protected override void DataPortal_Update()
		{
            if (!IsNew)
            {
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aNotifySubscription");
            }

            if (base.IsDeleted)
            {
                if (!IsNew)
                {

                    using (IDbConnection cn = DBUtil.DB.GetConnection())
                    {
                        cn.Open();
                        IDbTransaction tr = cn.BeginTransaction();
                        try
                        {
                            DeleteItem(mID, mRootObjectType, mEventType, mGuidValue, mUserID, tr);
                            tr.Commit();
                        }
                        catch
                        {
                            tr.Rollback();
                            throw;
                        }
                        finally
                        {
                            cn.Close();
                        }
                    }
                }
                MarkNew();
                return;
            }

            DateTime timestamp = DBUtil.CurrentWorkingDateTime;

            DBCommandWrapper cm = null;
            if (base.IsNew)
            {
                cm = DBUtil.GetCommandFromSQL("INSERT INTO aNotifySubscription (aID, aUserID, aRootObjectType, aEventType, aPendingSpan, aPendingSpanUnit, aGuidValue, aCreated, aModified, aCreator,aModifier) VALUES (@ID, @UserID,@RootObjectType,@EventType,@PendingSpan, @PendingSpanUnit, @GuidValue, @Created, @Modified, @CurrentUserID,@CurrentUserID)");
            }
            else
            {
                cm = DBUtil.GetCommandFromSQL("UPDATE aNotifySubscription SET aID=@ID, aUserID=@UserID, aPendingSpan=@PendingSpan, aPendingSpanUnit=@PendingSpanUnit, aGuidValue=@GuidValue, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
            }

            cm.AddInParameter("@ID", DbType.Guid, mID);
            cm.AddInParameter("@UserID", DbType.Guid, mUserID);
            cm.AddInParameter("@RootObjectType", DbType.Int16, (int)mRootObjectType);
            cm.AddInParameter("@EventType", DbType.Int16, mEventType);
            cm.AddInParameter("@PendingSpan", DbType.Int32, mPendingSpan);
            cm.AddInParameter("@PendingSpanUnit", DbType.Int16, (int)mPendingSpanUnit);
            cm.AddInParameter("@GuidValue", DbType.Guid, mGuidValue);
            cm.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            cm.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
            cm.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(timestamp));

            using (IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction tr = cn.BeginTransaction();
                try
                {
                    DBUtil.DB.ExecuteNonQuery(cm, tr);




                    //Update NotifyEvent of interest fetch table to include this new potential event to watch for 
                    if (IsNew)
                    {
                        NotifyEventOfInterestFetcher.Subscribe(RootObjectType, EventType, GuidValue, true);
                    }


                    //Update deliveries
                    mDeliveries.Update(tr);

                    MarkOld();
                    tr.Commit();
                }
                catch
                {
                    tr.Rollback();
                    throw;
                }
                finally
                {
                    cn.Close();
                }
                mModified.Date = timestamp;
            }
		}

		/// <summary>
		/// Deletes an item in the database based on some criteria (or a set of parameters).
		/// .Net 2.0 uses to signal to the containing collection it needs removing.
		/// </summary>
		/// <param name="Criteria">Can be a specific Criteria class, specifying explicit arguments or some other custom arguments</param>
		protected override void DataPortal_Delete(object Criteria)
		{
            Criteria crit = (Criteria)Criteria;

            //get the values we'll need for the fetcher delete event
            NotifySubscription sub = NotifySubscription.GetItem(crit.ID);

            using (IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction tr = cn.BeginTransaction();
                try
                {
                    DeleteItem(crit.ID, sub.RootObjectType, sub.EventType, sub.GuidValue, sub.UserID, tr);
                    tr.Commit();
                }
                catch
                {
                    tr.Rollback();
                    throw;
                }
                finally
                {
                    cn.Close();
                }
            }
		}

        internal static void DeleteItem(Guid NotifySubscriptionID, RootObjectTypes RootObjectType, int EventType, Guid GuidValue, Guid UserID, IDbTransaction transaction)
        {
            //Delete deliveries
            NotifySubscriptionDeliveries.DeleteItems(NotifySubscriptionID, transaction);

            NotifyEvent.RemoveSpecificEventForUser(RootObjectType, EventType, UserID, GuidValue);

            DBCommandWrapper cm = DBUtil.GetCommandFromSQL("DELETE FROM aNotifySubscription WHERE aID = @ID;");
            cm.AddInParameter("@ID", System.Data.DbType.Guid, NotifySubscriptionID);
            DBUtil.DB.ExecuteNonQuery(cm, transaction);

            //remove from Notifyevent of interest fetch table that tells us which events to check
            NotifyEventOfInterestFetcher.Subscribe(RootObjectType, EventType, GuidValue, false);

        }
        #endregion //Data Access

        #region CSLA save overload for IsValid, IsDirty overload to include child collections
        public override bool IsValid
        {
            get { return base.IsValid && mDeliveries.IsValid; ; }
        }
        public override bool IsDirty
        {
            get { return base.IsDirty || mDeliveries.IsDirty; }
        }
        #endregion CSLA save overload
    }
}
