using System;
using System.Data.SqlClient;

using CSLA;
using CSLA.Data;

using GARRATO.Data;
using GARRATO.Profile;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;


namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	///Workorder Quote class
	/// </summary>
    [Serializable()]
    public class WorkorderQuote : BusinessBase
	{
#region Business Methods and Properties

		//WARNING: This class is serializable (see Serializable attribute above)
		//so private fields are copied when sent through remoting. Since ReadOnly
		//collections cannot be deserialized at the client side we need to make this
		//field non read-only (can have no RunMode-specific run-time behaviors, like
		//Read-only object in VB5/6).
		private bool bReadOnly;

		private Guid mID = Guid.NewGuid();
		private SmartDate mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
		private SmartDate mModified = new SmartDate();
		private Guid mCreator = Guid.Empty;
		private Guid mModifier = Guid.Empty;
		private Guid mWorkorderID;
		private int mQuoteNumber = 0;
		private WorkorderQuoteStatusTypes mQuoteStatusType = WorkorderQuoteStatusTypes.InProgress;
		private Guid mPreparedByID = User.CurrentThreadUserID;
		private SmartDate mQuoteRequestDate = new SmartDate(DBUtil.CurrentWorkingDateTime);
		private String mIntroduction = "";
		private SmartDate mValidUntilDate = new SmartDate(DBUtil.CurrentWorkingDateTime.AddMonths(1));
		private SmartDate mDateSubmitted = new SmartDate(DBUtil.CurrentWorkingDateTime);
		private SmartDate mDateApproved = new SmartDate();

		//Denotes if status is significant enough to require host object to be updated
		internal bool mStatusSignificant = false;

		/// <summary>
		/// Only constructor for this class is private, hence this child class can only be created by root
		/// </summary>
		private WorkorderQuote()
		{
			bReadOnly = false;
			MarkAsChild();

		}

        /// <summary>
		/// Get id
		/// </summary>
		public Guid ID
        {
            get { return mID; }
        }
        /// <summary>
		/// Get created
		/// </summary>
		public string Created
        {
            get { return mCreated.ToString(); }
        }
        /// <summary>
		/// Get modified
		/// </summary>
		public string Modified
        {
            get { return mModified.ToString(); }
        }
        /// <summary>
		/// Get creator
		/// </summary>
		public Guid Creator
        {
            get { return mCreator; }
        }
        /// <summary>
		/// Get modifier
		/// </summary>
		public Guid Modifier
        {
            get { return mModifier; }
        }

        /// <summary>
        /// Get set PreparedByID
        /// </summary>
        public Guid PreparedByID
        {
            get
            {
                return mPreparedByID;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                }
                else
                {
                    if (mPreparedByID != value)
                    {
                        mPreparedByID = value;
                        MarkDirty();
                    }
                }
            }
        }

        /// <summary>
        /// Get set WorkorderID
        /// </summary>
        public Guid WorkorderID
        {
            get
            {
                return mWorkorderID;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                }
                else
                {
                    if (mWorkorderID != value)
                    {
                        mWorkorderID = value;
                        MarkDirty();
                    }
                }
            }
        }

        /// <summary>
        /// Get set Introduction
        /// </summary>
        public string Introduction
        {
            get
            {
                return mIntroduction;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                }
                else
                {
                    if (mIntroduction != value)
                    {
                        mIntroduction = value;
                        MarkDirty();
                    }
                }
            }
        }

        /// <summary>
        /// Get set QuoteNumber
        /// </summary>
        public int QuoteNumber
        {
            get
            {
                return mQuoteNumber;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                }
                else
                {
                    if (mQuoteNumber != value)
                    {
                        mQuoteNumber = value;
                        MarkDirty();
                    }
                }
            }
        }

        /// <summary>
        /// Get set QuoteRequestDate
        /// </summary>
        public object QuoteRequestDate
        {
            get
            {
                return mQuoteRequestDate.DBValue;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                }
                else
                {
                    if (!AyaBizUtils.SmartDateEquals(mQuoteRequestDate, value))
                    {
                        mQuoteRequestDate.DBValue = value;
                        MarkDirty();
                    }
                }
            }
        }

        /// <summary>
        /// Get set ValidUntilDate
        /// </summary>
        public object ValidUntilDate
        {
            get
            {
                return mValidUntilDate.DBValue;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                }
                else
                {
                    if (!AyaBizUtils.SmartDateEquals(mValidUntilDate, value))
                    {
                        mValidUntilDate.DBValue = value;
                        MarkDirty();
                    }
                }
            }
        }

        /// <summary>
        /// Get set DateSubmitted
        /// </summary>
        public object DateSubmitted
        {
            get
            {
                return mDateSubmitted.DBValue;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                }
                else
                {
                    if (!AyaBizUtils.SmartDateEquals(mDateSubmitted, value))
                    {
                        mDateSubmitted.DBValue = value;
                        MarkDirty();
                    }
                }
            }
        }

        /// <summary>
        /// Get set DateApproved
        /// </summary>
        public object DateApproved
        {
            get
            {
                return mDateApproved.DBValue;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                }
                else
                {
                    if (!AyaBizUtils.SmartDateEquals(mDateApproved, value))
                    {
                        mDateApproved.DBValue = value;
                        MarkDirty();
                    }
                }
            }
        }

        /// <summary>
        /// Get set QuoteStatus
        /// </summary>
        public WorkorderQuoteStatusTypes QuoteStatus
        {
            get
            {
                return mQuoteStatusType;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                }
                else
                {
                    if (mQuoteStatusType != value)
                    {
                        mStatusSignificant = true;
                        mQuoteStatusType = value;
                        MarkDirty();
                    }
                }
            }
        }



        /// <summary>
        /// Throw a set error
        /// </summary>
        private void ThrowSetError()
        {

            throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderQuote")));

        }

#region Common

		/// <summary>
		/// Override ToString to show object type and it's name
		/// </summary>
        public override string ToString()
        {
            return "WorkorderQuote" + mID.ToString();
        }

        /// <summary>
		/// Tests for equal object types and ID's
		/// </summary>
		/// <param name="obj"></param>
		/// <returns></returns>
        public override bool Equals(Object obj)
        {
            if (obj == null || this.GetType() != obj.GetType())
            {
                return false;
            }
            WorkorderQuote tmp = (WorkorderQuote)obj;
            if (this.mID == tmp.mID)
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// Provides a hash code based on type and ID
        /// </summary>
        /// <returns></returns>
        public override int GetHashCode()
        {
            return ("WorkorderQuote" + mID.ToString()).GetHashCode();
        }

		#endregion //Common

#endregion

#region Factory Methods

        public static SearchResult GetSearchResult(Guid ID, string[] searchTerms)
        {
			//------------------------------------------------------------------------
			//RIGHTS check
			if((int)Workorder.RightsToWorkorder(WorkorderIDFetcher.GetWorkorderByRelative(RootObjectTypes.WorkorderQuote, ID)) < 2)
			{
				return new SearchResult();
			}

			SearchResult result = new SearchResult();
			System.Text.StringBuilder text = new System.Text.StringBuilder();
			SafeDataReader dr = null;
			try
			{

				dr = DBUtil.GetReaderFromSQLString(
					"SELECT AWORKORDERQUOTE.AID,aClient.aRegionID AS ACLIENTREGION, ACLIENT.ANAME AS ACLIENTNAME, AWORKORDERQUOTE.ACREATOR, AWORKORDERQUOTE.AMODIFIER, " +
					" AWORKORDERQUOTE.ACREATED, AWORKORDERQUOTE.AMODIFIED, AWORKORDERQUOTE.AQUOTENUMBER, " +
					" AWORKORDERQUOTE.AINTRODUCTION " +

					"FROM ACLIENT INNER JOIN " +
					"AWORKORDER ON ACLIENT.AID = AWORKORDER.ACLIENTID RIGHT OUTER JOIN " +
					"AWORKORDERQUOTE ON AWORKORDER.AID = AWORKORDERQUOTE.AWORKORDERID " +

					"WHERE (AWORKORDERQUOTE.AID=@ID)"

					, ID);
				if (!dr.Read())
				{
					return new SearchResult();
				}
				else
				{

					//------------------------------------------------------------------------
					//RIGHTS check
					if(!AyaBizUtils.InYourRegion(dr.GetGuid("ACLIENTREGION")))
					{
						return new SearchResult();
					}

					result.Description = LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderQuote") + " " + dr.GetInt32("AQUOTENUMBER").ToString() + " " + dr.GetString("ACLIENTNAME");
					text.Append(dr.GetString("aIntroduction"));
					result.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
					result.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
					result.Creator = dr.GetGuid("aCreator");
					result.Modifier = dr.GetGuid("aModifier");
				}
			}
			finally
			{
				if (dr != null)
				{
					dr.Close();
				}
			}

			ExtractAndRank extr = new ExtractAndRank();
			extr.Process(text.ToString().Trim(), searchTerms);
			result.Extract = extr.Extract;
			result.Rank = extr.Ranking;
			result.AncestorRootObjectID = ID;
			result.AncestorRootObjectType = RootObjectTypes.WorkorderQuote;
			return result;
        }

        /// <summary>
		/// Create a new child object.
		/// </summary>
		/// <returns>A reference to the created WorkorderQuote child object.</returns>
        internal static WorkorderQuote NewItem(Workorder obj)
        {
			WorkorderQuote newItem = new WorkorderQuote();
        	newItem.mWorkorderID = obj.ID;
        	return newItem;
        }

        /// <summary>
		/// Factory method. Creates a WorkorderQuote object and initializes it using data from the datareader.
		/// </summary>
        internal static WorkorderQuote GetItem(SafeDataReader dr)
        {
            WorkorderQuote newItem = new WorkorderQuote();
            newItem.Fetch(dr);
            return newItem;
        }
        /// <summary>
        /// Use this to RESET the next identity, each time a new entry is created the value is checked against this one and inserted if greater
        /// than the database identity, if less it just uses the next db assigned one
        /// </summary>
        /// <param name="newID"></param>
        public static void SetVisibleIDNumber(int newID)
        {
            WorkorderQuote.VisibleIDNumber.SetVisibleIDNumber(newID);
        }
		#endregion

#region Data Access

        /// <summary>
		///    Private method provides all of the rules for how to set an object based on the contents
		///    of the data provided in the argument.
		/// </summary>
		/// <param name="dr">A safe data reader.</param>
		/// <remarks>
		///    This method sets all of the fields in the WorkorderQuote object with the data
		///    from the argument.
		/// </remarks>
        private void Fetch(SafeDataReader dr)
        {
						mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
			mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
			mCreator = dr.GetGuid("aCreator");
			mModifier = dr.GetGuid("aModifier");
			mID = dr.GetGuid("aID");
						mDateApproved = DBUtil.ToLocal(dr.GetSmartDate("aDateApproved"));
			mDateSubmitted = DBUtil.ToLocal(dr.GetSmartDate("aDateSubmitted"));
			mIntroduction = dr.GetString("aIntroduction");
			mPreparedByID = dr.GetGuid("aPreparedByID");
			mQuoteNumber = dr.GetInt32("aQuoteNumber");
			mQuoteRequestDate = DBUtil.ToLocal(dr.GetSmartDate("aQuoteRequestDate"));

			this.mQuoteStatusType  = (WorkorderQuoteStatusTypes)dr.GetInt16("aQuoteStatusType");
			mValidUntilDate = DBUtil.ToLocal(dr.GetSmartDate("aValidUntilDate"));
			
						mWorkorderID = dr.GetGuid("aWorkorderID");
			bReadOnly = AyaBizUtils.Right("Object.WorkorderQuote") < 3;

			MarkOld();
        }


        /// <summary>
        /// Update child object using its parent as context
        /// </summary>
        /// <param name="tr">Transaction</param>
        internal void Update(Workorder obj, IDbTransaction tr)
        {
            // if we're not dirty then don't update the database
            if (!this.IsDirty) return;

            //check timestamp
            if(!this.IsNew)
            {
            	DBUtil.CheckSafeToUpdateInsideTransaction(mModified.Date, mID, "aWorkorderQuote", tr);
            }

            // if it's a deleted object then remove it
            if (this.IsDeleted)
            {
                if (!this.IsNew)
                {
                    // Delete
                    DBCommandWrapper command = DBUtil.GetCommandFromSQL("DELETE FROM aWorkorderQuote WHERE aID=@ID;");
					command.AddInParameter("@ID", DbType.Guid, mID);

					DBUtil.DB.ExecuteNonQuery(command, tr);
                }

                // turn off all dirty flags
                this.MarkNew();
            }
            else
            {
                //record timestamp for sync
				DateTime stampUTC = DBUtil.CurrentWorkingDateTime;


                //What kind of write operation is this?
                DBCommandWrapper command = null;
                if (this.IsNew)
                {
                    //If the object is created offline in a loosely aggregated environment then it has an ID number from the authoritative server that must be reserved
                    //for it. If it doesn't have one (it's 0) then it's a typical operation and the native ordinal should be relied on as primary key
                    if (this.mQuoteNumber != 0)
                    {
                        //visible id is non-zero which indicates a mobile office created item
                        //It must get a quote ID # reserved for it to prevent key conflicts
                        DBUtil.AllowIdentityInsert();
                        command = DBUtil.GetCommandFromSQL("INSERT INTO aWorkorderQuote (aWorkorderID, aID, aQuoteNumber, aQuoteStatusType, aPreparedByID, aQuoteRequestDate, " +
                               " aIntroduction, aValidUntilDate, aDateSubmitted, aDateApproved, " +
                               " aCreated,aModified, aCreator, aModifier) VALUES " +
                               " (@WorkorderID,@ID,@QuoteNumber, @QuoteStatusType,@PreparedByID,@QuoteRequestDate, @Introduction,@ValidUntilDate,@DateSubmitted, @DateApproved, @Created, @Modified, @CurrentUserID, @CurrentUserID)");
                        command.AddInParameter("@QuoteNumber", DbType.Int32, mQuoteNumber);
                    }
                    else
                    {
                        //This is not an office mobile item
                        //a zero value in the visible Id # indicates a regular insert into the native identity

                        command = DBUtil.GetCommandFromSQL("INSERT INTO aWorkorderQuote (aWorkorderID, aID, aQuoteStatusType, aPreparedByID, aQuoteRequestDate, " +
                               " aIntroduction, aValidUntilDate, aDateSubmitted, aDateApproved, " +
                               " aCreated,aModified, aCreator,aModifier) VALUES " +
                               " (@WorkorderID,@ID,@QuoteStatusType,@PreparedByID, @QuoteRequestDate, @Introduction,@ValidUntilDate, @DateSubmitted,@DateApproved, @Created, @Modified, @CurrentUserID,@CurrentUserID)");
                    }
                }
                else
                {
                    //is update
                    command = DBUtil.GetCommandFromSQL("UPDATE aWorkorderQuote SET aWorkorderID=@WorkorderID, aID=@ID, aQuoteStatusType=@QuoteStatusType, aPreparedByID=@PreparedByID, aQuoteRequestDate=@QuoteRequestDate, " +
                           " aIntroduction=@Introduction, aValidUntilDate=@ValidUntilDate, aDateSubmitted=@DateSubmitted, aDateApproved=@DateApproved, " +
                           " aModifier=@CurrentUserID, aModified=@Modified " +

                           " WHERE aID=@ID");

                }

                //Add params and execute
				command.AddInParameter("@ID", DbType.Guid, mID);
				command.AddInParameter("@DateApproved", DbType.DateTime, DBUtil.ToUTC(mDateApproved).DBValue);
				command.AddInParameter("@DateSubmitted", DbType.DateTime, DBUtil.ToUTC(mDateSubmitted).DBValue);
				command.AddInParameter("@Introduction", DbType.String, mIntroduction);
				command.AddInParameter("@PreparedByID", DbType.Guid, mPreparedByID);
				command.AddInParameter("@QuoteRequestDate", DbType.DateTime, DBUtil.ToUTC(mQuoteRequestDate).DBValue);
				command.AddInParameter("@QuoteStatusType", DbType.Int16, (int)mQuoteStatusType);
				command.AddInParameter("@ValidUntilDate", DbType.DateTime, DBUtil.ToUTC(mValidUntilDate).DBValue);
				command.AddInParameter("@WorkorderID", DbType.Guid, mWorkorderID);
				command.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
				command.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
				command.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(stampUTC));
				
                DBUtil.DB.ExecuteNonQuery(command, tr);
                //Identify the new id and send it back to the object
                if (this.IsNew)
                {
                   mQuoteNumber = DBUtil.GetIdentity("aQuoteNumber", "aWorkorderQuote", mID, tr);
                }
                //Process any keywords for this table
                DBUtil.ProcessKeywords(tr, mID, RootObjectTypes.WorkorderQuote, this.IsNew,
                    AyaBizUtils.Break(false, mIntroduction));

                // turn off all dirty flags
                this.MarkOld();
                //upate timestamp
                mModified.Date = stampUTC;
            }
        }
		#endregion


        /// <summary>
        /// Static Class that allows the startup seed to be reset by the server interface, it is not persisted in the database but can be reset in the BLL
        /// by the onstartup method in the Global asax file which checks to see if this needs resetting from what's saved in IIR
        /// </summary>
        [Serializable()]
        [Browsable(false)]
        public class VisibleIDNumber
        {

            private int _newStartID = -1;

            /// <summary>
            /// Constructor
            /// </summary>
            public VisibleIDNumber(int newStartID)
            {
                _newStartID = newStartID;
            }

            /// <summary>
            /// Set the next visible id number
            /// </summary>
            public static void SetVisibleIDNumber(int newStartID)
            {
                VisibleIDNumber id = new VisibleIDNumber(newStartID);
                DataPortal.Update(id);
            }



            //DATA PORTAL
            /// <summary>
            /// Resets the quote number seed in the database
            /// </summary>
            public void DataPortal_Update()
            {
                //abort if lower then current
                object currentval = DBUtil.GetScalarFromSQLString("SELECT MAX(aQuoteNumber) FROM aWorkorderQuote"); //<-- get the CURRENT highest number which will indicate the next number assigned
                if(currentval == null || currentval == System.DBNull.Value)
                    currentval = 0;

                int CurrentVisibleIDNumber = (int)currentval;

                if (_newStartID < CurrentVisibleIDNumber)
                {
                    throw new System.ApplicationException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.AutoIncrement.NumberTooLow"), (CurrentVisibleIDNumber + 1).ToString()));
                }

                switch (DBUtil.DB.DBType)
                {
                    case DataBaseType.FireBird:
                        {
                            //NOTE: FOR FIREBIRD TO BE SAFE HERE WITH CONCURRENCY ISSUES THERE IS A LOCK TABLE (AIDGEN) ADDED BY THE INSTALLER
                            //THAT IS WRITTEN TO ON ANY OP THAT PULLS AN AID SO THAT THIS OP WILL END UP IN SERIES
                            string fbCommand = "SET Generator GEN_AQUOTENUMBER TO " + _newStartID.ToString();
                            DBUtil.DB.ExecuteNonQuery(CommandType.Text, fbCommand);
                            break;
                        }
                    case DataBaseType.MSSQL:
                        {
                            string msCommand = "DBCC CHECKIDENT (aWorkorderQuote, RESEED, " + _newStartID.ToString() + ")";
                            DBUtil.DB.ExecuteNonQuery(CommandType.Text, msCommand);
                            break;
                        }
                    default:
                        {
                            throw new System.ApplicationException("UNKNOWN DB TYPE IN START SEED UPDATE");
                        }
                }
            }


        }//eoc
    }
}
