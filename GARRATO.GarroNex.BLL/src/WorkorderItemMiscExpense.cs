/*
 * Holds one miscellaneous expense row that belongs to a workorder item, as a CSLA editable child
 * object that keeps its values in private fields. It is created in one of two ways: NewItem gives
 * a fresh object with a new ID, and GetItem loads a reader row through Fetch. Both check user
 * rights first. Each property setter refuses changes while bReadOnly is set, and marks the object
 * dirty only when the value really changes. Update is then called with the parent's transaction to
 * insert, update or delete the row and its search keywords. GetSearchResult separately reads one
 * expense by ID to build a ranked search hit.
 */
using System;
using System.Data;
using System.Text;
using System.Security.Principal;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
    /// MiscExpense Information. (editable child object).<br/>
    /// </summary>
	[Serializable()]
	public class WorkorderItemMiscExpense : CSLA.BusinessBase
	{
		
		#region Business Methods

        //read only property flag
        private Boolean bReadOnly;

        //private fields
        private Guid mID;
        /// <summary>
        /// Stamped with the current working time for a new object. Fetch replaces it with the
        /// stored value converted to local time, and Update writes it back as UTC on insert.
        /// </summary>
        private CSLA.SmartDate mCreated;
        /// <summary>
        /// Empty for a new object. Update passes its Date to the concurrency check and sets it to
        /// the save time after a write.
        /// </summary>
        private CSLA.SmartDate mModified;
        /// <summary>
        /// Creator and modifier stay empty until Fetch. Update writes the current user ID to the
        /// database instead of these fields.
        /// </summary>
        private Guid mCreator;
        private Guid mModifier;
        /// <summary>
        /// Has no setter. Only NewItem (from the parent item) or Fetch assigns it.
        /// </summary>
        private Guid mWorkorderItemID;
        private Decimal mTotalCost;
        private Decimal mTaxPaid;
        private Decimal mChargeAmount;
        private Boolean mChargeToClient;
        private Guid mChargeTaxCodeID;
        private Boolean mReimburseUser;
        private Guid mUserID;
        /// <summary>
        /// Name and description start as empty strings, so a new object returns text rather than
        /// null.
        /// </summary>
        private string mName = string.Empty;
        private string mDescription = string.Empty;

        //private WorkorderItemMiscExpense constructor
        private WorkorderItemMiscExpense()
		{ 
            //set read only flag false
            bReadOnly = false;

            // require use of factory methods
            MarkAsChild();
            // A new object gets its key at once, so ToString, Equals and the insert can use it
            // before it is saved. Fetch overwrites it with the stored ID.
            mID = System.Guid.NewGuid();
            mCreated = new CSLA.SmartDate(DBUtil.CurrentWorkingDateTime);
            // An empty SmartDate marks that this object has never been saved.
            mModified = new CSLA.SmartDate();
            mCreator = System.Guid.Empty;
            mModifier = System.Guid.Empty;
		}

        //read only properties
        public System.Guid ID
        {
            // Has no setter. Equals and GetHashCode depend only on this value, so it must not
            // change after load.
            get
            {
                return mID;
            }
        }
        public string Created
        {
            get
            {
                //Date created
                return mCreated.ToString();
            }
        }
        /// <summary>
        /// Stays empty for a new object until Update stores the save time.
        /// </summary>
        public string Modified
        {
            get
            {
                //Date last modified
                return mModified.ToString();
            }
        }
        public System.Guid Creator
        {
            get
            {
                //creator ID
                return mCreator;
            }
        }
        public System.Guid Modifier
        {
            get
            {
                //Modifier ID
                return mModifier;
            }
        }
        //Read Write Properties
        public string Description
        {
            get {
                return mDescription;
            }
            set {
                // The read-only check comes before any change. ThrowSetError always throws a
                // SecurityException, so the field is left untouched and the return after it is
                // never reached.
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                // Comparing first means that setting the same text again leaves the object clean
                // and skips the rule check.
                if (mDescription != value)
				{
                    mDescription = value;
                    // The rule is checked again on every change. A 256-character description
                    // breaks "DescriptionLength", and cutting it back to 255 clears the rule. The
                    // message argument is two comma-separated text keys.
                    BrokenRules.Assert("DescriptionLength", "Error.Object.FieldLengthExceeded255,WorkorderItemMiscExpense.Label.Description", "Description", value.Length > 255);
                    // MarkDirty is what makes Update write this object. If it were skipped, the
                    // change would never be saved.
                    MarkDirty();
				}
            }
        }
        public System.Guid UserID
        {
            get {
                //User who misc expense is for
                return mUserID;
            }
            set {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                // Same pattern as the other setters: reject when read-only, and mark dirty only
                // when the value differs.
                if (mUserID != value)
				{
                    mUserID = value;
                    MarkDirty();
				}
            }
        }
        /// <summary>
        /// No setter, so the link to the parent item can't be changed after creation or load.
        /// </summary>
        public System.Guid WorkorderItemID
        {
            get {
                //Workorder item expense is attached to
                return mWorkorderItemID;
            }
        }
        public Boolean ReimburseUser
        {
            get {
                //bool is this a reimbursable expense
                return mReimburseUser;
            }
            set {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mReimburseUser != value)
				{
                    mReimburseUser = value;
                    MarkDirty();
				}
            }
        }
        public Decimal ChargeAmount
        {
            get {
                //Amount to charge client
                return mChargeAmount;
            }
            set {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                // Decimal comparison is by value, so 10.0 and 10.00 count as equal and don't mark
                // the object dirty.
                if (mChargeAmount != value)
				{
                    mChargeAmount = value;
                    MarkDirty();
				}
            }
        }
        public System.Guid ChargeTaxCodeID
        {
            get {
                return mChargeTaxCodeID;
            }
            set {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mChargeTaxCodeID != value)
				{
                    mChargeTaxCodeID = value;
                    MarkDirty();
				}
            }
        }
        public Boolean ChargeToClient
        {
            get {
                //Bool flag, is this a chargeable expense
                return mChargeToClient;
            }
            set {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mChargeToClient != value)
				{
                    mChargeToClient = value;
                    MarkDirty();
				}
            }
        }
        public string Name
        {
            get {
                //Name of expense
                return mName;
            }
            set {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mName != value)
				{
                    mName = value;
                    // Same length rule as Description, under its own "NameLength" key, so each
                    // field's broken state is tracked separately.
                    BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,WorkorderItemMiscExpense.Label.Name", "Name", value.Length > 255);
                    MarkDirty();
				}
            }
        }
        public Decimal TaxPaid
        {
            get {
                //Tax paid on this expense amount
                return mTaxPaid;
            }
            set {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mTaxPaid != value)
				{
                    mTaxPaid = value;
                    MarkDirty();
				}
            }
        }
        public Decimal TotalCost
        {
            get {
                //Total cost of expense
                return mTotalCost;
            }
            set {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mTotalCost != value)
				{
                    mTotalCost = value;
                    MarkDirty();
				}
            }
        }
        #endregion

        #region "BO specific" methods
        //set the flag on the BO that makes it read only
        public void SetReadOnly(Boolean RO)
        {
            // Sets the flag without any rights check. Fetch sets it again from the user's rights
            // each time the object is loaded.
            bReadOnly = RO;
        }
        private void ThrowSetError()
        {
            // Formats the localized "not authorized to change" template with the localized object
            // name.
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItemMiscExpense")));
        }
        #endregion

        #region Standard Methods

        //ToString, Equals and GetHashCode
        public override string ToString()
        {
            // The type name is joined directly to the GUID with no separator, for example
            // "WorkorderItemMiscExpense" followed by the GUID's hyphenated digits.
            return "WorkorderItemMiscExpense" + mID.ToString();
        }

        public override Boolean Equals(Object obj)
        {
            // The types must match exactly, so null or any other type, subclasses included,
            // compares unequal.
            if ((null == obj) || (GetType() != obj.GetType()))
            {
                return false;
            }
            WorkorderItemMiscExpense temp = (WorkorderItemMiscExpense)obj;
            // Equality looks only at the ID. Two instances with the same ID but different edited
            // values are still equal.
            return mID == temp.mID;
        }
        public override int GetHashCode()
        {
            // Hashes the same string that ToString builds. Equal IDs therefore give equal hashes,
            // which matches Equals.
            return ("WorkorderItemMiscExpense" + mID.ToString()).GetHashCode();
        }

        #endregion

        #region Factory Methods
        /// <summary>
        /// Used to retrieve the data driven values for a system search of this object type
        /// </summary>
        /// <param name="ID">Guid of the object being referenced</param>
        /// <param name="searchTerms">Array of string search terms to use to rank the object</param>
        public static SearchResult GetSearchResult(Guid ID, string[] searchTerms)
        {
            // The parent workorder is found from this expense's ID. If the user's rights to that
            // workorder are below 2, an empty result is returned instead of data.
            if ((int)Workorder.RightsToWorkorder(WorkorderIDFetcher.GetWorkorderByRelative(RootObjectTypes.WorkorderItemMiscExpense, ID)) < 2)
            {
                // An empty SearchResult is how every "not visible" case is reported to the caller.
                return new SearchResult();
            }
            SearchResult result = new SearchResult();

            //Get the data
            StringBuilder sbText = new StringBuilder();
            // Inner-joins the expense to its item, then left-joins the workorder, the client and
            // all three number tables. The workorder type picks which number column is read.
            using (CSLA.Data.SafeDataReader dr = DBUtil.GetReaderFromSQLString(
                "SELECT "
                + "AWORKORDERITEMMISCEXPENSE.aID, AWORKORDERITEMMISCEXPENSE.aCreator, "
                + " AWORKORDERITEMMISCEXPENSE.aModifier, AWORKORDERITEMMISCEXPENSE.aCreated, "
                + " AWORKORDERITEMMISCEXPENSE.aModified, AWORKORDERITEMMISCEXPENSE.aName, AWORKORDERITEMMISCEXPENSE.aDescription,"
                + "AWORKORDERSERVICE.ASERVICENUMBER, "
                + " AWORKORDERQUOTE.AQUOTENUMBER, AWORKORDERPREVENTIVEMAINTENANCE.APREVENTIVEMAINTENANCENUMBER, "
                + " ACLIENT.ANAME AS ACLIENTNAME, aClient.aRegionID AS ACLIENTREGION, AWORKORDER.aWorkorderType "
                + "FROM AWORKORDERITEMMISCEXPENSE INNER JOIN "
                + "AWORKORDERITEM ON AWORKORDERITEMMISCEXPENSE.AWORKORDERITEMID = AWORKORDERITEM.AID "
                + "LEFT OUTER JOIN "
                + "AWORKORDER ON AWORKORDERITEM.AWORKORDERID = AWORKORDER.AID "
                + "LEFT OUTER JOIN "
                + "ACLIENT ON AWORKORDER.ACLIENTID = ACLIENT.AID "
                + "LEFT OUTER JOIN "
                + "AWORKORDERPREVENTIVEMAINTENANCE ON AWORKORDER.AID = AWORKORDERPREVENTIVEMAINTENANCE.AWORKORDERID "
                + "LEFT OUTER JOIN "
                + "AWORKORDERQUOTE ON AWORKORDER.AID = AWORKORDERQUOTE.AWORKORDERID "
                + "LEFT OUTER JOIN "
                + "AWORKORDERSERVICE ON AWORKORDER.AID = AWORKORDERSERVICE.AWORKORDERID "
                + "WHERE (AWORKORDERITEMMISCEXPENSE.aID = @ID)",
                ID))
            {
                // If no row matches the ID, an empty result is returned.
                if (!dr.Read())
                    return new SearchResult();
                //if client is within view range, send it back
                if (!AyaBizUtils.InYourRegion(dr.GetGuid("ACLIENTREGION")))
                {
                    return new SearchResult();
                }
                //SERVICE#
                switch ((WorkorderTypes)dr.GetInt16("aWorkorderType"))
                {
                    case WorkorderTypes.Service:
                        result.Description = LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderService") + " " + dr.GetInt32("aServiceNumber").ToString() + " " + dr.GetString("ACLIENTNAME");
                        break;
                    case WorkorderTypes.Quote:
                        result.Description = LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderQuote") + " " + dr.GetInt32("AQUOTENUMBER").ToString() + " " + dr.GetString("ACLIENTNAME");
                        break;
                    case WorkorderTypes.PreventiveMaintenance:
                        result.Description = LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderPreventiveMaintenance") + " " + dr.GetInt32("APREVENTIVEMAINTENANCENUMBER").ToString() + " " + dr.GetString("ACLIENTNAME");
                        break;
                }

                // The text to rank is the name, a space, then the description. The Trim below
                // removes the edge space when one of them is empty.
                sbText.Append(dr.GetString("aName"));
                sbText.Append(" ");
                sbText.Append(dr.GetString("aDescription"));

                // Stored dates are UTC and are converted to local time, as in Fetch.
                result.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                result.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                result.Creator = dr.GetGuid("aCreator");
                result.Modifier = dr.GetGuid("aModifier");
            }
            //extract and rank
            ExtractAndRank ear = new ExtractAndRank();
            // Picks an extract and a rank score for the given terms from the combined text.
            ear.Process(sbText.ToString().Trim(), searchTerms);
            result.Extract = ear.Extract;
            result.Rank = ear.Ranking;
            //set ancestor ids
            result.AncestorRootObjectID = ID;
            result.AncestorRootObjectType = RootObjectTypes.WorkorderItemMiscExpense;

            return result;
        }

        /// <summary>
        /// Creating needs more than read rights: over 2 on both the parent header and this object
        /// type. Because &amp;&amp; binds tighter than ||, a generator skips both rights checks.
        /// </summary>
        internal static WorkorderItemMiscExpense NewItem(WorkorderItem obj)
        {
            //Use is always, must be read and modify, and modify is by definition also read
            if (AyaBizUtils.IsGenerator || (int)obj.mHeaderRights > 2 && AyaBizUtils.Right("Object.WorkorderItemMiscExpense") > 2)
            {
                WorkorderItemMiscExpense n = new WorkorderItemMiscExpense();
                //set workorderitem ID
                n.mWorkorderItemID = obj.ID;
                return n;
            }
            else
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"),
                    LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItemMiscExpense")));
        }
        internal static WorkorderItemMiscExpense GetItem(CSLA.Data.SafeDataReader dr, WorkorderItem obj)
        {
            // Loading needs at least read rights (over 1) on both the parent header and this
            // object type. Otherwise it throws instead of returning a partly filled object.
            if ((int)obj.mHeaderRights > 1 && AyaBizUtils.Right("Object.WorkorderItemMiscExpense") > 1)
            {
                WorkorderItemMiscExpense n = new WorkorderItemMiscExpense();
                // Fetch fills every field and sets the read-only flag, so the returned object is
                // ready to use.
                n.Fetch(dr);
                return n;
            }
            else
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"),
                    LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItemMiscExpense")));
        }
        #endregion

        #region Data Access

        /// <summary>
        /// Populate this object from the data reader
        /// </summary>
        protected void Fetch(CSLA.Data.SafeDataReader dr)
        {
            //NOTE:
            //************

            //We MUST fetch creator and modifier,
            //created and modified REGARDLESS of role membership because
            //these are not editable properties and are NOT subject to read only
            //checks like the rest of the properties

            //->IMPORTANT TRANSLATION POINT
            //stored dates are in UTC, convert to local time
            //************

            // fetch read-only global properties
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            // The modified date loaded here is the value the next Update's concurrency check
            // compares against.
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mCreator = dr.GetGuid("aCreator");
            mModifier = dr.GetGuid("aModifier");

            //************

            // fetch all data from reader
            mID = dr.GetGuid("aID");
            mDescription = dr.GetString("aDescription");
            mUserID = dr.GetGuid("aUserID");
            // The parent link comes from the row, not from the item passed in to GetItem.
            mWorkorderItemID = dr.GetGuid("aWorkorderItemID");
            mChargeAmount = dr.GetDecimal("aChargeAmount");
            mChargeTaxCodeID = dr.GetGuid("aChargeTaxCodeID");
            mChargeToClient = dr.GetBoolean("aChargeToClient");
            mName = dr.GetString("aName");
            mReimburseUser = dr.GetBoolean("aReimburseUser");
            mTaxPaid = dr.GetDecimal("aTaxPaid");
            mTotalCost = dr.GetDecimal("aTotalCost");
            //************

            //check rights to this object and set read flag accordingly
            bReadOnly = AyaBizUtils.Right("Object.WorkorderItemMiscExpense") < 3;

            // MarkOld leaves a freshly loaded object neither new nor dirty, so Update does nothing
            // until a property changes.
            MarkOld();
        }

        /// <summary>
        /// Update if object is dirty
        /// </summary>
        internal void Update(WorkorderItem obj, IDbTransaction tr)
        {
            // A clean object costs no database work.
            if (!IsDirty)
                return;
            if (!IsNew)
            {
                // For records that already exist, including ones being deleted, the stored row is
                // checked against mModified inside the same transaction before anything is
                // written.
                DBUtil.CheckSafeToUpdateInsideTransaction(mModified.Date, mID, "aWorkorderItemMiscExpense", tr);
            }
            // A deleted object is handled here and never reaches the insert or update code below.
            if (IsDeleted)
            {
                // An object that is both new and deleted was never stored, so there is no row or
                // keywords to remove. It is only reset.
                if (!IsNew)
                {
                    //delete this sucker
                    GARRATO.Data.DBCommandWrapper cm = DBUtil.GetCommandFromSQL(
                        "DELETE FROM aWorkorderItemMiscExpense WHERE aID=@ID;");
                    // The delete targets this one row by its ID.
                    cm.AddInParameter("@ID", DbType.Guid, mID);
                    DBUtil.DB.ExecuteNonQuery(cm, tr);
                    // Removes the search keywords for this expense in the same transaction, so
                    // they are rolled back together with the row.
                    DBUtil.RemoveKeywords(tr, RootObjectTypes.WorkorderItemMiscExpense, mID);
                }
                //mark as new
                MarkNew();
                //all done
                return;
            }
            // One timestamp is taken and used both for @Modified and for mModified afterwards, so
            // memory and database hold the same instant.
            DateTime dtModified = DBUtil.CurrentWorkingDateTime;
            GARRATO.Data.DBCommandWrapper cmd = null;
            // On insert, the current user is recorded as both creator and modifier.
            if (IsNew)
            {
                cmd = DBUtil.GetCommandFromSQL(
                "INSERT INTO aWorkorderItemMiscExpense (aWorkorderItemID, aID, aTotalCost, aChargeAmount, aDescription, aTaxPaid"
                    + ", aChargeTaxCodeID, aName, aReimburseUser, aUserID, aChargeToClient, aCreated"
                    + ",aModified,aCreator,aModifier) VALUES (@WorkorderItemID,@ID,@TotalCost,@ChargeAmount, @Description,@TaxPaid"
                    + ", @ChargeTaxCodeID,@Name, @ReimburseUser,@UserID,@ChargeToClient,@Created"
                    + ",@Modified,@CurrentUserID, @CurrentUserID)");
            }
            else
            {
                // The update rewrites every editable column and the modifier and modified stamp,
                // but leaves aCreated and aCreator as stored.
                cmd = DBUtil.GetCommandFromSQL(
                "UPDATE aWorkorderItemMiscExpense "
                    + "SET aWorkorderItemID=@WorkorderItemID, aID=@ID, aTotalCost=@TotalCost, aChargeAmount=@ChargeAmount, aDescription=@Description, aTaxPaid=@TaxPaid, aChargeTaxCodeID=@ChargeTaxCodeID, aName=@Name, aReimburseUser=@ReimburseUser, aUserID=@UserID, aChargeToClient=@ChargeToClient, aModifier=@CurrentUserID, aModified=@Modified "
                   + "WHERE aID=@ID");
            }

            // Both statements share one parameter set. The update text doesn't reference @Created.
            cmd.AddInParameter("@ID", DbType.Guid, mID);
            cmd.AddInParameter("@WorkorderItemID", DbType.Guid, mWorkorderItemID);
            // Description is bound as a large string, unlike Name, which is a plain String
            // parameter.
            cmd.AddLargeStringInParameter("@Description", mDescription);
            cmd.AddInParameter("@UserID", DbType.Guid, mUserID);
            cmd.AddInParameter("@ChargeAmount", DbType.Decimal, mChargeAmount);
            cmd.AddInParameter("@ChargeTaxCodeID", DbType.Guid, mChargeTaxCodeID);
            cmd.AddInParameter("@ChargeToClient", DbType.Boolean, mChargeToClient);
            cmd.AddInParameter("@Name", DbType.String, mName);
            cmd.AddInParameter("@ReimburseUser", DbType.Boolean, mReimburseUser);
            cmd.AddInParameter("@TaxPaid", DbType.Decimal, mTaxPaid);
            cmd.AddInParameter("@TotalCost", DbType.Decimal, mTotalCost);
            cmd.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            // Local times are converted back to UTC to match how Fetch expects the stored dates.
            cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
            cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtModified));
            // Runs in the caller's transaction, so a later failure in the same save can roll this
            // write back.
            DBUtil.DB.ExecuteNonQuery(cmd, tr);

            // Keywords are rebuilt from the description and name. This must run before MarkOld,
            // because IsNew still has to report whether the record was just inserted.
            DBUtil.ProcessKeywords(tr, mID, RootObjectTypes.WorkorderItemMiscExpense, IsNew,
                AyaBizUtils.Break(false, mDescription, mName)
                );


            // Clears the new and dirty states, so saving again without changes does nothing.
            MarkOld();
            // The in-memory modified date now matches this save, so the next concurrency check
            // compares against it rather than the older loaded value.
            mModified.Date = dtModified;
        }
        #endregion

	}
}
