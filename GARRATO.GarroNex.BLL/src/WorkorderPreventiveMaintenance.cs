/*
 * Holds the preventive-maintenance schedule attached to one work order: next service date,
 * generate span, threshold span with their units, stop date, weekday and active flag. Schedule
 * setters refuse changes on a read-only object by throwing a SecurityException, record broken
 * rules for invalid spans and empty dates, recompute the derived generate date when its inputs
 * change, and mark the object dirty. Instances come only from NewItem, which ties a fresh object
 * to a work order, or GetItem, which loads a row through Fetch and decides read-only from the
 * user's right level. The parent work order calls Update inside its transaction to delete, insert
 * or update the row. GetSearchResult separately builds a search entry after rights and region
 * checks.
 */
using System;
using System.Data;
using System.Security;
using System.Text;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using GARRATO.Profile;


namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class WorkorderPreventiveMaintenance : BusinessBase
    {
        #region Business Properties
        /// <summary>
        /// Set by Fetch when the user's right level is below 3; the schedule setters throw through
        /// ThrowSetError while it is true.
        /// </summary>
        private bool bReadOnly;

        private SmartDate mCreated;
        private Guid mCreator;

        private SmartDate mModified;
        private Guid mModifier;

        private Guid mID;
        private int mPreventiveMaintenanceNumber;
        private Guid mWorkorderStatusID;
        private Guid mWorkorderID;

        private AyaDayOfWeek mDayOfTheWeek;
        private SmartDate mStopGeneratingDate;
        private bool mActive;
        private int mGenerateSpan;
        private int mThresholdSpan;
        private SmartDate mNextServiceDate;
        private AyaUnitsOfTime mGenerateSpanUnit;
        private AyaUnitsOfTime mThresholdSpanUnit;
        /// <summary>
        /// Derived value kept in step by SetGenerateDate: the next service date moved back by the
        /// threshold span. It has no public property and is written to aGenerateDate on save.
        /// </summary>
        private SmartDate mGenerateDate;

        /// <summary>
        /// Defaults for a new schedule: next service one month after the current working date, a
        /// generate span of 1 month and a threshold of 7 days. SetGenerateDate runs last, so with
        /// working date D the generate date becomes D plus one month, minus 7 days as computed by
        /// Workorder.GetDateFromSpanAndUnit.
        /// </summary>
        private WorkorderPreventiveMaintenance()
        {
            // require use of factory method
            bReadOnly = false;
            MarkAsChild();
            mID = Guid.NewGuid();
            mPreventiveMaintenanceNumber = 0;
            mStopGeneratingDate = new SmartDate();
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;
            mDayOfTheWeek = AyaDayOfWeek.AnyDayOfWeek;
            mActive = true;
            mGenerateSpan = 1;
            mGenerateSpanUnit = AyaUnitsOfTime.Months;
            mNextServiceDate = new SmartDate(DBUtil.CurrentWorkingDateTime.AddMonths(1));
            mThresholdSpan = 7;
            mThresholdSpanUnit = AyaUnitsOfTime.Days;
            SetGenerateDate();
        }

        /// <summary>
        /// Returns the text form of the SmartDate, which Fetch has already converted to local time.
        /// </summary>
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

        /// <summary>
        /// Zero tells Update to let the database assign the number on insert; a nonzero value on a
        /// new object is inserted as is. Once the row exists, the UPDATE statement does not include
        /// this column, so later changes are not saved.
        /// </summary>
        public int PreventiveMaintenanceNumber
        {
            get
            {
                return mPreventiveMaintenanceNumber;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (value != mPreventiveMaintenanceNumber)
                {
                    mPreventiveMaintenanceNumber = value;
                    MarkDirty();
                }
            }
        }


        /// <summary>
        /// Unlike the schedule setters, this one does not check bReadOnly.
        /// </summary>
        public Guid WorkorderStatusID
        {
            get
            {
                return mWorkorderStatusID;
            }
            set
            {
                if (mWorkorderStatusID != value)
                {
                    mWorkorderStatusID = value;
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
        }

        public AyaDayOfWeek DayOfTheWeek
        {
            get
            {
                return mDayOfTheWeek;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mDayOfTheWeek != value)
                {
                    mDayOfTheWeek = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Internal DateTime view of the stop date; the public property below exposes DBValue
        /// instead, so an empty date can pass as a database null.
        /// </summary>
        internal DateTime dtStopGeneratingDate
        {
            get
            {
                return mStopGeneratingDate.Date;
            }
        }

        public object StopGeneratingDate
        {
            get
            {
                return mStopGeneratingDate.DBValue;
            }
            set
            {
                if(bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                // Comparing first means assigning the current value leaves the object clean.
                if (!AyaBizUtils.SmartDateEquals(mStopGeneratingDate, value))
                {
                    mStopGeneratingDate.DBValue = value;
                    MarkDirty();
                }
            }
        }

        public bool Active
        {
            get
            {
                return mActive;
            }
            set
            {
                // When AyaBizUtils.IsGenerator is true, the read-only check is skipped and the
                // flag can change even on a read-only object.
                if (!AyaBizUtils.IsGenerator && bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mActive != value)
                {
                    mActive = value;
                    MarkDirty();
                }

            }
        }

        public int GenerateSpan
        {
            get
            {
                return mGenerateSpan;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mGenerateSpan != value)
                {
                    mGenerateSpan = value;
                    // Adds the rule when the span is below 1 and clears it when a valid value
                    // arrives. SetGenerateDate is not called because the generate date does not
                    // depend on this span.
                    BrokenRules.Assert("GenerateSpanInvalid", "Error.Object.RequiredFieldEmpty,WorkorderPreventiveMaintenance.Label.GenerateSpan", "GenerateSpan", value<1);
                    MarkDirty();
                }
            }
        }

        public int ThresholdSpan
        {
            get
            {
                return mThresholdSpan;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mThresholdSpan != value)
                {
                    mThresholdSpan = value;
                    // Zero or a negative value breaks the rule. SetGenerateDate still runs: with 0
                    // the generate date equals the next service date, and with -3 the negated span
                    // is +3, giving a date after the next service date.
                    BrokenRules.Assert("ThresholdSpanInvalid", "Error.Object.RequiredFieldEmpty,WorkorderPreventiveMaintenance.Label.ThresholdSpan", "ThresholdSpan", value < 1);
                    SetGenerateDate();
                    MarkDirty();
                }
            }
        }

        public object NextServiceDate
        {
            get
            {
                return mNextServiceDate.DBValue;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (!AyaBizUtils.SmartDateEquals(mNextServiceDate, value))
                {
                    mNextServiceDate.DBValue = value;
                    // An empty date breaks the rule. SetGenerateDate then returns early, so the
                    // previous generate date stays in place.
                    BrokenRules.Assert("NextServiceDateInvalid", "Error.Object.RequiredFieldEmpty,WorkorderPreventiveMaintenance.Label.NextServiceDate", "NextServiceDate", mNextServiceDate.IsEmpty);
                    SetGenerateDate();

                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Internal path that sets the date directly. It skips the read-only check and the
        /// empty-date rule but still refreshes the generate date.
        /// </summary>
        internal DateTime dtNextServiceDate
        {
            get
            {
                return mNextServiceDate.Date;
            }
            set
            {
                if (mNextServiceDate.Date != value)
                {
                    mNextServiceDate.Date = value;
                    SetGenerateDate();
                    MarkDirty();
                }
            }
        }


        public AyaUnitsOfTime GenerateSpanUnit
        {
            get
            {
                return mGenerateSpanUnit;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mGenerateSpanUnit != value)
                {
                    mGenerateSpanUnit = value;
                    SetGenerateDate();
                    MarkDirty();
                }
            }
        }

        public AyaUnitsOfTime ThresholdSpanUnit
        {
            get
            {
                return mThresholdSpanUnit;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mThresholdSpanUnit != value)
                {
                    mThresholdSpanUnit = value;
                    SetGenerateDate();
                    MarkDirty();
                }
            }
        }


        /// <summary>
        /// Example: next service date N with a threshold of 2 Weeks gives GetDateFromSpanAndUnit(N,
        /// Weeks, -2). An empty next service date leaves mGenerateDate as it was. The object is
        /// marked dirty even when called from the constructor.
        /// </summary>
        internal void SetGenerateDate()
        {
            if (mNextServiceDate.IsEmpty)
                return;
            if (mThresholdSpan == 0)
            {
                mGenerateDate = mNextServiceDate;
                MarkDirty();
                return;
            }
            mGenerateDate = new SmartDate(Workorder.GetDateFromSpanAndUnit(mNextServiceDate.Date, mThresholdSpanUnit, -mThresholdSpan));
            MarkDirty();
        }

        private void ThrowSetError()
        {
            // Always throws, so the return statements after each call in the setters are never
            // reached. The message fills a localized template with the localized object name.
            throw new SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderPreventiveMaintenance")));
        }
        #endregion

        //a text string used in search results
        public override string ToString()
        {
            // Includes the ID so that each instance gives distinct text.
            return "WorkorderPreventiveMaintenance" + mID.ToString();
        }
        //compare for equals by id
        public override bool Equals(object obj)
        {
            if (obj == null)
                return false;
            // The runtime types must match exactly, so an instance of a subclass never equals a
            // base instance.
            if (GetType() != obj.GetType())
                return false;
            WorkorderPreventiveMaintenance topost = (WorkorderPreventiveMaintenance)obj;
            return mID == topost.mID;
        }

        public override int GetHashCode()
        {
            // Hashes the same ID-based text that identifies the object, so two objects equal by ID
            // get the same hash.
            return ("WorkorderPreventiveMaintenance" + mID.ToString()).GetHashCode();
        }

        public static SearchResult GetSearchResult(Guid ID, string[] searchTerms)
        {
            // Looks up the owning work order; a rights level below 2 on it returns an empty result
            // before any query runs.
            Guid wo = WorkorderIDFetcher.GetWorkorderByRelative(RootObjectTypes.WorkorderPreventiveMaintenance, ID);
            if ((int)Workorder.RightsToWorkorder(wo) < 2)
                return new SearchResult();

            SearchResult sr = new SearchResult();


            StringBuilder sb = new StringBuilder();

            SafeDataReader dr = null;

            try
            {
                // Because of the RIGHT OUTER JOIN, the maintenance row is returned even when no
                // work order or client matches, and the client columns then come back null.
                dr = DBUtil.GetReaderFromSQLString("SELECT AWORKORDERPREVENTIVEMAINTENANCE.AID,ACLIENT.AREGIONID AS ACLIENTREGION, ACLIENT.ANAME AS ACLIENTNAME, AWORKORDERPREVENTIVEMAINTENANCE.ACREATOR, AWORKORDERPREVENTIVEMAINTENANCE.AMODIFIER,  AWORKORDERPREVENTIVEMAINTENANCE.ACREATED, AWORKORDERPREVENTIVEMAINTENANCE.AMODIFIED, AWORKORDERPREVENTIVEMAINTENANCE.APREVENTIVEMAINTENANCENUMBER "
                + " FROM ACLIENT INNER JOIN "
                + " AWORKORDER ON ACLIENT.AID = AWORKORDER.ACLIENTID RIGHT OUTER JOIN "
                + " AWORKORDERPREVENTIVEMAINTENANCE ON AWORKORDER.AID = AWORKORDERPREVENTIVEMAINTENANCE.AWORKORDERID WHERE (AWORKORDERPREVENTIVEMAINTENANCE.AID=@ID)", ID);

                if (!dr.Read())
                    return new SearchResult();

                // Rows whose client region is outside the current user's regions are dropped with
                // an empty result.
                if (!AyaBizUtils.InYourRegion(dr.GetGuid("ACLIENTREGION")))
                    return new SearchResult();

                sr.Description = LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderPreventiveMaintenance") + " " +
                    dr.GetInt32("APREVENTIVEMAINTENANCENUMBER").ToString()
                    + " " + dr.GetString("ACLIENTNAME");

                // Stored dates are UTC; ToLocal mirrors the ToUTC conversion done in Update.
                sr.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                sr.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                sr.Creator = dr.GetGuid("aCreator");
                sr.Modifier = dr.GetGuid("aModifier");
            }
            finally
            {
                // Closes the reader on every path, including the early returns inside the try
                // block.
                if (dr != null)
                    dr.Close();
            }



            ExtractAndRank ear = new ExtractAndRank();

            ear.Process(sb.ToString().Trim(), searchTerms);
            sr.Extract = ear.Extract;
            sr.Rank = ear.Ranking;
            // The maintenance item's own ID serves as the ancestor, so a search hit opens through
            // this record type.
            sr.AncestorRootObjectID = ID;
            sr.AncestorRootObjectType = RootObjectTypes.WorkorderPreventiveMaintenance;
            return sr;
        }



        #region Factory Methods

        /// <summary>
        /// Only the work order link is set; every other value keeps the constructor defaults, and
        /// bReadOnly stays false whatever the user's rights.
        /// </summary>
        internal static WorkorderPreventiveMaintenance NewItem(Workorder obj)
        {
            WorkorderPreventiveMaintenance item = new WorkorderPreventiveMaintenance();

            item.mWorkorderID = obj.ID;
            return item;
        }

        /// <summary>
        /// The constructor runs first, creating a throwaway ID and generate date. Fetch then
        /// overwrites every field from the row, including the stored generate date.
        /// </summary>
        internal static WorkorderPreventiveMaintenance GetItem(SafeDataReader dr)
        {
            WorkorderPreventiveMaintenance item = new WorkorderPreventiveMaintenance();
            item.Fetch(dr);
            return item;
        }

        #endregion


        #region Data Access

        private void Fetch(SafeDataReader dr)
        {

            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mCreator = dr.GetGuid("aCreator");
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mModifier = dr.GetGuid("aModifier");

            mID = dr.GetGuid("aID");
            mWorkorderStatusID = dr.GetGuid("aWorkorderStatusID");
            mWorkorderID = dr.GetGuid("aWorkorderID");
            // Enum values are stored as 16-bit integers and cast back; Update writes them the same
            // way.
            mDayOfTheWeek = (AyaDayOfWeek)dr.GetInt16("aDayOfTheWeek");
            mStopGeneratingDate = DBUtil.ToLocal(dr.GetSmartDate("aStopGeneratingDate"));
            mNextServiceDate = DBUtil.ToLocal(dr.GetSmartDate("aNextServiceDate"));
            mGenerateDate = DBUtil.ToLocal(dr.GetSmartDate("aGenerateDate"));
            mActive = dr.GetBoolean("AACTIVE");

            mGenerateSpan = dr.GetInt32("aGenerateSpan");
            mPreventiveMaintenanceNumber = dr.GetInt32("aPreventiveMaintenanceNumber");
            mGenerateSpanUnit = (AyaUnitsOfTime)dr.GetInt16("aGenerateSpanUnit");
            mThresholdSpan = dr.GetInt32("aThresholdSpan");
            mThresholdSpanUnit = (AyaUnitsOfTime)dr.GetInt16("aThresholdSpanUnit");

            // A right level below 3 makes the loaded object read-only. MarkOld clears the new and
            // dirty state, so a freshly loaded object is not saved again.
            bReadOnly = AyaBizUtils.Right("Object.WorkorderPreventiveMaintenance") < 3;
            MarkOld();
        }

        /// <summary>
        /// Called by the parent work order with its open transaction. A clean object does nothing.
        /// For an existing row, the concurrency check compares mModified with the stored row inside
        /// the same transaction before anything is written.
        /// </summary>
        internal void Update(Workorder obj, IDbTransaction tr)
        {
            //no child updates as yet in this business object

            if (!IsDirty)
                return;

            //concurrency
            if (!IsNew)
                DBUtil.CheckSafeToUpdateInsideTransaction(mModified.Date, mID, "aWorkorderPreventiveMaintenance", tr);

            // A deleted object that was never saved needs no SQL. Either way it is marked new, so
            // a later save would insert it again.
            if (IsDeleted)
            {
                if (!IsNew)
                {
                    DBCommandWrapper dbCommand = DBUtil.GetCommandFromSQL("DELETE FROM aWorkorderPreventiveMaintenance WHERE aID=@ID;");
                    dbCommand.AddInParameter("@ID", DbType.Guid, mID);
                    DBUtil.DB.ExecuteNonQuery(dbCommand, tr);
                }
                MarkNew();//So that an immediate save will instert it back
                return;
            }

            // One timestamp is captured and used both for the @Modified parameter and for the
            // in-memory mModified below, so the next concurrency check sees the same value that
            // was stored.
            DateTime tNow = DBUtil.CurrentWorkingDateTime;
            DBCommandWrapper dbCommand2 = null;
            if (IsNew)
            {
                // A nonzero number on a new row needs identity insert enabled so that the explicit
                // value can go into the identity column.
                if (mPreventiveMaintenanceNumber != 0)
                {
                    //this means that a user has added a preventive maintenance explicitly and changed the number
                    //which is legal for the user to do, no complaints there!
                    DBUtil.AllowIdentityInsert();//override auto ident since we need to insert an explicit value

                    dbCommand2 = DBUtil.GetCommandFromSQL(
                       "INSERT INTO aWorkorderPreventiveMaintenance "
                       + " ( aID,aWorkorderID, aCreator,aModifier, aCreated,aModified, aWorkorderStatusID, aStopGeneratingDate, aDayOfTheWeek, AACTIVE, aNextServicedate, aGenerateSpan, aGenerateSpanUnit, aGenerateDate, aThresholdSpan, aThresholdSpanUnit, aPreventiveMaintenanceNumber)"
                       + " VALUES ( @ID, @WorkorderID, @CurrentUserID, @CurrentUserID, @Created,@Modified, @WorkorderStatusID, @StopGeneratingDate, @DayOfTheWeek, @Active, @NextServicedate, @GenerateSpan, @GenerateSpanUnit, @GenerateDate, @ThresholdSpan, @ThresholdSpanUnit, @PreventiveMaintenanceNumber)");
                    dbCommand2.AddInParameter("@PreventiveMaintenanceNumber", DbType.Int32, mPreventiveMaintenanceNumber);
                }
                else
                {
                    dbCommand2 = DBUtil.GetCommandFromSQL(
                        "INSERT INTO aWorkorderPreventiveMaintenance "
                        + " ( aID,aWorkorderID, aCreator,aModifier, aCreated,aModified, aWorkorderStatusID, aStopGeneratingDate, aDayOfTheWeek, AACTIVE, aNextServicedate, aGenerateSpan, aGenerateSpanUnit, aGenerateDate, aThresholdSpan, aThresholdSpanUnit )"
                        + " VALUES ( @ID, @WorkorderID, @CurrentUserID, @CurrentUserID, @Created,@Modified, @WorkorderStatusID, @StopGeneratingDate, @DayOfTheWeek, @Active, @NextServicedate, @GenerateSpan, @GenerateSpanUnit, @GenerateDate, @ThresholdSpan, @ThresholdSpanUnit)");
                }
            }
            else
            {
                dbCommand2 = DBUtil.GetCommandFromSQL(
                    "UPDATE aWorkorderPreventiveMaintenance SET aWorkorderID=@WorkorderID, aModifier=@CurrentUserID, aModified=@Modified, aWorkorderStatusID=@WorkorderStatusID, aStopGeneratingDate=@StopGeneratingDate, aDayOfTheWeek=@DayOfTheWeek, AACTIVE=@Active, aNextServicedate=@NextServicedate, aGenerateSpan=@GenerateSpan, aGenerateSpanUnit=@GenerateSpanUnit, aGenerateDate=@GenerateDate, aThresholdSpan=@ThresholdSpan, aThresholdSpanUnit=@ThresholdSpanUnit WHERE aID=@ID");
            }
            
            // The same parameter set is added whatever statement was chosen; the UPDATE uses a
            // subset of them.
            dbCommand2.AddInParameter("@ID", DbType.Guid, mID);
            dbCommand2.AddInParameter("@WorkorderID", DbType.Guid, mWorkorderID);

            dbCommand2.AddInParameter("@WorkorderStatusID", DbType.Guid, mWorkorderStatusID);
            // Dates are stored as UTC through ToUTC; an empty SmartDate is passed as its DBValue.
            dbCommand2.AddInParameter("@StopGeneratingDate", DbType.DateTime, DBUtil.ToUTC(mStopGeneratingDate).DBValue);
            dbCommand2.AddInParameter("@DayOfTheWeek", DbType.Int16, (int)mDayOfTheWeek);
            dbCommand2.AddInParameter("@Active", DbType.Boolean, mActive);
            dbCommand2.AddInParameter("@NextServiceDate", DbType.DateTime, DBUtil.ToUTC(mNextServiceDate).DBValue);
            dbCommand2.AddInParameter("@GenerateSpan", DbType.Int32, mGenerateSpan);
            dbCommand2.AddInParameter("@GenerateSpanUnit", DbType.Int16, (int)mGenerateSpanUnit);
            dbCommand2.AddInParameter("@ThresholdSpan", DbType.Int32, mThresholdSpan);
            dbCommand2.AddInParameter("@ThresholdSpanUnit", DbType.Int16, (int)mThresholdSpanUnit);

            dbCommand2.AddInParameter("@GenerateDate", DbType.DateTime, DBUtil.ToUTC(mGenerateDate).DBValue);

            dbCommand2.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);

            dbCommand2.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
            dbCommand2.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(tNow));

            DBUtil.DB.ExecuteNonQuery(dbCommand2, tr);

            if (IsNew)
            {
                // Reads the stored number back, whether it was given explicitly or assigned by the
                // database, so PreventiveMaintenanceNumber is right after a first save.
                mPreventiveMaintenanceNumber = DBUtil.GetIdentity("aPreventiveMaintenanceNumber","aWorkorderPreventiveMaintenance",mID,tr);
            }

            MarkOld();




            // Set after MarkOld so that the in-memory modified time matches the row just written,
            // keeping the next concurrency check consistent.
            mModified.Date = tNow;

        }

        #endregion
    }
}
