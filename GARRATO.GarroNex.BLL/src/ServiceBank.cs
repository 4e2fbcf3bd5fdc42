/*
 * Records service bank (retainer) ledger entries. Each entry adds signed incidents, currency and
 * hours to the object it applies to, and stores the running balances beside those amounts. New
 * entries come from NewItem, have their fields set, and are inserted once by DataPortal_Update.
 * That method reads the latest balances for the same applies-to ID inside a transaction, adds this
 * entry's amounts, and raises balance-zero notifications when a balance crosses from positive to
 * zero or below. Fetched entries are locked against changes; ReverseItem cancels one by inserting
 * a negated copy, and GetSearchResult and GetNotificationMessage build search hits and
 * notification text from stored entries.
 */
using System;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Security;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using GARRATO.Profile;

namespace GARRATO.GarroNex.BLL
{
	///<summary>
	///A single Service Bank
	///</summary>
	[Serializable()]
	public class ServiceBank : BusinessBase
	{
		#region Business Properties and Methods
        /// <summary>
        /// Set to true once an entry is fetched so that every setter calls ThrowSetError. New
        /// entries keep it false and can be filled in before their single save.
        /// </summary>
        private bool bReadOnly = false;
        /// <summary>
        /// A caller such as ReverseItem sets this so the insert joins an outer transaction. When it
        /// is null, DataPortal_Update opens, commits and rolls back a transaction of its own.
        /// </summary>
        internal IDbTransaction transaction;

		private Guid mID;
        private SmartDate mCreated;
        private Guid mCreator;
        //
        private Guid mSourceRootObjectID;
        private RootObjectTypes mSourceRootObjectType;
        private Guid mAppliesToRootObjectID;
        private RootObjectTypes mAppliesToRootObjectType;
        private SmartDate mEffectiveDate;
        private string mDescription = "";
        private decimal mIncidents;
        /// <summary>
        /// The balance fields are filled only by DataPortal_Fetch. A new entry keeps them at zero,
        /// because DataPortal_Update writes its computed balances straight into the insert and does
        /// not copy them back here.
        /// </summary>
        private decimal mIncidentsBalance;
        private decimal mCurrency;
        private decimal mCurrencyBalance;
        private decimal mHours;
        private decimal mHoursBalance;

        ///<summary>
        ///The ServiceBank ID
        ///</summary>
        public Guid ID
        {
            get
            {
                return mID;
            }
        }
        ///<summary>
        ///Date created
        ///</summary>
        public string Created
        {
            get
            {
                return mCreated.ToString();
            }
        }
        ///<summary>
        ///User who created
        ///</summary>
        public Guid Creator
        {
            get
            {
                return mCreator;
            }
        }
        ///<summary>
        ///Root Object ID of source (e.g. ID of workorder)
        ///</summary>
        public Guid SourceRootObjectID
        {
            get
            {
                return mSourceRootObjectID;
            }
            set
            {
                // Every setter follows the same pattern: refuse changes on a fetched entry, then
                // mark the entry dirty only when the value really differs, so assigning the same
                // value leaves IsDirty unchanged.
                if (bReadOnly) { ThrowSetError(); }
                if (mSourceRootObjectID != value)
                {
                    mSourceRootObjectID = value;
                    MarkDirty();
                }
            }
        }
        ///<summary>
        ///Root Object Type of source (e.g. workorder)
        ///</summary>
        public RootObjectTypes SourceRootObjectType
        {
            get
            {
                return mSourceRootObjectType;
            }
            set
            {
                if (bReadOnly) { ThrowSetError(); }
                if (mSourceRootObjectType != value)
                {
                    mSourceRootObjectType = value;
                    MarkDirty();
                }
            }
        }
        ///<summary>
        ///Root Object ID of object to whom the retainer applies (client, unit, head office)
        ///</summary>
        public Guid AppliesToRootObjectID
        {
            get
            {
                return mAppliesToRootObjectID;
            }
            set
            {
                if (bReadOnly) { ThrowSetError(); }
                if (mAppliesToRootObjectID != value)
                {
                    mAppliesToRootObjectID = value;
                    MarkDirty();
                }
            }
        }
        ///<summary>
        ///Root Object Type of client/unit/head office to which the retainer applies
        ///</summary>
        public RootObjectTypes AppliesToRootObjectType
        {
            get
            {
                return mAppliesToRootObjectType;
            }
            set
            {
                if (bReadOnly) { ThrowSetError(); }
                if (mAppliesToRootObjectType != value)
                {
                    mAppliesToRootObjectType = value;
                    MarkDirty();
                }
            }
        }

        ///<summary>
        ///Date the retainer was in effect
        ///</summary>
        public object EffectiveDate
        {
            get
            {
                // The date is exposed as the SmartDate's database value in an object rather than
                // as a date. This lets callers pass empty dates, and ReverseItem copies the date
                // from one entry to another this way.
                return mEffectiveDate.DBValue;
            }
            set
            {
                if (bReadOnly) { ThrowSetError(); }
                // SmartDateEquals compares the raw object with the SmartDate, so setting an
                // equivalent date does not mark the entry dirty.
                if (!AyaBizUtils.SmartDateEquals(mEffectiveDate, value))
                {
                    mEffectiveDate.DBValue = value;
                    MarkDirty();
                }
            }
        }
        ///<summary>
        ///Free form description
        ///</summary>
        public string Description
        {
            get
            {
                return mDescription;
            }
            set
            {
                if (bReadOnly) { ThrowSetError(); }
                if (mDescription != value)
                {
                    mDescription = value;
                    // The length rule is re-evaluated only when the text changes. An overlong
                    // value is still stored and marked dirty, and the broken rule is what flags
                    // it. For example, a 300-character description sets the rule, and changing it
                    // to 200 characters clears it.
                    BrokenRules.Assert("DescriptionLength", "Error.Object.FieldLengthExceeded255,ServiceBank.Label.Description", "Description", value.Length > 255);
                    MarkDirty();
                }
            }
        }
        /// <summary>
        /// Gets or sets incidents whether +ve or -ve.
        /// </summary>
        public decimal Incidents
        {
            get
            {
                return mIncidents;
            }
            set
            {
                if (bReadOnly) { ThrowSetError(); }
                if (mIncidents != value)
                {
                    // Positive amounts add to the applies-to object's balance and negative amounts
                    // draw it down. DataPortal_Update adds this value to the previous incidents
                    // balance; currency and hours work the same way.
                    mIncidents = value;
                    MarkDirty();
                }
            }
        }
        /// <summary>
        /// Gets balance for incidents.
        /// </summary>
        public decimal IncidentsBalance
        {
            get
            {
                return mIncidentsBalance;
            }
        }
        /// <summary>
        /// Gets or sets Currency whether +ve or -ve.
        /// </summary>
        public decimal Currency
        {
            get
            {
                return mCurrency;
            }
            set
            {
                if (bReadOnly) { ThrowSetError(); }
                if (mCurrency != value)
                {
                    mCurrency = value;
                    MarkDirty();
                }
            }
        }
        /// <summary>
        /// Gets balance for Currency.
        /// </summary>
        public decimal CurrencyBalance
        {
            get
            {
                return mCurrencyBalance;
            }
        }
        /// <summary>
        /// Gets or sets Hours whether +ve or -ve.
        /// </summary>
        public decimal Hours
        {
            get
            {
                return mHours;
            }
            set
            {
                if (bReadOnly) { ThrowSetError(); }
                if (mHours != value)
                {
                    mHours = value;
                    MarkDirty();
                }
            }
        }
        /// <summary>
        /// Gets balance for Hours.
        /// </summary>
        public decimal HoursBalance
        {
            get
            {
                return mHoursBalance;
            }
        }

        #endregion

        #region Factory Methods
        private void ThrowSetError()
        {
            // This is raised for any property write on a fetched entry. The localized format text
            // receives the localized object name as its argument.
            throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.ServiceBank")));
        }

        /// <summary>
        /// The constructor is private so that entries come only from NewItem, with its rights
        /// check, or from DataPortal.Fetch. A new entry gets a fresh ID, and its effective and
        /// created dates default to the current working date. Created is set again at save time,
        /// and the creator written to the database is the current user rather than mCreator.
        /// </summary>
        private ServiceBank()
        {
            /* require use of factory methods */
            bReadOnly = false;
            mID = Guid.NewGuid();
            mEffectiveDate = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mCreator = Guid.Empty;
            mIncidents = 0;
            mIncidentsBalance = 0;
            mCurrency = 0;
            mCurrencyBalance = 0;
            mHours = 0;
            mHoursBalance = 0;
            mSourceRootObjectID = Guid.Empty;
            // The source type defaults to ServiceBank with an empty source ID. An entry is
            // therefore tied to no other source object unless the caller sets both values.
            mSourceRootObjectType = RootObjectTypes.ServiceBank;
        }
        ///<summary>
        ///For the base object testing
        ///</summary>
        public override string ToString()
        {
            return "ServiceBank" + mID.ToString();
        }
        ///<summary>
        ///Checks object equivalency
        ///</summary>
        public override bool Equals(Object obj)
        {
            // Equality depends on the ID alone and needs the exact same runtime type. GetHashCode
            // hashes the same ID with a prefix, so equal entries hash alike.
            if (obj == null || GetType() != obj.GetType()) return false;
            ServiceBank p = (ServiceBank)obj;
            return mID == p.mID;
        }
        ///<summary>
        ///This override overrides the GetHashCode method to build a proper hash table based off our ID object
        ///</summary>
        public override int GetHashCode()
        {
            return ("ServiceBank" + mID.ToString()).GetHashCode();
        }
        ///<summary>
        ///Gets wrapped search fields in object
        ///</summary>
        public static SearchResult GetSearchResult(Guid ID, string[] searchTerms)
        {
            // Each rejection path returns a fresh empty SearchResult. That happens when no row
            // exists for the ID, when the ancestor object lies outside the user's region, or when
            // the rights level on the ancestor's object type is below 2.
            SearchResult result = new SearchResult();
            //SEARCH SPECIFIC PER OBJECT
            StringBuilder sb = new StringBuilder();
            //ID FIELD FOR IDENTIDY HELPER TO FETCH NAMES
            using (SafeDataReader reader = DBUtil.GetReaderFromSQLString(@"SELECT aCreated, aCreator, aDescription, aSourceRootObjectID, 
                                                                            aSourceRootObjectType, AAPPLIESTOROOTOBJECTID, 
                                                                            AAPPLIESTOROOTOBJECTTYPE
                                                                            FROM aServiceBank WHERE (aID = @ID)", ID))
            {
                //take care of scalar fields for object
                if (!reader.Read())
                    return new SearchResult();
                //OBJECT NAME-- SPECIFIC
                result.Description = LocalizedTextTable.GetLocalizedTextDirect("O.ServiceBank");
                // Only the description is fed to ExtractAndRank, so search terms match nothing
                // else in an entry.
                sb.Append(reader.GetString("aDescription"));
                //PARENT OBJECT INFO 
                result.AncestorRootObjectID = reader.GetGuid("aSourceRootObjectID");
                // The ancestor is the source object when one is recorded, and otherwise the object
                // the entry applies to. For example, an entry with an empty source ID and
                // applies-to type Client is reported under that client, and region and rights are
                // checked against that client.
                if (result.AncestorRootObjectID == Guid.Empty)
                {
                    result.AncestorRootObjectID = reader.GetGuid("AAPPLIESTOROOTOBJECTID");
                    result.AncestorRootObjectType = (RootObjectTypes)reader.GetInt16("AAPPLIESTOROOTOBJECTTYPE");
                }
                else
                {
                    result.AncestorRootObjectType = (RootObjectTypes)reader.GetInt16("aSourceRootObjectType");
                }

                //UPDATE INFO
                result.Created = DBUtil.ToLocal(reader.GetSmartDate("aCreated"));
                // Modified and Modifier are taken from the creation columns. DataPortal_Update
                // never rewrites an existing row, so these values match the creation values.
                result.Modified = DBUtil.ToLocal(reader.GetSmartDate("aCreated"));
                result.Creator = reader.GetGuid("aCreator");
                result.Modifier = reader.GetGuid("aCreator");
            }
            // security
            //IF not in your region no rights
            if (!AyaBizUtils.InYourRegion(ObjectRegionIDFetcher.ObjectRegion(new TypeAndID(result.AncestorRootObjectType, result.AncestorRootObjectID))))
                return new SearchResult();
            //IF no rights return nothing
            if (AyaBizUtils.Right("Object." + result.AncestorRootObjectType.ToString()) < 2)
                return new SearchResult();
            //END SECURITY

            //GET EXTRACT AND RANK
            ExtractAndRank far = new ExtractAndRank();
            // The trimmed description, ranked against the search terms, produces the extract and
            // the ranking.
            far.Process(sb.ToString().Trim(), searchTerms);
            //POPULATE RESULT REMAINING FIELDS
            result.Extract = far.Extract;
            result.Rank = far.Ranking;

            return result;
        }//eof GetSearchResult
        ///<summary>
        ///Creates new item after checking security
        ///</summary>
        public static ServiceBank NewItem()
        {
            //security
            if (AyaBizUtils.Right("Object.ServiceBank") <= 2)
                throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.ServiceBank")));

            // Creating needs a rights level above 2 for ServiceBank objects, while GetItem needs
            // only a level above 1. Some users can therefore read entries they cannot create.
            return new ServiceBank();
        }
        ///<summary>
        ///Gets a item if user has rights after checking security
        ///</summary>
        ///<param name="_ID">The record's ID</param>
        public static ServiceBank GetItem(Guid _ID)
        {
            //security
            if (AyaBizUtils.Right("Object.ServiceBank") <= 1)
                throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.ServiceBank")));

            // DataPortal.Fetch ends in DataPortal_Fetch, which reports a missing row and returns
            // the entry locked against changes.
            return (ServiceBank)DataPortal.Fetch(new Criteria(_ID));
        }

        /// <summary>
        /// Cancels a posted entry by inserting a new one with the same applies-to and source
        /// objects, the same effective date and negated amounts; an empty ID does nothing. Because
        /// DataPortal_Update adds amounts to the latest balance, posting currency 200, hours 3 and
        /// incidents 1 and then reversing that entry leaves the balances where they were before it.
        /// </summary>
        internal static void ReverseItem(Guid _ID, IDbTransaction _transaction)
        {
            if (_ID == Guid.Empty) { return; }
            // Both GetItem and NewItem check rights. The caller therefore needs read and create
            // rights on ServiceBank objects, or a SecurityException escapes.
            ServiceBank RetainerLedger = GetItem(_ID);
            ServiceBank Reversal = ServiceBank.NewItem();
            Reversal.transaction = _transaction;
            Reversal.AppliesToRootObjectID = RetainerLedger.AppliesToRootObjectID;
            Reversal.AppliesToRootObjectType = RetainerLedger.AppliesToRootObjectType;
            Reversal.Currency = -RetainerLedger.Currency;
            Reversal.Incidents = -RetainerLedger.Incidents;
            Reversal.Hours = -RetainerLedger.Hours;
            // For example, the description "Monthly" becomes "(-Monthly)".
            Reversal.Description = "(-" + RetainerLedger.Description + ")";
            Reversal.EffectiveDate = RetainerLedger.EffectiveDate;
            Reversal.SourceRootObjectID = RetainerLedger.SourceRootObjectID;
            Reversal.SourceRootObjectType = RetainerLedger.SourceRootObjectType;
            // Save runs DataPortal_Update with the caller's transaction. That method then neither
            // commits nor rolls back, so the reversal succeeds or fails together with the caller's
            // work.
            Reversal.Save();
        }

        /// <summary>
        /// Builds the text for a balance-zero notification: a localized line chosen by the event
        /// type, followed by a name for the object the entry applies to.
        /// </summary>
        internal static NotifyMessage GetNotificationMessage(NotifyMessageRequestData d)
        {

            ServiceBank o = GetItem(d.RootObjectID);
            string notifyMessagePortion = "";
            switch (d.EventType)
            {
                case (short)ServiceBankEvent.CurrencyBalanceZero:
                    notifyMessagePortion = LocalizedTextTable.GetLocalizedTextDirect("ServiceBank.Label.Event.CurrencyBalanceZero", d.Language);
                    break;
                case (short)ServiceBankEvent.HoursBalanceZero:
                    notifyMessagePortion = LocalizedTextTable.GetLocalizedTextDirect("ServiceBank.Label.Event.HoursBalanceZero", d.Language);
                    break;
                case (short)ServiceBankEvent.IncidentsBalanceZero:
                    notifyMessagePortion = LocalizedTextTable.GetLocalizedTextDirect("ServiceBank.Label.Event.IncidentsBalanceZero", d.Language);
                    break;
                // Any other event type leaves the message portion empty, so the message carries
                // only the object name.
                default:
                    break;
            }

            //For service bank 
            String rootObjectName = EnumDescConverter.GetEnumDescription(o.AppliesToRootObjectType);
            //Get name to identify valid root objects as client or head office or unit with client.
            switch (o.AppliesToRootObjectType)
            {
                // For a unit, the name gets the unit's name plus its owning client. Client and
                // head office entries get the record name, and any other type gets only the enum
                // description.
                case RootObjectTypes.Unit:
                    rootObjectName += " " + UnitNameFetcher.GetUnitNameFromUnitID(o.AppliesToRootObjectID) + ", " + LocalizedTextTable.GetLocalizedTextDirect("O.Client") + ": " + Unit.GetOwnerNameForUnit(o.AppliesToRootObjectID);
                    break;
                case RootObjectTypes.Client:
                    rootObjectName += " " + NameFetcher.GetItem("aClient", "aName", o.AppliesToRootObjectID).RecordName;
                    break;
                case RootObjectTypes.HeadOffice:
                    rootObjectName += " " + NameFetcher.GetItem("aHeadOffice", "aName", o.AppliesToRootObjectID).RecordName;
                    break;
                default:
                    break;
            }
            String briefContent = notifyMessagePortion;
            String longSubject = notifyMessagePortion;
            String longContent = notifyMessagePortion;
            NotifyMessage nm = null;
            // Brief messages have no subject and join the parts with a dash. Other formats get an
            // identical subject and body, joined with a colon.
            if (d.Format == NotifyDeliveryMessageFormats.Brief)
            {
                briefContent = briefContent + "-" + rootObjectName;
                // A MaxCharacters of zero or less means no limit. For example, with a limit of 20
                // and a 35-character text, only the first 20 characters are sent.
                if (d.MaxCharacters > 0 && briefContent.Length > d.MaxCharacters)
                {
                    nm = new NotifyMessage("", briefContent.Substring(0, d.MaxCharacters));
                }
                else
                {
                    nm = new NotifyMessage("", briefContent);
                }
            }
            else
            {
                longSubject = longSubject + ": " + rootObjectName;
                longContent = longContent + ": " + rootObjectName;
                nm = new NotifyMessage(longSubject, longContent);
            }
            return nm;
        }

        #endregion
        #region Data Access

        /// <summary>
        /// Carries the ID through DataPortal.Fetch; it is serializable so it can cross the data
        /// portal.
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
        ///<summary>
        ///Fetch for existing object
        ///</summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            bReadOnly = false;
            Criteria criteria = (Criteria)Criteria;
            using (SafeDataReader reader = DBUtil.GetReaderFromSQLString(@"SELECT * FROM aServiceBank WHERE aID=@ID;", criteria.ID))
            {
                // A missing row is reported through ThrowFetchError together with the requested
                // ID.
                if (!reader.Read())
                    DBUtil.ThrowFetchError("ServiceBank ID: " + criteria.ID.ToString());
                mID = reader.GetGuid("aID");
                // Dates are stored in UTC and converted to local time here; DataPortal_Update
                // converts them back with ToUTC.
                mCreated = DBUtil.ToLocal(reader.GetSmartDate("aCreated"));
                mCreator = reader.GetGuid("aCreator");
                //
                mSourceRootObjectID = reader.GetGuid("aSourceRootObjectID");
                mSourceRootObjectType = (RootObjectTypes)reader.GetInt16("aSourceRootObjectType");
                mAppliesToRootObjectID = reader.GetGuid("AAPPLIESTOROOTOBJECTID");
                mAppliesToRootObjectType = (RootObjectTypes)reader.GetInt16("AAPPLIESTOROOTOBJECTTYPE");
                mEffectiveDate = DBUtil.ToLocal(reader.GetSmartDate("aEffectiveDate"));
                mDescription = reader.GetString("aDescription");
                mIncidents = reader.GetDecimal("aIncidents");
                mIncidentsBalance = reader.GetDecimal("aIncidentsBalance");
                mCurrency = reader.GetDecimal("aCurrency");
                mCurrencyBalance = reader.GetDecimal("aCurrencyBalance");
                mHours = reader.GetDecimal("aHours");
                mHoursBalance = reader.GetDecimal("aHoursBalance");
            }
            // MarkOld makes the entry non-new, and DataPortal_Update refuses to save a non-new
            // entry. bReadOnly then blocks every setter, so a fetched entry cannot change.
            MarkOld();
            bReadOnly = true;
        }

        /// <summary>
        /// Saving only inserts. A fetched entry fails the IsNew test and a deleted one is refused;
        /// corrections go through ReverseItem instead. Balances are computed here inside one
        /// transaction, which is serializable when this method opens it itself. The read of the
        /// latest balance and the insert of the new balance therefore happen together.
        /// </summary>
        protected override void DataPortal_Update()
        {
            //because we wire it off of CSLA we need to preserve the property
            //stuff because we want to retain system fields
            if (!IsNew)
                throw new ApplicationException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Object.NotChangeable"), LocalizedTextTable.GetLocalizedTextDirect("O.ServiceBank")));

            if (IsDeleted)
                throw new ApplicationException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Object.NotDeleteable"), LocalizedTextTable.GetLocalizedTextDirect("O.ServiceBank")));

            //not deletable here, uses reverse

            using (IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                bool bOwnedTransaction = false;
                // A caller's transaction is used as given and left uncommitted. Only a transaction
                // started here is committed or rolled back by this method.
                if (transaction == null)
                {
                    transaction = cn.BeginTransaction(IsolationLevel.Serializable);
                    bOwnedTransaction = true;
                }
                SafeDataReader reader = null;
                try
                {
                    //Calculate balance left and apply balances to all service banks from Balance record.
                    decimal prevIncidentBalance = 0;
                    decimal prevCurrencyBalance = 0;
                    decimal prevHourBalance = 0;
                    decimal newIncidentBalance = 0;
                    decimal newCurrencyBalance = 0;
                    decimal newHourBalance = 0;
                    // Created is reset to the save time because the latest balance is found by
                    // ordering on aCreated. The newest entry must carry the newest time to become
                    // the next starting point.
                    mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);

                    //Find out most recent incidents balance
                    DBCommandWrapper command = DBUtil.DB.GetSqlStringCommandWrapper(@"SELECT TOP 1 
                                                                        aIncidentsBalance, 
                                                                        aCurrencyBalance, 
                                                                        aHoursBalance 
                                                                        FROM aServiceBank 
                                                                        WHERE (AAPPLIESTOROOTOBJECTID = @ID)
                                                                        ORDER BY aCreated DESC");
                    // The latest row is chosen by aCreated for the same applies-to ID. If no row
                    // exists, all previous balances stay zero, so the first entry's balances equal
                    // its own amounts.
                    command.AddInParameter("@ID", DbType.Guid, AppliesToRootObjectID);
                    reader = new SafeDataReader(DBUtil.DB.ExecuteReader(command, transaction));
                    if (reader.Read())
                    {
                        prevIncidentBalance = reader.GetDecimal("aIncidentsBalance");
                        prevCurrencyBalance = reader.GetDecimal("aCurrencyBalance");
                        prevHourBalance = reader.GetDecimal("aHoursBalance");
                    }
                    // The reader is closed before the insert runs on the same transaction.
                    reader.Close();

                    // For example, a previous currency balance of 100 and an entry of -40 store 60
                    // as aCurrencyBalance. The row keeps both the amount and the resulting
                    // balance.
                    newIncidentBalance = prevIncidentBalance + mIncidents;
                    newCurrencyBalance = prevCurrencyBalance + mCurrency;
                    newHourBalance = prevHourBalance + mHours;

                    //begin the save
                    DBCommandWrapper command2 = DBUtil.GetCommandFromSQL(@"INSERT INTO aServiceBank (aID,
                                                                            aDescription, aSourceRootObjectID, aSourceRootObjectType,
                                                                            aEffectiveDate, aIncidents, aIncidentsBalance, aCurrency,
                                                                            aCurrencyBalance, aHours, aHoursBalance, 
                                                                            AAPPLIESTOROOTOBJECTID, AAPPLIESTOROOTOBJECTTYPE, 
                                                                            aCreated,aCreator) 
                                                                            VALUES (@ID,@Description, @SourceRootObjectID, @SourceRootObjectType,
                                                                            @EffectiveDate, @Incidents,@NewIncidentsBalance,
                                                                            @Currency, @NewCurrencyBalance, @Hours,@NewHoursBalance,
                                                                            @AppliesToRootObjectID,@AppliesToRootObjectType,
                                                                            @Created, @CurrentUserID)");
                    command2.AddInParameter("@ID", DbType.Guid, mID);
                    command2.AddInParameter("@SourceRootObjectID", DbType.Guid, mSourceRootObjectID);
                    command2.AddInParameter("@SourceRootObjectType", DbType.Int16, (short)mSourceRootObjectType);
                    command2.AddInParameter("@AppliesToRootObjectID", DbType.Guid, mAppliesToRootObjectID);
                    command2.AddInParameter("@AppliesToRootObjectType", DbType.Int16, (short)mAppliesToRootObjectType);
                    command2.AddInParameter("@EffectiveDate", DbType.DateTime, DBUtil.ToUTC(mEffectiveDate).DBValue);
                    command2.AddInParameter("@Description", DbType.String, mDescription);
                    command2.AddInParameter("@Incidents", DbType.Decimal, mIncidents);
                    command2.AddInParameter("@Currency", DbType.Decimal, mCurrency);
                    command2.AddInParameter("@Hours", DbType.Decimal, mHours);
                    command2.AddInParameter("@NewIncidentsBalance", DbType.Decimal, newIncidentBalance);
                    command2.AddInParameter("@NewCurrencyBalance", DbType.Decimal, newCurrencyBalance);
                    command2.AddInParameter("@NewHoursBalance", DbType.Decimal, newHourBalance);
                    command2.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
                    command2.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
                    DBUtil.DB.ExecuteNonQuery(command2, transaction);

                    //For searching
                    DBUtil.ProcessKeywords(transaction, mID, RootObjectTypes.ServiceBank, IsNew, AyaBizUtils.Break(false, mDescription));

                    // MarkOld comes after keyword processing because that call receives IsNew,
                    // which must still be true at that point.
                    MarkOld();
                    if (bOwnedTransaction)
                        transaction.Commit();

                    #region Notify
                    //Create "balance zero" notify.
                    if (AyaBizUtils.GlobalSettings.UseNotification)
                    {
                        // A notification is raised only when a balance goes from above zero to
                        // zero or below. For example, 30 hours remaining and an entry of -30 gives
                        // 0, which fires; a further -5 starts from 0 and fires nothing more. The
                        // events carry this entry's ID so that GetNotificationMessage can load the
                        // entry.
                        if (prevIncidentBalance > 0 && newIncidentBalance <= 0)
                        {
                            NotifyEvent.AddOrUpdateEvent(RootObjectTypes.ServiceBank, mID, (short)ServiceBankEvent.IncidentsBalanceZero, Guid.Empty, new SmartDate(), Guid.Empty);
                        }
                        if (prevCurrencyBalance > 0 && newCurrencyBalance <= 0)
                        {
                            NotifyEvent.AddOrUpdateEvent(RootObjectTypes.ServiceBank, mID, (short)ServiceBankEvent.CurrencyBalanceZero, Guid.Empty, new SmartDate(), Guid.Empty);
                        }
                        if (prevHourBalance > 0 && newHourBalance <= 0)
                        {
                            NotifyEvent.AddOrUpdateEvent(RootObjectTypes.ServiceBank, mID, (short)ServiceBankEvent.HoursBalanceZero, Guid.Empty, new SmartDate(), Guid.Empty);
                        }
                    }
                    #endregion

                    return;
                }
                catch
                {
                    // Only a transaction opened here is rolled back; a caller's transaction is
                    // left to the caller. The exception is rethrown either way.
                    if (bOwnedTransaction)
                        transaction.Rollback();
                    throw;
                }
                finally
                {
                    // The connection is closed on every path, including after an owned transaction
                    // commits.
                    if (reader != null) reader.Close();
                    cn.Close();
                }
            }//cn
        }

        #endregion

    }
}
