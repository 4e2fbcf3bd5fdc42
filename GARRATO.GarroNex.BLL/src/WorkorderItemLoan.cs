/*
 * Keeps the loan records of a work order item. WorkorderItemLoan holds one loan's dates, charges,
 * quantity, rate, tax code and chosen loan item, and WorkorderItemLoans is the child collection
 * that a WorkorderItem holds. Objects come only from the internal factories, which check the
 * user's rights, and rows loaded from the database pass through Fetch and MarkOld. Saving runs
 * through the collection's Update inside the caller's transaction, deleted children first. Each
 * item's Update writes its row and keeps aLoanItem.aCurrentWorkorderItemLoan in step with the
 * return date, while GetSearchResult builds a ranked search hit and DeleteItems removes every loan
 * of a work order item directly.
 */
using System;
using System.Text;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Editable child object for one loan. Every setter throws a SecurityException once bReadOnly
    /// is set, and marks the object dirty only when the value really changes, so assigning the same
    /// value leaves IsDirty untouched.
    /// </summary>
    [Serializable()]
    public class WorkorderItemLoan : BusinessBase
    {
      //loan item assigned to 
        private Guid mWorkorderItemID = Guid.Empty;

        //current readonly status
        private bool bReadOnly = false;

        /// <summary>
        /// Identity of the loan; Equals, GetHashCode and all the collection lookups compare on this
        /// value. Fetch replaces it with the stored aID.
        /// </summary>
        private Guid mID = Guid.NewGuid();
        private SmartDate mCreated = new SmartDate();
        private SmartDate mModified = new SmartDate();
        private Guid mCreator = Guid.Empty;
        private Guid mModifier = Guid.Empty;
        /// <summary>
        /// The out date is set to the working time in the constructor, while the due and return
        /// dates start empty; an empty return date is what marks the loan item as still out when
        /// saving.
        /// </summary>
        private SmartDate mOutDate = new SmartDate();
        private SmartDate mDueDate = new SmartDate();
        private SmartDate mReturnDate = new SmartDate();

        private decimal mCharges = 0;
    
        private Guid mTaxCodeID = Guid.Empty;
        private string mNotes = "";
        /// <summary>
        /// Starts as a fresh Guid so that the constructor's assignment of Guid.Empty through the
        /// LoanItemID setter differs from it, which makes the setter run its required-field rule.
        /// </summary>
        private Guid mLoanItemID = Guid.NewGuid();

        /// <summary>
        /// A new loan defaults to one unit and to the enum's zero rate.
        /// </summary>
        private decimal mQuantity = 1;
        private LoanItemRates mRate = 0;

        /// <summary>
        /// Private, so instances come only from NewItem or GetItem; MarkAsChild makes the object
        /// save through its parent rather than on its own.
        /// </summary>
        private WorkorderItemLoan()
        {
            bReadOnly = false; MarkAsChild();
            mID = Guid.NewGuid();
            // Going through the setter instead of the field registers the LoanItemRequired broken
            // rule. mLoanItemID holds a new Guid and Empty differs from it, so Assert runs with a
            // true condition and the new loan stays invalid until a loan item is chosen.
            LoanItemID = System.Guid.Empty;
            // Created and out dates take DBUtil's working time; the modified date stays empty
            // until the first save sets it.
            mCreated.Date = DBUtil.CurrentWorkingDateTime;
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;
            mOutDate.Date = DBUtil.CurrentWorkingDateTime;
            mDueDate = new SmartDate();
            mReturnDate = new SmartDate();

            //MAKE SURE THIS USES THE "DEFAULT" TAX CODE!!! and not create a value out of thin air or hard code it
            mTaxCodeID = AyaBizUtils.GlobalSettings.TaxRateSaleID;

        }
        public Guid ID
        {
            get { return mID; }
        }
        /// <summary>
        /// Dates are shown as text through SmartDate.ToString; there is no setter because Fetch and
        /// Update maintain them.
        /// </summary>
        public string Created
        {
            get { return mCreated.ToString(); }
        }
        public string Modified
        {
            get { return mModified.ToString(); }
        }
        public Guid Creator
        {
            get { return mCreator; }
        }
        public Guid Modifier
        {
            get { return mModifier; }
        }
        /// <summary>
        /// Setter pattern shared by every editable property: a read-only object throws, an
        /// unchanged value is ignored, and a changed value marks the object dirty.
        /// </summary>
        public string Notes
        {
            get
            {
                return mNotes;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mNotes != value)
                {
                    mNotes = value;
                    MarkDirty();
                }
            }
        }
        public Guid TaxCodeID
        {
            get
            {
                return mTaxCodeID;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mTaxCodeID != value)
                {
                    mTaxCodeID = value;
                    MarkDirty();
                }
            }
        }
        public Guid WorkorderItemID
        {
            get { return mWorkorderItemID; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mWorkorderItemID != value)
                {
                    mWorkorderItemID = value;
                    MarkDirty();
                }
            }
        }
        public decimal Charges
        {
            get
            {
                return mCharges;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mCharges != value)
                {
                    mCharges = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Date properties take and return object through SmartDate.DBValue, so an empty date can
        /// travel as a database null. AyaBizUtils.SmartDateEquals decides whether the new value
        /// differs before the object is marked dirty.
        /// </summary>
        public object ReturnDate
        {
            get
            {
                return mReturnDate.DBValue;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (!AyaBizUtils.SmartDateEquals(mReturnDate, value))
                {
                    mReturnDate.DBValue = value;
                    MarkDirty();
                }
            }
        }
        public object DueDate
        {
            get
            {
                return mDueDate.DBValue;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (!AyaBizUtils.SmartDateEquals(mDueDate, value))
                {
                    mDueDate.DBValue = value;
                    MarkDirty();
                }
            }
        }
        public object OutDate
        {
            get
            {
                return mOutDate.DBValue;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (!AyaBizUtils.SmartDateEquals(mOutDate, value))
                {
                    mOutDate.DBValue = value;
                    MarkDirty();
                }
            }
        }

        public Guid LoanItemID
        {
            get { return mLoanItemID; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mLoanItemID != value)
                {
                    mLoanItemID = value;
                    // Assert marks the rule broken when the new value is Guid.Empty and clears it
                    // otherwise, so picking any loan item makes the object valid again; the rule
                    // is re-evaluated only when the value changes.
                    BrokenRules.Assert("LoanItemRequired", "Error.Object.RequiredFieldEmpty,WorkorderItemLoan.Label.LoanItemID", "LoanItemID", value == Guid.Empty);

                    MarkDirty();
                }
            }
        }
        /// <summary>
        /// Lets the parent switch editing off or on without a rights check;
        /// WorkorderItemLoans.SetReadOnly folds the user's rights in before calling it.
        /// </summary>
        public void SetReadOnly(bool RO)
        {
            bReadOnly = RO;
        }

        public Decimal Quantity
        {
            get { return mQuantity; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mQuantity != value)
                {
                    mQuantity = value;
                    MarkDirty();
                }
            }
        }
        public LoanItemRates Rate
        {
            get { return mRate; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mRate != value)
                {
                    mRate = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Raised by each setter on a read-only object; the message is the localized
        /// not-authorized-to-change text with the localized object name inserted.
        /// </summary>
        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItemLoan")));
        }

        /// <summary>
        /// The type name and ID run together with no separator, which is the same text GetHashCode
        /// hashes.
        /// </summary>
        public override string ToString()
        {
            return "WorkorderItemLoan" + mID.ToString();
        }

        /// <summary>
        /// An exact type match is required, so a derived type never equals this one; otherwise two
        /// loans are equal when their IDs match, whatever their other fields hold.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (obj == null || GetType() != obj.GetType())
            {
                return false;
            }
            WorkorderItemLoan comparedObj = (WorkorderItemLoan)obj;
            return this.mID == comparedObj.mID;
        }

        /// <summary>
        /// Hashing the same ID-based string gives equal loans equal hash codes.
        /// </summary>
        public override int GetHashCode()
        {
            return ("WorkorderItemLoan" + mID.ToString()).GetHashCode();
        }

        //SEARCH/////////////////////////////////////////////////////////////////////////////// 

        public static SearchResult GetSearchResult(Guid ID, string[] searchTerms)
        {
            // Finds the loan's work order through WorkorderIDFetcher and returns an empty
            // SearchResult if the user's rights to it are below ReadOnly, so a caller sees a
            // hidden loan the same as a missing one.
            if ((int)Workorder.RightsToWorkorder(WorkorderIDFetcher.GetWorkorderByRelative(RootObjectTypes.WorkorderItemLoan, ID)) < (int)SecurityLevelTypes.ReadOnly)
            {
                return new SearchResult();
            }
            SearchResult sr = new SearchResult();
            StringBuilder sb = new StringBuilder();
            SafeDataReader dr = null;

            try
            {

                // One row joins the loan to its work order item, work order and client, and to the
                // service, quote and preventive maintenance headers. The outer joins leave a
                // header's columns null when the work order is not of that type, and ID is bound
                // to @ID.
                dr = DBUtil.GetReaderFromSQLString(
                  "SELECT aWorkorderItemLoan.aID, aWorkorderItemLoan.aCreator, " +
                  "   aWorkorderItemLoan.aModifier, aWorkorderItemLoan.aCreated, " +
                  "   aWorkorderItemLoan.aModified, aWorkorderItemLoan.aNotes, AWORKORDERSERVICE.ASERVICENUMBER, " +

                  " AWORKORDERQUOTE.AQUOTENUMBER, AWORKORDERPREVENTIVEMAINTENANCE.APREVENTIVEMAINTENANCENUMBER, " +
                  "   ACLIENT.ANAME AS ACLIENTNAME, aClient.aRegionID AS ACLIENTREGION, AWORKORDER.aWorkorderType " +
                  "   FROM aWorkorderItemLoan INNER JOIN " +
                  "   AWORKORDERITEM ON aWorkorderItemLoan.AWORKORDERITEMID = AWORKORDERITEM.AID LEFT OUTER JOIN " +
                  "   AWORKORDER ON AWORKORDERITEM.AWORKORDERID = AWORKORDER.AID LEFT OUTER JOIN " +
                  "   ACLIENT ON AWORKORDER.ACLIENTID = ACLIENT.AID LEFT OUTER JOIN " +
                  "   AWORKORDERPREVENTIVEMAINTENANCE ON AWORKORDER.AID = AWORKORDERPREVENTIVEMAINTENANCE.AWORKORDERID LEFT OUTER JOIN " +
                  "   AWORKORDERQUOTE ON AWORKORDER.AID = AWORKORDERQUOTE.AWORKORDERID LEFT OUTER JOIN " +
                  "   AWORKORDERSERVICE ON AWORKORDER.AID = AWORKORDERSERVICE.AWORKORDERID " +
                  "WHERE (aWorkorderItemLoan.aID = @ID)", ID);


                if (!dr.Read())
                {
                    //nothing found
                    return new SearchResult();
                }

                // Region filtering uses the client's region from the join, so a loan outside the
                // user's region also yields an empty result.
                if (!AyaBizUtils.InYourRegion(dr.GetGuid("ACLIENTREGION")))
                {//Not in your region and region is working so just return empty object as if not found at all		
                    return new SearchResult();
                }

                //Build the specific description
                //which will be the client part of this object event
                switch ((WorkorderTypes)dr.GetInt16("aWorkorderType"))
                {
                    // Each type reads the number column of its own header. A quote, for example,
                    // gives the localized quote label, its quote number and the client name
                    // separated by spaces; a type outside these three leaves Description unset.
                    case WorkorderTypes.Service:
                        sr.Description = LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderService") + " " + dr.GetInt32("aServiceNumber").ToString() + " " + dr.GetString("ACLIENTNAME");
                        break;
                    case WorkorderTypes.Quote:
                        sr.Description = LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderQuote") + " " + dr.GetInt32("AQUOTENUMBER").ToString() + " " + dr.GetString("ACLIENTNAME");
                        break;
                    case WorkorderTypes.PreventiveMaintenance:
                        sr.Description = LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderPreventiveMaintenance") + " " + dr.GetInt32("APREVENTIVEMAINTENANCENUMBER").ToString() + " " + dr.GetString("ACLIENTNAME");
                        break;
                }
                // Only the notes feed the text used for extraction and ranking.
                sb.Append(dr.GetString("aNotes"));
                sr.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                sr.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                sr.Creator = dr.GetGuid("aCreator");
                sr.Modifier = dr.GetGuid("aModifier");
            }
            finally
            {
                // The reader is closed in finally, so it is also released on the early empty
                // returns above.
                if (dr != null)
                {
                    dr.Close();
                }
            }

            //do the rank computation here
            ExtractAndRank ear = new ExtractAndRank();
            // Ranking runs after the reader is closed, on the trimmed notes against the search
            // terms.
            ear.Process(sb.ToString().Trim(), searchTerms);
            sr.Extract = ear.Extract;
            sr.Rank = ear.Ranking;
            // The loan itself is reported as the ancestor root object.
            sr.AncestorRootObjectID = ID;
            sr.AncestorRootObjectType = RootObjectTypes.WorkorderItemLoan;
            return sr;
        }

        /////////////////////////////////////////////////////////////////
        //FACTORY METHODS
        /////////////////////////////////////////////////////////////////
        internal static WorkorderItemLoan NewItem(WorkorderItem obj)
        {
            // Creation needs either generator mode or rights above ReadOnly on both the parent
            // work order header and the WorkorderItemLoan object; otherwise a localized
            // not-authorized-to-create SecurityException is thrown.
            if (AyaBizUtils.IsGenerator || ((int)obj.mHeaderRights > (int)SecurityLevelTypes.ReadOnly && AyaBizUtils.Right("Object.WorkorderItemLoan") > (int)SecurityLevelTypes.ReadOnly))
            {
                WorkorderItemLoan returnObject = new WorkorderItemLoan();
                // The parent's ID is written straight to the field, bypassing the setter's
                // read-only check.
                returnObject.mWorkorderItemID = obj.ID;
                return returnObject;
            }
            throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItemLoan")));
        }
        internal static WorkorderItemLoan GetItem(SafeDataReader dr, WorkorderItem obj)
        {
            // Retrieval needs only rights above NoAccess on both, a lower bar than creation.
            if ((int)obj.mHeaderRights > (int)SecurityLevelTypes.NoAccess && AyaBizUtils.Right("Object.WorkorderItemLoan") > (int)SecurityLevelTypes.NoAccess)
            {
                WorkorderItemLoan returnObject = new WorkorderItemLoan();
                returnObject.Fetch(dr);
                return returnObject;
            }
            throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItemLoan")));
        }
        protected void Fetch(SafeDataReader dr)
        {
            // Stored dates are converted back with DBUtil.ToLocal, matching the DBUtil.ToUTC used
            // in Update.
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mCreator = dr.GetGuid("aCreator");
            mModifier = dr.GetGuid("aModifier");
            mID = dr.GetGuid("aID");
            mNotes = dr.GetString("aNotes");
            
            mTaxCodeID = dr.GetGuid("aTaxCodeID");
            mWorkorderItemID = dr.GetGuid("aWorkorderItemID");
            mCharges = dr.GetDecimal("aCharges");

            mOutDate = DBUtil.ToLocal(dr.GetSmartDate("aOutDate"));
            mDueDate = DBUtil.ToLocal(dr.GetSmartDate("aDueDate"));
            mReturnDate = DBUtil.ToLocal(dr.GetSmartDate("aReturnDate"));
            // LoanItemID goes through its setter so that the LoanItemRequired rule reflects the
            // stored value. bReadOnly is still false from the constructor at this point, which is
            // why the read-only flag is computed only afterwards; set earlier, the setter would
            // throw.
            LoanItemID = dr.GetGuid("aLoanItemID");
            mQuantity = dr.GetDecimal("aQuantity");
            // Rate is stored as a small integer and cast back to LoanItemRates.
            mRate = (LoanItemRates)dr.GetInt16("aRate");
            // Users below ReadWrite get a loan whose setters throw.
            bReadOnly = AyaBizUtils.Right("Object.WorkorderItemLoan") < (int)SecurityLevelTypes.ReadWrite;
            // MarkOld flags the object as existing and clears the dirty state raised by the
            // LoanItemID setter, so a freshly loaded loan is not saved again.
            MarkOld();
        }
        internal void Update(WorkorderItem obj, IDbTransaction tr)
        {
            // Clean objects are skipped, so an unchanged loan issues no SQL.
            if (!IsDirty) return;

            // For stored rows, the concurrency check compares mModified, the stamp from the last
            // load or save, against the row inside the transaction before any write.
            if (!IsNew) DBUtil.CheckSafeToUpdateInsideTransaction(mModified.Date, mID, "aWorkorderItemLoan", tr);

            //DELETE
            if (IsDeleted)
            {
                // A loan deleted before it was ever saved has no row, so only MarkNew runs for it.
                if (!IsNew)
                {
                    //set any item that might contain this to default guid
                    DBCommandWrapper cmdResetParentDelete = DBUtil.GetCommandFromSQL(
                      "UPDATE aLoanItem SET aCurrentWorkorderItemLoan=@GUIDEMPTY WHERE aCurrentWorkorderItemLoan=@CurrentWOILoanID");
                    // Any loan item still marked as out on this loan is cleared before the row
                    // goes, so no aLoanItem row keeps pointing at a deleted loan.
                    cmdResetParentDelete.AddInParameter("@CurrentWOILoanID", DbType.Guid, mID);
                    cmdResetParentDelete.AddInParameter("@GUIDEMPTY", DbType.Guid, Guid.Empty);
                    DBUtil.DB.ExecuteNonQuery(cmdResetParentDelete, tr);

                    DBCommandWrapper cmd = DBUtil.GetCommandFromSQL(
                      "DELETE FROM aWorkorderItemLoan " +
                      "WHERE aID=@ID;");
                    cmd.AddInParameter("@ID", DbType.Guid, mID);
                    DBUtil.DB.ExecuteNonQuery(cmd, tr);
                    // Keywords indexed for this loan are removed in the same transaction.
                    DBUtil.RemoveKeywords(tr, RootObjectTypes.WorkorderItemLoan, mID);
                }
                // MarkNew resets the object to a new, unsaved state now that its row is gone.
                MarkNew();
                return;
            }
            // A single timestamp is used for the Modified column and for mModified afterwards, so
            // the next concurrency check compares against exactly what was written.
            DateTime dNow = DBUtil.CurrentWorkingDateTime;
            DBCommandWrapper cmdSave = null;
            // An insert writes the current user as both creator and modifier; an update leaves
            // aCreated and aCreator untouched.
            if (IsNew)//Insert
            {
                cmdSave = DBUtil.GetCommandFromSQL(
                  "INSERT INTO aWorkorderItemLoan " +
                  "(aWorkorderItemID, aID, " +
                  " aCharges, aNotes,aOutDate,aDueDate,aReturnDate, aTaxCodeID, aLoanItemID,  " +
                  "aCreated,aModified,aCreator,aModifier, aQuantity, aRate ) VALUES " +
                  "(@WorkorderItemID,@ID,@Charges,@Notes, @OutDate, @DueDate, @ReturnDate,  @TaxCodeID,@LoanItemID,  @Created,@Modified,@CurrentUserID, @CurrentUserID, @Quantity, @Rate )");
            }
            else //Update
            {
                cmdSave = DBUtil.GetCommandFromSQL(
                  "UPDATE aWorkorderItemLoan " +
                  "SET aWorkorderItemID=@WorkorderItemID, aID=@ID, aCharges=@Charges, " +
                  "aNotes=@Notes, aOutDate=@OutDate, aDueDate=@DueDate,aReturnDate=@ReturnDate, aTaxCodeID=@TaxCodeID, " +
                  "aLoanItemID=@LoanItemID, aModifier=@CurrentUserID, aModified=@Modified, aQuantity=@Quantity, aRate=@Rate WHERE aID=@ID");
            }

            cmdSave.AddInParameter("@ID", DbType.Guid, mID);
            cmdSave.AddInParameter("@WorkorderItemID", DbType.Guid, mWorkorderItemID);
            cmdSave.AddLargeStringInParameter("@Notes", mNotes);
            cmdSave.AddInParameter("@TaxCodeID", DbType.Guid, mTaxCodeID);
            cmdSave.AddInParameter("@LoanItemID", DbType.Guid, mLoanItemID);

            cmdSave.AddInParameter("@Charges", DbType.Decimal, mCharges);
            // Dates go through DBUtil.ToUTC and DBValue, so empty dates are written as null.
            cmdSave.AddInParameter("@OutDate", DbType.DateTime, DBUtil.ToUTC(mOutDate).DBValue);
            cmdSave.AddInParameter("@DueDate", DbType.DateTime, DBUtil.ToUTC(mDueDate).DBValue);
            cmdSave.AddInParameter("@ReturnDate", DbType.DateTime, DBUtil.ToUTC(mReturnDate).DBValue);

            /////////////////
            cmdSave.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            cmdSave.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
            cmdSave.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dNow));

            cmdSave.AddInParameter("@Quantity", DbType.Decimal, mQuantity);
            // Rate is sent as its enum number.
            cmdSave.AddInParameter("@Rate", DbType.Int16, (int)mRate);
            DBUtil.DB.ExecuteNonQuery(cmdSave, tr);

            //clear any loan item pointing at this record, then point the selected loan item at it
            DBCommandWrapper cmdResetParent = DBUtil.GetCommandFromSQL(
              "UPDATE aLoanItem SET aCurrentWorkorderItemLoan=@GUIDEMPTY WHERE aCurrentWorkorderItemLoan=@CurrentWOILoanID");
            cmdResetParent.AddInParameter("@CurrentWOILoanID", DbType.Guid, mID);
            cmdResetParent.AddInParameter("@GUIDEMPTY", DbType.Guid, Guid.Empty);
            DBUtil.DB.ExecuteNonQuery(cmdResetParent, tr);
            DBCommandWrapper cmdSetParent = DBUtil.GetCommandFromSQL(
              "UPDATE aLoanItem SET aCurrentWorkorderItemLoan=@CurrentWOILoanID WHERE aID=@LoanItemID");
            cmdSetParent.AddInParameter("@LoanItemID", DbType.Guid, mLoanItemID);
            // Worked case: saving with loan item X and no return date sets X's
            // aCurrentWorkorderItemLoan to this loan's ID, and saving again with a return date
            // writes Guid.Empty to X instead. Switching from X to Y clears X in the previous
            // command, because X still pointed at this ID, and then sets Y.
            if (mReturnDate.IsEmpty)
            {//set for use by workorder item loan item selection list
                cmdSetParent.AddInParameter("@CurrentWOILoanID", DbType.Guid, mID);
            }
            else
            {
                cmdSetParent.AddInParameter("@CurrentWOILoanID", DbType.Guid, Guid.Empty);
            }
            DBUtil.DB.ExecuteNonQuery(cmdSetParent, tr);

            //now to the keyword thing (just pass it everything, it will parse as required)
            DBUtil.ProcessKeywords(tr, mID, RootObjectTypes.WorkorderItemLoan,
                IsNew, AyaBizUtils.Break(false, mNotes));

            // Keywords are processed before MarkOld, so IsNew still tells ProcessKeywords whether
            // this was an insert; MarkOld then clears the new and dirty flags.
            MarkOld();
            mModified.Date = dNow;
        }
    }

    /// <summary>
    /// Child collection of the loans for one work order item; children removed from it wait in
    /// deletedList until Update deletes their rows.
    /// </summary>
    [Serializable()]
    public class WorkorderItemLoans : BusinessCollectionBase
    {


        //INDEXED ACCESS //////////////////////////////
        public WorkorderItemLoan this[int Item]
        {
            // Lookup by position; an index out of range throws from the underlying list.
            get { return (WorkorderItemLoan)List[Item]; }
        }



        //Constructors///////////////////////////////////////
        private WorkorderItemLoans()
        {
            // Sorting is off, while finding, editing, adding and removing are allowed.
            MarkAsChild();
            AllowSort = false;
            AllowFind = true;
            AllowEdit = true;
            AllowNew = true;
            AllowRemove = true;
        }

        //Indexed access methods ///////////////
        public WorkorderItemLoan this[string WorkorderItemLoanID]
        {
            get
            {
                // The string is parsed as a Guid first, so a malformed ID throws a
                // FormatException; an unknown ID returns null.
                Guid g = new Guid(WorkorderItemLoanID);
                foreach (WorkorderItemLoan obj in List)
                    if (obj.ID == g)
                        return obj;
                return null;
            }
        }
        public WorkorderItemLoan this[Guid WorkorderItemLoanID]
        {
            get
            {
                // Linear scan by ID that returns null when no loan matches.
                foreach (WorkorderItemLoan obj in List)
                    if (obj.ID == WorkorderItemLoanID)
                        return obj;
                return null;
            }
        }
        public void Remove(WorkorderItemLoan obj)
        {
            // Removal goes through List so the base collection handles the removed child.
            List.Remove(obj);
        }
        public void Remove(string WorkorderItemLoanID)
        {
            Guid g = new Guid(WorkorderItemLoanID);
            Remove(g);
        }
        public void Remove(Guid WorkorderItemLoanID)
        {
            // Searches first and removes after the loop, so the list is not changed while it is
            // being enumerated; an unknown ID does nothing.
            WorkorderItemLoan found = null;
            foreach (WorkorderItemLoan obj in List)
            {
                if (obj.ID == WorkorderItemLoanID)
                {
                    found = obj;
                    break;
                }
            }
            if (found != null) Remove(found);
        }
        public WorkorderItemLoan Add(WorkorderItem obj)
        {
            // NewItem's rights check runs before anything is added, so a refused creation leaves
            // the list unchanged.
            var loan = WorkorderItemLoan.NewItem(obj);
            List.Add(loan);
            return loan;
        }
        public void SetReadOnly(bool RO)
        {
            foreach (WorkorderItemLoan obj in List)
            {
                // A false request is turned into true for users below ReadWrite on loans. Because
                // RO is reassigned, once it becomes true it stays true for all the remaining
                // items.
                if (!RO) RO = AyaBizUtils.Right("Object.WorkorderItemLoan") < (int)SecurityLevelTypes.ReadWrite;
                obj.SetReadOnly(RO);
            }
        }

        //searches only in cache///////////
        public bool Contains(WorkorderItemLoan obj)
        {
            // Uses Equals, so the match is by ID rather than by reference.
            foreach (WorkorderItemLoan loaloaterided in List)
                if (loaloaterided.Equals(obj)) return true;
            return false;
        }
        public bool Contains(string WorkorderItemLoanID)
        {
            Guid g = new Guid(WorkorderItemLoanID);
            foreach (WorkorderItemLoan loaned in List)
                if (loaned.ID == g)
                    return true;
            return false;
        }
        public bool ContainsDeleted(WorkorderItemLoan obj)
        {
            // Same check against deletedList, which holds the children removed but not yet deleted
            // in the database.
            foreach (WorkorderItemLoan deleted in deletedList)
                if (deleted.Equals(obj)) return true;
            return false;
        }
        public bool ContainsDeleted(string WorkorderItemLoanID)
        {
            Guid g = new Guid(WorkorderItemLoanID);
            foreach (WorkorderItemLoan deleted in deletedList)
                if (deleted.ID == g)
                    return true;
            return false;
        }

        //INTERNAL FACTORY METHODS    
        internal static WorkorderItemLoans NewItems()
        {
            return new WorkorderItemLoans();
        }

        internal static WorkorderItemLoans GetItems(WorkorderItem obj)
        {//Get/Fetch
            WorkorderItemLoans returnObject = new WorkorderItemLoans();
            // Without any right above NoAccess, the collection comes back empty rather than
            // throwing.
            if (AyaBizUtils.Right(RootObjectTypes.WorkorderItemLoan) > (int)SecurityLevelTypes.NoAccess)
                returnObject.Fetch(obj);
            return returnObject;
        }
        private void Fetch(WorkorderItem obj)
        {
            SafeDataReader dr = null;

            try
            {
                dr = DBUtil.GetReaderFromSQLString(
                  "SELECT * FROM aWorkorderItemLoan " +
                  "WHERE aWorkorderItemID=@ID", obj.ID);

                // Each row becomes a child through GetItem, which throws if the user lacks rights
                // on the parent header or on loans.
                while (dr.Read())
                {
                    List.Add(WorkorderItemLoan.GetItem(dr, obj));
                }
            }
            finally
            {
                // The reader is closed even when GetItem throws part way through.
                if (dr != null) dr.Close();
            }
        }
        internal void Update(WorkorderItem obj, IDbTransaction tr)
        {
            // Deleted children are written first and the deleted list is cleared, so their rows
            // are gone and they are not saved again; then every remaining child runs its own
            // Update, which skips clean ones.
            foreach (WorkorderItemLoan obj2 in deletedList)
                obj2.Update(obj, tr);
            deletedList.Clear();
            foreach (WorkorderItemLoan obj2 in List)
                obj2.Update(obj, tr);
        }
        /// <summary>
        /// Deletes every loan of one work order item directly in the database, without loading any
        /// loan objects.
        /// </summary>
        internal static void DeleteItems(Guid WorkorderItemID, IDbTransaction transaction)
        {
            SafeDataReader dr = null;
            var lstDelete = new System.Collections.ArrayList();
            try
            {
                dr = DBUtil.GetReaderFromSQLString(
                     "SELECT aID FROM aWorkorderItemLoan WHERE aWorkorderItemID=@ID", WorkorderItemID, transaction);
                while (dr.Read())
                {
                    // IDs are collected first, and the reader is closed before the per-loan
                    // commands run on the same transaction.
                    lstDelete.Add(dr.GetGuid("aID"));
                }
                dr.Close();
                foreach (var guid in lstDelete)
                {
                    //final cleans here
                    //remove keywords
                    DBUtil.RemoveKeywords(transaction, RootObjectTypes.WorkorderItemLoan, (Guid)guid);
                    //set any item that might contain this to default guid
                    DBCommandWrapper cmdResetParent = DBUtil.GetCommandFromSQL(
                      "UPDATE aLoanItem SET aCurrentWorkorderItemLoan=@GUIDEMPTY WHERE aCurrentWorkorderItemLoan=@CurrentWOILoanID");
                    // For each collected loan, its keywords are removed and any loan item marked
                    // as out on it is reset to Guid.Empty.
                    cmdResetParent.AddInParameter("@CurrentWOILoanID", DbType.Guid, (Guid)guid);
                    cmdResetParent.AddInParameter("@GUIDEMPTY", DbType.Guid, Guid.Empty);
                    DBUtil.DB.ExecuteNonQuery(cmdResetParent, transaction);
                }
            }
            finally
            {
                // Closing again here covers a failure that happens before the earlier Close.
                if (dr != null) dr.Close();
            }
            // A single DELETE then removes all the loan rows of the work order item at once.
            DBCommandWrapper cmd = DBUtil.GetCommandFromSQL(
              "DELETE FROM aWorkorderItemLoan WHERE aWorkorderItemID=@ID;");
            cmd.AddInParameter("@ID", DbType.Guid, WorkorderItemID);
            DBUtil.DB.ExecuteNonQuery(cmd, transaction);
        }

    }
}
