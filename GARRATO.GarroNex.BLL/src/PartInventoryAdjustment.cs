using System;
using System.Data;
using System.Diagnostics;
using System.ComponentModel;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class PartInventoryAdjustment : CSLA.BusinessBase
    {
        private PartInventoryAdjustment()
        {
            bReadOnly = false;
            mID = System.Guid.NewGuid();
            mDateAdjusted = new CSLA.SmartDate(GarroNex.BLL.DBUtil.CurrentWorkingDateTime);
            mItems = PartInventoryAdjustmentItems.NewItems();
            mCreated = new CSLA.SmartDate(GarroNex.BLL.DBUtil.CurrentWorkingDateTime);
            mModified = new CSLA.SmartDate();
            mCreator = System.Guid.Empty;
            mModifier = System.Guid.Empty;
        }

        #region Fields

        //Business manager override for read only access (also determined by right)
        bool bReadOnly;		//Can't be bool? type since it's used in Bus code as well 
        System.Guid mID;
        CSLA.SmartDate mCreated;
        CSLA.SmartDate mModified;
        System.Guid mCreator;
        System.Guid mModifier;
        CSLA.SmartDate mDateAdjusted;
        int mAdjustmentNumber;
        PartInventoryAdjustmentItems mItems;
        string mReasonForAdjustment = "";
        #endregion

        #region Properties
        public System.Guid ID
        {
            get { return mID; }
        }
        public string Created
        {
            get { return mCreated.ToString(); }
        }
        public string Modified
        {
            get { return mModified.ToString(); }
        }
        public System.Guid Creator
        {
            get { return mCreator; }
        }
        public System.Guid Modifier
        {
            get { return mModifier; }
        }
        public PartInventoryAdjustmentItems Items
        {
            get { return mItems; }
        }


        public object DateAdjusted
        {
            get { return mDateAdjusted.DBValue; }
            set
            {
                if (this.bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (!AyaBizUtils.SmartDateEquals(mDateAdjusted, value))
                {
                    mDateAdjusted.DBValue = value;
                    this.BrokenRules.Assert("DateAdjustedRequired", "Error.Object.RequiredFieldEmpty,PartInventoryAdjustment.Label.DateAdjusted", "DateAdjusted", (mDateAdjusted.IsEmpty));
                    MarkDirty();

                    //if the date changes, the date for the items below it changes too
                    foreach (PartInventoryAdjustmentItem pii in this.Items)
                    {
                        pii.mDateAdjusted = mDateAdjusted;
                    }

                }
            }
        }

        //report read only access for use by report engine
        public CSLA.SmartDate sdDateAdjusted
        {
            get
            {
                return mDateAdjusted;
            }
        }


        public int AdjustmentNumber
        {
            get { return mAdjustmentNumber; }
        }

        public string ReasonForAdjustment
        {
            get { return mReasonForAdjustment; }
            set
            {
                if (this.bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mReasonForAdjustment != value)
                {
                    mReasonForAdjustment = value;
                    MarkDirty();
                }
            }
        }
        #endregion
        #region Common

        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(string.Format(BLL.LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), BLL.LocalizedTextTable.GetLocalizedTextDirect("O.PartInventoryAdjustment")));
        }
        public void CheckForDuplicateSerialNumbers()
        {
            foreach (PartInventoryAdjustmentItem i in this.mItems)
            {
                i.SerialNumbers.CheckForDuplicateSerialNumbers();
            }
        }
        public override string ToString()
        {
            return "PartInventoryAdjustment" + mID.ToString();
        }
        public override bool Equals(System.Object obj)
        {
            if (obj == null || this.GetType() != obj.GetType())
                return false;
            PartInventoryAdjustment castObj = (PartInventoryAdjustment)obj;
            return (mID == castObj.mID);
        }

        public override int GetHashCode()
        {
            return ("PartInventoryAdjustment" + mID.ToString()).GetHashCode();
        }
        #endregion

        #region Special methods

        public static SearchResult GetSearchResult(Guid ID, string[] searchTerms)
        {
            if (AyaBizUtils.Right("Object.PartInventoryAdjustment") < 2)
                return new SearchResult();

            SearchResult sr = new SearchResult();

            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT aCreated, aModified, aCreator, aModifier, aReasonForAdjustment FROM aPartInventoryAdjustment WHERE (aID = @ID)", ID);
                if (!dr.Read())
                    return new SearchResult();

                sr.Description = LocalizedTextTable.GetLocalizedTextDirect("O.PartInventoryAdjustment");
                sb.Append(sr.Description);
                sb.Append(" ");
                sb.Append(dr.GetString("aReasonForAdjustment"));
                sb.Append(" ");
                sr.Created = GarroNex.BLL.DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                sr.Modified = GarroNex.BLL.DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                sr.Creator = dr.GetGuid("aCreator");		
                sr.Modifier = dr.GetGuid("aModifier");

            }
            finally
            {
                //Close the reader if still open, can other wise result in exceptions
                if (dr != null)
                    dr.Close();
                //No need to do anything with connection since DBUtil does it's own Open/CloseConnection as needed
            }

            ExtractAndRank er = new ExtractAndRank();
            er.Process(sb.ToString().Trim(), searchTerms);
            sr.Extract = er.Extract;
            sr.Rank = er.Ranking;
            sr.AncestorRootObjectID = ID;
            sr.AncestorRootObjectType = RootObjectTypes.PartInventoryAdjustment;
            return sr;
        }
        #endregion
        #region Factory Methods

        [Serializable()]
        private class Criteria
        {
            public Guid ID;

            public Criteria(Guid _ID)
            {
                ID = _ID;
            }
        }

        public static PartInventoryAdjustment NewItem()
        {
            //check role permission for creation
            if (AyaBizUtils.Right("Object.PartInventoryAdjustment") > 2)
                return new PartInventoryAdjustment();
            else
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.PartInventoryAdjustment")));
        }

        //This is a Get? because it is static
        public static PartInventoryAdjustment GetItem(Guid _ID)
        {
            if (_ID == AyaBizUtils.NewObjectGuid)
                return NewItem();

            //Check right to create/get an item of this type
            if (AyaBizUtils.Right("Object.PartInventoryAdjustment") > 1)
                return (PartInventoryAdjustment)DataPortal.Fetch(new Criteria(_ID));
            else
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.PartInventoryAdjustment")));
        }

        public static void SetVisibleIDNumber(int newID)
        {
            VisibleIDNumber.SetVisibleIDNumber(newID);
        }
        #endregion
        #region Data Access

        //By not having attribute RunLocal this method is only called in the DAL and is skipped in stub client
        //  unless none of the objects did something to disallow this (which they generally would do, when creating on the stub)
        //  or they decided to name it with the Attribute to handle both sides a la Aya 4.x style
        protected override void DataPortal_Fetch(object Criteria)
        {
            //This is reset to false in this method in case the item was
            //was saved by the user and still has an instance around
            //so the reset forces it to recheck rights and lock the record if needed
            //to prevent concurrency problems
            bReadOnly = false;

            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aPartInventoryAdjustment WHERE aID=@ID;", crit.ID);
                if (!dr.Read())
                    DBUtil.ThrowFetchError("PartInventoryAdjustment ID: " + crit.ID);
                mID = dr.GetGuid("aID");
                //dates are stored in db as UTC and always should be delivered via UTC
                mCreated = GarroNex.BLL.DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                mModified = GarroNex.BLL.DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                mCreator = dr.GetGuid("aCreator");		
                mModifier = dr.GetGuid("aModifier");		

                mDateAdjusted = GarroNex.BLL.DBUtil.ToLocal(dr.GetSmartDate("aDateAdjusted"));
                mAdjustmentNumber = dr.GetInt32("AADJUSTMENTNUMBER");
                mReasonForAdjustment = dr.GetString("aReasonForAdjustment");


                //Close the reader if still open, can otherwise result in exceptions
                if (dr != null)
                    dr.Close();

                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aPartInventoryAdjustmentItem WHERE aPartInventoryAdjustmentItem.aPartInventoryAdjustmentID=@ID ", crit.ID);
                mItems = PartInventoryAdjustmentItems.GetItems(dr);              


                //Close the reader if still open, can otherwise result in exceptions
                if (dr != null)
                    dr.Close();



            }
            finally
            {
                //Close the reader if still open, can other wise result in exceptions
                if (dr != null)
                    dr.Close();
                //No need to do anything with connection since DBUtil does it's own Open/CloseConnection as needed
            }
            //Manage record locking concurrency and record level rights assignment
            base.MarkOld();
            this.bReadOnly = AyaBizUtils.Right("Object.PartInventoryAdjustment") < 3;
        }

        //Note children do not have an Update method, since they are part of the parent object save operation



        protected override void DataPortal_Update()
        {
            //Only can do updates it this object is new, this is not an editable object
            //the right checks should prevent this corner case from happening but here for safety
            if (!this.IsNew)
                throw new System.ApplicationException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Object.NotChangeable"), LocalizedTextTable.GetLocalizedTextDirect("O.PartInventoryAdjustment")));

            //If this item is deleted then the above exception should end things but for clarity and safety
            //being explicit here
            if (this.IsDeleted)
                throw new System.ApplicationException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Object.NotDeleteable"), LocalizedTextTable.GetLocalizedTextDirect("O.PartInventoryAdjustment")));

            //assign time once so it can be used for update and for object
            System.DateTime udt = DBUtil.CurrentWorkingDateTime;

            DBCommandWrapper cmdSaveProperties = null;
            if (this.IsNew)
            {
                //Get Insert command
                cmdSaveProperties = DBUtil.GetCommandFromSQL(
                "INSERT INTO aPartInventoryAdjustment (aID, aDateAdjusted, aReasonForAdjustment, aCreated,aModified,aCreator,aModifier) VALUES (@ID,@DateAdjusted,@ReasonForAdjustment,@Created,@Modified,@CurrentUserID,@CurrentUserID)");
            }
            else
            {
                // Get update command
                cmdSaveProperties = DBUtil.GetCommandFromSQL("UPDATE aPartInventoryAdjustment SET aID=@ID, aDateAdjusted=@DateAdjusted, aReasonForAdjustment=@ReasonForAdjustment, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
            }

            cmdSaveProperties.AddInParameter("@ID", DbType.Guid, mID);
            cmdSaveProperties.AddInParameter("@DateAdjusted", DbType.DateTime, DBUtil.ToUTC(mDateAdjusted).DBValue);
            cmdSaveProperties.AddInParameter("@ReasonForAdjustment", DbType.String, mReasonForAdjustment);
            cmdSaveProperties.AddInParameter("@CurrentUserID", DbType.Guid, this.CurrentUserID);
            //Notice that created is set back to the orginal object's value
            //but that Modified is set to the new date just used
            cmdSaveProperties.AddInParameter("@Created", System.Data.DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
            cmdSaveProperties.AddInParameter("@Modified", System.Data.DbType.DateTime, DBUtil.ToUTC(udt));


			using(IDbConnection conn = DBUtil.DB.GetConnection())
            {
				conn.Open();
			    IDbTransaction tr = conn.BeginTransaction(IsolationLevel.Serializable);
				bool bOrdinalInsert = this.IsNew;
				try
				{
					DBUtil.DB.ExecuteNonQuery(cmdSaveProperties, tr);
					mItems.Update(mID, tr);
	                DBUtil.ProcessKeywords(tr,mID,RootObjectTypes.PartInventoryAdjustment,this.IsNew,AyaBizUtils.Break(false,mReasonForAdjustment));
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
					conn.Close();
				}
				//Get ordinal number if needed, must be done after tran to avoid db locking
				if (bOrdinalInsert)
				{
					mAdjustmentNumber = DBUtil.GetIdentity("AADJUSTMENTNUMBER","aPartInventoryAdjustment", mID, null); 
				}				
				mModified.Date = udt;
            }

        }

		public override bool IsValid
		{
			get
			{
				return base.IsValid && mItems.IsValid && mItems.GrandChildIsValid();
			}
		}

		public override bool IsDirty
		{
			get
			{
				return base.IsDirty || mItems.IsDirty || mItems.GrandChildIsDirty();
			}
		}


		#endregion
		#region Public static admin/ program/ rep utility methods
		[Serializable()]
			[System.ComponentModel.Browsable(false)]
			public class VisibleIDNumber 
		{  
			
			private int _newStartID = -1;
			public VisibleIDNumber(int newStartID)
			{
				_newStartID = newStartID;
			}

			public static void SetVisibleIDNumber(int newStartID)
			{
				DataPortal.Update(new PartInventoryAdjustment.VisibleIDNumber(newStartID));
			}

			public void DataPortal_Update()
			{
				object curMax = DBUtil.GetScalarFromSQLString("SELECT MAX(AADJUSTMENTNUMBER) FROM aPartInventoryAdjustment");

				if(curMax == null || curMax == DBNull.Value)
					curMax = 0;

				int nCurMax = (int)curMax;
				if(_newStartID < nCurMax)
					throw new System.ApplicationException(string.Format(BLL.LocalizedTextTable.GetLocalizedTextDirect("Error.AutoIncrement.NumberTooLow"),(nCurMax + 1).ToString()));

				switch(DBUtil.DB.DBType)
				{
					case GARRATO.Data.DataBaseType.FireBird:
						{
							//fix for db issue, only way is to reinitialize it
							string sql =  "SET Generator GEN_AADJUSTMENTNUMBER TO " + this._newStartID.ToString();
							DBUtil.DB.ExecuteNonQuery(System.Data.CommandType.Text,sql);
						}
						break;
					case GARRATO.Data.DataBaseType.MSSQL:
						{
							//fix for db issue, only way is to reinitialize it
							string sql =  "DBCC CHECKIDENT (aPartInventoryAdjustment, RESEED, " + this._newStartID.ToString() + ")";
							DBUtil.DB.ExecuteNonQuery(System.Data.CommandType.Text,sql);
						}
						break;
					default:
						{
							throw new System.ApplicationException("UNKNOWN DB TYPE IN START SEED UPDATE");
						}
				}

			}





		}
		#endregion
    }
}
