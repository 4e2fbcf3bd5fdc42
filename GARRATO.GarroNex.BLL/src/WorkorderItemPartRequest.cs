using System;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.ComponentModel;
using System.Security;
namespace GARRATO.GarroNex.BLL

{	/// <summary>
	///A child object representing a part requested for a workorder item
	/// </summary>
	[Serializable()]
	public class WorkorderItemPartRequest : BusinessBase
	{
		#region Business Methods

		bool bReadOnly;

		private	Guid	mID;
		private	SmartDate	mCreated = new SmartDate();
		private	SmartDate	mModified = new SmartDate();
		private	Guid	mCreator;
		private	Guid	mModifier;
		private	Guid	mWorkorderItemID;
		private	Guid	mPartID;
		private	decimal	mQuantity;
		private	Guid	mPurchaseOrderItemID;
		private	Guid	mPartWarehouseID;
		private	decimal	mReceived;

        private SmartDate mOrderedDate = new SmartDate();
        private SmartDate mExpectedReceiveDate = new SmartDate();
        private int mPONumber;
        private GridNameValueCellItem mPO;


		

		private WorkorderItemPartRequest() 
		{
			bReadOnly=false;
			MarkAsChild();
			mID = Guid.NewGuid();
			mPartWarehouseID=PartWarehouse.DefaultWarehouseID;
			mPurchaseOrderItemID=Guid.Empty;
			mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
			mModified = new SmartDate();
			mCreator = Guid.Empty;
			mModifier = Guid.Empty;

            mOrderedDate = new SmartDate();
            mExpectedReceiveDate = new SmartDate();
            mPONumber = 0;
            
		}
		
		
		
		/// <summary>
		/// Unique system generated ID
		/// </summary>
		public Guid ID
		{
			get	{ return mID; }
		}
		
		
		
		/// <summary>
		/// When object created
		/// </summary>
		public string Created
		{
			
			get { return mCreated.ToString();}
		}
		
		
		
		/// <summary>
		/// When object last modified
		/// </summary>
		public string Modified
		{
			
			get { return mModified.ToString();}
		}
		
		
		
		/// <summary>
		/// Who created the object
		/// </summary>
		public Guid Creator
		{
			get	{ return mCreator; }
		}
		
		
		
		/// <summary>
		/// Who last modified this object
		/// </summary>
		public Guid Modifier
		{
			get	{ return mModifier; }
		}


		/// <summary>
		/// The workorderitem this part goes to
		/// </summary>
		public Guid WorkorderItemID
		{
			get	{ return mWorkorderItemID; }
			set
			{
				
				if(bReadOnly) ThrowSetError();
				else
					if (mWorkorderItemID != value)
					{
						
						mWorkorderItemID = value;
						
						MarkDirty();
					}
			}
		}
		/// <summary>
		/// Where is this item being taken from
		/// </summary>
		public Guid PartWarehouseID
		{
			get	{ return mPartWarehouseID; }
			set
			{
				
				if(bReadOnly) ThrowSetError();
				else
					if (mPartWarehouseID != value)
					{
						
						mPartWarehouseID = value;
						
						MarkDirty();
					}
			}
		}
        /// <summary>
        /// Purchase order item sent for this workorderitem request
        /// </summary>
        public Guid PurchaseOrderItemID
        {
            get { return mPurchaseOrderItemID; }
            set
            {

                if (bReadOnly) ThrowSetError();
                else
                    if (mPurchaseOrderItemID != value)
                {

                    mPurchaseOrderItemID = value;

                    MarkDirty();
                }
            }
        }

        
        /// <summary>
        /// On order is true if part is on a purchase order and not fully received
        /// If OnOrder is true then they can't change the quantity and it can't be deleted
        /// </summary>
        public bool OnOrder
        {
            get
            {
                //on order only if there's an association with a PO item
                if (mPurchaseOrderItemID == System.Guid.Empty) return false;
                //that has not fully been received
                if (mReceived < mQuantity) return true;
                return false;
            }
        }
        /// <summary>
        /// Unordered is true if the request is not associated with a purchase order and 
        /// there is a quantity
        /// </summary>
        public bool Unordered
        {
            get
            {
                if (Quantity > 0 && mPurchaseOrderItemID == System.Guid.Empty) return true;
                return false;
            }

        }
		/// <summary>
		/// What part
		/// </summary>
		public Guid PartID
		{
			get	{ return mPartID; }
			set
			{
				
				if(bReadOnly) ThrowSetError();
				else
					if (mPartID != value)
					{
						
						mPartID = value;
						
						MarkDirty();
					}
			}
		}
		/// <summary>
		/// How much is needed for this part
		/// </summary>
		public decimal Quantity
		{
			get	{ return mQuantity; }
			set
			{
				
				if(bReadOnly) ThrowSetError();
				else
					if (mQuantity != value)
					{
						
						mQuantity = value;
						
						MarkDirty();
					}
			}
		}


		/// <summary>
		/// The quantity that has been received
		/// </summary>
		public decimal Received
		{
			get	{ return mReceived; }
		}
		
        /// <summary>
        /// Set editable or readonly, for client side deciding how to display buttons etc
        /// </summary>
        /// <param name="RO"></param>
        public void SetReadOnly(bool RO)
        {
            bReadOnly = RO;
        }

        #region Extended properties
        /// <summary>
        /// When it was ordered
        /// </summary>
        public object OrderedDate
        {
            get { return mOrderedDate.DBValue; }
        }
        /// <summary>
        /// When to expect it
        /// </summary>
        public object ExpectedReceiveDate
        {
            get { return mExpectedReceiveDate.DBValue; }
        }
        /// <summary>
        /// Purchase order number
        /// </summary>
        public int PONumber
        {
            get { return mPONumber; }
        }
        /// <summary>
        /// The purchase order name, ID to be used to open it
        /// </summary>
        public GridNameValueCellItem PO
        {
            get { return mPO; }
        }
        /// <summary>
        /// Can this instance be deleted, used for client side
        /// </summary>
        public bool isDeletable
        {
            get
            {
                if (AyaBizUtils.Right("Object.WorkorderItemPart") <= 3) return false;
                if (mPurchaseOrderItemID != Guid.Empty)
                {
                    //don't allow deletions unless it's fully received, otherwise they have to return the parts so it fully received and then delete
                    if (mReceived < mQuantity) return false;

                    return true;
                }
                else
                    return true;
            }
        }
        #endregion //Extended properties


		private void ThrowSetError()
		{
			throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItemPartRequest")));
		}

		#region standard overrides


		public override string ToString()
		{
			return "WorkorderItemPartRequest" + mID.ToString();
		}
		
		
		public override bool Equals(object obj)
		{
			if (obj == null || GetType() != obj.GetType()) return false;
	
			WorkorderItemPartRequest k = (WorkorderItemPartRequest)obj;
			return  mID == k.mID;
		}
		
		public override int GetHashCode()
		{
			return ("WorkorderItemPartRequest" + mID.ToString()).GetHashCode();
		}
		#endregion//standard overrides
		#endregion


		#region static methods

		#region Exists
		/// <summary>
		/// Determines if a WorkorderItemPartRequest item exists
		/// </summary>
		/// <exception cref="System.ApplicationException">Thrown if a SQL exception occurs</exception>
		/// <returns>True if WorkorderItemPartRequest Exists</returns>
		public static bool Exists(Guid WorkorderItemPartRequestID)
		{
			return WorkorderItemPartRequestExistanceChecker.RequestExists(WorkorderItemPartRequestID);
		}
		#endregion Exists


		#region NewItem

		internal static WorkorderItemPartRequest NewItem(WorkorderItem obj)
		{
			//Parent RIGHT
			if ((int)obj.mHeaderRights > 2 && AyaBizUtils.Right("Object.WorkorderItemPart") > 2)
			{
                var newObj = new WorkorderItemPartRequest { mWorkorderItemID = obj.ID}; 

                return newObj;
            }
            else
                throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItemPartRequest")));
		}
		#endregion NewItem


		#region GetItem

		internal static WorkorderItemPartRequest GetItem(SafeDataReader dr, WorkorderItem obj)
		{
            //Parent RIGHT
            if ((int)obj.mHeaderRights > 1 && AyaBizUtils.Right("Object.WorkorderItemPart") > 1)
            {
                WorkorderItemPartRequest obj2 = new WorkorderItemPartRequest();
                obj2.Fetch(dr);
                return obj2;
            }
            else
                throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItemPartRequest")));
		}
		#endregion GetItem

        #region ProcessPartsReceived

        /// <summary>
        /// Process parts received
        /// Handle notifications if any
        /// </summary>
        /// <param name="WorkorderItemPartRequestID"></param>
        /// <param name="QuantityReceived"></param>
        /// <param name="tr"></param>
        internal static void ProcessPartsReceived(Guid WorkorderItemPartRequestID, decimal QuantityReceived, IDbTransaction tr)
        {
            WorkorderItemPartRequest.ReceivePartsProcessor.Receive(WorkorderItemPartRequestID, QuantityReceived, tr);

        }
        #endregion ProcessPartsReceived

        #region Data Access


        internal static NotifyMessage GetNotificationMessage(NotifyMessageRequestData d)
        {

            WorkorderItemPartRequestNotificationDescriptionFetcher dest = WorkorderItemPartRequestNotificationDescriptionFetcher.GetItem(d.RootObjectID);

            string strHeader = ""; ;
            string strBody = "";


            strHeader = LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemPartRequest.Label.Event.PartsReceived", d.Language);

            strBody = LocalizedTextTable.GetLocalizedTextDirect("O.Part", d.Language) + ": " + dest.PartName + dest.Received.ToString() + "/" + dest.Requested.ToString();


            string strSubject = strHeader;
            string strNotice = strHeader;
            NotifyMessage m = null;
            if (d.Format == NotifyDeliveryMessageFormats.Brief)
            {
                strSubject += " " + LocalizedTextTable.GetLocalizedTextDirect("WorkorderService.Label.ServiceNumber", d.Language) + " " + dest.WorkorderNumber + " " + dest.ClientName + " " + strBody;
                //Check max characters
                if (d.MaxCharacters > 0 && strSubject.Length > d.MaxCharacters)
                    m = new NotifyMessage("", strSubject.Substring(0, d.MaxCharacters));
                else
                    m = new NotifyMessage("", strSubject);
                //alert box, sms etc not subject
            }
            else
            {
                strNotice += ": " + LocalizedTextTable.GetLocalizedTextDirect("WorkorderService.Label.ServiceNumber", d.Language) + " " + dest.WorkorderNumber;
                strSubject += ": " + LocalizedTextTable.GetLocalizedTextDirect("WorkorderService.Label.ServiceNumber", d.Language) + " " + dest.WorkorderNumber + "\r\n" + LocalizedTextTable.GetLocalizedTextDirect("O.Client", d.Language) + ": " + dest.ClientName + "\r\n" + strBody;
                m = new NotifyMessage(strNotice, strSubject);
            }

            return m;
        }

		protected void Fetch(SafeDataReader dr)
		{
			mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
			mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
			mCreator = dr.GetGuid("aCreator");
			mModifier = dr.GetGuid("aModifier");
			mID = dr.GetGuid("aID");
			mWorkorderItemID = dr.GetGuid("aWorkorderItemID");
			mPartID = dr.GetGuid("aPartID");
			mPartWarehouseID = dr.GetGuid("aPartWarehouseID");
			mPurchaseOrderItemID = dr.GetGuid("aPurchaseOrderItemID");
			mQuantity = dr.GetDecimal("aQuantity");
			mReceived = dr.GetDecimal("aReceived");

            mOrderedDate = DBUtil.ToLocal(dr.GetSmartDate("aOrderedDate"));
            mExpectedReceiveDate = DBUtil.ToLocal(dr.GetSmartDate("aExpectedReceiveDate"));
            mPONumber = dr.GetInt32("aPONumber");
            mPO = new GridNameValueCellItem(dr.GetGuid("APURCHASEORDERID"), mPONumber.ToString(), RootObjectTypes.PurchaseOrder);

            bReadOnly = AyaBizUtils.Right("Object.WorkorderItemPart") < 3;

			MarkOld();
		}
		
		/// <summary>
		/// Internal update method that breaks out of CSLA as a parent child object
		/// so that data can be passed back into itself
		/// </summary>
		internal void Update(WorkorderItem obj,IDbTransaction tr)
		{
		
		// if we're not dirty then don't update
		if (!IsDirty) return;
		
		// if we're not new then check concurrency
		if (!this.IsNew)
			DBUtil.CheckSafeToUpdateInsideTransaction(mModified.Date, mID, "aWorkorderItemPartRequest", tr);


		DateTime dtMod = DBUtil.CurrentWorkingDateTime;

		if(this.IsDeleted)   // user asked to delete this object
		{
            // First unlink and remove the PO items, then the request

            //------------------------------------------------------------------
            //Check for a case where it's on order and can't be removed
            if (mPurchaseOrderItemID != System.Guid.Empty && mReceived < mQuantity)
                throw new System.ApplicationException(LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemPartRequest.Error.NotDeleteableOnOrder"));


            if (!IsNew)
            {
                DBCommandWrapper cmdpo;
                if (mPurchaseOrderItemID != System.Guid.Empty)
                {
                    //Remove association with purchase order item
                    cmdpo = DBUtil.GetCommandFromSQL("UPDATE APURCHASEORDERITEM SET AWORKORDERITEMPARTREQUESTID=null WHERE AWORKORDERITEMPARTREQUESTID=@ID;");
                    cmdpo.AddInParameter("@ID", DbType.Guid, mID);
                    DBUtil.DB.ExecuteNonQuery(cmdpo, tr);
                }
                cmdpo = DBUtil.GetCommandFromSQL("DELETE FROM APURCHASEORDERITEM WHERE APURCHASEORDERITEM.AWORKORDERITEMPARTREQUESTID=@ID;");
                cmdpo.AddInParameter("@ID", DbType.Guid, mID);
                DBUtil.DB.ExecuteNonQuery(cmdpo, tr);
                
                //--------------------------
                //Now delete the request
                DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aWorkorderItemPartRequest WHERE aID=@ID;");
                cmd.AddInParameter("@ID", DbType.Guid, mID);
                DBUtil.DB.ExecuteNonQuery(cmd, tr);
            }
			
			// tell the business object that it's in a new state
			MarkNew();
			return;
		} //deleted

		DBCommandWrapper cm = null;
		if (this.IsNew)   // user added a new object
		{
			cm = DBUtil.GetCommandFromSQL("INSERT INTO aWorkorderItemPartRequest (aWorkorderItemID, aID, aPartID, aQuantity, aReceived, aPurchaseOrderItemID, aPartWarehouseID, aCreated, aModified,aCreator,aModifier) VALUES (@WorkorderItemID, @ID,@PartID,@Quantity, @Received, @PurchaseOrderItemID, @PartWarehouseID,@Created,@Modified,@CurrentUserID,@CurrentUserID)");
			// we only set the created date if we are new!
		}
		else  // user edited and existing object
		{
			cm = DBUtil.GetCommandFromSQL("UPDATE aWorkorderItemPartRequest SET aWorkorderItemID=@WorkorderItemID, aID=@ID, aPartID=@PartID, aQuantity=@Quantity, aReceived=@Received, aPurchaseOrderItemID=@PurchaseOrderItemID, aPartWarehouseID=@PartWarehouseID, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
		}
		
		cm.AddInParameter("@ID", DbType.Guid, mID);
		cm.AddInParameter("@WorkorderItemID", DbType.Guid, mWorkorderItemID);
		cm.AddInParameter("@PartID", DbType.Guid, mPartID);
		cm.AddInParameter("@PartWarehouseID", DbType.Guid, mPartWarehouseID);
		cm.AddInParameter("@PurchaseOrderItemID", DbType.Guid, mPurchaseOrderItemID);
		cm.AddInParameter("@Quantity", DbType.Decimal, mQuantity);
		cm.AddInParameter("@Received", DbType.Decimal, mReceived);
		cm.AddInParameter("@CurrentUserID",DbType.Guid,CurrentUserID);
		cm.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
		cm.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtMod));
		
		// insert or update the object
		DBUtil.DB.ExecuteNonQuery(cm,tr);

		//Done
		this.MarkOld();
		
		// update the timestamp.  we do it this way because if a rollback
		// occurs the timestamp won't be updated in the database and future
		// attempts to update or delete will always fail.  doing it this
		// way gives us a smoother exception mechanism without having to
		// re-get the entire data set.
		mModified.Date=dtMod;
		}
	
		[Serializable()]
		[Browsable(false)]
		public class ReceivePartsProcessor
		{
			#region Factory Methods
			Guid _WorkorderItemPartRequestID;
			decimal _QuantityReceived;
			IDbTransaction _tr;
			
			public ReceivePartsProcessor(Guid WorkorderItemPartRequestID, decimal QuantityReceived, IDbTransaction tr)
			{
				_WorkorderItemPartRequestID=WorkorderItemPartRequestID;
				_QuantityReceived=QuantityReceived;
				_tr=tr;
			}
			
            public static void Receive(Guid WorkorderItemPartRequestID, decimal QuantityReceived, IDbTransaction tr)
			{
				DataPortal.Update(new ReceivePartsProcessor(WorkorderItemPartRequestID, QuantityReceived, tr));
			}
			#endregion Factory Methods
			
			#region DataPortal methods
			
			#region Update
			public void DataPortal_Update()
			{
                SafeDataReader dr = DBUtil.GetReaderFromSQLString("SELECT aQuantity, aReceived, aWorkorderItemID, aCreator FROM aWorkorderItemPartRequest WHERE aID=@ID", _WorkorderItemPartRequestID, _tr);
                if (!dr.Read())
                    DBUtil.ThrowFetchError("ReceivePartsProcessor.Update fetching part request balances for receiving. WorkorderItemPartRequestID: " + _WorkorderItemPartRequestID.ToString());

                decimal QuantityReceived = dr.GetDecimal("aReceived");
                QuantityReceived += _QuantityReceived;
                decimal Quantity = dr.GetDecimal("aQuantity");
                Guid WorkorderItemID = dr.GetGuid("aWorkorderItemID");
                Guid creator = dr.GetGuid("aCreator");
                dr.Close();

                DBCommandWrapper cm = DBUtil.GetCommandFromSQL("UPDATE aWorkorderItemPartRequest SET aReceived=@Received, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
                cm.AddInParameter("@ID", DbType.Guid, _WorkorderItemPartRequestID);
                cm.AddInParameter("@Received", DbType.Decimal, QuantityReceived);
                cm.AddInParameter("@CurrentUserID", DbType.Guid, User.CurrentThreadUserID);
                cm.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(DBUtil.CurrentWorkingDateTime));
                DBUtil.DB.ExecuteNonQuery(cm, _tr);
                

                //Send notice if needed
                //Send notice of part request (received!) (this is an UPDATE not a create!)
                // get preference setting, no rights control on this (no users)
                if (AyaBizUtils.GlobalSettings.UseNotification)
                {
                    //Recipients are - from createdby
                    NotifyEvent.AddOrUpdateEvent(RootObjectTypes.WorkorderItemPartRequest, _WorkorderItemPartRequestID, (int)WorkorderItemPartRequestEvent.PartsReceived, creator, new SmartDate(), Guid.Empty);
                    //Scheduled users for the event
                    dr = DBUtil.GetReaderFromSQLString(@"SELECT AUSERID FROM AWORKORDERITEMSCHEDULEDUSER WHERE AWORKORDERITEMID = @ID", WorkorderItemID);
                    System.Collections.ArrayList alreadyNotified = new System.Collections.ArrayList();
                    Guid id = Guid.Empty;
                    while (dr.Read())
                    {
                        id = dr.GetGuid("AUSERID");
                        //make sure not to notify more than once
                        if (!alreadyNotified.Contains(id) && id != Guid.Empty)
                            alreadyNotified.Add(id);
                    }
                    dr.Close();
                    //at this point any duplicates have been removed
                    foreach (object recid in alreadyNotified)
                    {
                        NotifyEvent.AddOrUpdateEvent(RootObjectTypes.WorkorderItemPartRequest, _WorkorderItemPartRequestID, (int)WorkorderItemPartRequestEvent.PartsReceived, (Guid)recid, new SmartDate(), Guid.Empty);
                    }
                }


			}
			#endregion Update

			#endregion DataPortal methods
		}
		#endregion

		#endregion
	}
	#region existance checker
	[Serializable()]
	[EditorBrowsable(EditorBrowsableState.Never)]
	internal class WorkorderItemPartRequestExistanceChecker : ReadOnlyBase
	{
		
		private WorkorderItemPartRequestExistanceChecker() 
		{
		}

		internal static bool RequestExists(Guid WorkorderItemPartRequestID)
		{
            WorkorderItemPartRequestExistanceChecker result = (WorkorderItemPartRequestExistanceChecker)DataPortal.Fetch(new Criteria(WorkorderItemPartRequestID));
			return result.mExists;
		}

		[Serializable()] private class Criteria
		{
			public Guid WorkorderItemPartRequestID;
			public Criteria(Guid _WorkorderItemPartRequestID)
			{
				WorkorderItemPartRequestID=_WorkorderItemPartRequestID;
			}
		}

		//Override this method to allow retrieval of an existing business object based
		//on data in the database.
		protected override void DataPortal_Fetch(object Criteria)
		{
			Criteria crit=(Criteria)Criteria;
			Guid TempID;
			TempID = DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT aID FROM aWorkorderItemPartRequest WHERE (aID = @ID)",crit.WorkorderItemPartRequestID));
			if(TempID==Guid.Empty)
			{
				mExists=false;
				return;
			}
			else
			{
				mExists=true;
				return;
			}
		}
		private bool mExists;
	}
	#endregion
}
