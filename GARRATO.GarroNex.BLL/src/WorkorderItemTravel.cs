/*
 * Models one travel entry on a work order item: who travelled, start and stop times, rate and
 * quantities, distance, tax rate and an optional link to a service bank entry. Public setters
 * refuse changes while the read-only flag is set, and they mark the object dirty only when a value
 * actually changes. Instances come only from NewItem, which makes a fresh entry with a new ID, or
 * from GetItem, which fills one through Fetch from a reader row. The owning collection later calls
 * Update inside a transaction to insert, update or delete the row and keep keywords and bank
 * entries in step. Banking creates and saves a ServiceBank record at once, but the link to it
 * reaches the database only when Update runs.
 */
using System;
using System.Security.Cryptography;
using System.Text;
using System.Data;
using System.Data.SqlClient;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Resources;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Business Logic for WorkorderTravel.
	/// </summary>
	[Serializable()]
		public class WorkorderItemTravel : BusinessBase
		{
            #region properties

            #region READONLY, RIGHTS, C/U BOILERPLATE

            /// <summary>
            /// Set by Fetch from the user's rights and by SetReadOnly. While it is true, every
            /// public property setter throws through ThrowSetError instead of changing state.
            /// </summary>
            private bool bReadOnly;

            /// <summary>
            /// Raises a SecurityException whose localized message names this object type. It never
            /// returns, so a setter that calls it stops before touching its field.
            /// </summary>
            private void ThrowSetError()
            {
                throw new System.Security.SecurityException(
                    string.Format(
                    LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"),
                    LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItemTravel")
                    ));
            }


            /// <summary>
            /// Return true if this object is readonly
            /// </summary>
            public bool ReadOnly
            {
                get { return bReadOnly; }
            }

            public override string ToString()
            {
                // No separator is added, so the result is the type name followed directly by the
                // GUID text.
                return "WorkorderItemTravel" + mID.ToString();
            }

            /// <summary>
            /// Identity is the ID alone, so two instances with the same ID are equal even when
            /// every other field differs. The exact runtime types must also match.
            /// </summary>
            public override bool Equals(Object obj)
            {
                if (obj == null || GetType() != obj.GetType()) return false;
                WorkorderItemTravel o = (WorkorderItemTravel)obj;
                return this.mID == o.mID;
            }

            public override int GetHashCode()
            {
                // Hashes the same text that ToString builds, so equal IDs give equal hash codes,
                // which keeps this consistent with Equals.
                return ("WorkorderItemTravel" + mID.ToString()).GetHashCode();
            }

            #endregion READONLY, RIGHTS, C/U BOILERPLATE

            #region INTERNAL MEMBER VARIABLES

            /// <summary>
            /// Record identity and audit fields. Fetch overwrites them from the row; Update writes
            /// Created only on insert and writes Modified on every save.
            /// </summary>
            private System.Guid mID;
            private SmartDate mCreated;
            private SmartDate mModified;
            private System.Guid mCreator;
            private System.Guid mModifier;
            #endregion

            #region INTERNAL MEMBER VARIABLES
            /// <summary>
            /// Strings start empty rather than null, so the setters' comparisons and the Update
            /// parameters have a value before anything is assigned.
            /// </summary>
            private string mNotes = "";
            private System.Guid mWorkorderItemID;
            private System.Guid mUserID;
            private SmartDate mTravelStartDate;
            private SmartDate mTravelStopDate;
            private System.Guid mTravelRateID;
            private decimal mTravelRateQuantity;
            private decimal mNoChargeQuantity;
            private string mTravelDetails = "";
            private decimal mDistance;
            private System.Guid mTaxRateSaleID;
            /// <summary>
            /// Guid.Empty means the entry is not banked. IsBanked, ApplyToServiceBank and
            /// ApplyToServiceBankAuto all test for that value.
            /// </summary>
            private System.Guid mServiceBankID;

            #endregion

            #region CONSTRUCTOR

            /// <summary>
            /// Private, so instances are made only through NewItem or GetItem. The defaults set
            /// here are what a new entry carries until the caller sets its fields.
            /// </summary>
            private WorkorderItemTravel()
            {
                //Set to read / write initially so that properties can be set
                bReadOnly = false;

                //Child object
                MarkAsChild();

                //New ID
                mID = Guid.NewGuid();

                // Both travel dates start empty, which lets the first date assigned through the
                // public properties fill in the other end with the default span.
                mTravelStartDate = new SmartDate();
                mTravelStopDate = new SmartDate();

                //Set record history to defaults
                mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
                // Modified stays empty and the creator and modifier stay unset until Update stamps
                // them on save.
                mModified = new SmartDate();
                mCreator = Guid.Empty;
                mModifier = Guid.Empty;

                // The entry starts unbanked. The tax rate below is copied from the global default
                // and can be changed through TaxRateSaleID.
                mServiceBankID = Guid.Empty;

                //Default tax rate from global settings
                mTaxRateSaleID = AyaBizUtils.GlobalSettings.TaxRateSaleID;
            }

            #endregion

            #region PUBLIC PROPERTIES USED BY WEBAPI

            //***** identity/audit
            public System.Guid ID { get { return mID; } }
            /// <summary>
            /// Audit dates are exposed as display text rather than as SmartDate values.
            /// </summary>
            public string Created { get { return mCreated.ToString(); } }
            public string Modified { get { return mModified.ToString(); } }
            public System.Guid Creator { get { return mCreator; } }
            public System.Guid Modifier { get { return mModifier; } }

            //***** plain ole context sensitive properties
            public string Notes
            {
                get { return mNotes; }
                set
                {
                    // This is the pattern every public setter follows: refuse if read-only, then
                    // assign and mark dirty only on a real change. Assigning an equal value leaves
                    // IsDirty as it was.
                    if (bReadOnly) ThrowSetError();
                    if (mNotes != value)
                    {
                        mNotes = value;
                        MarkDirty();
                    }
                }
            }


            public System.Guid UserID
            {
                get { return mUserID; }
                set
                {
                    if (bReadOnly) ThrowSetError();
                    if (mUserID != value)
                    {
                        mUserID = value;
                        MarkDirty();
                    }
                }
            }

            public decimal TravelRateQuantity
            {
                get { return mTravelRateQuantity; }
                set
                {
                    if (bReadOnly) ThrowSetError();
                    if (mTravelRateQuantity != value)
                    {
                        mTravelRateQuantity = value;
                        MarkDirty();
                    }
                }
            }

            public decimal NoChargeQuantity
            {
                get { return mNoChargeQuantity; }
                set
                {
                    if (bReadOnly) ThrowSetError();
                    if (mNoChargeQuantity != value)
                    {
                        mNoChargeQuantity = value;
                        MarkDirty();
                    }
                }
            }

            /// <summary>
            /// Typed as object because the value passes through SmartDate.DBValue in both
            /// directions, so callers deal in the database form of the date.
            /// </summary>
            public object TravelStartDate
            {
                get { return mTravelStartDate.DBValue; }
                set
                {
                    if (bReadOnly) ThrowSetError();
                    // AyaBizUtils.SmartDateEquals decides whether the new value differs. When it
                    // does not, nothing changes and the object stays clean.
                    if (!AyaBizUtils.SmartDateEquals(mTravelStartDate, value))
                    {
                        mTravelStartDate.DBValue = value;

                        //Set default stop if needed
                        if (!mTravelStartDate.IsEmpty && mTravelStopDate.IsEmpty)
                        {
                            if (AyaBizUtils.GlobalSettings.TravelDfltTimeSpan != 0)
                            {
                                mTravelStopDate.Date = mTravelStartDate.Date.AddMinutes(AyaBizUtils.GlobalSettings.TravelDfltTimeSpan);
                            }
                        }

                        MarkDirty();
                    }
                }
            }

            public object TravelStopDate
            {
                get { return mTravelStopDate.DBValue; }
                set
                {
                    if (bReadOnly) ThrowSetError();
                    if (!AyaBizUtils.SmartDateEquals(mTravelStopDate, value))
                    {
                        mTravelStopDate.DBValue = value;

                        //Set default start if needed
                        if (!mTravelStopDate.IsEmpty && mTravelStartDate.IsEmpty)
                        {
                            if (AyaBizUtils.GlobalSettings.TravelDfltTimeSpan != 0)
                            {
                                mTravelStartDate.Date = mTravelStopDate.Date.AddMinutes(-AyaBizUtils.GlobalSettings.TravelDfltTimeSpan);
                            }
                        }

                        MarkDirty();
                    }
                }
            }
            
            //Separate logic from the web logic since a labor entry going over days messes up things like rateCHarge/warranty calcs
            internal DateTime dtTravelStartDate
            {
                // Gives internal DateTime access to the start. Unlike TravelStartDate, this setter
                // neither checks the read-only flag nor fills in the stop date.
                get { return mTravelStartDate.Date; }
                set
                {
                    if (mTravelStartDate.Date != value)
                    {
                        mTravelStartDate.Date = value;
                        MarkDirty();
                    }
                }
            }

            internal DateTime dtTravelStopDate
            {
                // Works like dtTravelStartDate for the stop time: there is no read-only check and
                // no default start.
                get { return mTravelStopDate.Date; }
                set
                {
                    if (mTravelStopDate.Date != value)
                    {
                        mTravelStopDate.Date = value;
                        MarkDirty();
                    }
                }
            }


            public System.Guid TravelRateID
            {
                get { return mTravelRateID; }
                set
                {
                    if (bReadOnly) ThrowSetError();
                    if (mTravelRateID != value)
                    {
                        mTravelRateID = value;
                        MarkDirty();
                    }
                }
            }

            public string TravelDetails
            {
                get { return mTravelDetails; }
                set
                {
                    if (bReadOnly) ThrowSetError();
                    if (mTravelDetails != value)
                    {
                        mTravelDetails = value;
                        // The rule is asserted after the value is stored. A string over 255
                        // characters is therefore kept, but it leaves the object invalid until it
                        // is shortened; exactly 255 passes. The rule is re-evaluated on each
                        // change.
                        BrokenRules.Assert("TravelDetailsLength", "Error.Object.FieldLengthExceeded255,WorkorderItemTravel.Label.TravelDetails", "TravelDetails", (value.Length > 255));
                        MarkDirty();
                    }
                }
            }

            /// <summary>
            /// This property is read-only. The value is set by NewItem from the parent item or by
            /// Fetch from the row, and Update writes it back.
            /// </summary>
            public System.Guid WorkorderItemID
            {
                get { return mWorkorderItemID; }
            }

            public System.Guid TaxRateSaleID
            {
                get { return mTaxRateSaleID; }
                set
                {
                    if (bReadOnly) ThrowSetError();
                    if (mTaxRateSaleID != value)
                    {
                        mTaxRateSaleID = value;
                        MarkDirty();
                    }
                }
            }

        #endregion PUBLIC PROPERTIES USED BY WEBAPI

        #region PROPERTIES AND METHODS USED BY UI

        /// <summary>
        /// Sets the flag directly, with no rights check. The collection's SetReadOnly calls this
        /// after applying its own rights test.
        /// </summary>
        public void SetReadOnly(bool RO)
        {
            bReadOnly = RO;
        }
            public decimal Distance
            {
                get { return mDistance; }
                set
                {
                    if (bReadOnly) ThrowSetError();
                    if (mDistance != value)
                    {
                        mDistance = value;
                        MarkDirty();
                    }
                }
            }


            //APPLY/REVERSE SERVICE BANK
            public void ApplyToServiceBank(TypeAndID tid, decimal TravelRate, string Description)
            {
                // Only one bank entry is allowed per travel entry, so a second call while already
                // linked throws with the localized rebank warning.
                if (mServiceBankID != System.Guid.Empty)
                {
                    throw new System.ApplicationException(LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemLabor.Label.UI.ReBankWarning"));
                }
                ServiceBank sb = ServiceBank.NewItem();
                sb.AppliesToRootObjectID = tid.ID;
                sb.AppliesToRootObjectType = tid.RootObjectType;
                // Bank amounts are negative debits. Example: TravelRate 50 and quantity 2 give
                // Currency -100 and Hours -2, with one incident removed.
                sb.Currency = -(TravelRate * mTravelRateQuantity);
                sb.Incidents = -1;
                sb.Hours = -(mTravelRateQuantity);
                sb.Description = LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItemTravel") + " (" + Description + ")";
                // The bank entry is dated by the travel stop time. It points back to this entry by
                // ID and type, the same pair that ApplyToServiceBankAuto later passes to
                // ServiceBankCheckAlreadyBanked.
                sb.EffectiveDate = mTravelStopDate.DBValue;
                sb.SourceRootObjectID = ID;
                sb.SourceRootObjectType = RootObjectTypes.WorkorderItemTravel;
                // The bank entry is saved at once. Only its ID is kept here, and that ID reaches
                // the database when Update writes aServiceBankID.
                sb.Save();
                //can't update via cache until Update method below, so we don't due to high risk of index conflicts, see design document for banking
                mServiceBankID = sb.ID;
                MarkDirty();
            }

            public bool IsBanked
            {
                get { return (mServiceBankID != System.Guid.Empty); }
            }

            public void ApplyToServiceBankAuto(Workorder w)
            {
                // The work order resolves what, if anything, this item can be banked against. A
                // null result or a type of Nothing means no bank applies, and the method returns
                // without doing anything.
                TypeAndID tid = w.BankableResolved(mWorkorderItemID);
                if (tid == null || tid.RootObjectType == RootObjectTypes.Nothing) return;

                //no rate or no rate entered?
                if (this.mTravelRateID == System.Guid.Empty) return;
                // The method skips when no rate is chosen or the quantity is zero, because there
                // is nothing to charge. It also skips when the entry is already linked, so later
                // edits never re-bank it.
                if (this.mTravelRateQuantity == 0) return; //no labor attached, SKIP

                //already applied?
                //If this is already banked, skip for current entry, individual user adjustments are not to change serv bank
                if (mServiceBankID != System.Guid.Empty) return;

                // Looks up the single rate by ID and takes its Charge as the per-unit amount
                // passed to ApplyToServiceBank.
                RatePickList.RatePickListInfo RInfo = RatePickList.GetListOfOneSpecificRate(this.mTravelRateID)[0];
                decimal rc = RInfo.Charge;


                //cheap outt after calculations, look for previous applications, 
                //if found, restore them and bail
                Guid savedbankid = ServiceBankCheckAlreadyBanked.GetBankID(mID, RootObjectTypes.WorkorderItemTravel);
                // An existing bank record whose source is this entry is re-linked instead of
                // creating a second debit.
                if (savedbankid != Guid.Empty)
                {
                    ApplyServiceBankID(savedbankid);
                    return;
                }

                // The description carries the work order's service number, for example the
                // localized work order label followed by 1042.
                ApplyToServiceBank(tid, rc, LocalizedTextTable.GetLocalizedTextDirect("O.Workorder") + " " + w.WorkorderService.ServiceNumber.ToString());
            }

            /// <summary>
            /// Links to an existing bank record without creating one. Assigning the current ID does
            /// nothing and leaves the object clean.
            /// </summary>
            public void ApplyServiceBankID(System.Guid serviceBankID)
            {
                //this is used by the webapi
                //can't update via cache until Update method below, so we don't due to high risk of index conflicts, see design document for banking
                if (mServiceBankID != serviceBankID)
                {
                    mServiceBankID = serviceBankID;
                    MarkDirty();
                }
            }
            public System.Guid ServiceBankID
            {
                get { return mServiceBankID; }
            }

            #endregion

            #endregion

            #region SEARCH

        /// <summary>
        /// Get search result data for the generic ASP.NET based search page
        /// </summary>
        /// <param name="ID">GUID of travel item to retrieve result from</param>
        /// <param name="searchTerms">The terms to search on, this should be already broken down as an array of strings</param>
        /// <returns>A summary object of the travel item with context to search terms</returns>
        public static SearchResult GetSearchResult(System.Guid ID, string[] searchTerms)
        {
            //the parent criteria for security is checked in the workorderitem with regard to client region
            Guid woID = WorkorderIDFetcher.GetWorkorderByRelative(RootObjectTypes.WorkorderItemTravel, ID);

            //exit quick if no rights to parent workorder
            if (Workorder.RightsToWorkorder(woID) < SecurityLevelTypes.ReadOnly)
                return new SearchResult();

            // Every early exit returns an empty SearchResult. That happens when the user has no
            // read rights to the parent work order, when no row matches the ID, or when the client
            // is outside the user's region.
            SearchResult result = new SearchResult();

			string txt = "";
			SmartDate createDate = new SmartDate();
			SmartDate modifyDate = new SmartDate();
			Guid creator = Guid.Empty;
			Guid modifier = Guid.Empty;

			//fill in the data
			SafeDataReader dr=null;
			try
			{
                // Fetches one row: the travel text and audit columns, plus the client name and
                // region and each work order number column. Only the number matching the work
                // order type is used. Left joins keep the row even when the work order or client
                // is absent.
                dr = DBUtil.GetReaderFromSQLString("SELECT AWORKORDERITEMTRAVEL.aID, AWORKORDERITEMTRAVEL.aCreator, " +
                    "AWORKORDERITEMTRAVEL.aModifier, AWORKORDERITEMTRAVEL.aCreated, AWORKORDERITEMTRAVEL.aModified, AWORKORDERITEMTRAVEL.aNotes, " +
                    "AWORKORDERITEMTRAVEL.aTravelDetails, AWORKORDERSERVICE.ASERVICENUMBER, " +
                    "AWORKORDERQUOTE.AQUOTENUMBER, AWORKORDERPREVENTIVEMAINTENANCE.APREVENTIVEMAINTENANCENUMBER, " +
                    "ACLIENT.ANAME AS ACLIENTNAME, aClient.aRegionID AS ACLIENTREGION, " +
					"AWORKORDER.aWorkorderType " +
					"FROM AWORKORDERITEMTRAVEL " +
					"INNER JOIN AWORKORDERITEM ON AWORKORDERITEMTRAVEL.AWORKORDERITEMID = AWORKORDERITEM.AID " +
					"LEFT OUTER JOIN AWORKORDER ON AWORKORDERITEM.AWORKORDERID = AWORKORDER.AID " +
					"LEFT OUTER JOIN ACLIENT ON AWORKORDER.ACLIENTID = ACLIENT.AID " +
					"LEFT OUTER JOIN AWORKORDERPREVENTIVEMAINTENANCE ON AWORKORDER.AID = AWORKORDERPREVENTIVEMAINTENANCE.AWORKORDERID " +
					"LEFT OUTER JOIN AWORKORDERQUOTE ON AWORKORDER.AID = AWORKORDERQUOTE.AWORKORDERID " +
					"LEFT OUTER JOIN AWORKORDERSERVICE ON AWORKORDER.AID = AWORKORDERSERVICE.AWORKORDERID " +
					"WHERE (AWORKORDERITEMTRAVEL.aID = @ID)", ID
                );

                if (dr.Read())
				{
                    //If the user doesn't belong to this region, skip this
                    if (!AyaBizUtils.InYourRegion(dr.GetGuid("ACLIENTREGION")))
                        return new SearchResult();

                    // Only the three listed work order types set a description. Any other type
                    // leaves the description unset, while the extract and rank are still filled.
                    switch (((WorkorderTypes) dr.GetInt16("aWorkorderType")))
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

					// Details and notes are joined with a space, and the Trim below removes the
					// stray space when either of them is empty.
					txt += dr.GetString("aTravelDetails") + " " + 
						dr.GetString("aNotes");
					// Stored dates are converted to local time here, as in Fetch.
					createDate = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
					modifyDate = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
					creator = dr.GetGuid("aCreator");
					modifier = dr.GetGuid("aModifier");

				} //dr has data
				else
					return new SearchResult();
			}
			finally
			{
				// Runs on every path, including the early returns inside the try.
				if (dr != null)
					dr.Close();
			}//try

			// ExtractAndRank scores the combined text against the search terms. Its extract and
			// ranking go into the result, along with this entry's ID and type as the ancestor.
			ExtractAndRank EAR = new ExtractAndRank();
			EAR.Process(txt.Trim(),searchTerms);

            //package the data like this
            result.Extract = EAR.Extract;
            result.Rank = EAR.Ranking;
            result.AncestorRootObjectID = ID;
            result.AncestorRootObjectType = RootObjectTypes.WorkorderItemTravel;
            result.Created = createDate;
            result.Modified = modifyDate;
            result.Creator = creator;
            result.Modifier = modifier;

			return result;

		}//GetSearchResult

			#endregion


			#region Factory Methods

			/// <summary>
			/// Creation is allowed in generator mode, or when both the parent item's header rights
			/// and the user's right to travel items are above ReadOnly; otherwise a localized
			/// SecurityException is thrown. The new entry is tied to its parent through the
			/// parent's ID.
			/// </summary>
			internal static WorkorderItemTravel NewItem(WorkorderItem obj)
			{
                //The base UserRights for the parent workorder has been checked at a higher level
                //only checked for generator and rights on this object type because it is a dependent object with no independent editing
                //meaning that no matter what your rights to so called "travel" items it only matters what you have
                //set for workorder items normal editing

                if (AyaBizUtils.IsGenerator || (obj.mHeaderRights > SecurityLevelTypes.ReadOnly && AyaBizUtils.Right("Object.WorkorderItemTravel") > (int)SecurityLevelTypes.ReadOnly)) //if in generator mode or has right to work in it
                {
                    WorkorderItemTravel wo = new WorkorderItemTravel();
                    wo.mWorkorderItemID = obj.ID;
                    return wo;
                }
                else
                    throw new System.Security.SecurityException(
                    string.Format(
                    LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"),
                    LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItemTravel")
                    ));
            }
            /// <summary>
            /// Reading needs less than creating, because both rights only have to exceed NoAccess.
            /// Fetch then decides whether the loaded entry is read-only.
            /// </summary>
            internal static WorkorderItemTravel GetItem(SafeDataReader dr, WorkorderItem obj)
			{
                //The base UserRights for the parent workorder has been checked at a higher level
                //only checked for generator and rights on this object type because it is a dependent object with no independent editing
                //meaning that no matter what your rights to so called "travel" items it only matters what you have
                //set for workorder items normal editing

                if (obj.mHeaderRights > SecurityLevelTypes.NoAccess && AyaBizUtils.Right("Object.WorkorderItemTravel") > (int)SecurityLevelTypes.NoAccess)
                {
                    WorkorderItemTravel wo = new WorkorderItemTravel();
                    wo.Fetch(dr);
                    return wo;
                }
                else
                    throw new System.Security.SecurityException(
                    string.Format(
                    LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"),
                    LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItemTravel")
                    ));
            }            

			/// <summary>
			/// Fetch data from a datareader
			/// </summary>
			/// <param name="dr"></param>
			protected void Fetch(SafeDataReader dr)
			{
                // Reads the reader's current row, so the caller must already have called Read.
                // Dates are converted to local time. Users below ReadWrite on travel items get a
                // read-only object, and MarkOld leaves it clean and not new.
                mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                mCreator = dr.GetGuid("aCreator");
                mModifier = dr.GetGuid("aModifier");
                mID = dr.GetGuid("aID");
                mNotes = dr.GetString("aNotes");
                mNoChargeQuantity = dr.GetDecimal("aNoChargeQuantity");
                mTravelDetails = dr.GetString("aTravelDetails");
                mTravelRateID = dr.GetGuid("aTravelRateID");
                mTravelRateQuantity = dr.GetDecimal("aTravelRateQuantity");
                mTravelStartDate = DBUtil.ToLocal(dr.GetSmartDate("aTravelStartDate"));
                mTravelStopDate = DBUtil.ToLocal(dr.GetSmartDate("aTravelStopDate"));
                mUserID = dr.GetGuid("aUserID");
                mWorkorderItemID = dr.GetGuid("aWorkorderItemID");
                mDistance = dr.GetDecimal("aDistance");
                mTaxRateSaleID = dr.GetGuid("aTaxRateSaleID");
                mServiceBankID = dr.GetGuid("aServiceBankID");
                //READONLY and Flagging
                bReadOnly = (AyaBizUtils.Right("Object.WorkorderItemTravel") < (int)SecurityLevelTypes.ReadWrite);
                //mark clean and old as we are filling it from the database
                MarkOld();
			}

			/// <summary>
			/// Private helper to update information to the database
			/// </summary>
			/// <param name="tr">Current transaction</param>
			internal void Update(WorkorderItem obj, IDbTransaction tr)
			{
				// A clean object is skipped entirely, so an unchanged entry causes no database
				// work.
				if (!this.IsDirty) return;

                // For a row already in the database, this check runs before both delete and
                // update, so a row changed elsewhere since it was fetched is caught before either
                // action.
                if (!IsNew)
                {
                    /* 
                     * SQL Concurrency checking
                     * 
                     * Check the database to see if the updated date stamp for this
                     * record is the same as when it was fetched to prevent concurrency
                     * collisions.
                     * 
                     * */
                    DBUtil.CheckSafeToUpdateInsideTransaction(mModified.Date, mID, "aWorkorderItemTravel", tr);
                }

                // A deleted entry that was never saved needs no SQL. A saved one first reverses
                // its bank entry, and then its row and its keywords are removed, all in the
                // caller's transaction.
                if (IsDeleted)
				{
                    if (!IsNew)
                    {
                        //Adjust bank if needed
                        if (mServiceBankID != System.Guid.Empty)
                        {
                            ServiceBank.ReverseItem(mServiceBankID, tr);
                        }
                        DBCommandWrapper cmdDelete = DBUtil.GetCommandFromSQL("DELETE FROM aWorkorderItemTravel WHERE aID=@ID;");
                        cmdDelete.AddInParameter("@ID", DbType.Guid, this.mID);
                        DBUtil.DB.ExecuteNonQuery(cmdDelete, tr);
                        DBUtil.RemoveKeywords(tr, RootObjectTypes.WorkorderItemTravel, mID);
                    }
					// Marks the object new after deleting, so it no longer counts as an existing
					// row.
					MarkNew();
					return;
				}

				//Set modified date and user
				DateTime curDateTime = DBUtil.CurrentWorkingDateTime;

                // Insert writes Created and sets both Creator and Modifier to the current user.
                // Update leaves aCreated and aCreator untouched and refreshes only the modifier
                // and modified columns.
                DBCommandWrapper cmd = null;

				if (this.IsNew)
				{
                    
						cmd = DBUtil.GetCommandFromSQL("INSERT INTO aWorkorderItemTravel (aWorkorderItemID, aID, aNotes, aUserID, aTravelStartDate, aTravelStopDate, aTravelRateID, aTravelDetails, aTravelRateQuantity, aNoChargeQuantity, aDistance, aServiceBankID, aTaxRateSaleID, aCreated,aModified,aCreator, aModifier) VALUES (@WorkorderItemID,@ID,@Notes,@UserID, @TravelStartDate,@TravelStopDate, @TravelRateID, @TravelDetails,@TravelRateQuantity,@NoChargeQuantity, @Distance,@ServiceBankID,@TaxRateSaleID,@Created,@Modified,@CurrentUserID,@CurrentUserID)");
				}
				else
				{
                    cmd = DBUtil.GetCommandFromSQL("UPDATE aWorkorderItemTravel SET aWorkorderItemID=@WorkorderItemID, aID=@ID, aNotes=@Notes, aUserID=@UserID, aTravelStartDate=@TravelStartDate, aTravelStopDate=@TravelStopDate, aTravelRateID=@TravelRateID, aTravelDetails=@TravelDetails, aTravelRateQuantity=@TravelRateQuantity, aNoChargeQuantity=@NoChargeQuantity, aDistance=@Distance,aServiceBankID=@ServiceBankID, aTaxRateSaleID=@TaxRateSaleID, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");	
				}
                // Parameters are bound by name, and the same set serves both the insert and the
                // update statement.
                cmd.AddInParameter("@ID", DbType.Guid, this.mID);
                cmd.AddInParameter("@WorkorderItemID", DbType.Guid, mWorkorderItemID);
                cmd.AddLargeStringInParameter("@Notes", mNotes);
                cmd.AddInParameter("@NoChargeQuantity", DbType.Decimal, mNoChargeQuantity);
                cmd.AddInParameter("@TravelDetails", DbType.String, mTravelDetails);
                cmd.AddInParameter("@TravelRateID", DbType.Guid, mTravelRateID);
                cmd.AddInParameter("@TravelRateQuantity", DbType.Decimal, mTravelRateQuantity);
                // Travel dates are converted to UTC on the way out, the reverse of the ToLocal
                // calls in Fetch.
                cmd.AddInParameter("@TravelStartDate", DbType.DateTime, DBUtil.ToUTC(mTravelStartDate).DBValue);
                cmd.AddInParameter("@TravelStopDate", DbType.DateTime, DBUtil.ToUTC(mTravelStopDate).DBValue);
                cmd.AddInParameter("@UserID", DbType.Guid, mUserID);
                cmd.AddInParameter("@Distance", DbType.Decimal, mDistance);
                cmd.AddInParameter("@ServiceBankID", DbType.Guid, mServiceBankID);
                cmd.AddInParameter("@TaxRateSaleID", DbType.Guid, mTaxRateSaleID);
                cmd.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);

                cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
                cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(curDateTime));
                DBUtil.DB.ExecuteNonQuery(cmd, tr);

                // Keywords are rebuilt from the notes and travel details after the row is written;
                // IsNew is read here before MarkOld below clears it. Afterwards mModified takes
                // the new stamp, so the next concurrency check on this object compares against
                // what was just written.
                DBUtil.ProcessKeywords(tr, mID, RootObjectTypes.WorkorderItemTravel, IsNew, AyaBizUtils.Break(false, mNotes, mTravelDetails));

                //mark old
                this.MarkOld();

				//reset created modified date
				this.mModified.Date = curDateTime;
			}

			#endregion


		}//WorkOrderTravel

}//namespace
