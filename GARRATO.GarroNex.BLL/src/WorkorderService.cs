using System;

namespace GARRATO.GarroNex.BLL
{

	[Serializable()]
	public class WorkorderService : CSLA.BusinessBase
	{
		private Boolean bReadOnly;
		#region Business Properties and Methods


		//declare members
		internal bool mCloseByDateSignificant;
		private Guid mID;
		private Guid mCreator;
		private Guid mModifier;
		private CSLA.SmartDate mCreated;
		private CSLA.SmartDate mModified;

		private Guid mWorkorderID;
		private System.String mInvoiceNumber = string.Empty;
		private Guid mWorkorderStatusID;
		internal bool mStatusSignificant;
		private CSLA.SmartDate mServiceDate;
		/// <summary>
		///This is the used as the pk numeric vid display value and can be edited and changed by the user to any positive integer value
		/// This holds the vid number and must not be negative or huge (greater than 9,999,999)
		/// </summary>
		private int mServiceNumber;
		private Guid mQuoteWorkorderID;
		private Guid mWorkorderPreventiveMaintenanceWorkorderID;
		private Guid mClientRequestID;
		private CSLA.SmartDate mCloseByDate;
		private AySignature mSignature;

		#region VisibleIDNumber class

		[Serializable()]
		[System.ComponentModel.Browsable(false)]
		public class VisibleIDNumber
		{
			//This class allows for setting/resetting the autoincrement number used to assign
			//visible service numbers to new objects
			//It's purely a utility class for GarroNex admin use and not a typical
			//business BLL class
			private int _newStartID = -1;
			public VisibleIDNumber(int newStartID)
			{
				_newStartID = newStartID;
			}

			static public void SetVisibleIDNumber(Int32 newStartID)
			{
				WorkorderService.VisibleIDNumber Obj = new WorkorderService.VisibleIDNumber(newStartID);
				CSLA.DataPortal.Update(Obj);
			}

			public void DataPortal_Update()
			{
				//First check the current number
				//if it's value is higher than the one passed
				//Then throw an error
				//if not then set it to the passed value
				Object lastServiceNum = null;
				lastServiceNum = DBUtil.GetScalarFromSQLString("SELECT MAX(aServiceNumber) FROM aWorkorderService");
				if (lastServiceNum == null || lastServiceNum == DBNull.Value) lastServiceNum = 0;
				int current = (int)lastServiceNum;
				if (_newStartID <= current)
				{
					throw new ApplicationException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.AutoIncrement.NumberTooLow"), ((Int32)(current + 1)).ToString()));
				}

				switch (DBUtil.DB.DBType)
				{
					case GARRATO.Data.DataBaseType.FireBird:
						if (_newStartID != 0) _newStartID--;
						string sql1 = "SET Generator GEN_ASERVICENUMBER TO " + _newStartID.ToString();
						DBUtil.DB.ExecuteNonQuery(System.Data.CommandType.Text, sql1);
						break;

					case GARRATO.Data.DataBaseType.MSSQL:
						if (_newStartID != 0) _newStartID--;
						string sql2 = "DBCC CHECKIDENT (aWorkorderService, RESEED, " + _newStartID.ToString() + ")";
						DBUtil.DB.ExecuteNonQuery(System.Data.CommandType.Text, sql2);
						break;

					default:
						throw new ApplicationException("UNKNOWN DB TYPE IN START SEED UPDATE");
				}
			}
			// end of VisibleIDNumber class


			#endregion
		}


		#region Constructors
		private WorkorderService()
		{
			//Must use factory method
			bReadOnly = false;
			MarkAsChild();
			mID = Guid.NewGuid();
			mServiceNumber = 0;
			mServiceDate = new CSLA.SmartDate(DBUtil.CurrentWorkingDateTime);
			mCreated = new CSLA.SmartDate(DBUtil.CurrentWorkingDateTime);
			mModified = new CSLA.SmartDate();
			mCreator = Guid.Empty;
			mModifier = Guid.Empty;
			mCloseByDate = new CSLA.SmartDate();
			if (AyaBizUtils.GlobalSettings.WorkorderCloseByAge > 0)
			{
				mCloseByDate.Date = DBUtil.CurrentWorkingDateTime.AddMinutes(AyaBizUtils.GlobalSettings.WorkorderCloseByAge);
				mCloseByDateSignificant = true;
			}
			mSignature = new AySignature();
		}
		#endregion

		public string Created
		{
			get
			{
				return mCreated.ToString();
			}
		}
		public Guid Creator
		{
			get
			{
				return mCreator;
			}
		}
		public string Modified
		{
			get
			{
				return mModified.ToString();
			}
		}
		public Guid Modifier
		{
			get
			{
				return mModifier;
			}
		}
		public Guid ID
		{
			get
			{
				return mID;
			}
		}
		public Guid WorkorderPreventiveMaintenanceWorkorderID
		{
			get
			{
				return mWorkorderPreventiveMaintenanceWorkorderID;
			}
			set
			{
				if (bReadOnly) ThrowSetError();
				if (mWorkorderPreventiveMaintenanceWorkorderID != value)
				{
					mWorkorderPreventiveMaintenanceWorkorderID = value;
					MarkDirty();
				}
			}
		}
		public Guid QuoteWorkorderID
		{
			get
			{
				return mQuoteWorkorderID;
			}
		}
		public Guid ClientRequestID
		{
			get
			{
				return mClientRequestID;
			}
		}
		public int ServiceNumber
		{
			get
			{
				return mServiceNumber;
			}
			set
			{
				if (bReadOnly) ThrowSetError();
				if (mServiceNumber != value)
				{
					mServiceNumber = value;
					MarkDirty();
				}
			}
		}
		public object ServiceDate
		{
			get
			{
				return mServiceDate.DBValue;
			}
			set
			{
				if (bReadOnly) ThrowSetError();
				if (!AyaBizUtils.SmartDateEquals(mServiceDate, value))
				{
					mServiceDate.DBValue = value;
					BrokenRules.Assert("ServiceDateInvalid", "Error.Object.RequiredFieldEmpty,WorkorderService.Label.ServiceDate", "ServiceDate", mServiceDate.IsEmpty);
					MarkDirty();
				}
			}
		}
		//This allows access to some private methods/info
		internal CSLA.SmartDate sdServiceDate
		{
			get
			{
				return mServiceDate;
			}
		}
		public Guid WorkorderStatusID
		{
			get
			{
				return mWorkorderStatusID;
			}
			set
			{
				if (bReadOnly) ThrowSetError();
				if (mWorkorderStatusID != value)
				{
					mStatusSignificant = true;
					mWorkorderStatusID = value;
					MarkDirty();
				}
			}
		}
		public string InvoiceNumber
		{
			get
			{
				return mInvoiceNumber;
			}
			set
			{
				if (bReadOnly) ThrowSetError();
				if (mInvoiceNumber != value)
				{
					mInvoiceNumber = value;
					MarkDirty();
				}
			}
		}
		public Guid WorkorderID
		{
			get
			{
				return mWorkorderID;
			}
			set
			{
				if (bReadOnly) ThrowSetError();
				if (mWorkorderID != value)
				{
					mWorkorderID = value;
					MarkDirty();
				}
			}
		}
		/// <summary>
		/// CloseBy date and time is based upon the client time, not the server time, so all 
		/// internal calcs involving this date must add the server/client offset FROM THE CLIENT !!
		/// </summary>
		public object CloseByDate
		{
			get
			{
				return mCloseByDate.DBValue;
			}
			set
			{
				if (bReadOnly) ThrowSetError();
				if (AyaBizUtils.Right("Object.WorkorderService.CloseByDate") < 3)
					throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderService.CloseByDate")));
				if (!AyaBizUtils.SmartDateEquals(mCloseByDate, value))
				{
					mCloseByDateSignificant = true;
					mCloseByDate.DBValue = value;
					MarkDirty();
				}
			}
		}
		//This allows access to some private methods/info
		internal CSLA.SmartDate sdCloseByDate
		{
			get
			{
				return mCloseByDate;
			}
		}
		public AySignature Signature
		{
			get
			{
				if (mSignature == null) mSignature = new AySignature("");
				return mSignature;
			}
		}
		[System.ComponentModel.Browsable(false)]
		public string SetSignature
		{
			set
			{
				//This is a write only property so the client doesn't accidently overwrite it after reading it
				//it should be set from the workorder if needed
				if (bReadOnly) ThrowSetError();
				if (Signature.SignatureCode != value)
				{
					mSignature = new AySignature(value);
					mSignature.HostCapturedDateTime = new CSLA.SmartDate(System.DateTime.Now);
					MarkDirty();
				}
			}
		}
		[System.ComponentModel.Browsable(false)]
		public bool ClearSignature
		{
			set
			{
				if (bReadOnly) ThrowSetError();
				if (value && Signature.HasSignature)
				{
					Signature.Clear();
					MarkDirty();
				}
			}
		}
		private void ThrowSetError()
		{
			throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderService")));
		}
		#endregion

		#region Shared Methods and Properties

		public static SearchResult GetSearchResult(System.Guid ID, string[] searchTerms)
		{
			SearchResult obj;
			if ((int)Workorder.RightsToWorkorder(WorkorderIDFetcher.GetWorkorderByRelative(RootObjectTypes.WorkorderService, ID)) < 2) return new SearchResult();
			obj = new SearchResult();
			System.Text.StringBuilder sbData = new System.Text.StringBuilder();
			using (CSLA.Data.SafeDataReader dr = DBUtil.GetReaderFromSQLString(@"SELECT AWORKORDERSERVICE.AINVOICENUMBER, AWORKORDERSERVICE.ASERVICENUMBER, 
aClient.aRegionID AS ACLIENTREGION, ACLIENT.ANAME AS ACLIENTNAME, AWORKORDERSERVICE.aCreator, 
 AWORKORDERSERVICE.aModifier, AWORKORDERSERVICE.aCreated, 
 AWORKORDERSERVICE.aModified 
FROM ACLIENT 
INNER JOIN AWORKORDER ON ACLIENT.AID = AWORKORDER.ACLIENTID 
RIGHT OUTER JOIN AWORKORDERSERVICE ON AWORKORDER.AID = AWORKORDERSERVICE.AWORKORDERID 
WHERE (AWORKORDERSERVICE.AID = @ID)", ID))
			{
				if (!dr.Read()) return new SearchResult();
				if (!AyaBizUtils.InYourRegion(dr.GetGuid("ACLIENTREGION"))) return new SearchResult();
				obj.Description = LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderService") + " " + dr.GetInt32("aServiceNumber").ToString() + " " + dr.GetString("ACLIENTNAME");
				sbData.Append(dr.GetString("aInvoiceNumber"));
				obj.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
				obj.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
				obj.Creator = dr.GetGuid("aCreator");
				obj.Modifier = dr.GetGuid("aModifier");
			}

			ExtractAndRank extract = new ExtractAndRank();
			extract.Process(sbData.ToString().Trim(), searchTerms);
			obj.Extract = extract.Extract;
			obj.Rank = extract.Ranking;
			obj.AncestorRootObjectID = ID;
			obj.AncestorRootObjectType = RootObjectTypes.WorkorderService;
			return obj;
		}

		#endregion

		#region Common
		public override string ToString()
		{
			return "WorkorderService" + mID.ToString();
		}
		public override bool Equals(object obj)
		{
			if (obj == null || GetType() != obj.GetType()) return false;
			WorkorderService item = (WorkorderService)obj;
			return (mID == item.mID);
		}
		public override int GetHashCode()
		{
			//we already have a guid, which is already a hash so just use that
			return ("WorkorderService" + mID.ToString()).GetHashCode();
		}
		#endregion

		#region Child Factory Methods

		//If the parent of this object is missing or new (has no primary key)
		//then we'll use this factory method to create the child object
		internal static WorkorderService NewItem(Workorder obj)
		{
			WorkorderService newChild;
			newChild = new WorkorderService();
			newChild.mWorkorderID = obj.ID;
			return newChild;
		}
		internal static WorkorderService GetItem(CSLA.Data.SafeDataReader dr)
		{
			WorkorderService obj;
			obj = new WorkorderService();
			obj.Fetch(dr);
			return obj;
		}
		public static void SetVisibleIDNumber(int newID)
		{
			WorkorderService.VisibleIDNumber.SetVisibleIDNumber(newID);
		}

		private void Fetch(CSLA.Data.SafeDataReader dr)
		{
			// Value properties	

			//must be converted to local time - this is coming from the database
			mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
			mCreator = dr.GetGuid("aCreator");
			mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
			mModifier = dr.GetGuid("aModifier");
			mID = dr.GetGuid("aID");

			mClientRequestID = dr.GetGuid("aClientRequestID");
			mInvoiceNumber = dr.GetString("aInvoiceNumber");
			mWorkorderPreventiveMaintenanceWorkorderID = dr.GetGuid("aPreventiveMaintenanceID");
			mQuoteWorkorderID = dr.GetGuid("aQuoteWorkorderID");

			mServiceDate = DBUtil.ToLocal(dr.GetSmartDate("aServiceDate"));

			mServiceNumber = dr.GetInt32("aServiceNumber");

			mWorkorderStatusID = dr.GetGuid("aWorkorderStatusID");
			mWorkorderID = dr.GetGuid("aWorkorderID");

			mCloseByDate = DBUtil.ToLocal(dr.GetSmartDate("aCloseByDate"));
			mSignature.SignatureCode = dr.GetString("ASIGNATURE");
			mSignature.HostCapturedDateTime = DBUtil.ToLocal(dr.GetSmartDate("ASIGNED"));

			//Right update
			bReadOnly = AyaBizUtils.Right("Object.WorkorderService") < 3;

			// set state
			MarkOld();
		}


		internal void Update(Workorder obj, System.Data.IDbTransaction tr)
		{
			// if we're not dirty then don't update
			if (!this.IsDirty)
				return;


			if (!this.IsNew)
			{
				//Check that db is same version as this object before updating (concurrency check)
				DBUtil.CheckSafeToUpdateInsideTransaction(this.mModified.Date, this.mID, "aWorkorderService", tr);
			}

			if (this.IsDeleted)
			{
				if (!this.IsNew)
				{
					//DELETE
					GARRATO.Data.DBCommandWrapper cmd;
					cmd = DBUtil.GetCommandFromSQL("DELETE FROM aWorkorderService WHERE aID=@ID;");
					cmd.AddInParameter("@ID", System.Data.DbType.Guid, this.mID);
					DBUtil.DB.ExecuteNonQuery(cmd, tr);
				}
				MarkNew();
				return;
			}

			//note the current date on the server here once and again after the save, because time can elapse ie. many
			//rows saved in the replication class, we need to know the current date from which we can compare for concurrency checks next time
			System.DateTime currentModificationDate = DBUtil.CurrentWorkingDateTime;
			GARRATO.Data.DBCommandWrapper cmdT = null;


			if (this.IsNew)
			{
				if (mServiceNumber != 0) SetVisibleIDNumber(mServiceNumber);
				cmdT = DBUtil.GetCommandFromSQL(
					@"INSERT INTO aWorkorderService 
(aWorkorderID, aID, aWorkorderStatusID, aServiceDate, aInvoiceNumber, aQuoteWorkorderID, aClientRequestID, aPreventiveMaintenanceID, aCloseByDate, ASIGNATURE, ASIGNED, aCreated,aModified,aCreator, aModifier) 
VALUES
(@WorkorderID,@ID,@WorkorderStatusID, @ServiceDate, @InvoiceNumber, @QuoteWorkorderID,@ClientRequestID, @PreventiveMaintenanceID, @CloseByDate, @SIGNATURE, @SIGNED, @Created, @Modified, @CurrentUserID, @CurrentUserID)");
			}
			else
			{
				cmdT = DBUtil.GetCommandFromSQL("UPDATE aWorkorderService SET aWorkorderID=@WorkorderID, aID=@ID, aWorkorderStatusID=@WorkorderStatusID, aServiceDate=@ServiceDate, aInvoiceNumber=@InvoiceNumber, aQuoteWorkorderID=@QuoteWorkorderID, aClientRequestID=@ClientRequestID, aPreventiveMaintenanceID=@PreventiveMaintenanceID, aCloseByDate=@CloseByDate, ASIGNATURE=@SIGNATURE, ASIGNED=@SIGNED, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
			}

			cmdT.AddInParameter("@ID", System.Data.DbType.Guid, this.mID);
			//~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
			//Foreign key
			cmdT.AddInParameter("@ClientRequestID", System.Data.DbType.Guid, this.mClientRequestID);
			cmdT.AddInParameter("@InvoiceNumber", System.Data.DbType.String, this.mInvoiceNumber);
			cmdT.AddInParameter("@PreventiveMaintenanceID", System.Data.DbType.Guid, this.mWorkorderPreventiveMaintenanceWorkorderID);
			//Foreign key
			cmdT.AddInParameter("@QuoteWorkorderID", System.Data.DbType.Guid, this.mQuoteWorkorderID);
			//LOCAL to UTC convert
			cmdT.AddInParameter("@ServiceDate", System.Data.DbType.DateTime, DBUtil.ToUTC(this.mServiceDate).DBValue);
			//Foreign key
			cmdT.AddInParameter("@WorkorderStatusID", System.Data.DbType.Guid, this.mWorkorderStatusID);
			//Foreign key
			cmdT.AddInParameter("@WorkorderID", System.Data.DbType.Guid, this.mWorkorderID);
			//LOCAL to UTC convert
			cmdT.AddInParameter("@CloseByDate", System.Data.DbType.DateTime, DBUtil.ToUTC(this.mCloseByDate).DBValue);
			cmdT.AddLargeStringInParameter("@SIGNATURE", mSignature.SignatureCode);
			cmdT.AddInParameter("@SIGNED", System.Data.DbType.DateTime, DBUtil.ToUTC(mSignature.HostCapturedDateTime).DBValue);

			cmdT.AddInParameter("@CurrentUserID", System.Data.DbType.Guid, CurrentUserID);
			cmdT.AddInParameter("@Created", System.Data.DbType.DateTime, DBUtil.ToUTC(this.mCreated.Date));
			cmdT.AddInParameter("@Modified", System.Data.DbType.DateTime, DBUtil.ToUTC(currentModificationDate));
			//~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~

			//Execute the command
			DBUtil.DB.ExecuteNonQuery(cmdT, tr);

			//Issue a new vid number if needed
			if (IsNew)
				mServiceNumber = (int)DBUtil.GetIdentity("aServiceNumber", "aWorkorderService", mID, tr);


			//UPDTE keywords if we have to
			//This will create a comma seperated string of field values for this object that can be full text searched on
			DBUtil.ProcessKeywords(tr, mID, RootObjectTypes.WorkorderService, IsNew, AyaBizUtils.Break(false, mInvoiceNumber));

			//finally:
			MarkOld();
			//set modified date to new date
			mModified.Date = currentModificationDate;

		}

		#endregion
	}//End of class WorkorderService
}//End of namespace
