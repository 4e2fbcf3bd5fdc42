/*
 * Represents one work order header of any of six kinds: service, quote, preventive maintenance,
 * and a template of each. Each header owns a child record for its kind, a collection of items with
 * their labor, travel, parts and other children, and attached documents. Static factories check
 * rights and then either create blank workorders, copy templates, quotes, PM records or single
 * items into new workorders, or load existing ones through the data portal, which first resolves
 * any descendant ID to its workorder. DataPortal_Fetch reads the header, the kind's child, the
 * items and the documents, then sets the read-only state from rights and the closed and completed
 * flags. DataPortal_Update saves or deletes the whole tree in one serializable transaction, then
 * records MRU entries and raises notification events. Setters refuse changes while the object is
 * read-only, and IsValid and IsDirty combine the header with the child that matches the current
 * kind.
 */
using System;
using System.Text;
using System.Data;
using System.Collections.Generic;

using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Workorder
    /// </summary> 
    [Serializable()]
    public class Workorder : BusinessBase
    {

        #region Attributes
        /// <summary>
        /// Set at the end of a fetch when the caller's rights for this kind are below ReadWrite.
        /// While it is true, every guarded setter throws through ThrowSetError and
        /// CreateLaborFromScheduledUser returns Guid.Empty. The Closed setter clears it when a
        /// workorder is reopened, so the items can be unlocked.
        /// </summary>
        private bool bReadOnly;
        /// <summary>
        /// Generated in the constructor and replaced by the stored aID on fetch. Equals and
        /// GetHashCode depend on it alone.
        /// </summary>
        private Guid mID;
        /// <summary>
        /// Held in local time: fetch converts the stored value with DBUtil.ToLocal, and an insert
        /// converts it back with DBUtil.ToUTC.
        /// </summary>
        private SmartDate mCreated;
        /// <summary>
        /// Empty until the first save. After each successful insert or update it holds the
        /// timestamp that was written, and the next update passes it to DBUtil.CheckSafeToUpdate.
        /// </summary>
        private SmartDate mModified;
        private Guid mCreator;
        private Guid mModifier;
        /// <summary>
        /// Attached documents. They count toward IsValid and IsDirty and are saved inside the same
        /// transaction as the header.
        /// </summary>
        private AssignedDocs mDocs;
        private Guid mClientID;
        private Guid mProjectID;
        private bool mOnsite;
        private Guid mRegionID;
        private Guid mFormLayoutID;
        private WorkorderTypes mWorkorderType;
        private Guid mWorkorderCategoryID;
        /// <summary>
        /// Only one of mQuote, mService and mWorkorderPreventiveMaintenance is created, chosen by
        /// mWorkorderType in NewItem or DataPortal_Fetch. The other two stay null, so code must
        /// check the kind before touching them.
        /// </summary>
        private WorkorderQuote mQuote;
        private WorkorderService mService;
        private WorkorderPreventiveMaintenance mWorkorderPreventiveMaintenance;
        /// <summary>
        /// Replaced as a whole on fetch. SetReadOnly on this collection locks or unlocks every item
        /// when the service is completed, closed or reopened.
        /// </summary>
        private WorkorderItems mWorkorderItems;
        /// <summary>
        /// Copied from the global settings in the constructor and not reread on fetch. The copy
        /// factories below read GlobalSettings.UseInventory directly instead.
        /// </summary>
        private bool mUseInventory;
        private bool mServiceCompleted;
        private bool mClosed;
        /// <summary>
        /// Internal so the conversion factories in this class can set them. They record the quote
        /// or PM child that a service workorder was generated from, and they are written to
        /// aFromQuoteID and aFromPMID.
        /// </summary>
        internal Guid mFromQuoteID;
        internal Guid mFromPMID;
        /// <summary>
        /// The caller's right for this workorder's kind, looked up from the kind's root object type
        /// when the object is created or fetched. Most Is* properties compare against it.
        /// </summary>
        internal SecurityLevelTypes mRights;
        /// <summary>
        /// On a template, makes CopyTemplateToWorkorder take part cost and retail from the current
        /// part list instead of the template's stored cost and price.
        /// </summary>
        private bool mTemplateFreshPrice;
        /// <summary>
        /// Cache pair used by ContractResolved. Once the flag is set, the stored contract is
        /// returned without another lookup, even when the stored value is null.
        /// </summary>
        private Contract mResolvedContract;
        private bool mContractHasBeenResolved;
        /// <summary>
        /// Null until CanWiki is first read; after that it holds the answer, so
        /// WikiPage.ShowWikiLink runs once per object.
        /// </summary>
        private bool? bCanWiki;
        /// <summary>
        /// Captured inside DataPortal_Update before MarkOld clears IsNew. The notification code
        /// after the commit uses it to tell that the save was an insert.
        /// </summary>
        private bool bWasNew;
        /// <summary>
        /// The string fields start as empty strings rather than null. ClientID's setter tests
        /// CustomerContactName against "" to decide whether to fill it from the client.
        /// </summary>
        private string mInternalReferenceNumber = "";
        private string mCustomerReferenceNumber = "";
        private string mCustomerContactName = "";
        private string mSummary = "";
        private string mTemplateDescription = "";
        #endregion

        #region Constructor
        /// <summary>
        /// Private, so outside code gets instances only through the static factories, which then
        /// set the kind, add the kind's child and add the first item. The values here are the
        /// defaults a brand-new header has before that.
        /// </summary>
        private Workorder()
        {
            bReadOnly = false;
            // The ID exists before any save, and an insert writes it as aID.
            mID = Guid.NewGuid();
            mWorkorderItems = WorkorderItems.NewItems();
            mRegionID = Region.DefaultRegionID;
            // The creation time comes from DBUtil.CurrentWorkingDateTime, the same clock
            // DataPortal_Update uses for the modification stamp.
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;
            mUseInventory = AyaBizUtils.GlobalSettings.UseInventory;
            mClosed = false;
            mServiceCompleted = false;
            mDocs = AssignedDocs.NewItems();
            // New workorders default to onsite; a fetch overwrites this with the stored value.
            mOnsite = true;
            mTemplateFreshPrice = false;
        }
        #endregion

        public Guid ID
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
        public Guid Creator
        {
            get { return mCreator; }
        }
        public Guid Modifier
        {
            get { return mModifier; }
        }
        public AssignedDocs Docs
        {
            get { return mDocs; }
        }
        public Guid WorkorderCategoryID
        {
            get { return mWorkorderCategoryID; }
            // Setters here follow one pattern: throw when read-only, then assign and call
            // MarkDirty only if the value differs. Assigning the current value leaves IsDirty
            // unchanged.
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mWorkorderCategoryID != value)
                {
                    mWorkorderCategoryID = value;
                    MarkDirty();
                }
            }
        }
        public Guid ClientID
        {
            get { return mClientID; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mClientID != value)
                {
                    mClientID = value;
                    // When the contact name is still empty, it is filled from the newly chosen
                    // client's Contact. Once a contact name exists, changing the client keeps it.
                    // The name is set through the property, so it is subject to the same read-only
                    // check.
                    if (this.CustomerContactName == "")
                    {
                        Client C = Client.GetItemNoMRU(value);
                        this.CustomerContactName = C.Contact;
                        C = null;
                    }
                    MarkDirty();
                }
            }
        }
        public string Summary
        {
            get { return mSummary; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mSummary != value)
                {
                    mSummary = value;
                    MarkDirty();
                }
            }
        }
        public Guid FormLayoutID
        {
            get { return mFormLayoutID; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mFormLayoutID != value)
                {
                    mFormLayoutID = value;
                    MarkDirty();
                }
            }
        }
        public Guid ProjectID
        {
            get { return mProjectID; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mProjectID != value)
                {
                    mProjectID = value;
                    MarkDirty();
                }
            }
        }
        public string InternalReferenceNumber
        {
            get { return mInternalReferenceNumber; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mInternalReferenceNumber != value)
                {
                    mInternalReferenceNumber = value;
                    MarkDirty();
                }
            }
        }
        public string CustomerReferenceNumber
        {
            get { return mCustomerReferenceNumber; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mCustomerReferenceNumber != value)
                {
                    mCustomerReferenceNumber = value;
                    MarkDirty();
                }
            }
        }
        public bool Onsite
        {
            get { return mOnsite; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mOnsite != value)
                {
                    mOnsite = value;
                    MarkDirty();
                }
            }
        }
        public string CustomerContactName
        {
            get { return mCustomerContactName; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mCustomerContactName != value)
                {
                    mCustomerContactName = value;
                    MarkDirty();
                }
            }
        }

        public WorkorderTypes WorkorderType
        {
            get { return mWorkorderType; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mWorkorderType != value)
                {
                    // Only the field changes here. The kind-specific child is created by NewItem
                    // right after it sets this property, not by the setter.
                    mWorkorderType = value;
                    MarkDirty();
                }
            }
        }

        public string TemplateDescription
        {
            get { return mTemplateDescription; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mTemplateDescription != value)
                {
                    mTemplateDescription = value;
                    // The rule is re-evaluated on each change: a value over 255 characters breaks
                    // TemplateDescriptionLength and makes IsValid false, and a later value of 255
                    // or fewer clears it.
                    BrokenRules.Assert("TemplateDescriptionLength", "Error.Object.FieldLengthExceeded255,Workorder.Label.TemplateDescription", "TemplateDescription",
                    value.Length > 255);
                    MarkDirty();
                }
            }
        }
        public Guid RegionID
        {
            get { return mRegionID; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                // Only templates take a new region here. For the other kinds the assignment does
                // nothing and raises no error, so their region stays at Region.DefaultRegionID
                // from the constructor or at the fetched value.
                if (IsTemplate)
                {
                    if (mRegionID != value)
                    {
                        mRegionID = value;
                        // Assigning Guid.Empty breaks RegionIDRequired, and IsValid stays false
                        // until a non-empty region is set.
                        BrokenRules.Assert("RegionIDRequired", "Error.Object.RequiredFieldEmpty,O.Region", "RegionID",
                        value == Guid.Empty);
                        MarkDirty();
                    }
                }
            }
        }
        public WorkorderPreventiveMaintenance WorkorderPreventiveMaintenance
        {
            get { return mWorkorderPreventiveMaintenance; }
        }
        public WorkorderService WorkorderService
        {
            get { return mService; }
        }
        public WorkorderItems WorkorderItems
        {
            get { return mWorkorderItems; }
        }
        public WorkorderQuote WorkorderQuote
        {
            get { return mQuote; }
        }
        /// <summary>
        /// Returns the top level service banking object (not unit)
        /// </summary>
        /// <returns></returns>
        public TypeAndID BankableResolved()
        {
            // Returns null when AyaBizUtils.Lite is set or when no client is assigned. Otherwise
            // ServiceBankResolver decides from the client which object holds the banking.
            if (AyaBizUtils.Lite)
                return null;
            if (this.ClientID == Guid.Empty)
                return null;
            else
                return ServiceBankResolver.BankableObject(this.ClientID);
        }
        /// <summary>
        /// If passed workorder item returns unit if unit set for banking or client
        /// If no unit set to use banking then (if set) returns client banking info
        /// Note that this is different than an above which returns a client only with no unit on the item specified
        /// </summary>
        /// <returns></returns>
        public TypeAndID BankableResolved(Guid WorkorderItemId)
        {
            // A unit on the item is used only if that unit has UsesBanking set. Otherwise the
            // header-level result applies, and null becomes a Nothing/Guid.Empty pair, so this
            // overload never returns null. For example, an item without a unit on a workorder
            // without a client gives (Nothing, Guid.Empty).
            if (this.WorkorderItems[WorkorderItemId].HasUnit)
            {
                Unit U = Unit.GetItem(this.WorkorderItems[WorkorderItemId].UnitID);
                if (U != null)
                {
                    if (U.UsesBanking)
                        return new TypeAndID(RootObjectTypes.Unit, U.ID);
                }
            }
            TypeAndID x = this.BankableResolved();
            if (x == null)
                return new TypeAndID(RootObjectTypes.Nothing, Guid.Empty);
            return x;
        }
        /// <summary>
        /// Returns the top level service contract object (not unit)
        /// Note: can return null!
        /// </summary>
        /// <returns></returns>
        public Contract ContractResolved()
        {
            //try to get the contract for this client
            if (mContractHasBeenResolved)
                return mResolvedContract;
            // A workorder without a client records null as the resolved answer, so later calls
            // return null without a lookup.
            if (this.ClientID == Guid.Empty)
            {
                mContractHasBeenResolved = true;
                return null;
            }
            // The client's contract is looked up once through ContractResolver and cached by the
            // two fields.
            mResolvedContract = ContractResolver.ResolvedContract(mClientID);
            mContractHasBeenResolved = true;
            return mResolvedContract;
        }
        /// <summary>
        /// Returns the guid of the top level service contract object (not unit) or Guid.Empty if there is none
        /// </summary>
        /// <returns></returns>
        public Guid ContractIDResolved()
        {
            // Shares ContractResolved's cache; Guid.Empty here means there is no contract.
            Contract C = this.ContractResolved();
            if (C == null)
                return Guid.Empty;
            return C.ID;
        }
        public bool UseInventory
        {
            get
            {
                return mUseInventory;
            }
        }

        public void MoveWorkorderItem(Guid ToWorkorderID, Guid WorkorderItemID)
        {
            // Moving requires a workorder that is neither closed nor completed and ReadWrite
            // rights; otherwise ThrowSetError raises a SecurityException.
            if (mClosed || mServiceCompleted || this.Rights < SecurityLevelTypes.ReadWrite)
                ThrowSetError();
            // The tree must be saved and valid first, because the move below is a direct database
            // update of the item row. Only the state already stored is moved.
            if (IsDirty || !this.IsValid)
                throw new System.ApplicationException(LocalizedTextTable.GetLocalizedTextDirect("Workorder.Label.Error.NotMoveableUntilSavedAndValid"));

            //ensure at least ONE workorder item exists in this worksheet
            this.WorkorderItems.EnsureAtLeastOneWorkorderItem();


            // The database row is moved first. The local item is then flagged through mMoved and
            // removed from the local collection, keeping this object in step with the database.
            Workorder.WorkorderItemMover.Move(mID, ToWorkorderID, WorkorderItemID);
            try
            {
                this.WorkorderItems[WorkorderItemID.ToString()].mMoved = true;
                this.WorkorderItems.Remove(WorkorderItemID);
            }
            catch { }//tried fetching from a new record, shouldn't be possible but just in case, it's ok, don't abort at this stage
        }

        public bool ServiceCompleted
        {
            get { return mServiceCompleted; }
            set
            {
                // Only service workorders can be completed. On every other kind, including service
                // templates, the assignment is ignored without error.
                if (this.mWorkorderType != WorkorderTypes.Service)
                    return;
                // Completing needs a valid tree, but an invalid tree can still be uncompleted.
                // This check runs before the read-only check.
                if (!IsValid)
                {
                    if (value == true)
                        throw new System.ApplicationException(LocalizedTextTable.GetLocalizedTextDirect("Workorder.Label.Error.NotCompleteableDueToErrors"));
                }
                if (bReadOnly)
                    ThrowSetError();
                if (mServiceCompleted != value)
                {
                    // mServiceCompleted still holds the old value, so true here means an unlock.
                    // An unlock needs rights above ReadOnly, or a SecurityException is thrown.
                    if (mServiceCompleted)//if it's being set back to false (unlocked) do a rights check
                    {
                        if (Rights > SecurityLevelTypes.ReadOnly)
                        {
                            mServiceCompleted = value;
                            MarkDirty();
                            // Items follow the header: locking makes every item read-only and
                            // unlocking makes them editable again. For example, setting true on a
                            // valid service workorder with ReadWrite sets the flag, marks the
                            // header dirty and locks all items.
                            mWorkorderItems.SetReadOnly(mServiceCompleted);
                        }
                        else
                        {
                            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderService")));
                        }
                    }
                    else
                    {
                        mServiceCompleted = value;

                        MarkDirty();

                        mWorkorderItems.SetReadOnly(mServiceCompleted);
                    }
                }

            }
        }
        public bool Closed
        {
            get { return mClosed; }
            set
            {
                if (this.mWorkorderType != WorkorderTypes.Service)
                    return;
                // Closing is refused in this order: an invalid tree, loans not returned, part
                // requests ordered but not received, then part requests not ordered. Reopening
                // skips all four checks.
                if (value)
                {
                    if (!this.IsValid)
                        throw new System.ApplicationException(LocalizedTextTable.GetLocalizedTextDirect("Workorder.Label.Error.NotCloseableDueToErrors"));
                    if (this.HasOutstandingLoanItems)
                        throw new System.ApplicationException(LocalizedTextTable.GetLocalizedTextDirect("Workorder.Label.Error.LoanItemsNotReturned"));
                    // Both part-request checks return false when inventory is off in the global
                    // settings, so they never block closing in that case.
                    if (this.HasPartRequestsOnOrder)
                        throw new System.ApplicationException(LocalizedTextTable.GetLocalizedTextDirect("Workorder.Label.Error.PartRequestsOnOrder"));
                    if (this.HasPartRequestsUnOrdered)
                        throw new System.ApplicationException(LocalizedTextTable.GetLocalizedTextDirect("Workorder.Label.Error.PartRequestsUnOrdered"));
                }
                if (bReadOnly)
                    ThrowSetError();
                if (mClosed != value)
                {
                    mClosed = value;
                    MarkDirty();
                }

                // This block runs on every assignment while the workorder is closed, even when the
                // value did not change. Setting true again reapplies the closed status and the
                // item lock.
                if (mClosed)
                {
                    // The automatic closed status is applied only when the feature switch is on
                    // and a closed status ID is configured. It is written onto the
                    // WorkorderService child.
                    if (AyaBizUtils.AllowAutomaticClosedWorkorderStatus && AyaBizUtils.GlobalSettings.WorkorderClosedStatus != Guid.Empty)
                    {
                        this.WorkorderService.WorkorderStatusID = AyaBizUtils.GlobalSettings.WorkorderClosedStatus;
                    }
                    mWorkorderItems.SetReadOnly(true);
                }
                else
                {
                    //Note: must clear readonly and then let items as this call will succeed only if the set flag for Readonly is not set on this object
                    bReadOnly = false;
                    mWorkorderItems.SetReadOnly(false);
                }
            }
        }
        public bool TemplateFreshPrice
        {
            get { return mTemplateFreshPrice; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mTemplateFreshPrice != value)
                {
                    mTemplateFreshPrice = value;
                    MarkDirty();
                }
            }
        }
        public bool AllPartsUsed
        {
            get
            {
                // Kinds other than service report true. On a service workorder one unused part on
                // any item makes it false, and a workorder with no parts reports true.
                if (mWorkorderType != WorkorderTypes.Service)
                    return true;
                foreach (WorkorderItem X in this.WorkorderItems)
                {
                    foreach (WorkorderItemPart P in X.Parts)
                    {
                        if (!P.Used)
                            return false;
                    }
                }
                return true;
            }
        }
        public void SetAllPartsUsed()
        {
            // Other kinds are left untouched. On service workorders each part not yet used is set
            // through its Used property.
            if (mWorkorderType != WorkorderTypes.Service)
                return;
            foreach (WorkorderItem X in this.WorkorderItems)
            {
                foreach (WorkorderItemPart P in X.Parts)
                {
                    if (!P.Used)
                    {
                        P.Used = true;
                    }
                }
            }
        }
        public Guid CreateLaborFromScheduledUser(Guid SourceWorkorderItemID, Guid SourceWorkorderItemScheduledUserID)
        {
            // Returns Guid.Empty instead of throwing when the object is read-only, is not a
            // service workorder, or is closed or completed. It also returns Guid.Empty when the
            // item or scheduled user is not found, so callers must test the result.
            if (bReadOnly)
                return Guid.Empty;
            if (mWorkorderType != WorkorderTypes.Service)
                return Guid.Empty;
            if (mClosed || mServiceCompleted)
                return Guid.Empty;

            foreach (WorkorderItem X in this.WorkorderItems)
            {
                if (X.ID == SourceWorkorderItemID)
                {
                    foreach (WorkorderItemScheduledUser U in X.ScheduledUsers)
                    {
                        if (U.ID == SourceWorkorderItemScheduledUserID)
                        {
                            // The new labor goes onto the same item and copies the scheduled
                            // user's user, start and stop dates, rate and estimated quantity. The
                            // scheduled user itself stays in place.
                            WorkorderItemLabor L = X.Labors.Add(X);
                            L.UserID = U.UserID;
                            L.ServiceStartDate = U.StartDate;
                            L.ServiceStopDate = U.StopDate;
                            L.ServiceRateID = U.ServiceRateID;
                            L.ServiceRateQuantity = U.EstimatedQuantity;
                            return L.ID;
                        }
                    }
                }
            }
            return Guid.Empty;
        }

        public Guid GetWorkorderItemIDFromDescendant(RootObjectTypes DescendantObjectType, Guid DescendantID)
        {
            // Searches each item's collection of the given kind and returns the owning item's ID
            // at the first match. Guid.Empty means there was no match, or the kind is not handled,
            // such as WorkorderItem itself.
            foreach (WorkorderItem X in this.WorkorderItems)
            {
                switch (DescendantObjectType)
                {
                    case RootObjectTypes.WorkorderItemLabor:
                        foreach (WorkorderItemLabor L in X.Labors)
                        {
                            if (L.ID == DescendantID)
                                return X.ID;
                        }
                        break;
                    case RootObjectTypes.WorkorderItemMiscExpense:
                        foreach (WorkorderItemMiscExpense M in X.Expenses)
                        {
                            if (M.ID == DescendantID)
                                return X.ID;
                        }
                        break;
                    case RootObjectTypes.WorkorderItemOutsideService:
                        // Each item has a single outside-service child rather than a collection,
                        // so its ID is compared directly.
                        if (X.OutsideService.ID == DescendantID)
                            return X.ID;
                        break;
                    case RootObjectTypes.WorkorderItemPart:
                        foreach (WorkorderItemPart P in X.Parts)
                        {
                            if (P.ID == DescendantID)
                                return X.ID;
                        }
                        break;
                    case RootObjectTypes.WorkorderItemScheduledUser:
                        foreach (WorkorderItemScheduledUser U in X.ScheduledUsers)
                        {
                            if (U.ID == DescendantID)
                                return X.ID;
                        }
                        break;
                    case RootObjectTypes.WorkorderItemTravel:
                        foreach (WorkorderItemTravel T in X.Travels)
                        {
                            if (T.ID == DescendantID)
                                return X.ID;
                        }
                        break;
                    case RootObjectTypes.WorkorderItemPartRequest:
                        foreach (WorkorderItemPartRequest PR in X.PartRequests)
                        {
                            if (PR.ID == DescendantID)
                                return X.ID;
                        }
                        break;
                    case RootObjectTypes.WorkorderItemLoan:
                        foreach (WorkorderItemLoan L in X.Loans)
                        {
                            if (L.ID == DescendantID)
                                return X.ID;
                        }
                        break;
                }
            }
            return Guid.Empty;
        }
        public Guid FromQuoteID
        {
            get { return mFromQuoteID; }
        }
        public Guid FromPMID
        {
            get { return mFromPMID; }
        }
        /// <summary>
        /// Determines whether any part is reserved
        /// </summary>
        public bool HasReservedParts
        {
            get
            {
                // Any part with QuantityReserved above zero counts. Kinds other than service
                // always return false.
                if (mWorkorderType != WorkorderTypes.Service)
                    return false;
                foreach (WorkorderItem W in this.WorkorderItems)
                {
                    foreach (WorkorderItemPart P in W.Parts)
                    {
                        if (P.QuantityReserved > (decimal)0)
                            return true;
                    }
                }
                return false;
            }
        }
        /// <summary>
        /// Determines whether this workorder has any loan items out or not
        /// </summary>
        public bool HasOutstandingLoanItems
        {
            get
            {
                if (mWorkorderType != WorkorderTypes.Service)
                    return false;
                foreach (WorkorderItem W in this.WorkorderItems)
                {
                    foreach (WorkorderItemLoan L in W.Loans)
                    {
                        // Only loans whose ReturnDate is DBNull count as still out; any set return
                        // date counts as returned.
                        if (L.ReturnDate == (object)DBNull.Value)
                            return true;
                    }
                }
                return false;
            }
        }
        /// <summary>
        /// Determines if there are part requests that are ordered but not received
        /// </summary>
        public bool HasPartRequestsOnOrder
        {
            get
            {
                if (mWorkorderType != WorkorderTypes.Service)
                    return false;
                // With inventory off in the global settings, part requests never block closing or
                // deleting. This reads the global setting, not mUseInventory.
                if (AyaBizUtils.GlobalSettings.UseInventory == false)
                    return false;
                foreach (WorkorderItem W in this.WorkorderItems)
                {
                    if (W.HasPartRequestsOnOrder)
                        return true;
                }
                return false;
            }
        }
        /// <summary>
        /// Determins if there are part requests that are not complete and not ordered
        /// </summary>
        public bool HasPartRequestsUnOrdered
        {
            get
            {
                if (mWorkorderType != WorkorderTypes.Service)
                    return false;
                if (AyaBizUtils.GlobalSettings.UseInventory == false)
                    return false;
                foreach (WorkorderItem W in this.WorkorderItems)
                {
                    if (W.HasPartRequestsUnOrdered)
                        return true;
                }
                return false;
            }
        }
        /// <summary>
        /// Determines whether the supplied PartSerialID has been selected by any of the parts in this workorder
        /// to help prevent serial number reuse in the same workorder while in current workorder editing context
        /// (does not protect against external reuse however)
        /// </summary>
        public bool HasSerialNumberSelected(Guid PartSerialID)
        {
            // Looks only at the parts loaded in this object, including unsaved ones.
            foreach (WorkorderItem WI in this.WorkorderItems)
            {
                foreach (WorkorderItemPart WIP in WI.Parts)
                {
                    if (WIP.PartSerialID == PartSerialID)
                        return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Generates a list of labor rates which are used in this workorder
        /// this list is guaranteed to be unique
        /// </summary>
        /// <returns></returns>
        public List<Guid> ListOfLaborRatesSelected()
        {
            // The ListOf* methods share one shape: they walk the items and their children and keep
            // each ID the first time it appears, in order of first appearance. Apart from the
            // units list, Guid.Empty is kept as an entry when a child has no value. For example,
            // labors with rates A, B, A and none give [A, B, Guid.Empty].
            List<Guid> guids = new List<Guid>();
            foreach (WorkorderItem WI in this.WorkorderItems)
            {
                foreach (WorkorderItemLabor WIL in WI.Labors)
                {
                    if (!guids.Contains(WIL.ServiceRateID))
                        guids.Add(WIL.ServiceRateID);
                }
            }
            return guids;
        }
        /// <summary>
        /// Generates a list of units which are present in this workorder
        /// this list is guaranteed to be unique
        /// </summary>
        /// <returns></returns>
        public List<Guid> ListOfUnitsSelected()
        {
            List<Guid> guids = new List<Guid>();
            foreach (WorkorderItem WI in this.WorkorderItems)
            {
                // Items without a unit are skipped, so a workorder whose items have no units
                // returns an empty list.
                if (WI.UnitID != Guid.Empty && !guids.Contains(WI.UnitID))
                    guids.Add(WI.UnitID);
            }
            return guids;
        }
        /// <summary>
        /// Generates a list of the users who are doing labor which are used in this workorder
        /// this list is guaranteed to be unique
        /// </summary>
        /// <returns></returns>
        public List<Guid> ListOfLaborUsersSelected()
        {
            List<Guid> guids = new List<Guid>();
            foreach (WorkorderItem WI in this.WorkorderItems)
            {
                foreach (WorkorderItemLabor WIL in WI.Labors)
                {
                    if (!guids.Contains(WIL.UserID))
                        guids.Add(WIL.UserID);
                }
            }
            return guids;
        }
        /// <summary>
        /// Generates a list of the users who are doing traveling which are used in this workorder
        /// this list is guaranteed to be unique
        /// </summary>
        /// <returns></returns>
        public List<Guid> ListOfTravelUsersSelected()
        {
            List<Guid> guids = new List<Guid>();
            foreach (WorkorderItem WI in this.WorkorderItems)
            {
                foreach (WorkorderItemTravel WIT in WI.Travels)
                {
                    if (!guids.Contains(WIT.UserID))
                        guids.Add(WIT.UserID);
                }
            }
            return guids;
        }
        /// <summary>
        /// Generates a list of the travel rates which are used in this workorder
        /// this list is guaranteed to be unique
        /// </summary>
        /// <returns></returns>
        public List<Guid> ListOfTravelRatesSelected()
        {
            List<Guid> guids = new List<Guid>();
            foreach (WorkorderItem WI in this.WorkorderItems)
            {
                foreach (WorkorderItemTravel WIT in WI.Travels)
                {
                    if (!guids.Contains(WIT.TravelRateID))
                        guids.Add(WIT.TravelRateID);
                }
            }
            return guids;
        }
        /// <summary>
        /// Generates a list of the parts which are used in this workorder
        /// this list is guaranteed to be unique
        /// </summary>
        /// <returns></returns>
        public List<Guid> ListOfPartsSelected()
        {
            List<Guid> guids = new List<Guid>();
            foreach (WorkorderItem WI in this.WorkorderItems)
            {
                foreach (WorkorderItemPart WIP in WI.Parts)
                {
                    if (!guids.Contains(WIP.PartID))
                        guids.Add(WIP.PartID);
                }
            }
            return guids;
        }
        /// <summary>
        /// Generates a list of the part warehouse locations which are used in this workorder
        /// this list is guaranteed to be unique
        /// </summary>
        /// <returns></returns>
        public List<Guid> ListOfPartWarehousesSelected()
        {
            List<Guid> guids = new List<Guid>();
            foreach (WorkorderItem WI in this.WorkorderItems)
            {
                foreach (WorkorderItemPart WIP in WI.Parts)
                {
                    if (!guids.Contains(WIP.PartWarehouseID))
                        guids.Add(WIP.PartWarehouseID);
                }
            }
            return guids;
        }
        /// <summary>
        /// Generates a list of the users which are scheduled in this workorder
        /// this list is guaranteed to be unique
        /// </summary>
        /// <returns></returns>
        public List<Guid> ListOfScheduledUsersSelected()
        {
            List<Guid> guids = new List<Guid>();
            foreach (WorkorderItem WI in this.WorkorderItems)
            {
                foreach (WorkorderItemScheduledUser WIS in WI.ScheduledUsers)
                {
                    if (!guids.Contains(WIS.UserID))
                        guids.Add(WIS.UserID);
                }
            }
            return guids;
        }
        /// <summary>
        /// Generates a list of the service rates which are used by scheduled users
        /// in this workorder
        /// this list is guaranteed to be unique
        /// </summary>
        /// <returns></returns>
        public List<Guid> ListOfScheduledUsersLaborRatesSelected()
        {
            List<Guid> guids = new List<Guid>();
            foreach (WorkorderItem WI in this.WorkorderItems)
            {
                foreach (WorkorderItemScheduledUser WIS in WI.ScheduledUsers)
                {
                    if (!guids.Contains(WIS.ServiceRateID))
                        guids.Add(WIS.ServiceRateID);
                }
            }
            return guids;
        }
        /// <summary>
        /// Generates a list of the users of the misc. expenses in this workorder
        /// this list is guaranteed to be unique
        /// </summary>
        /// <returns></returns>
        public List<Guid> ListOfMiscExpenseUsersSelected()
        {
            List<Guid> guids = new List<Guid>();
            foreach (WorkorderItem WI in this.WorkorderItems)
            {
                foreach (WorkorderItemMiscExpense WIM in WI.Expenses)
                {
                    if (!guids.Contains(WIM.UserID))
                        guids.Add(WIM.UserID);
                }
            }
            return guids;
        }

        /// <summary>
        /// Generates a list of the loan items which are used in this workorder
        /// this list is guaranteed to be unique
        /// </summary>
        /// <returns></returns>
        public List<Guid> ListOfLoanItemsSelected()
        {
            List<Guid> guids = new List<Guid>();
            foreach (WorkorderItem WI in this.WorkorderItems)
            {
                foreach (WorkorderItemLoan WIL in WI.Loans)
                {
                    if (!guids.Contains(WIL.LoanItemID))
                        guids.Add(WIL.LoanItemID);
                }
            }
            return guids;
        }
        /// <summary>
        /// Generates a list of the part serial numbers which are used in this workorder
        /// excluding the one specified
        /// this list is guaranteed to be unique
        /// </summary>
        /// <returns></returns>
        public List<Guid> ListOfSerialNumbersSelected(Guid excludeID)
        {
            List<Guid> guids = new List<Guid>();
            foreach (WorkorderItem WI in this.WorkorderItems)
            {
                foreach (WorkorderItemPart WIP in WI.Parts)
                {
                    // The excluded ID is dropped wherever it occurs. For example, serials S1, S2,
                    // S1 with excludeID S2 give [S1]. Parts without a serial add Guid.Empty unless
                    // excludeID is Guid.Empty.
                    if (!guids.Contains(WIP.PartSerialID) && WIP.PartSerialID != excludeID)
                        guids.Add(WIP.PartSerialID);
                }
            }
            return guids;
        }

        /// <summary>
        /// Generates a list of the workorder statuses used in this workorder's items
        /// this list is guaranteed to be unique
        /// </summary>
        /// <returns></returns>
        public List<Guid> ListOfWorkorderItemStatusSelected()
        {
            List<Guid> guids = new List<Guid>();
            foreach (WorkorderItem WI in this.WorkorderItems)
            {
                if (!guids.Contains(WI.WorkorderStatusID))
                    guids.Add(WI.WorkorderStatusID);
            }
            return guids;
        }
        /// <summary>
        /// Generates a list of the priorities used in this workorder's items
        /// this list is guaranteed to be unique
        /// </summary>
        /// <returns></returns>
        public List<Guid> ListOfWorkorderItemPrioritiesSelected()
        {
            List<Guid> guids = new List<Guid>();
            foreach (WorkorderItem WI in this.WorkorderItems)
            {
                if (!guids.Contains(WI.PriorityID))
                    guids.Add(WI.PriorityID);
            }
            return guids;
        }
        /// <summary>
        /// Generates a list of the item types used in this workorder's items
        /// this list is guaranteed to be unique
        /// </summary>
        /// <returns></returns>
        public List<Guid> ListOfWorkorderItemTypesSelected()
        {
            List<Guid> guids = new List<Guid>();
            foreach (WorkorderItem WI in this.WorkorderItems)
            {
                if (!guids.Contains(WI.TypeID))
                    guids.Add(WI.TypeID);
            }
            return guids;
        }

        /// <summary>
        /// Generates a list of the tax codes used in this workorder's objects
        /// this list is guaranteed to be unique
        /// </summary>
        /// <returns></returns>
        public List<Guid> ListOfTaxCodesSelected()
        {
            // Codes come from five child kinds into one list, each through its own property. A
            // code used by both a labor and a part appears once.
            List<Guid> guids = new List<Guid>();
            foreach (WorkorderItem WI in this.WorkorderItems)
            {
                foreach (WorkorderItemLabor WIO in WI.Labors)
                {
                    if (!guids.Contains(WIO.TaxRateSaleID))
                        guids.Add(WIO.TaxRateSaleID);
                }
                foreach (WorkorderItemTravel WIO in WI.Travels)
                {
                    if (!guids.Contains(WIO.TaxRateSaleID))
                        guids.Add(WIO.TaxRateSaleID);
                }
                foreach (WorkorderItemPart WIO in WI.Parts)
                {
                    if (!guids.Contains(WIO.TaxPartSaleID))
                        guids.Add(WIO.TaxPartSaleID);
                }
                foreach (WorkorderItemMiscExpense WIO in WI.Expenses)
                {
                    if (!guids.Contains(WIO.ChargeTaxCodeID))
                        guids.Add(WIO.ChargeTaxCodeID);
                }
                foreach (WorkorderItemLoan WIO in WI.Loans)
                {
                    if (!guids.Contains(WIO.TaxCodeID))
                        guids.Add(WIO.TaxCodeID);
                }

            }
            return guids;
        }

        /// <summary>
        /// Returns True if the workorder is editable
        /// </summary>
        public bool IsEditable
        {
            get
            {
                // Editing needs ReadWrite rights and an open workorder, and service workorders
                // must also not be completed. Closed and completed can only be set on service
                // workorders, so for other kinds only the rights test matters.
                if (this.Rights < SecurityLevelTypes.ReadWrite)
                    return false;
                if (this.Closed)
                    return false;
                if (this.WorkorderType == WorkorderTypes.Service && this.ServiceCompleted)
                    return false;
                return true;
            }
        }
        /// <summary>
        /// Returns True if the workorder is editable
        /// for purposes of unlocking a completed workorder
        /// </summary>
        public bool IsServiceCompletedEditable
        {
            get
            {
                // The same as IsEditable without the completed test, so a completed workorder that
                // is still open can have its completed flag cleared.
                if (this.Rights < SecurityLevelTypes.ReadWrite)
                    return false;
                if (this.Closed)
                    return false;
                return true;
            }
        }
        /// <summary>
        /// Returns true if workorder item are editable/added
        /// </summary>
        public bool IsWorkorderItemEditable
        {
            get
            {
                // Needs both header editability and at least ReadWrite on workorder items as a
                // separate right.
                if (!IsEditable)
                    return false;
                if (AyaBizUtils.Right(RootObjectTypes.WorkorderItem) < (int)SecurityLevelTypes.ReadWrite)
                    return false;
                return true;
            }
        }
        /// <summary>
        /// Returns true if workorder item are deleteable
        /// </summary>
        public bool IsWorkorderItemDeletable
        {
            get
            {
                // Deleting items needs header editability plus ReadWriteDelete on workorder items.
                if (!IsEditable)
                    return false;
                if (AyaBizUtils.Right(RootObjectTypes.WorkorderItem) < (int)SecurityLevelTypes.ReadWriteDelete)
                    return false;
                return true;
            }
        }
        /// <summary>
        /// Returns true if a workorder item child object is editable
        /// </summary>
        public bool IsWorkorderItemChildEditable(RootObjectTypes WorkorderItemChildObjectType)
        {
            // Editing a child needs editable items plus ReadWrite on that child kind.
            if (!IsWorkorderItemEditable)
                return false;
            if (AyaBizUtils.Right(WorkorderItemChildObjectType) < (int)SecurityLevelTypes.ReadWrite)
                return false;
            return true;
        }
        /// <summary>
        /// Returns true if a workorder item child object is deleteable
        /// </summary>
        public bool IsWorkorderItemChildDeletable(RootObjectTypes WorkorderItemChildObjectType)
        {
            // Deleting a child depends on the items being editable, not deletable, plus
            // ReadWriteDelete on that child kind.
            if (!IsWorkorderItemEditable)
                return false;
            if (AyaBizUtils.Right(WorkorderItemChildObjectType) < (int)SecurityLevelTypes.ReadWriteDelete)
                return false;
            return true;
        }
        /// <summary>
        /// Returns true if a workorder item child object is viewable
        /// </summary>
        public bool IsWorkorderItemChildViewable(RootObjectTypes WorkorderItemChildObjectType)
        {
            // Viewing depends only on the child kind's right, not on whether the workorder is
            // closed or completed.
            if (AyaBizUtils.Right(WorkorderItemChildObjectType) >= (int)SecurityLevelTypes.ReadOnly)
                return true;
            return false;
        }
        /// <summary>
        /// Returns the rights to the child object specified
        /// </summary>
        public SecurityLevelTypes WorkorderItemChildEffectiveRights(RootObjectTypes WorkorderItemChildObjectType)
        {
            // When items can't be edited, the child's rights are capped at ReadOnly; otherwise the
            // child kind's own right is returned. For example, on a closed workorder a labor right
            // of ReadWriteDelete gives ReadOnly.
            if (!IsWorkorderItemEditable)
                return SecurityLevelTypes.ReadOnly;
            return (SecurityLevelTypes)AyaBizUtils.Right(WorkorderItemChildObjectType);
        }

        /// <summary>
        /// Returns True if the workorder InvoicNumber is editable
        /// </summary>
        public bool IsInvoiceNumberEditable
        {
            get
            {
                // The invoice number opens only after the service is completed and while the
                // workorder is still open, which is the reverse of most fields.
                if (this.Rights < SecurityLevelTypes.ReadWrite)
                    return false;
                if (this.Closed)
                    return false;
                if (!this.ServiceCompleted)
                    return false;
                return true;
            }
        }
        public bool IsWorkorderStatusEditable
        {
            get
            {
                // The status stays editable after completion and is blocked only by closing or
                // insufficient rights.
                if (this.Rights < SecurityLevelTypes.ReadWrite)
                    return false;
                if (this.Closed)
                    return false;
                return true;
            }
        }
        /// <summary>
        /// Returns True if the workorder's signature area is signable
        /// </summary>
        public bool IsSignable
        {
            get
            {
                if (this.Rights < SecurityLevelTypes.ReadWrite)
                    return false;
                if (this.Closed)
                    return false;
                if (!this.ServiceCompleted)
                    return false;
                return true;
            }
        }
        /// <summary>
        /// Returns true if this is a service workorder
        /// (not useful if testing if this is a template, use IsTemplate or use specific test for template type)
        /// </summary>
        public bool IsServiceWorkorder
        {
            get { return this.WorkorderType == WorkorderTypes.Service; }
        }
        /// <summary>
        /// Returns true if this is a service template workorder
        /// </summary>
        public bool IsServiceTemplateWorkorder
        {
            get { return this.WorkorderType == WorkorderTypes.TemplateService; }
        }
        /// <summary>
        /// Returns true if this is a work quote template Workorder
        /// </summary>
        public bool IsQuoteTemplateWorkorder
        {
            get { return this.WorkorderType == WorkorderTypes.TemplateQuote; }
        }
        /// <summary>
        /// Returns true if this is a preventive maintenance template workorder
        /// </summary>
        public bool IsPreventiveMaintenanceTemplateWorkorder
        {
            get { return this.WorkorderType == WorkorderTypes.TemplatePreventiveMaintenance; }
        }

        /// <summary>
        /// Returns True if the object is a template Workorder or PM
        /// </summary>
        public bool IsTemplate
        {
            get
            {
                if (this.WorkorderType == WorkorderTypes.TemplateService ||
                    this.WorkorderType == WorkorderTypes.TemplateQuote ||
                    this.WorkorderType == WorkorderTypes.TemplatePreventiveMaintenance)
                    return true;
                return false;
            }
        }

        /// <summary>
        /// Returns True if the Workorder can be deleted
        /// (closed, completed, or has part requests on order can't be deleted)
        /// </summary>
        public bool IsDeleteable
        {
            get
            {
                // Deletion is blocked by closing, by completion, by part requests on order, and by
                // rights below ReadWriteDelete.
                if (this.Closed)
                    return false;
                if (this.Rights < SecurityLevelTypes.ReadWriteDelete)
                    return false;
                if (this.ServiceCompleted)
                    return false;
                if (this.HasPartRequestsOnOrder)
                    return false;
                return true;
            }
        }

        public bool IsSaveAllowed
        {
            get
            {
                // Unlike IsEditable, completion does not block saving; only closing and rights
                // below ReadWrite do.
                if (this.Closed)
                    return false;
                if (this.Rights < SecurityLevelTypes.ReadWrite)
                    return false;
                return true;
            }
        }
        public bool IsCloseByDateAllowed
        {
            get
            {
                // Besides header editability, this needs ReadWrite on the separate close-by-date
                // right.
                if (!this.IsEditable)
                    return false;
                if (AyaBizUtils.Right("Object.WorkorderService.CloseByDate") < (int)SecurityLevelTypes.ReadWrite)
                    return false;
                return true;
            }
        }
        public bool IsOutsideServiceAllowed
        {
            get
            {
                if (!this.IsEditable)
                    return false;
                if (AyaBizUtils.Right("Object.WorkorderItemOutsideService") < (int)SecurityLevelTypes.ReadWrite)
                    return false;
                return true;
            }
        }
        public bool IsCloseAllowed
        {
            get
            {
                // Each test runs only while the earlier ones passed. Closing needs a completed
                // service, ReadWrite on the named close right and on the workorder, and a
                // workorder not already closed.
                bool bAllowed = true;
                if (!this.ServiceCompleted)
                    bAllowed = false;
                if (bAllowed && AyaBizUtils.Right("Object.Workorder.Close") < (int)SecurityLevelTypes.ReadWrite)
                    bAllowed = false;
                if (bAllowed && this.Rights < SecurityLevelTypes.ReadWrite)
                    bAllowed = false;
                if (bAllowed && this.Closed)
                    bAllowed = false;
                return bAllowed;
            }
        }
        public bool IsReopenAllowed
        {
            get
            {
                // Only a closed workorder can be reopened, and only by an administrator unless
                // AyaBizUtils.Lite is set. The workorder's own rights are checked later by Reopen.
                if (!this.Closed)
                    return false;
                if (!User.IsAdmin && !AyaBizUtils.Lite)
                    return false;
                return true;
            }
        }
        /// <summary>
        /// Generate a string containing info on what part of this object
        /// is currently dirty (changed and unsaved)
        /// Use for troubleshooting
        /// </summary>
        public string WhatsDirty
        {
            get
            {
                // Builds diagnostic text. The sections for a kind are read only for that kind, so
                // the null children of other kinds are never touched. base.IsDirty covers the
                // header's own fields, while this.IsDirty also includes children.
                if (this.IsDirty)
                {
                    StringBuilder s = new StringBuilder();
                    s.Append("Dirty (changed and unsaved) objects in workorder tree:\r\n");
                    // base.IsDirty is used so that the header line appears only when header fields
                    // themselves changed.
                    if (base.IsDirty)
                        s.Append("WorkorderHeader\r\n");
                    if (mWorkorderType == WorkorderTypes.PreventiveMaintenance || mWorkorderType == WorkorderTypes.TemplatePreventiveMaintenance)
                    {
                        if (mWorkorderPreventiveMaintenance.IsDirty)
                            s.Append("WorkorderPreventiveMaintenance\r\n");
                    }
                    if (mWorkorderType == WorkorderTypes.Quote || mWorkorderType == WorkorderTypes.TemplateQuote)
                    {
                        if (mQuote.IsDirty)
                            s.Append("WorkOrderQuote\r\n");
                    }
                    if (mWorkorderType == WorkorderTypes.Service || mWorkorderType == WorkorderTypes.TemplateService)
                    {
                        if (mService.IsDirty)
                            s.Append("WorkorderService\r\n");
                    }
                    if (mDocs.IsDirty)
                        s.Append("AssignedDocs\r\n");
                    if (mWorkorderItems.IsDirty)
                    {
                        s.Append("The following WorkorderItems are dirty:\r\n");
                        // Each dirty item is labelled by its TechNotes text and followed by the
                        // names of its dirty child collections, tab-indented.
                        foreach (WorkorderItem WOITEM in mWorkorderItems)
                        {
                            if (WOITEM.IsDirty)
                            {
                                s.Append("Item: " + WOITEM.TechNotes + "\r\n");
                                if (WOITEM.Expenses.IsDirty)
                                    s.Append("\tExpenses\r\n");
                                if (WOITEM.Labors.IsDirty)
                                    s.Append("\tLabors\r\n");
                                if (WOITEM.Loans.IsDirty)
                                    s.Append("\tLoans\r\n");
                                if (WOITEM.OutsideService.IsDirty)
                                    s.Append("\tOutsideService\r\n");
                                if (WOITEM.PartRequests.IsDirty)
                                    s.Append("\tPartRequests\r\n");
                                if (WOITEM.Parts.IsDirty)
                                    s.Append("\tParts\r\n");
                                if (WOITEM.ScheduledUsers.IsDirty)
                                    s.Append("\tScheduledUsers\r\n");
                                if (WOITEM.Travels.IsDirty)
                                    s.Append("\tTravels\r\n");
                            }
                        }
                    }
                    return s.ToString();
                }
                else
                    return "Nothing";
            }
        }
        /// <summary>
        /// Generate a string containing info on what part of this object
        /// has broken business rules(invalid)
        /// Use for troubleshooting
        /// </summary>
        public string WhatsBroken
        {
            get
            {
                // Lists broken rules for the header, for the child of the current kind and for
                // each invalid item. Each invalid child line shows an identifying value such as
                // name, start date, quantity or price, followed by its broken-rules text.
                if (!this.IsValid)
                {
                    StringBuilder s = new StringBuilder();
                    s.Append("Objects with broken rules in workorder tree:\r\n");
                    if (!base.IsValid)
                    {
                        s.AppendLine("WorkorderHeader broken rules:");
                        s.AppendLine(base.BrokenRulesText);
                    }
                    if (mWorkorderType == WorkorderTypes.PreventiveMaintenance || mWorkorderType == WorkorderTypes.TemplatePreventiveMaintenance)
                    {
                        if (!mWorkorderPreventiveMaintenance.IsValid)
                            s.AppendLine("WorkorderPreventiveMaintenance\r\n" + mWorkorderPreventiveMaintenance.BrokenRulesText);
                    }
                    if (mWorkorderType == WorkorderTypes.Quote || mWorkorderType == WorkorderTypes.TemplateQuote)
                    {
                        if (!mQuote.IsValid)
                            s.AppendLine("WorkOrderQuote\r\n" + mQuote.BrokenRulesText);
                    }
                    if (mWorkorderType == WorkorderTypes.Service || mWorkorderType == WorkorderTypes.TemplateService)
                    {
                        if (!mService.IsValid)
                            s.AppendLine("WorkorderService\r\n" + mService.BrokenRulesText);
                    }
                    // Items are checked one by one, and a child collection is opened only when
                    // that collection reports itself invalid.
                    foreach (WorkorderItem WOITEM in mWorkorderItems)
                    {
                        if (!WOITEM.IsValid)
                        {
                            s.AppendLine("WorkorderItem: " + WOITEM.TechNotes);
                            if (!WOITEM.Expenses.IsValid)
                            {
                                foreach (WorkorderItemMiscExpense WIM in WOITEM.Expenses)
                                {
                                    if (!WIM.IsValid)
                                        s.AppendLine("\tExpense (name) " + WIM.Name + "\r\n" + WIM.BrokenRulesText);
                                }
                            }
                            if (!WOITEM.Labors.IsValid)
                            {
                                foreach (WorkorderItemLabor WIL in WOITEM.Labors)
                                {
                                    if (!WIL.IsValid)
                                        s.AppendLine("\tLabor (start date time)" + WIL.ServiceStartDate.ToString() + "\r\n" + WIL.BrokenRulesText);
                                }
                            }
                            if (!WOITEM.Loans.IsValid)
                            {
                                foreach (WorkorderItemLoan WIL in WOITEM.Loans)
                                {
                                    if (!WIL.IsValid)
                                        s.AppendLine("\tLoan (out date) " + WIL.OutDate.ToString() + "\r\n" + WIL.BrokenRulesText);
                                }
                            }
                            if (!WOITEM.OutsideService.IsValid)
                            {
                                s.AppendLine("\tOutsideService\r\n" + WOITEM.OutsideService.BrokenRulesText);
                            }
                            if (!WOITEM.PartRequests.IsValid)
                            {
                                foreach (WorkorderItemPartRequest WIPR in WOITEM.PartRequests)
                                {
                                    if (!WIPR.IsValid)
                                        s.AppendLine("\tPartRequest (qty) " + WIPR.Quantity.ToString() + "\r\n" + WIPR.BrokenRulesText);
                                }
                            }
                            if (!WOITEM.Parts.IsValid)
                            {
                                foreach (WorkorderItemPart WIP in WOITEM.Parts)
                                {
                                    if (!WIP.IsValid)
                                        s.AppendLine("\tPart (price - qty) " + WIP.Price.ToString() + " - " + WIP.Quantity.ToString() + "\r\n" + WIP.BrokenRulesText);
                                }
                            }
                            if (!WOITEM.ScheduledUsers.IsValid)
                            {
                                foreach (WorkorderItemScheduledUser WIS in WOITEM.ScheduledUsers)
                                {
                                    if (!WIS.IsValid)
                                        s.AppendLine("\tScheduledUser (start date) " + WIS.StartDate.ToString() + "\r\n" + WIS.BrokenRulesText);
                                }
                            }
                            if (!WOITEM.Travels.IsValid)
                            {
                                foreach (WorkorderItemTravel WIT in WOITEM.Travels)
                                {
                                    if (!WIT.IsValid)
                                        s.AppendLine("\tTravel (start date time)" + WIT.TravelStartDate.ToString() + "\r\n" + WIT.BrokenRulesText);
                                }
                            }
                        }

                    }

                    return s.ToString();
                }
                else
                    return "Nothing";
            }
        }
        /// <summary>
        /// Returns combined client name and address and info
        /// If it's a template, returns the template type name
        /// </summary>
        public string NameAndAddress
        {
            get
            {
                // Templates have no client, so they return the localized description of their
                // kind. A workorder without a client returns the localized company-owned text.
                if (this.IsTemplate)
                {
                    return EnumDescConverter.GetEnumDescription(RootObjectTypeFromWorkorderType(this.mWorkorderType));
                }
                if (this.ClientID == Guid.Empty)
                {
                    return LocalizedTextTable.GetLocalizedTextDirect("Unit.Label.CompanyOwned");
                }
                // The client is loaded on every read. Name, go-to address and primary contact info
                // are separated by CR/LF.
                Client C = Client.GetItemNoMRU(this.ClientID);
                StringBuilder s = new StringBuilder();
                s.Append(C.Name);
                s.Append("\r\n");
                s.Append(C.GoToAddress.FullAddress);
                s.Append("\r\n");
                s.Append(C.GetPrimaryContactDefaultContactInfo());

                // The client's tech notes are added, under a localized label, only when they are
                // not empty.
                if (C.TechNotes != "")
                {
                    s.Append(LocalizedTextTable.GetLocalizedTextDirect("Client.Label.TechNotes"));
                    s.Append(":\r\n");
                    s.Append(C.TechNotes);
                }
                return s.ToString();
            }
        }
        public TypeAndID FollowTypeAndID
        {
            get
            {
                // Quote and PM kinds point at their child record under the kind's root type, while
                // both service kinds point at the header under the Workorder type. Unknown kinds
                // give Nothing/Guid.Empty.
                RootObjectTypes rootObjectType = RootObjectTypeFromWorkorderType(this.WorkorderType);

                switch (this.WorkorderType)
                {
                    case WorkorderTypes.Quote:
                    case WorkorderTypes.TemplateQuote:
                        return new TypeAndID(rootObjectType, this.mQuote.ID);
                    case WorkorderTypes.Service:
                    case WorkorderTypes.TemplateService:
                        return new TypeAndID(RootObjectTypes.Workorder, this.mID);
                    case WorkorderTypes.PreventiveMaintenance:
                    case WorkorderTypes.TemplatePreventiveMaintenance:
                        return new TypeAndID(rootObjectType, this.mWorkorderPreventiveMaintenance.ID);
                    default:
                        return new TypeAndID(RootObjectTypes.Nothing, Guid.Empty);
                }
            }
        }
        public bool CanWiki
        {
            get
            {
                // Computed once per object and kept in bCanWiki.
                if (!bCanWiki.HasValue)
                    bCanWiki = WikiPage.ShowWikiLink(this.RootObjectType, this.mID);
                return bCanWiki.Value;
            }
        }
        public bool HasWiki
        {
            get
            {
                // Unlike CanWiki this is not cached, so each read queries WikiPageExistanceChecker
                // again.
                return WikiPageExistanceChecker.WikiPageExists(mID);
            }
        }
        public RootObjectTypes RootObjectType
        {
            get
            {
                // Gives the same mapping as RootObjectTypeFromWorkorderType for this object's
                // kind, so the two must change together when a kind is added.
                switch (this.mWorkorderType)
                {
                    case WorkorderTypes.Service:
                        return RootObjectTypes.WorkorderService;
                    case WorkorderTypes.Quote:
                        return RootObjectTypes.WorkorderQuote;
                    case WorkorderTypes.PreventiveMaintenance:
                        return RootObjectTypes.WorkorderPreventiveMaintenance;
                    case WorkorderTypes.TemplateService:
                        return RootObjectTypes.WorkorderServiceTemplate;
                    case WorkorderTypes.TemplateQuote:
                        return RootObjectTypes.WorkorderQuoteTemplate;
                    case WorkorderTypes.TemplatePreventiveMaintenance:
                        return RootObjectTypes.WorkorderPreventiveMaintenanceTemplate;
                    default:
                        return RootObjectTypes.Nothing;
                }
            }
        }
        public Unit GenerateUnitFromPart(Guid WorkorderItemPartID)
        {
            WorkorderItemPart WIP = null;
            // The outer check stops the scan once the part is found; the inner break only leaves
            // the current item's parts.
            foreach (WorkorderItem W in this.WorkorderItems)
            {
                if (WIP != null)
                    break;//done
                foreach (WorkorderItemPart P in W.Parts)
                {
                    if (P.ID == WorkorderItemPartID)
                    {
                        WIP = P;
                        break;
                    }
                }
            }
            if (WIP == null)
                throw new ApplicationException("GenerateUnitFromPart -> WorkorderItemPartID specified not found in Workorder");

            // The part and the client are both loaded. The client is loaded through
            // Client.GetItem, not the NoMRU variant used elsewhere in this class.
            Part P_ = Part.GetItem(WIP.PartID);
            //fetch the client to copy the address if it has one
            Client C = Client.GetItem(this.mClientID);

            //use date of now if we don't have a PartSerial or it's not set
            string now = DBUtil.CurrentWorkingDateTime.ToString();
            //get the serial number if it has one
            if (WIP.PartSerialID != Guid.Empty)
                now = PartSerial.GetSerialNumberFromPartSerialID(WIP.PartSerialID);

            // The unit is returned unsaved: active, bought here, owned by this workorder's client
            // and described by the part name. Its serial is the part's serial number, or the
            // current working date text when the part has no serial.
            Unit U = Unit.NewItem();
            U.Active = true;
            U.ClientID = this.mClientID;
            U.Serial = now;
            U.Description = P_.Name;
            //copy address from client
            Address.Copy(C.GoToAddress, U.GoToAddress);
            // The purchase date is read from the service child, so this needs a workorder whose
            // kind has mService.
            U.PurchasedDate = this.mService.ServiceDate;
            U.BoughtHere = true;



            return U;
        }
        public bool CanGenerateUnit
        {
            get
            {
                // Needs more than ReadOnly on units; the workorder's own state is not checked.
                return AyaBizUtils.Right("Object.Unit") > (int)SecurityLevelTypes.ReadOnly;
            }
        }
        public SecurityLevelTypes Rights
        {
            get { return mRights; }
        }
        /// <summary>
        /// Returns the count member of this for display purposes
        /// </summary>
        public string uiDisplayVisibleIDNumber
        {
            get
            {
                // The visible number is stored on the child for the kind, so the switch picks the
                // service, quote or PM number. Unsupported kinds return explanatory text instead
                // of throwing.
                switch (this.mWorkorderType)
                {
                    case WorkorderTypes.Service:
                    case WorkorderTypes.TemplateService:
                        return this.mService.ServiceNumber.ToString();
                    case WorkorderTypes.Quote:
                    case WorkorderTypes.TemplateQuote:
                        return this.mQuote.QuoteNumber.ToString();
                    case WorkorderTypes.PreventiveMaintenance:
                    case WorkorderTypes.TemplatePreventiveMaintenance:
                        return this.mWorkorderPreventiveMaintenance.PreventiveMaintenanceNumber.ToString();
                    default:
                        return "Workorder->uiDisplayVisibleIDNumber unsupported type:" + this.mWorkorderType.ToString();
                }
            }
        }
        /// <summary>
        /// Returns the name member of the client that this workorder object is for for display purposes
        /// </summary>
        public string uiDisplayclientName
        {
            get { return NameFetcher.GetItem(RootObjectTypes.Client, this.mClientID, true).RecordName; }
        }
        /// <summary>
        /// Returns the status member of the parent object that this workorder object is for for display purposes
        /// </summary>
        public string uiDisplayHeaderStatus
        {
            get
            {
                // Service and PM statuses are ID references shown by name, with "-" when none is
                // set. Quotes show the description of their status enum value.
                switch (this.mWorkorderType)
                {
                    case WorkorderTypes.Service:
                    case WorkorderTypes.TemplateService:
                        if (this.mService.WorkorderStatusID == Guid.Empty)
                            return "-";
                        else
                            return NameFetcher.GetItem(RootObjectTypes.WorkorderStatus, this.mService.WorkorderStatusID, true).RecordName;
                    case WorkorderTypes.Quote:
                    case WorkorderTypes.TemplateQuote:
                        return EnumDescConverter.GetEnumDescription(this.mQuote.QuoteStatus);
                    case WorkorderTypes.PreventiveMaintenance:
                    case WorkorderTypes.TemplatePreventiveMaintenance:
                        if (mWorkorderPreventiveMaintenance.WorkorderStatusID == System.Guid.Empty)
                            return "-";
                        else
                            return NameFetcher.GetItem(RootObjectTypes.WorkorderStatus, this.mWorkorderPreventiveMaintenance.WorkorderStatusID, true).RecordName;
                    default:
                        return "Workorder->uiDisplayHeaderStatus unsupported type:" + this.mWorkorderType.ToString();
                }
            }
        }
        /// <summary>
        /// return whether there are client popup notes and
        /// this should be permitted for the user in question
        /// </summary>
        public bool uiHasPopupNotes
        {
            get
            {
                // Whitespace-only notes count as none. Each read fetches the notes again.
                if (mClientID == System.Guid.Empty)
                    return false;
                return !string.IsNullOrWhiteSpace(ClientPopUpNotesFetcher.GetNotes(mClientID));
            }
        }
        /// <summary>
        /// return list of client popup notes for display on form
        /// for this user and in this context
        /// </summary>
        public string uiPopupNotes
        {
            get
            {
                if (mClientID == System.Guid.Empty)
                    return string.Empty;
                return ClientPopUpNotesFetcher.GetNotes(mClientID);
            }
        }
        //<summary>
        //return the parent client object
        //minimal fields at this time
        //</summary>
        public Client uiClient
        {
            get
            {
                // Returns null when there is no client; otherwise the client is loaded on every
                // read.
                if (mClientID == System.Guid.Empty)
                    return null;
                return Client.GetItemNoMRU(mClientID);
            }
        }
        /// <summary>
        /// return if this workorder has a contract
        /// </summary>
        public bool uiHasContract
        {
            get
            {
                // Goes through ContractResolved, so it shares that method's cached answer.
                return this.ContractResolved() != null;//false = no contract
            }
        }

        /// <summary>
        /// Returns the users rights to this object taking into account 
        /// closed or lock status for workorders
        /// use when you need the lesser of users rights and the status of the object
        /// For example use in forms that need to allow a user with full access to edit the wo
        /// but a lock only needs to allow editing of a few fields or the form shows the lock checkbox
        /// </summary>
        public SecurityLevelTypes uiResolvedRights
        {
            get
            {
                // Starts from the current right for this kind through AyaBizUtils.Right, not from
                // mRights. Rights at or below ReadOnly pass through unchanged, and higher rights
                // drop to ReadOnly while the workorder is completed or closed. For example,
                // ReadWriteDelete on a completed workorder gives ReadOnly, and NoAccess stays
                // NoAccess.
                SecurityLevelTypes rights = (SecurityLevelTypes)AyaBizUtils.Right(this.RootObjectType);
                if (rights <= SecurityLevelTypes.ReadOnly)
                    return rights;
                //if locked or closed, always readonly
                if (this.mServiceCompleted || this.mClosed)
                    return SecurityLevelTypes.ReadOnly;
                return rights;
            }
        }
        /// <summary>
        /// Show signature panel in printing options form
        /// </summary>
        public bool uiCanViewSignaturePanel
        {
            get
            {
                // Only service workorders show the signature panel; templates and other kinds do
                // not.
                if (this.mWorkorderType != WorkorderTypes.Service)
                    return false;

                return true;
            }
        }
        /// <summary>
        /// Return report key to print for summary report
        /// </summary>
        public string SummaryReportKey
        {
            get
            {
                // Only the three non-template kinds have report keys; templates and unknown kinds
                // get an empty string.
                switch (mWorkorderType)
                {
                    case WorkorderTypes.Service:
                        return WorkorderServiceList.ReportKey;
                    case WorkorderTypes.Quote:
                        return WorkorderQuoteList.ReportKey;
                    case WorkorderTypes.PreventiveMaintenance:
                        return WorkorderPMList.ReportKey;
                    default:
                        return string.Empty;
                }
            }
        }

        /// <summary>
        /// Return report key to print for detailed report
        /// </summary>
        public string DetailedReportKey
        {
            get
            {
                switch (mWorkorderType)
                {
                    case WorkorderTypes.Service:
                        return WorkorderServiceDetailedReportData.ReportKey;
                    case WorkorderTypes.Quote:
                        return WorkorderQuoteDetailedReportData.ReportKey;
                    case WorkorderTypes.PreventiveMaintenance:
                        return WorkorderPMDetailedReportData.ReportKey;
                    default:
                        return string.Empty;
                }
            }
        }

        /// <summary>
        /// Shows whether the signature panel should allow signing
        /// </summary>
        public bool uiCanSign
        {
            get
            {
                // Signing needs a service workorder that is completed and still open, plus
                // ReadWrite in mRights.
                if (mWorkorderType != WorkorderTypes.Service)
                    return false;
                if (mClosed)
                    return false;
                if (mRights < SecurityLevelTypes.ReadWrite)
                    return false;
                if (!mServiceCompleted)
                    return false;
                return true;
            }
        }
        /// <summary>
        /// Shows whether this workorder has a saved signature aleady
        /// </summary>
        public bool uiHasSignature
        {
            get
            {
                if (mWorkorderType != WorkorderTypes.Service)
                    return false;
                // Only service workorders carry a signature, which is read from the service child.
                return this.mService.Signature.HasSignature;
            }
        }

        #region Private methods
        private void ThrowSetError()
        {
            // Every refused change is reported as the same localized SecurityException naming the
            // workorder, whether it was refused for rights or for locked state.
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.Workorder")));
        }

		public override string ToString()
		{
			return "WO Header" + mID.ToString();
		}

		/// <summary>
		/// Two objects are equal when they have the same runtime type and the same mID, whatever
		/// their other fields hold.
		/// </summary>
		public override bool Equals(object obj)
		{
			if(obj == null)
				return false;
			if(this.GetType() != obj.GetType())
				return false;
			Workorder test = (Workorder)obj;
			return mID == test.mID;
		}

		/// <summary>
		/// Hashes the same text that ToString returns, which depends on mID only, so objects that
		/// are equal hash alike.
		/// </summary>
		public override int GetHashCode()
		{
			return ("WO Header" + mID.ToString()).GetHashCode();
		}
        #endregion

        #region Criteria
        /// <summary>
        /// Carries what DataPortal_Fetch needs: an ID that may belong to a descendant, the kind of
        /// object that ID names, and whether to record the load in the MRU list.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// DataPortal_Fetch replaces ID with the resolved workorder ID.
            /// </summary>
            public bool TrackMRU;
            public Guid ID;
            public RootObjectTypes RootObjectType;
            public Criteria(RootObjectTypes _RootObjectType, Guid _ID, bool _TrackMRU)
            {
                ID = _ID;
                RootObjectType = _RootObjectType;
                TrackMRU = _TrackMRU;
            }
        }
        #endregion

        #region Factory Methods
        public static SearchResult GetSearchResult(Guid ID, string[] searchTerms)
        {
            SearchResult result = new SearchResult();
            StringBuilder constructedString = new StringBuilder();
            
            // The LEFT OUTER JOINs keep the header row even when a workorder has no client or no
            // row for its kind. Below, only the number column that matches the kind is read.
            using (var dr = DBUtil.GetReaderFromSQLString
                ("SELECT " +
                "aWorkorder.aID, " +
                "aWorkorder.aCreated, " +
                "aWorkorder.aModified, " +
                " aWorkorder.aModifier, " +
                "aWorkorder.aCreator, " +
                "aWorkorder.ATemplateDescription, " +
                " aClient.aName, " +
                "aClient.aRegionID AS ACLIENTREGION, " +
                "aWorkorder.aInternalReferenceNumber, " +
                " aWorkorder.aCustomerReferenceNumber, " +
                " aWorkorder.aCustomerContactName, " +
                " aWorkorder.aSummary, " +
                " aWorkorder.aWorkorderType, " +
                "aWorkorderQuote.aQuoteNumber, " +
                " aWorkorderService.aServiceNumber, " +
                " aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber " +

                  "FROM aWorkorder " +
                  "LEFT OUTER JOIN " +
                  "aWorkorderPreventiveMaintenance ON aWorkorder.aID = aWorkorderPreventiveMaintenance.aWorkorderID " +
                  "LEFT OUTER JOIN " +
                  "aWorkorderService ON aWorkorder.aID = aWorkorderService.aWorkorderID " +
                  "LEFT OUTER JOIN " +
                  "aWorkorderQuote ON aWorkorder.aID = aWorkorderQuote.aWorkorderID " +
                  "LEFT OUTER JOIN " +
                  "aClient ON aWorkorder.aClientID = aClient.aID " +

                " WHERE " +
                "(aWorkorder.aID = @ID)", ID))
            {
                // A missing workorder, one outside the user's region, and one the user cannot read
                // all give an empty SearchResult rather than an error.
                if (!dr.Read())
                {
                    return new SearchResult();
                }

                //only results in the user's region
                if (!AyaBizUtils.InYourRegion(dr.GetGuid("ACLIENTREGION")))
                {
                    return new SearchResult();
                }

                // The kind is needed before the rights test, because rights are looked up per
                // kind.
                WorkorderTypes wt = (WorkorderTypes)dr.GetInt16("aWorkorderType");

                //only results the user has rights to see
                if (AyaBizUtils.Right(RootObjectTypeFromWorkorderType(wt)) < (int)SecurityLevelTypes.ReadOnly)
                {
                    return new SearchResult();
                }

                // The description is the localized kind name, then the visible number, then the
                // client name. Kinds not listed leave Description unset.
                switch (wt)
                {
                    case WorkorderTypes.PreventiveMaintenance:
                        result.Description = LocalizedTextTable.GetLocalizedTextDirect("O.PreventiveMaintenance") + " " + dr.GetInt32("aPreventiveMaintenanceNumber") + " " + dr.GetString("aName");
                        break;
                    case WorkorderTypes.Quote:
                        result.Description = LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderQuote") + " " + dr.GetInt32("aQuoteNumber") + " " + dr.GetString("aName");
                        break;
                    case WorkorderTypes.Service:
                        result.Description = LocalizedTextTable.GetLocalizedTextDirect("O.Workorder") + " " + dr.GetInt32("aServiceNumber") + " " + dr.GetString("aName");
                        break;
                    case WorkorderTypes.TemplatePreventiveMaintenance:
                        result.Description = LocalizedTextTable.GetLocalizedTextDirect("O.PreventiveMaintenanceTemplate") + " " + dr.GetInt32("aPreventiveMaintenanceNumber") + " " + dr.GetString("aName");
                        break;
                    case WorkorderTypes.TemplateQuote:
                        result.Description = LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderQuoteTemplate") + " " + dr.GetInt32("aQuoteNumber") + " " + dr.GetString("aName");
                        break;
                    case WorkorderTypes.TemplateService:
                        result.Description = LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderServiceTemplate") + " " + dr.GetInt32("aServiceNumber") + " " + dr.GetString("aName");
                        break;
                }

                // The text to rank is the description followed by template description, both
                // reference numbers, contact and summary, joined with spaces.
                constructedString.Append(result.Description);

                constructedString.Append(" ");
                constructedString.Append(dr.GetString("aTemplateDescription"));
                constructedString.Append(" ");
                constructedString.Append(dr.GetString("aInternalReferenceNumber"));
                constructedString.Append(" ");
                constructedString.Append(dr.GetString("aCustomerReferenceNumber"));
                constructedString.Append(" ");
                constructedString.Append(dr.GetString("aCustomerContactName"));
                constructedString.Append(" ");
                constructedString.Append(dr.GetString("aSummary"));
                constructedString.Append(" ");

                
                // Stored dates are converted to local time, as in DataPortal_Fetch.
                result.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                result.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                result.Creator = dr.GetGuid("aCreator");
                result.Modifier = dr.GetGuid("aModifier");
            }
            // The text is trimmed and scored against the search terms; the extract and rank come
            // from ExtractAndRank.
            ExtractAndRank x = new ExtractAndRank();
            x.Process(constructedString.ToString().Trim(), searchTerms);
            result.Extract = x.Extract;
            result.Rank = x.Ranking;

            // The ancestor fields point at the header, so a hit opens as a Workorder.
            result.AncestorRootObjectID = ID;
            result.AncestorRootObjectType = RootObjectTypes.Workorder;
            return result;

        }

        /// <summary>
        /// Get a new WO from the specified template, assigned to the specified client
        /// If it can't succeed, throws an exception
        /// </summary>
        /// <param name="TemplateID"></param>
        /// <param name="ClientID"></param>
        /// <returns></returns>
        public static Workorder NewItem(Guid TemplateID, Guid ClientID)
        {
            // The client is required and is checked before any fetch.
            if (Guid.Empty == ClientID)
                throw new ApplicationException("Workorder->NewItem(ClientID): Required, empty is not a valid value");
            // The template is loaded through GetItem, so the load is recorded in the MRU list and
            // the caller needs read rights on the template's kind. Only templates are accepted.
            Workorder t = Workorder.GetItem(TemplateID);
            if (t == null || !t.IsTemplate)
                throw new ApplicationException("Workorder->NewItem(TemplateID): TemplateID not found or is not a template");
            Workorder d = null;
            // The new workorder's kind is the non-template counterpart of the template's kind.
            switch (t.WorkorderType)
            {
                case WorkorderTypes.TemplatePreventiveMaintenance:
                    d = Workorder.NewItem(WorkorderTypes.PreventiveMaintenance);
                    break;
                case WorkorderTypes.TemplateQuote:
                    d = Workorder.NewItem(WorkorderTypes.Quote);
                    break;
                case WorkorderTypes.TemplateService:
                    d = Workorder.NewItem(WorkorderTypes.Service);
                    break;
            }
            // The client is set before copying, so ContractResolved inside CopyTemplateToWorkorder
            // finds the client's contract and picks the matching rate list.
            d.ClientID = ClientID;
            return CopyTemplateToWorkorder(t, d);
        }

        /// <summary>
        /// Create a new Workorder object from the root object rooted in the tree provided
        /// </summary>
        /// <param name="rootObjectType"></param>
        /// <returns></returns>
        public static Workorder NewItem(RootObjectTypes rootObjectType)
        {

            // Only the six workorder root types map to a kind. Anything else, including the plain
            // Workorder type, raises an ApplicationException.
            WorkorderTypes type = WorkorderTypeFromRootObjectType(rootObjectType);
            if (type == WorkorderTypes.Unknown)
                throw new ApplicationException("Workorder->NewItem(RootObjectType) \"" + rootObjectType.ToString() + "\" is not a valid root object type to match a work order");
            return NewItem(type);
        }

        /// <summary>
        /// Create a new Workorder object of type specified
        /// </summary>
        /// <param name="WorkorderType"></param>
        /// <returns></returns>
        public static Workorder NewItem(WorkorderTypes WorkorderType)
        {
            // The constructor supplies the defaults, and the rights for the requested kind are
            // stored on the new object before the create check.
            Workorder w = new Workorder();
            w.mRights = (SecurityLevelTypes)AyaBizUtils.Right(RootObjectTypeFromWorkorderType(WorkorderType));
            // Creation is allowed regardless of rights when AyaBizUtils.IsGenerator is set, and
            // otherwise only with more than ReadOnly on this kind.
            if (AyaBizUtils.IsGenerator || (w.mRights > SecurityLevelTypes.ReadOnly))
            {
                // The kind is set through its setter, which marks the header dirty; the matching
                // child is created just after.
                w.WorkorderType = WorkorderType;
                switch (WorkorderType)
                {
                    case WorkorderTypes.PreventiveMaintenance:
                    case WorkorderTypes.TemplatePreventiveMaintenance:
                        w.mWorkorderPreventiveMaintenance = WorkorderPreventiveMaintenance.NewItem(w);
                        break;
                    case WorkorderTypes.Quote:
                    case WorkorderTypes.TemplateQuote:
                        w.mQuote = WorkorderQuote.NewItem(w);
                        break;
                    case WorkorderTypes.Service:
                    case WorkorderTypes.TemplateService:
                        w.mService = WorkorderService.NewItem(w);
                        break;
                }
                // Every new workorder starts with one blank item. The copy factories add their own
                // items after it and then remove it.
                w.WorkorderItems.Add(w);
                return w;
            }
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.Workorder")));

        }

        /// <summary>
        /// Get an existing Workorder object based on its ID
        /// </summary>
        /// <param name="_ID"></param>
        /// <returns></returns>
        public static Workorder GetItem(Guid _ID)
        {
            // Records the load in the MRU list; GetItemNoMRU is the same load without it.
            return GetItemMRU(_ID, true);
        }
        /// <summary>
        /// Get an existing Workorder object based on its ID
        /// Does not track MRU so it can be used to examine part of the tree
        /// such as inside a class that doesn't want the workorder to appear
        /// in the MRU but still needs to see the items that are part of the tree
        /// </summary>
        /// <param name="_ID"></param>
        /// <returns></returns>
        public static Workorder GetItemNoMRU(Guid _ID)
        {
            return GetItemMRU(_ID, false);
        }

        /// <summary>
        /// Return Rights only
        /// </summary>
        /// <param name="_ID"></param>
        /// <returns></returns>
        public static SecurityLevelTypes RightsToWorkorder(Guid _ID)
        {
            // An empty ID gives NoAccess without a query. Otherwise the stored kind is read and
            // the caller's right for that kind is returned.
            if (_ID == Guid.Empty)
                return SecurityLevelTypes.NoAccess;
            return (SecurityLevelTypes)AyaBizUtils.Right(RootObjectTypeFromWorkorderType(WorkorderTypeFetcher.GetItem(_ID)));

        }

        /// <summary>
        /// Create an object from the provided ID
        /// </summary>
        /// <param name="_ID"></param>
        /// <returns></returns>
        public static Workorder GetItemMRU(Guid _ID, bool TrackMRU)
        {

            // Before any load, the active scheduleable user count is compared with the licensed
            // number. If the count exceeds it, a SecurityException with the explanatory text below
            // is thrown, so no workorder can be opened until the count is brought down.
            if (ScheduleableUserCountFetcher.GetItem() > AyaBizUtils.GlobalX.ScheduleableUsers)
            {
                throw new System.Security.SecurityException(
                    "\r\nLICENSE VIOLATION\r\n\r\n" +
                    "GarroNex has detected an attempt to circumvent GarroNex licensing.\r\n\r\n" +
                    "This database is licensed for " + AyaBizUtils.GlobalX.ScheduleableUsers.ToString() + " scheduleable users\r\n" +
                    "Currently there are " + ScheduleableUserCountFetcher.GetItem().ToString() + " scheduleable users active.\r\n\r\n" +
                    "All GarroNex accounts other than Manager have been suspended until\r\n" +
                    "the extra scheduleable users that are not licensed are\r\n" +
                    "set inactive, removed or changed to non-scheduleable users\r\n" +
                    "to bring this database back into license compliance.\r\n\r\n" +
                    "Directly editing the GarroNex database can lead to lost or damaged data\r\n" +
                    "Please ensure no one tampers with the GarroNex database in future.\r\n\r\n" +
                    "** License violations are logged for the protection of the licensee and licensor **");
            }
            // A right above NoAccess is enough to load. DataPortal_Fetch then sets bReadOnly from
            // the same per-kind rights, which limits editing.
            if (RightsToWorkorder(_ID) > SecurityLevelTypes.NoAccess)
            {
                return (Workorder)DataPortal.Fetch(new Criteria(RootObjectTypes.Workorder, _ID, TrackMRU));
            }
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.Workorder")));
        }
        /// <summary>
        /// Get an existing Workorder object that is the ancestor of the descendant that
        /// is specified by ID (e.g. get Workorder that a part request is on, for example)
        /// </summary>
        public static Workorder GetWorkorderByRelative(RootObjectTypes RootObject, Guid _ID)
        {
            return GetWorkorderByRelativeMRU(RootObject, _ID, true);
        }
        /// <summary>
        /// Get an existing Workorder object that is the ancestor of the descendant that
        /// is specified by ID (e.g. get Workorder that a part request is on, for example)
        /// WITHOUT tracking MRU
        /// </summary>
        public static Workorder GetWorkorderByRelativeNoMRU(RootObjectTypes RootObject, Guid _ID)
        {
            return GetWorkorderByRelativeMRU(RootObject, _ID, false);
        }
        /// <summary>
        /// Get an existing Workorder object that is the ancestor of the descendant that
        /// is specified by ID (e.g. get Workorder that a part request is on, for example)
        /// </summary>
        public static Workorder GetWorkorderByRelativeMRU(RootObjectTypes RootObject, Guid _ID, bool TrackMRU)
        {
            // Only these descendant and child kinds are accepted; the plain Workorder type is not
            // among them.
            switch (RootObject)
            {
                case RootObjectTypes.WorkorderItem:
                case RootObjectTypes.WorkorderItemScheduledUser:
                case RootObjectTypes.WorkorderItemOutsideService:
                case RootObjectTypes.WorkorderItemPart:
                case RootObjectTypes.WorkorderItemLabor:
                case RootObjectTypes.WorkorderItemTravel:
                case RootObjectTypes.WorkorderItemMiscExpense:
                case RootObjectTypes.WorkorderItemPartRequest:
                case RootObjectTypes.WorkorderItemLoan:
                case RootObjectTypes.WorkorderQuote:
                case RootObjectTypes.WorkorderService:
                case RootObjectTypes.WorkorderPreventiveMaintenance:
                    break;
                default:
                    throw new NotSupportedException("GetWorkorderByDescendant(" + RootObject.ToString() + ") not supported");
            }
            // The relative is resolved to its workorder ID first so rights can be checked for that
            // workorder's kind before loading. The fetch then uses the Workorder criteria type, so
            // DataPortal_Fetch skips its own resolution step.
            Guid WOID = WorkorderIDFetcher.GetWorkorderByRelative(RootObject, _ID);
            if (RightsToWorkorder(WOID) > SecurityLevelTypes.NoAccess)
            {
                return (Workorder)DataPortal.Fetch(new Criteria(RootObjectTypes.Workorder, WOID, TrackMRU));
            }
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.Workorder")));
        }
        /// <summary>
        /// Returns the internal ID of the workorder with the number and type specified
        /// </summary>
        public static Guid GetIDFromNumber(string WorkorderNumber, WorkorderTypes Type)
        {
            return WorkorderInternalIDFetcher.GetItem(WorkorderNumber, Type);

        }
        /// <summary>
        /// This returns any descendant object
        /// </summary>
        public static T GetDescendant<T>(Guid ID)
        {
            // The requested type is mapped to a root object type, and a type without a mapping
            // leaves Nothing and ends in NotSupportedException. The workorder is loaded without
            // MRU through the descendant, and the child is taken from its owning item.
            T ReturnMe = default(T);
            RootObjectTypes rootObjectType = RootObjectTypes.Nothing;
            if (typeof(T) == typeof(WorkorderItem))
            {
                rootObjectType = RootObjectTypes.WorkorderItem;
            }
            else if (typeof(T) == typeof(WorkorderItemLabor))
            {
                rootObjectType = RootObjectTypes.WorkorderItemLabor;
            }
            else if (typeof(T) == typeof(WorkorderItemTravel))
            {
                rootObjectType = RootObjectTypes.WorkorderItemTravel;
            }
            else if (typeof(T) == typeof(WorkorderItemScheduledUser))
            {
                rootObjectType = RootObjectTypes.WorkorderItemScheduledUser;
            }
            else if (typeof(T) == typeof(WorkorderItemOutsideService))
            {
                rootObjectType = RootObjectTypes.WorkorderItemOutsideService;
            }
            else if (typeof(T) == typeof(WorkorderItemPartRequest))
            {
                rootObjectType = RootObjectTypes.WorkorderItemPartRequest;
            }
            else if (typeof(T) == typeof(WorkorderItemPart))
            {
                rootObjectType = RootObjectTypes.WorkorderItemPart;
            }
            else if (typeof(T) == typeof(WorkorderPreventiveMaintenance))
            {
                rootObjectType = RootObjectTypes.WorkorderPreventiveMaintenance;
            }
            else if (typeof(T) == typeof(WorkorderQuote))
            {
                rootObjectType = RootObjectTypes.WorkorderQuote;
            }
            else if (typeof(T) == typeof(WorkorderService))
            {
                rootObjectType = RootObjectTypes.WorkorderService;
            }
            else if (typeof(T) == typeof(WorkorderItemLoan))
            {
                rootObjectType = RootObjectTypes.WorkorderItemLoan;
            }
            else if (typeof(T) == typeof(WorkorderItemMiscExpense))
            {
                rootObjectType = RootObjectTypes.WorkorderItemMiscExpense;
            }
            switch (rootObjectType)
            {
                case RootObjectTypes.WorkorderItem:
                case RootObjectTypes.WorkorderItemScheduledUser:
                case RootObjectTypes.WorkorderItemOutsideService:
                case RootObjectTypes.WorkorderItemPart:
                case RootObjectTypes.WorkorderItemLabor:
                case RootObjectTypes.WorkorderItemTravel:
                case RootObjectTypes.WorkorderItemMiscExpense:
                case RootObjectTypes.WorkorderItemPartRequest:
                case RootObjectTypes.WorkorderItemLoan:
                    Workorder WO = Workorder.GetWorkorderByRelativeNoMRU(rootObjectType, ID);
                    // An item is returned straight from the workorder's item collection by its ID.
                    if (rootObjectType == RootObjectTypes.WorkorderItem)
                    {
                        return (T)(object)WO.WorkorderItems[ID];
                    }
                    else
                    {
                        // The descendant ID does not name its item, so the owning item is found by
                        // searching every item's collections. The child is then read from that
                        // item, indexed by the ID's string form.
                        WorkorderItem WOI = WO.WorkorderItems[WO.GetWorkorderItemIDFromDescendant(rootObjectType, ID)];
                        switch (rootObjectType)
                        {
                            case RootObjectTypes.WorkorderItemLabor:
                                return (T)(object)WOI.Labors[ID.ToString()];
                            case RootObjectTypes.WorkorderItemTravel:
                                return (T)(object)WOI.Travels[ID.ToString()];
                            case RootObjectTypes.WorkorderItemScheduledUser:
                                return (T)(object)WOI.ScheduledUsers[ID.ToString()];
                            case RootObjectTypes.WorkorderItemOutsideService:
                                return (T)(object)WOI.OutsideService;
                            case RootObjectTypes.WorkorderItemPartRequest:
                                return (T)(object)WOI.PartRequests[ID.ToString()];
                            case RootObjectTypes.WorkorderItemPart:
                                return (T)(object)WOI.Parts[ID.ToString()];
                            case RootObjectTypes.WorkorderItemLoan:
                                return (T)(object)WOI.Loans[ID.ToString()];
                            case RootObjectTypes.WorkorderItemMiscExpense:
                                return (T)(object)WOI.Expenses[ID.ToString()];
                            default:
                                return ReturnMe;
                        }
                    }
                default:
                    throw new NotSupportedException("GetDescendant(" + typeof(T).ToString() + ") not supported");
            }
        }

        /// <summary>
        /// Reopen a closed workorder and clear the last service date from client
        /// </summary>
        public static void Reopen(Guid _ID)
        {
            // Needs more than ReadOnly on the workorder's kind. The reopen runs as direct database
            // updates through WorkorderReopener and does not change any loaded Workorder object.
            if (RightsToWorkorder(_ID) > SecurityLevelTypes.ReadOnly)
            {
                WorkorderReopener.Open(_ID);
            }
            else
            {
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.Workorder")));
            }
        }
        #endregion

        #region Business Methods
        private static Workorder CopyTemplateToWorkorder(Workorder t, Workorder dest)
        {
            Guid WorkorderItemID = dest.WorkorderItems[0].ID;

            RatePickList rl = null;
            // Which rates are available depends on the destination client's contract. Below, only
            // rates that are present and Selectable in this list are copied.
            if (dest.ContractResolved() == null)
                rl = RatePickList.GetList(false);
            else
                rl = RatePickList.GetListWithContract(dest.ContractIDResolved());

            //destination workorder fields
            dest.CustomerContactName = t.CustomerContactName;
            // Header fields are assigned through setters, so each one that differs marks the
            // destination dirty.
            dest.CustomerReferenceNumber = t.CustomerReferenceNumber;
            dest.InternalReferenceNumber = t.InternalReferenceNumber;
            dest.Onsite = t.Onsite;
            dest.ProjectID = t.ProjectID;
            dest.Summary = t.Summary;
            dest.WorkorderCategoryID = t.WorkorderCategoryID;
            RootObjectTypes WikiRootObjectType = RootObjectTypes.Nothing;
            // The template's kind picks which data specific to that kind is copied and the root
            // type the wiki page is copied to. The service branch copies only the status.
            switch (t.WorkorderType)
            {
                case WorkorderTypes.TemplateService:
                    {
                        dest.WorkorderService.WorkorderStatusID = t.WorkorderService.WorkorderStatusID;
                        WikiRootObjectType = RootObjectTypes.WorkorderService;
                        break;
                    }
                case WorkorderTypes.TemplateQuote:
                    {
                        dest.WorkorderQuote.Introduction = t.WorkorderQuote.Introduction;
                        dest.WorkorderQuote.PreparedByID = t.WorkorderQuote.PreparedByID;
                        dest.WorkorderQuote.QuoteStatus = t.WorkorderQuote.QuoteStatus;
                        WikiRootObjectType = RootObjectTypes.WorkorderQuote;
                        break;
                    }
                case WorkorderTypes.TemplatePreventiveMaintenance:
                    {
                        dest.WorkorderPreventiveMaintenance.Active = false;//always start with PM off, else user will be confused when trying to save
                        dest.WorkorderPreventiveMaintenance.DayOfTheWeek = t.WorkorderPreventiveMaintenance.DayOfTheWeek;
                        dest.WorkorderPreventiveMaintenance.GenerateSpan = t.WorkorderPreventiveMaintenance.GenerateSpan;
                        dest.WorkorderPreventiveMaintenance.GenerateSpanUnit = t.WorkorderPreventiveMaintenance.GenerateSpanUnit;
                        dest.WorkorderPreventiveMaintenance.ThresholdSpan = t.WorkorderPreventiveMaintenance.ThresholdSpan;
                        dest.WorkorderPreventiveMaintenance.ThresholdSpanUnit = t.WorkorderPreventiveMaintenance.ThresholdSpanUnit;
                        dest.WorkorderPreventiveMaintenance.WorkorderStatusID = t.WorkorderPreventiveMaintenance.WorkorderStatusID;
                        WikiRootObjectType = RootObjectTypes.WorkorderPreventiveMaintenance;
                        break;
                    }
            }

            // Each template item becomes a new item on the destination, while the blank default
            // item stays at index 0 until the end. For example, a template with 2 items gives 3
            // items, then 2 once the blank is removed. A template with no items keeps the single
            // blank item.
            foreach (WorkorderItem TItem in t.WorkorderItems)
            {
                //fill in from pertinent strings
                WorkorderItem DItem = dest.WorkorderItems.Add(dest);
                DItem.Custom0 = TItem.Custom0;
                DItem.Custom1 = TItem.Custom1;
                DItem.Custom2 = TItem.Custom2;
                DItem.Custom3 = TItem.Custom3;
                DItem.Custom4 = TItem.Custom4;
                DItem.Custom5 = TItem.Custom5;
                DItem.Custom6 = TItem.Custom6;
                DItem.Custom7 = TItem.Custom7;
                DItem.Custom8 = TItem.Custom8;
                DItem.Custom9 = TItem.Custom9;
                DItem.PriorityID = TItem.PriorityID;
                DItem.Summary = TItem.Summary;
                DItem.TechNotes = TItem.TechNotes;
                DItem.TypeID = TItem.TypeID;
                DItem.WorkorderItemUnitServiceTypeID = TItem.WorkorderItemUnitServiceTypeID;
                DItem.WorkorderStatusID = TItem.WorkorderStatusID;

                //get fresh prices if required
                PartPickList ppl = null;
                // With fresh pricing, a pick list is fetched covering every part used anywhere in
                // the template.
                if (t.mTemplateFreshPrice)
                {
                    ppl = PartPickList.GetListFromIDList(t.ListOfPartsSelected());
                }

                //fill in from part information
                foreach (WorkorderItemPart TPart in TItem.Parts)
                {
                    WorkorderItemPart DPart = DItem.Parts.Add(DItem);
                    DPart.Description = TPart.Description;
                    DPart.Discount = TPart.Discount;
                    DPart.DiscountType = TPart.DiscountType;
                    DPart.PartID = TPart.PartID;
                    DPart.PartWarehouseID = TPart.PartWarehouseID;

                    // Fresh pricing takes Cost and Retail from the pick list, and a part line
                    // without a PartID keeps its default cost and price. Without fresh pricing the
                    // template's stored cost and price are copied.
                    if (t.mTemplateFreshPrice)
                    {
                        if (DPart.PartID != Guid.Empty)
                        {
                            DPart.Cost = ppl[DPart.PartID].Cost;
                            DPart.Price = ppl[DPart.PartID].Retail;

                        }
                    }
                    else
                    {
                        DPart.Cost = TPart.Cost;
                        DPart.Price = TPart.Price;
                    }

                    // With inventory on, a service destination reserves the template quantity and
                    // starts with nothing used; quote and PM destinations keep it as Quantity. For
                    // example, template quantity 3 on a service workorder gives QuantityReserved 3
                    // and Quantity 0.
                    if (AyaBizUtils.GlobalSettings.UseInventory)
                    {
                        if (dest.IsServiceWorkorder)
                        {
                            DPart.QuantityReserved = TPart.Quantity;
                            DPart.Quantity = (decimal)0;
                        }
                        else
                        {
                            DPart.Quantity = TPart.Quantity;
                        }
                    }
                    else
                        DPart.Quantity = TPart.Quantity;

                    DPart.TaxPartSaleID = TPart.TaxPartSaleID;

                }
                foreach (WorkorderItemScheduledUser TScheduledUser in TItem.ScheduledUsers)
                {
                    WorkorderItemScheduledUser DScheduledUser = DItem.ScheduledUsers.Add(DItem);
                    // A rate is copied only when it is set, present in the pick list and
                    // Selectable; otherwise the new scheduled user keeps its default rate.
                    // Quantity and user are copied in either case, and no dates are copied from a
                    // template.
                    if (TScheduledUser.ServiceRateID != Guid.Empty)
                    {
                        if (rl.Contains(TScheduledUser.ServiceRateID))
                        {
                            if (rl[TScheduledUser.ServiceRateID].Selectable)
                            {
                                DScheduledUser.ServiceRateID = TScheduledUser.ServiceRateID;
                            }
                        }
                    }
                    DScheduledUser.EstimatedQuantity = TScheduledUser.EstimatedQuantity;
                    DScheduledUser.UserID = TScheduledUser.UserID;

                }
                // Labor follows the same rate rule, and labor dates are not copied from a
                // template.
                foreach (WorkorderItemLabor TLabor in TItem.Labors)
                {
                    WorkorderItemLabor DLabor = DItem.Labors.Add(DItem);

                    DLabor.NoChargeQuantity = TLabor.NoChargeQuantity;
                    DLabor.ServiceDetails = TLabor.ServiceDetails;
                    if (TLabor.ServiceRateID != Guid.Empty)
                    {
                        if (rl.Contains(TLabor.ServiceRateID))
                        {
                            if (rl[TLabor.ServiceRateID].Selectable)
                            {
                                DLabor.ServiceRateID = TLabor.ServiceRateID;
                            }
                        }
                    }

                    DLabor.ServiceRateQuantity = TLabor.ServiceRateQuantity;
                    DLabor.TaxRateSaleID = TLabor.TaxRateSaleID;
                    DLabor.UserID = TLabor.UserID;
                }
                //Copy Expense class only if it's a template service WO
                if (t.IsServiceTemplateWorkorder)
                {
                    // Each expense is copied field by field onto a new expense of the destination
                    // item.
                    foreach (WorkorderItemMiscExpense TExpense in TItem.Expenses)
                    {
                        WorkorderItemMiscExpense DExpense = DItem.Expenses.Add(DItem);

                        DExpense.ChargeAmount = TExpense.ChargeAmount;
                        DExpense.ChargeTaxCodeID = TExpense.ChargeTaxCodeID;
                        DExpense.ChargeToClient = TExpense.ChargeToClient;
                        DExpense.Description = TExpense.Description;
                        DExpense.Name = TExpense.Name;
                        DExpense.ReimburseUser = TExpense.ReimburseUser;
                        DExpense.TaxPaid = TExpense.TaxPaid;
                        DExpense.TotalCost = TExpense.TotalCost;
                        DExpense.UserID = TExpense.UserID;
                    }
                }
                // Travel follows the same rate rule and copies distance, notes and quantities, but
                // not the travel dates.
                foreach (WorkorderItemTravel TTravel in TItem.Travels)
                {
                    WorkorderItemTravel DTravel = DItem.Travels.Add(DItem);
                    DTravel.TravelDetails = TTravel.TravelDetails;
                    if (TTravel.TravelRateID != Guid.Empty)
                    {
                        if (rl.Contains(TTravel.TravelRateID))
                        {
                            if (rl[TTravel.TravelRateID].Selectable)
                            {
                                DTravel.TravelRateID = TTravel.TravelRateID;
                            }
                        }
                    }
                    DTravel.TravelRateQuantity = TTravel.TravelRateQuantity;
                    DTravel.TaxRateSaleID = TTravel.TaxRateSaleID;
                    DTravel.UserID = TTravel.UserID;
                    DTravel.Distance = TTravel.Distance;
                    DTravel.Notes = TTravel.Notes;
                    DTravel.NoChargeQuantity = TTravel.NoChargeQuantity;
                }
                // Tasks copy only their group and task IDs.
                foreach (WorkorderItemTask WIT in TItem.Tasks)
                {
                    WorkorderItemTask DT = DItem.Tasks.Add(DItem);
                    DT.TaskGroupID = WIT.TaskGroupID;
                    DT.TaskID = WIT.TaskID;
                }
            }
            //Must do this since WorkorderHeader copying by definition leaves one item default
            //and I'd need to re-architect some aspects of the design to allow control of whether a new header
            //automatically adds a default item in favor of having one passed from the UI
            //but it works fine to just copy and remove the first one which is empty
            if (dest.WorkorderItems.Count > 1)
                dest.WorkorderItems.RemoveAt(0);

            // The template's wiki page, stored under the Workorder type, is duplicated to the new
            // record under the root type chosen by the switch above.
            if (t.HasWiki)
            {
                WikiPage.DuplicateItem(new TypeAndID(RootObjectTypes.Workorder, t.ID), new TypeAndID(WikiRootObjectType, dest.ID));
            }
            return dest;
        }
        public static Workorder NewServiceWorkorderFromQuote(Guid SourceWorkorderID)
        {
            // The quote is loaded without MRU. Any other kind, including a quote template, is
            // rejected.
            Workorder source = Workorder.GetItemNoMRU(SourceWorkorderID);
            //workorder of right type
            if (source.WorkorderType != WorkorderTypes.Quote)
                throw new NotSupportedException(LocalizedTextTable.GetLocalizedTextDirect("Workorder.Label.Error.SourceInvalidType"));

            bool useInventory = AyaBizUtils.GlobalSettings.UseInventory;

            Workorder w = Workorder.NewItem(WorkorderTypes.Service);
            Guid WorkorderItemID = w.WorkorderItems[0].ID;
            // Setting ClientID may fill the contact name from the client, but the next line
            // overwrites it with the quote's contact name.
            w.ClientID = source.ClientID;
            w.CustomerContactName = source.CustomerContactName;
            w.CustomerReferenceNumber = source.CustomerReferenceNumber;
            // Records the quote child's ID as the origin, not the header's ID.
            w.mFromQuoteID = source.WorkorderQuote.ID;
            w.InternalReferenceNumber = source.InternalReferenceNumber;
            w.Onsite = source.Onsite;
            w.ProjectID = source.ProjectID;
            w.Summary = source.Summary;
            w.WorkorderCategoryID = source.WorkorderCategoryID;

            // Compared with template copying, this also copies request dates, units, warranty
            // flags and all scheduled, labor and travel dates, and it copies rates without
            // consulting a pick list. Expenses, loans, part requests and outside services are not
            // copied.
            foreach (WorkorderItem wi in source.WorkorderItems)
            {//fill in from pertinent strings
                WorkorderItem w3 = w.WorkorderItems.Add(w);
                w3.Custom0 = wi.Custom0;
                w3.Custom1 = wi.Custom1;
                w3.Custom2 = wi.Custom2;
                w3.Custom3 = wi.Custom3;
                w3.Custom4 = wi.Custom4;
                w3.Custom5 = wi.Custom5;
                w3.Custom6 = wi.Custom6;
                w3.Custom7 = wi.Custom7;
                w3.Custom8 = wi.Custom8;
                w3.Custom9 = wi.Custom9;
                w3.PriorityID = wi.PriorityID;
                w3.RequestDate = wi.RequestDate;
                w3.Summary = wi.Summary;
                w3.TechNotes = wi.TechNotes;
                w3.TypeID = wi.TypeID;
                w3.UnitID = wi.UnitID;
                w3.WarrantyService = wi.WarrantyService;
                w3.WorkorderItemUnitServiceTypeID = wi.WorkorderItemUnitServiceTypeID;
                w3.WorkorderStatusID = wi.WorkorderStatusID;

                //fill in from part information
                foreach (WorkorderItemPart wp in wi.Parts)
                {
                    WorkorderItemPart w4 = w3.Parts.Add(w3);
                    w4.Description = wp.Description;
                    w4.Discount = wp.Discount;
                    w4.DiscountType = wp.DiscountType;
                    w4.PartID = wp.PartID;
                    w4.Cost = wp.Cost;
                    w4.PartWarehouseID = wp.PartWarehouseID;
                    w4.Price = wp.Price;
                    // The destination is always a service workorder, so with inventory on the
                    // quoted quantity becomes a reservation and Quantity starts at 0.
                    if (useInventory)
                    {
                        w4.QuantityReserved = wp.Quantity;
                        w4.Quantity = (decimal)0;
                    }
                    else
                    {
                        w4.Quantity = wp.Quantity;
                    }
                    w4.TaxPartSaleID = wp.TaxPartSaleID;

                }
                foreach (WorkorderItemScheduledUser wsu in wi.ScheduledUsers)
                {
                    WorkorderItemScheduledUser w4 = w3.ScheduledUsers.Add(w3);
                    w4.EstimatedQuantity = wsu.EstimatedQuantity;
                    w4.ServiceRateID = wsu.ServiceRateID;
                    w4.StartDate = wsu.StartDate;
                    w4.StopDate = wsu.StopDate;
                    w4.UserID = wsu.UserID;
                }
                foreach (WorkorderItemLabor wl in wi.Labors)
                {
                    WorkorderItemLabor w4 = w3.Labors.Add(w3);
                    w4.NoChargeQuantity = wl.NoChargeQuantity;
                    w4.ServiceDetails = wl.ServiceDetails;
                    w4.ServiceRateID = wl.ServiceRateID;
                    w4.ServiceRateQuantity = wl.ServiceRateQuantity;
                    w4.ServiceStartDate = wl.ServiceStartDate;
                    w4.ServiceStopDate = wl.ServiceStopDate;
                    w4.TaxRateSaleID = wl.TaxRateSaleID;
                    w4.UserID = wl.UserID;
                }
                foreach (WorkorderItemTravel wt in wi.Travels)
                {
                    WorkorderItemTravel w4 = w3.Travels.Add(w3);
                    w4.TravelDetails = wt.TravelDetails;
                    w4.TravelRateID = wt.TravelRateID;
                    w4.TravelRateQuantity = wt.TravelRateQuantity;
                    w4.TravelStartDate = wt.TravelStartDate;
                    w4.TravelStopDate = wt.TravelStopDate;
                    w4.TaxRateSaleID = wt.TaxRateSaleID;
                    w4.UserID = wt.UserID;
                    w4.Distance = wt.Distance;
                    w4.Notes = wt.Notes;
                    w4.NoChargeQuantity = wt.NoChargeQuantity;
                }
                foreach (WorkorderItemTask willy in wi.Tasks)
                {
                    WorkorderItemTask tasked = w3.Tasks.Add(w3);
                    tasked.TaskGroupID = willy.TaskGroupID;
                    tasked.TaskID = willy.TaskID;
                }
            }
            //Must do this since WorkorderHeader copying by definition leaves one item default
            //and I'd need to re-architect some aspects of the design to allow control of whether a new header
            //automatically adds a default item in favor of having one passed from the UI
            //but it works fine to just copy and remove the first one which is empty
            if (w.WorkorderItems.Count > 1)
                w.WorkorderItems.RemoveAt(0);

            //Only if authorized
            if (w.CanWiki && source.HasWiki)
            {
                // Runs only when the new workorder allows wiki links and the quote has a page.
                try
                {
                    // The quote's page is read under the WorkorderQuote type keyed by the source
                    // header ID, and is written under the WorkorderService type for the new header
                    // ID.
                    WikiPage Source = WikiPage.GetItem(new TypeAndID(RootObjectTypes.WorkorderQuote, source.ID));
                    WikiPage Dest = WikiPage.GetItem(new TypeAndID(RootObjectTypes.WorkorderService, w.ID));
                    Dest.SetContent(Source.GetContent());
                    Dest.Save();
                }
                catch
                {
                    //not worth stopping the copy operation due to a wiki problem
                }
            }
            return w;
        }



        /// <summary>
        /// Generate a service workorder from a preventive maintenance workorder
        /// and advance the preventive maintenance workorder to its next service date.
        /// If the next date to generate a workorder is after the set StopGenerateDate
        /// the source PMWorkorder is deactivated
        /// </summary>
        public static Workorder NewServiceWorkorderFromPM(Guid SourceWorkorderID)
        {
            // The source must be an active PM workorder whose stop date, if set, has not passed.
            // Each failed check throws before anything is created.
            Workorder source = Workorder.GetItemNoMRU(SourceWorkorderID);
            //workorder (PM)of right type
            if (source.WorkorderType != WorkorderTypes.PreventiveMaintenance)
                throw new NotSupportedException(LocalizedTextTable.GetLocalizedTextDirect("Workorder.Label.Error.SourceInvalidType"));

            //workorder must be active.
            if (!source.WorkorderPreventiveMaintenance.Active)
                throw new ApplicationException("NewServiceWorkorderFromPM: source PM workorder is not active");


            //if source has a stop generating date that is before now then throw exception
            if (source.WorkorderPreventiveMaintenance.StopGeneratingDate != (object)System.DBNull.Value)
            {
                // The stop date is compared with DBUtil.CurrentWorkingDateTime, the same clock
                // used for timestamps.
                if (source.WorkorderPreventiveMaintenance.dtStopGeneratingDate < DBUtil.CurrentWorkingDateTime)
                    throw new ApplicationException("NewServiceWorkorderFromPM: source PM workorder is past StopGeneratingDate");
            }

            bool useInventory = AyaBizUtils.GlobalSettings.UseInventory;

            // NewItem checks create rights for service workorders and adds the blank first item
            // that is removed after copying.
            Workorder w = Workorder.NewItem(WorkorderTypes.Service);
            // As in the quote conversion, the contact name set from the client is overwritten by
            // the source's contact name on the next line.
            w.ClientID = source.ClientID;
            w.CustomerContactName = source.CustomerContactName;
            w.CustomerReferenceNumber = source.CustomerReferenceNumber;
            // Records the PM child's ID as the origin.
            w.mFromPMID = source.WorkorderPreventiveMaintenance.ID;
            w.InternalReferenceNumber = source.InternalReferenceNumber;
            w.Onsite = source.Onsite;
            w.ProjectID = source.ProjectID;
            w.Summary = source.Summary;
            w.WorkorderCategoryID = source.WorkorderCategoryID;
            // The new service takes the PM's configured status, and its service date is the PM's
            // current next-service date, before that date is advanced below.
            w.WorkorderService.WorkorderStatusID = source.WorkorderPreventiveMaintenance.WorkorderStatusID;
            w.WorkorderService.ServiceDate = source.WorkorderPreventiveMaintenance.NextServiceDate;

            // Items and their parts, scheduled users, labor, travel and tasks are copied exactly
            // as in NewServiceWorkorderFromQuote. The new service workorder is saved before the PM
            // is changed.
            foreach (WorkorderItem wi in source.WorkorderItems)
            {//fill in from pertinent strings
                WorkorderItem w3 = w.WorkorderItems.Add(w);
                w3.Custom0 = wi.Custom0;
                w3.Custom1 = wi.Custom1;
                w3.Custom2 = wi.Custom2;
                w3.Custom3 = wi.Custom3;
                w3.Custom4 = wi.Custom4;
                w3.Custom5 = wi.Custom5;
                w3.Custom6 = wi.Custom6;
                w3.Custom7 = wi.Custom7;
                w3.Custom8 = wi.Custom8;
                w3.Custom9 = wi.Custom9;
                w3.PriorityID = wi.PriorityID;
                w3.RequestDate = wi.RequestDate;
                w3.Summary = wi.Summary;
                w3.TechNotes = wi.TechNotes;
                w3.TypeID = wi.TypeID;
                w3.UnitID = wi.UnitID;
                w3.WarrantyService = wi.WarrantyService;
                w3.WorkorderItemUnitServiceTypeID = wi.WorkorderItemUnitServiceTypeID;
                w3.WorkorderStatusID = wi.WorkorderStatusID;

                //fill in from part information
                foreach (WorkorderItemPart wp in wi.Parts)
                {
                    WorkorderItemPart w4 = w3.Parts.Add(w3);
                    w4.Description = wp.Description;
                    w4.Discount = wp.Discount;
                    w4.DiscountType = wp.DiscountType;
                    w4.PartID = wp.PartID;
                    w4.Cost = wp.Cost;
                    w4.PartWarehouseID = wp.PartWarehouseID;
                    w4.Price = wp.Price;
                    if (useInventory)
                    {
                        w4.QuantityReserved = wp.Quantity;
                        w4.Quantity = (decimal)0;
                    }
                    else
                    {
                        w4.Quantity = wp.Quantity;
                    }
                    w4.TaxPartSaleID = wp.TaxPartSaleID;

                }
                foreach (WorkorderItemScheduledUser wsu in wi.ScheduledUsers)
                {
                    WorkorderItemScheduledUser w4 = w3.ScheduledUsers.Add(w3);
                    w4.EstimatedQuantity = wsu.EstimatedQuantity;
                    w4.ServiceRateID = wsu.ServiceRateID;
                    w4.StartDate = wsu.StartDate;
                    w4.StopDate = wsu.StopDate;
                    w4.UserID = wsu.UserID;
                }
                foreach (WorkorderItemLabor wl in wi.Labors)
                {
                    WorkorderItemLabor w4 = w3.Labors.Add(w3);
                    w4.NoChargeQuantity = wl.NoChargeQuantity;
                    w4.ServiceDetails = wl.ServiceDetails;
                    w4.ServiceRateID = wl.ServiceRateID;
                    w4.ServiceRateQuantity = wl.ServiceRateQuantity;
                    w4.ServiceStartDate = wl.ServiceStartDate;
                    w4.ServiceStopDate = wl.ServiceStopDate;
                    w4.TaxRateSaleID = wl.TaxRateSaleID;
                    w4.UserID = wl.UserID;
                }
                foreach (WorkorderItemTravel wt in wi.Travels)
                {
                    WorkorderItemTravel w4 = w3.Travels.Add(w3);
                    w4.TravelDetails = wt.TravelDetails;
                    w4.TravelRateID = wt.TravelRateID;
                    w4.TravelRateQuantity = wt.TravelRateQuantity;
                    w4.TravelStartDate = wt.TravelStartDate;
                    w4.TravelStopDate = wt.TravelStopDate;
                    w4.TaxRateSaleID = wt.TaxRateSaleID;
                    w4.UserID = wt.UserID;
                    w4.Distance = wt.Distance;
                    w4.Notes = wt.Notes;
                    w4.NoChargeQuantity = wt.NoChargeQuantity;
                }
                foreach (WorkorderItemTask willy in wi.Tasks)
                {
                    WorkorderItemTask tasked = w3.Tasks.Add(w3);
                    tasked.TaskGroupID = willy.TaskGroupID;
                    tasked.TaskID = willy.TaskID;
                }

            }
            //Must do this since WorkorderHeader copying by definition leaves one item default
            //and I'd need to re-architect some aspects of the design to allow control of whether a new header
            //automatically adds a default item in favor of having one passed from the UI
            //but it works fine to just copy and remove the first one which is empty
            if (w.WorkorderItems.Count > 1)
                w.WorkorderItems.RemoveAt(0);

            //save service workorder
            w = (Workorder)w.Save();


            //NOW set PM's new date
            //add generate span to the date

            //set it on the workorder we're copying
            DateTime next = GetDateFromSpanAndUnit(source.WorkorderPreventiveMaintenance.dtNextServiceDate, source.WorkorderPreventiveMaintenance.GenerateSpanUnit, source.WorkorderPreventiveMaintenance.GenerateSpan);
            // The next date is the current next-service date plus the generate span. When a fixed
            // weekday is set, the date then moves forward to the first matching day. For example,
            // a 10-day span landing on a Thursday with Monday chosen adds 4 more days, 14 in
            // total.
            if (source.mWorkorderPreventiveMaintenance.DayOfTheWeek != AyaDayOfWeek.AnyDayOfWeek)
            {
                //adjust as needed to get the right day of the week for the next date
                DayOfWeek desireddow = AyaToSystemDayOfWeek(source.mWorkorderPreventiveMaintenance.DayOfTheWeek);
                // Ends within at most six added days, because one of seven consecutive days
                // matches.
                while (next.DayOfWeek != desireddow)
                {
                    next = next.AddDays(1);//add one day until we match
                }
            }

            //Get the time elapsed so we can offset other dates if necessary
            TimeSpan ts = next - source.WorkorderPreventiveMaintenance.dtNextServiceDate;

            //if this workorder has a stopDate set then check if the next generation date would be past the set stopdate
            if (source.WorkorderPreventiveMaintenance.StopGeneratingDate != (object)System.DBNull.Value)
            {
                // If the new date would pass the stop date, the PM is deactivated and saved
                // without moving its dates. The already saved service workorder is then returned,
                // and wiki copying is skipped on this path.
                if (source.WorkorderPreventiveMaintenance.dtStopGeneratingDate < next)
                {
                    source.WorkorderPreventiveMaintenance.Active = false;
                    source.Save();
                    return w;
                }
            }
            // Otherwise the PM advances: its next-service date becomes the new date, and
            // SetGenerateDate recalculates the generate date from it.
            source.WorkorderPreventiveMaintenance.dtNextServiceDate = next;
            //set the generate date as well
            source.WorkorderPreventiveMaintenance.SetGenerateDate();

            // Every set scheduled, labor and travel date on the PM's items is shifted by the same
            // span ts, the gap between the old and new next-service dates. An item scheduled 2
            // hours after the old date stays 2 hours after the new one, and DBNull dates stay
            // empty.
            foreach (WorkorderItem wi in source.WorkorderItems)
            {
                //adjust the dates for items if they are not DBNull by adding timespan to them
                wi.RequestDate = wi.RequestDate;//do this in case it's null no harm done because value doesn't change

                foreach (WorkorderItemScheduledUser wsu in wi.ScheduledUsers)
                {
                    if (wsu.StartDate != (object)System.DBNull.Value)
                        wsu.dtStartDate = wsu.dtStartDate.Add(ts);
                    if (wsu.StopDate != (object)System.DBNull.Value)
                        wsu.dtStopDate = wsu.dtStopDate.Add(ts);
                }
                foreach (WorkorderItemLabor wl in wi.Labors)
                {
                    if (wl.ServiceStartDate != (object)System.DBNull.Value)
                        wl.dtServiceStartDate = wl.dtServiceStartDate.Add(ts);
                    if (wl.ServiceStopDate != (object)System.DBNull.Value)
                        wl.dtServiceStopDate = wl.dtServiceStopDate.Add(ts);
                }
                foreach (WorkorderItemTravel wt in wi.Travels)
                {
                    if (wt.TravelStartDate != (object)System.DBNull.Value)
                        wt.dtTravelStartDate = wt.dtTravelStartDate.Add(ts);
                    if (wt.TravelStopDate != (object)System.DBNull.Value)
                        wt.dtTravelStopDate = wt.dtTravelStopDate.Add(ts);
                }
            }

            //save changes to source workorder
            try
            {
                // Saves the advanced PM. The service workorder is already saved at this point, so
                // a failure here is handled in the catch below.
                source = (Workorder)source.Save();
            }
            catch (Exception sex)
            {
                //clean up the mess
                w.Delete();
                // If the PM cannot be saved, the service workorder just created is deleted, so the
                // PM is not left unadvanced with a generated workorder.
                w.Save();

                //get to the end of the exceptions and get error string
                for (; sex.InnerException != null; sex = sex.InnerException)
                { }

                //Notify admin of the problem
                Memo M = Memo.NewItem();
                // The memo goes to the administrator. It is sent from the administrator when the
                // current user is a utility account, and from the current thread user otherwise.
                M.ToID = User.AdministratorID;
                if (User.CurrentUserType == UserTypes.Utility)
                    M.FromID = User.AdministratorID;
                else
                    M.FromID = User.CurrentThreadUserID;
                M.Subject = "SYSTEM WARNING: Preventive Maintenance WO PROBLEM";

                //Gather info about error condition
                StringBuilder sb = new StringBuilder();
                sb.AppendLine("This is an automated message sent on behalf of the current user from the \"NewServiceWorkorderFromPM\" module.");
                sb.AppendLine("This message concerns Preventive Maintenance workorder number " + source.WorkorderPreventiveMaintenance.PreventiveMaintenanceNumber.ToString());
                sb.AppendLine("The Preventive Maintenance workorder had an error when trying to save it during generation of a service workorder.");
                sb.AppendLine("This kind of problem could result in loop which generates a very large number of identical service workorders.");
                sb.AppendLine("In order to prevent this the operation has been stopped and this message generated so you can fix the problem with the source PM workorder.");
                sb.AppendLine("See below for details and examine the PM workorder for problems or contact support@helpdesk.example for help with the information in this message.");
                sb.AppendLine("Here are the details of the error preventing save:");
                sb.AppendLine("=================================");
                sb.AppendLine("Exception saving source PM:");
                sb.AppendLine(sex.Message);
                sb.AppendLine("=================================");

                // Broken rules are added only when the string is not blank.
                string brs = source.GetBrokenRulesString();
                if (!String.IsNullOrWhiteSpace(brs))
                {
                    sb.AppendLine("Broken business rules on PM object:");
                    sb.AppendLine(brs);
                    sb.AppendLine("==============================");
                }

                M.Message = sb.ToString();
                M.Save();

                // The original exception is not rethrown; callers receive this
                // ApplicationException after the memo has been saved.
                throw new ApplicationException("Workorder->NewServiceWorkorderFromPM: Error during service workorder generation. Memo with details sent to Administrator account.");
            }

            //Only if authorized
            if (w.CanWiki && source.HasWiki)
            {
                try
                {
                    // The PM's page is read under the WorkorderPreventiveMaintenance type and
                    // written under WorkorderService for the new header ID; any failure is
                    // ignored.
                    WikiPage Source = WikiPage.GetItem(new TypeAndID(RootObjectTypes.WorkorderPreventiveMaintenance, source.ID));
                    WikiPage Dest = WikiPage.GetItem(new TypeAndID(RootObjectTypes.WorkorderService, w.ID));
                    Dest.SetContent(Source.GetContent());
                    Dest.Save();
                }
                catch
                {
                    //not worth stopping the copy operation due to a wiki problem
                }
            }
            return w;

        }

        /// <summary>
        /// copy one workorder item from one workorder to another
        /// </summary>
        /// <param name="ToWorkorderID"></param>
        /// <param name="SourceWorkorderID"></param>
        /// <param name="SourceWorkorderItemID"></param>
        public static void CopyWorkorderItem(Guid ToWorkorderID, Guid SourceWorkorderID, Guid SourceWorkorderItemID)
        {
            // Write rights are checked on the destination's kind only. The source is then loaded
            // without MRU and needs only read access.
            if (RightsToWorkorder(ToWorkorderID) < SecurityLevelTypes.ReadWrite)
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.Workorder")));

            Workorder source = Workorder.GetItemNoMRU(SourceWorkorderID);
            // A source item ID that is not on the source workorder raises a fetch error.
            if (!source.WorkorderItems.Contains(SourceWorkorderItemID))
                DBUtil.ThrowFetchError("WorkorderItemID: " + SourceWorkorderItemID.ToString());

            bool useInventory = AyaBizUtils.GlobalSettings.UseInventory;

            Workorder destination = Workorder.GetItemNoMRU(ToWorkorderID);

            // A closed or completed destination is refused with an ApplicationException that uses
            // the not-authorized text.
            if (destination.Closed || destination.ServiceCompleted)
                throw new ApplicationException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.Workorder")));


            // The item and its parts, scheduled users, labor, travel and tasks are copied as in
            // the quote conversion, including request date, unit, warranty and all dates.
            WorkorderItem source_item = source.WorkorderItems[SourceWorkorderItemID];
            //fill in from pertinent strings
            WorkorderItem destination_item = destination.WorkorderItems.Add(destination);
            destination_item.Custom0 = source_item.Custom0;
            destination_item.Custom1 = source_item.Custom1;
            destination_item.Custom2 = source_item.Custom2;
            destination_item.Custom3 = source_item.Custom3;
            destination_item.Custom4 = source_item.Custom4;
            destination_item.Custom5 = source_item.Custom5;
            destination_item.Custom6 = source_item.Custom6;
            destination_item.Custom7 = source_item.Custom7;
            destination_item.Custom8 = source_item.Custom8;
            destination_item.Custom9 = source_item.Custom9;
            destination_item.PriorityID = source_item.PriorityID;
            destination_item.RequestDate = source_item.RequestDate;
            destination_item.Summary = source_item.Summary;
            destination_item.TechNotes = source_item.TechNotes;
            destination_item.TypeID = source_item.TypeID;
            destination_item.UnitID = source_item.UnitID;
            destination_item.WarrantyService = source_item.WarrantyService;
            destination_item.WorkorderItemUnitServiceTypeID = source_item.WorkorderItemUnitServiceTypeID;
            destination_item.WorkorderStatusID = source_item.WorkorderStatusID;

            //fill in from part information
            foreach (WorkorderItemPart P in source_item.Parts)
            {
                WorkorderItemPart w4 = destination_item.Parts.Add(destination_item);
                w4.Cost = P.Cost;
                w4.Description = P.Description;
                w4.Discount = P.Discount;
                w4.DiscountType = P.DiscountType;
                w4.PartID = P.PartID;
                w4.PartWarehouseID = P.PartWarehouseID;
                w4.Price = P.Price;
                // With inventory on, the source's used quantity becomes the new line's
                // reservation, and Quantity starts at 0.
                if (useInventory)
                {
                    w4.QuantityReserved = P.Quantity;
                    w4.Quantity = (decimal)0;
                }
                else
                {
                    w4.Quantity = P.Quantity;
                }
                w4.TaxPartSaleID = P.TaxPartSaleID;

            }
            foreach (WorkorderItemScheduledUser S in source_item.ScheduledUsers)
            {
                WorkorderItemScheduledUser w4 = destination_item.ScheduledUsers.Add(destination_item);
                w4.EstimatedQuantity = S.EstimatedQuantity;
                w4.ServiceRateID = S.ServiceRateID;
                w4.StartDate = S.StartDate;
                w4.StopDate = S.StopDate;
                w4.UserID = S.UserID;
            }
            foreach (WorkorderItemLabor L in source_item.Labors)
            {
                WorkorderItemLabor w4 = destination_item.Labors.Add(destination_item);
                w4.NoChargeQuantity = L.NoChargeQuantity;
                w4.ServiceDetails = L.ServiceDetails;
                w4.ServiceRateID = L.ServiceRateID;
                w4.ServiceRateQuantity = L.ServiceRateQuantity;
                w4.ServiceStartDate = L.ServiceStartDate;
                w4.ServiceStopDate = L.ServiceStopDate;
                w4.TaxRateSaleID = L.TaxRateSaleID;
                w4.UserID = L.UserID;
            }
            foreach (WorkorderItemTravel T in source_item.Travels)
            {
                WorkorderItemTravel w4 = destination_item.Travels.Add(destination_item);
                w4.TravelDetails = T.TravelDetails;
                w4.TravelRateID = T.TravelRateID;
                w4.TravelRateQuantity = T.TravelRateQuantity;
                w4.TravelStartDate = T.TravelStartDate;
                w4.TravelStopDate = T.TravelStopDate;
                w4.TaxRateSaleID = T.TaxRateSaleID;
                w4.UserID = T.UserID;
                w4.Distance = T.Distance;
                w4.Notes = T.Notes;
                w4.NoChargeQuantity = T.NoChargeQuantity;
            }
            foreach (WorkorderItemTask WIT in source_item.Tasks)
            {
                WorkorderItemTask tasked = destination_item.Tasks.Add(destination_item);
                tasked.TaskGroupID = WIT.TaskGroupID;
                tasked.TaskID = WIT.TaskID;
            }
            // Only the destination is saved and the source is left unchanged, so this copies the
            // item rather than moving it.
            destination.Save();

        }
        /// <summary>
        /// Converts the GarroNex DayOfWeek to System DayOfWeek
        /// </summary>
        /// <param name="day"></param>
        /// <returns></returns>
        internal static DayOfWeek AyaToSystemDayOfWeek(AyaDayOfWeek day)
        {
            // Maps each named day one to one. Any other value, such as AnyDayOfWeek, throws, so
            // callers test for it first as NewServiceWorkorderFromPM does.
            switch (day)
            {
                case AyaDayOfWeek.Monday:
                    return DayOfWeek.Monday;
                case AyaDayOfWeek.Tuesday:
                    return DayOfWeek.Tuesday;
                case AyaDayOfWeek.Wednesday:
                    return DayOfWeek.Wednesday;
                case AyaDayOfWeek.Thursday:
                    return DayOfWeek.Thursday;
                case AyaDayOfWeek.Friday:
                    return DayOfWeek.Friday;
                case AyaDayOfWeek.Saturday:
                    return DayOfWeek.Saturday;
                case AyaDayOfWeek.Sunday:
                    return DayOfWeek.Sunday;
                default:
                    //This must be the Workdays value which is supported but must be handled at a different level
                    throw new ArgumentOutOfRangeException("DayOfWeekConverter: AyaDayOfWeek.AnyDayOfWeek is not supported");
            }
        }
        /// <summary>
        /// Given StartDate, Unit of Time (minutes, hours, days etc) and multiple
        /// Return the future date described (for example 3 days from now)
        /// </summary>
        /// <param name="StartDate"></param>
        /// <param name="unit"></param>
        /// <param name="multiple"></param>
        /// <returns></returns>
        internal static DateTime GetDateFromSpanAndUnit(DateTime StartDate, AyaUnitsOfTime unit, int multiple)
        {
            //use switch because AyaUnitsOfTime values may not be same as DateTime.AddWhatever type methods

            switch (unit)
            {
                // For example, 09:00 plus 30 Hours gives 15:00 the next day. Months uses
                // AddMonths, which clamps to the last day of a shorter month, and Weeks throws.
                case AyaUnitsOfTime.Seconds:
                    return StartDate.AddSeconds(multiple);
                case AyaUnitsOfTime.Minutes:
                    return StartDate.AddMinutes(multiple);
                case AyaUnitsOfTime.Hours:
                    return StartDate.AddHours(multiple);
                case AyaUnitsOfTime.Days:
                    return StartDate.AddDays(multiple);
                case AyaUnitsOfTime.Weeks:
                    throw new System.NotSupportedException("GetDateFromSpanAndUnit: Weeks not supported");
                case AyaUnitsOfTime.Months:
                    return StartDate.AddMonths(multiple);
                case AyaUnitsOfTime.Years:
                    return StartDate.AddYears(multiple);
                // Any unit not listed returns StartDate unchanged.
                default:
                    //return the date untouched if the unit is 0 or empty
                    return StartDate;
            }
        }

        /// <summary>
        /// Returns what the WorkorderType would be for the matching RootObjectType
        /// </summary>
        /// <param name="rootobject"></param>
        /// <returns></returns>
        public static WorkorderTypes WorkorderTypeFromRootObjectType(RootObjectTypes rootobject)
        {
            // The inverse of RootObjectTypeFromWorkorderType for the six kinds. Anything else maps
            // to Unknown, which NewItem(RootObjectTypes) rejects.
            switch (rootobject)
            {
                case RootObjectTypes.WorkorderService:
                    return WorkorderTypes.Service;
                case RootObjectTypes.WorkorderQuote:
                    return WorkorderTypes.Quote;
                case RootObjectTypes.WorkorderPreventiveMaintenance:
                    return WorkorderTypes.PreventiveMaintenance;
                case RootObjectTypes.WorkorderServiceTemplate:
                    return WorkorderTypes.TemplateService;
                case RootObjectTypes.WorkorderQuoteTemplate:
                    return WorkorderTypes.TemplateQuote;
                case RootObjectTypes.WorkorderPreventiveMaintenanceTemplate:
                    return WorkorderTypes.TemplatePreventiveMaintenance;
                default:
                    return WorkorderTypes.Unknown;
            }
        }
        /// <summary>
        /// Returns what the root object type is for this Workorder    
        /// </summary>
        /// <param name="wotype"></param>
        /// <returns></returns>
        public static RootObjectTypes RootObjectTypeFromWorkorderType(WorkorderTypes wotype)
        {
            // Anything other than the six kinds maps to Nothing.
            switch (wotype)
            {
                case WorkorderTypes.Service:
                    return RootObjectTypes.WorkorderService;
                case WorkorderTypes.Quote:
                    return RootObjectTypes.WorkorderQuote;
                case WorkorderTypes.PreventiveMaintenance:
                    return RootObjectTypes.WorkorderPreventiveMaintenance;
                case WorkorderTypes.TemplateService:
                    return RootObjectTypes.WorkorderServiceTemplate;
                case WorkorderTypes.TemplateQuote:
                    return RootObjectTypes.WorkorderQuoteTemplate;
                case WorkorderTypes.TemplatePreventiveMaintenance:
                    return RootObjectTypes.WorkorderPreventiveMaintenanceTemplate;
                default:
                    return RootObjectTypes.Nothing;
            }
        }

        #endregion


        internal static NotifyMessage GetNotificationMessage(NotifyMessageRequestData d)
        {
            // Quote updates, event 3, are handled here with the quote description fetcher and the
            // quote-number label. All other events fall through to the workorder description
            // fetcher and the service-number label.
            if (d.EventType == 3)//quote updated, special case handler
            {
                WorkorderQuoteDescriptionFetcher WO = WorkorderQuoteDescriptionFetcher.GetItem(d.RootObjectID);
                string eventString = "";
                string statusString = "";

                if (d.EventType == 3) eventString = LocalizedTextTable.GetLocalizedTextDirect("Workorder.Label.Event.QuoteUpdated", d.Language);

                string summary = eventString;
                string full = eventString;

                NotifyMessage returnValue = null;
                if (d.Format == NotifyDeliveryMessageFormats.Brief)
                {
                    summary += " " + LocalizedTextTable.GetLocalizedTextDirect("WorkorderQuote.Label.QuoteNumber", d.Language) + " " + WO.WorkorderNumber + " " + WO.ClientName + " " + statusString;
                    // Brief format puts everything on one line and cuts it when MaxCharacters is
                    // positive. For example, MaxCharacters 40 with a 55-character line sends the
                    // first 40 characters; zero means no limit.
                    if (d.MaxCharacters > 0 && summary.Length > d.MaxCharacters)
                    {
                        returnValue = new NotifyMessage("", summary.Substring(0, d.MaxCharacters));
                    }
                    else
                    {
                        returnValue = new NotifyMessage("", summary);
                    }

                }
                else
                {
                    // The first message argument carries only the event and quote number; the
                    // second adds the client on its own line.
                    full += ": " + LocalizedTextTable.GetLocalizedTextDirect("WorkorderQuote.Label.QuoteNumber", d.Language) + " " + WO.WorkorderNumber;
                    summary += ": " + LocalizedTextTable.GetLocalizedTextDirect("WorkorderQuote.Label.QuoteNumber", d.Language) + " " + WO.WorkorderNumber +
                    "\r\n" + LocalizedTextTable.GetLocalizedTextDirect("O.Client", d.Language) + ": " + WO.ClientName + "\r\n" + statusString;
                    returnValue = new NotifyMessage(full, summary);
                }

                return returnValue;

            }


            WorkorderDescriptionFetcher WOa = WorkorderDescriptionFetcher.GetItem(d.RootObjectID);

            CSLA.SmartDate dtTimeBasedWork = WOa.CloseByDate;
            // The close-by date is shifted only when an offset is given and the date is set: it is
            // converted to UTC and the offset hours are added. For example, an offset of -5 gives
            // UTC minus five hours.
            if (d.TimeZoneOffset != 0 && !WOa.CloseByDate.IsEmpty)
            {
                dtTimeBasedWork.Date = (WOa.CloseByDate.Date.ToUniversalTime()).AddHours(d.TimeZoneOffset);
            }
            //build event message
            string eventStr = "";
            string statusStr = "";
            // Event 1 adds the status name looked up from d.GuidValue, and event 2 adds the
            // shifted close-by date. Event 3 returned above, so its case here is not reached.
            switch (d.EventType)
            {
                case 1://status set
                    eventStr = LocalizedTextTable.GetLocalizedTextDirect("Workorder.Label.Event.Status", d.Language);
                    statusStr = LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderStatus", d.Language) + ": " + NameFetcher.GetItem("aWorkorderStatus", "aName", d.GuidValue).RecordName;
                    break;
                case 2://close by date passed
                    eventStr = LocalizedTextTable.GetLocalizedTextDirect("Workorder.Label.Event.CloseByDatePassed", d.Language);

                    statusStr = LocalizedTextTable.GetLocalizedTextDirect("WorkorderService.Label.CloseByDate", d.Language) + ": " + dtTimeBasedWork.ToString();
                    break;
                case 3://quote updated
                    eventStr = LocalizedTextTable.GetLocalizedTextDirect("Workorder.Label.Event.QuoteUpdated", d.Language);
                    break;
            }



            string summaryMessage = eventStr;
            string fullMessage = eventStr;

            NotifyMessage returnMessage = null;
            // The same single-line format and length cut as in the quote branch, using the
            // service-number label.
            if (d.Format == NotifyDeliveryMessageFormats.Brief)
            {
                summaryMessage += " " + LocalizedTextTable.GetLocalizedTextDirect("WorkorderService.Label.ServiceNumber", d.Language) + " " + WOa.WorkorderNumber + " " + WOa.ClientName + " " + statusStr;
                if (d.MaxCharacters > 0 && summaryMessage.Length > d.MaxCharacters)
                {
                    returnMessage = new NotifyMessage("", summaryMessage.Substring(0, d.MaxCharacters));
                }
                else
                {
                    returnMessage = new NotifyMessage("", summaryMessage);
                }

            }
            else
            {
                fullMessage += ": " + LocalizedTextTable.GetLocalizedTextDirect("WorkorderService.Label.ServiceNumber", d.Language) + " " + WOa.WorkorderNumber;
                summaryMessage += ": " + LocalizedTextTable.GetLocalizedTextDirect("WorkorderService.Label.ServiceNumber", d.Language) + " " + WOa.WorkorderNumber +
                "\r\n" + LocalizedTextTable.GetLocalizedTextDirect("O.Client", d.Language) + ": " + WOa.ClientName + "\r\n" + statusStr;
                returnMessage = new NotifyMessage(fullMessage, summaryMessage);
            }

            return returnMessage;
        }



        #region Data Access

        protected override void DataPortal_Fetch(object Criteria)
        {
            // The fetched object starts writable while loading; the final read-only state is set
            // at the end of this method.
            bReadOnly = false;
            Criteria c = (Criteria)Criteria;

            SafeDataReader dr = null;
            Guid workorderID = c.ID;
            try
            {
                //If referencing a descendant object first get the Workorder ID then follow through
                switch (c.RootObjectType)
                {
                    // A descendant ID is turned into its workorder's ID with a scalar query
                    // through aWorkorderItem, or through the table for that kind. If the result
                    // matches no header row, ThrowFetchError is called below.
                    case RootObjectTypes.Workorder:
                        break;
                    case RootObjectTypes.WorkorderItem:
                        workorderID = DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT TOP 1 aWorkorderItem.aWorkorderID FROM aWorkorderItem WHERE (aWorkorderItem.aID = @ID)", c.ID));
                        break;
                    case RootObjectTypes.WorkorderItemLabor:
                        workorderID = DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT TOP 1 aWorkorderItem.aWorkorderID FROM aWorkorderItem INNER JOIN aWorkorderItemLabor ON aWorkorderItem.aID = aWorkorderItemLabor.aWorkorderItemID WHERE (aWorkorderItemLabor.aID = @ID)", c.ID));
                        break;
                    case RootObjectTypes.WorkorderItemMiscExpense:
                        workorderID = DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT TOP 1 aWorkorderItem.aWorkorderID FROM aWorkorderItem INNER JOIN aWorkorderItemMiscExpense ON aWorkorderItem.aID = aWorkorderItemMiscExpense.aWorkorderItemID WHERE (aWorkorderItemMiscExpense.aID = @ID)", c.ID));
                        break;
                    case RootObjectTypes.WorkorderItemTravel:
                        workorderID = DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT TOP 1 aWorkorderItem.aWorkorderID FROM aWorkorderItem INNER JOIN aWorkorderItemTravel ON aWorkorderItem.aID = aWorkorderItemTravel.aWorkorderItemID WHERE (aWorkorderItemTravel.aID = @ID)", c.ID));
                        break;
                    case RootObjectTypes.WorkorderItemScheduledUser:
                        workorderID = DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT TOP 1 aWorkorderItem.aWorkorderID FROM aWorkorderItem INNER JOIN aWorkorderItemScheduledUser ON aWorkorderItem.aID = aWorkorderItemScheduledUser.aWorkorderItemID WHERE (aWorkorderItemScheduledUser.aID = @ID)", c.ID));
                        break;
                    case RootObjectTypes.WorkorderItemOutsideService:
                        workorderID = DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT TOP 1 aWorkorderItem.aWorkorderID FROM aWorkorderItem INNER JOIN aWorkorderItemOutsideService ON aWorkorderItem.aID = aWorkorderItemOutsideService.aWorkorderItemID WHERE (aWorkorderItemOutsideService.aID = @ID)", c.ID));
                        break;
                    case RootObjectTypes.WorkorderItemPartRequest:
                        workorderID = DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT TOP 1 aWorkorderItem.aWorkorderID FROM aWorkorderItem INNER JOIN aWorkorderItemPartRequest ON aWorkorderItem.aID = aWorkorderItemPartRequest.aWorkorderItemID WHERE (aWorkorderItemPartRequest.aID = @ID)", c.ID));
                        break;
                    case RootObjectTypes.WorkorderItemPart:
                        workorderID = DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT TOP 1 aWorkorderItem.aWorkorderID FROM aWorkorderItem INNER JOIN aWorkorderItemPart ON aWorkorderItem.aID = aWorkorderItemPart.aWorkorderItemID WHERE (aWorkorderItemPart.aID = @ID)", c.ID));
                        break;
                    case RootObjectTypes.WorkorderPreventiveMaintenance:
                        workorderID = DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT aWorkorderPreventiveMaintenance.aWorkorderID FROM aWorkorderPreventiveMaintenance WHERE (aWorkorderPreventiveMaintenance.aID = @ID)", c.ID));
                        break;
                    case RootObjectTypes.WorkorderQuote:
                        workorderID = DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT aWorkorderQuote.aWorkorderID FROM aWorkorderQuote WHERE (aWorkorderQuote.aID = @ID)", c.ID));
                        break;
                    case RootObjectTypes.WorkorderService:
                        workorderID = DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT aWorkorderService.aWorkorderID FROM aWorkorderService WHERE (aWorkorderService.aID = @ID)", c.ID));
                        break;
                    case RootObjectTypes.WorkorderItemLoan:
                        workorderID = DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT TOP 1 aWorkorderItem.aWorkorderID FROM aWorkorderItem INNER JOIN aWorkorderItemLoan ON aWorkorderItem.aID = aWorkorderItemLoan.aWorkorderItemID WHERE (aWorkorderItemLoan.aID = @ID)", c.ID));
                        break;
                    default:
                        throw new NotSupportedException("GetWorkorderByDescendant(" + c.RootObjectType.ToString() + ") not supported");
                }
                // The criteria's ID is overwritten, so every later query uses the workorder ID.
                c.ID = workorderID;

                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aWorkorder WHERE aID=@ID;", c.ID);

                // A missing header raises a fetch error naming the ID.
                if (!dr.Read())
                    DBUtil.ThrowFetchError("Workorder ID: " + c.ID);
                mClientID = dr.GetGuid("aClientID");
                mProjectID = dr.GetGuid("aProjectID");
                mInternalReferenceNumber = dr.GetString("aInternalReferenceNumber");
                mCustomerReferenceNumber = dr.GetString("aCustomerReferenceNumber");
                mOnsite = dr.GetBoolean("aOnsite");
                mCustomerContactName = dr.GetString("aCustomerContactName");
                mRegionID = dr.GetGuid("aRegionID");
                mSummary = dr.GetString("aSummary");
                mFormLayoutID = dr.GetGuid("aFormLayoutID");
                // The kind is read before rights because rights are looked up per kind.
                mWorkorderType = (WorkorderTypes)dr.GetInt16("aWorkorderType");
                mRights = (SecurityLevelTypes)AyaBizUtils.Right(RootObjectTypeFromWorkorderType(mWorkorderType));
                mWorkorderCategoryID = dr.GetGuid("aWorkorderCategoryID");
                mServiceCompleted = dr.GetBoolean("aServiceCompleted");
                mClosed = dr.GetBoolean("aClosed");
                mFromQuoteID = dr.GetGuid("aFromQuoteID");
                mFromPMID = dr.GetGuid("aFromPMID");
                mTemplateDescription = dr.GetString("aTemplateDescription");
                mTemplateFreshPrice = dr.GetBoolean("ATEMPLATEFRESHPRICE");

                // The stored ID replaces the GUID the constructor generated.
                mID = dr.GetGuid("aID");
                // Both stamps are converted to local time; mModified is later passed to
                // DBUtil.CheckSafeToUpdate.
                mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                mCreator = dr.GetGuid("aCreator");
                mModifier = dr.GetGuid("aModifier");

                // Each reader is closed before the next query opens another, and the finally block
                // closes whichever one is still open if a step throws.
                if (dr != null)
                    dr.Close();

                // Only the child for the kind is loaded. If its row is missing, a new child is
                // created in memory instead.
                if (mWorkorderType == WorkorderTypes.PreventiveMaintenance || mWorkorderType == WorkorderTypes.TemplatePreventiveMaintenance)
                {
                    dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aWorkorderPreventiveMaintenance WHERE aWorkorderID=@ID;", c.ID);
                    if (dr.Read())
                    {
                        mWorkorderPreventiveMaintenance = WorkorderPreventiveMaintenance.GetItem(dr);
                    }
                    else
                    {
                        mWorkorderPreventiveMaintenance = WorkorderPreventiveMaintenance.NewItem(this);
                    }
                    if (dr != null)
                        dr.Close();
                }
                if (mWorkorderType == WorkorderTypes.Service || mWorkorderType == WorkorderTypes.TemplateService)
                {
                    dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aWorkorderService WHERE aWorkorderID=@ID;", c.ID);
                    if (dr.Read())
                    {
                        mService = WorkorderService.GetItem(dr);
                    }
                    else
                    {
                        mService = WorkorderService.NewItem(this);
                    }
                    if (dr != null)
                        dr.Close();
                }
                if (mWorkorderType == WorkorderTypes.Quote || mWorkorderType == WorkorderTypes.TemplateQuote)
                {
                    dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aWorkorderQuote WHERE aWorkorderID=@ID;", c.ID);
                    if (dr.Read())
                    {
                        mQuote = WorkorderQuote.GetItem(dr);
                    }
                    else
                    {
                        mQuote = WorkorderQuote.NewItem(this);
                    }
                    if (dr != null)
                        dr.Close();
                }
                // Items are built from their reader with this header as parent, replacing the
                // collection the constructor created.
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aWorkorderItem WHERE aWorkorderID=@ID;", c.ID);
                mWorkorderItems = WorkorderItems.GetItems(dr, this);
                if (dr != null)
                    dr.Close();

                // Documents are loaded by this workorder ID and a fixed root-object-type value,
                // then given the Workorder type and this kind's root type.
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM AASSIGNEDDOC WHERE (aRootObjectID=@ID and aRootObjectType=9);", c.ID);
                mDocs = AssignedDocs.GetItems(dr, RootObjectTypes.Workorder, RootObjectType);
                if (dr != null)
                    dr.Close();
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
            // MarkOld runs after all parts have loaded, so the fetched object starts neither new
            // nor dirty.
            MarkOld();

            //MRU
            if (c.TrackMRU)
            {
                // MRU entries use the header ID for service workorders and service templates, and
                // the child's ID for quotes and PM. Nothing is added when automatic MRU is off.
                switch (mWorkorderType)
                {
                    case WorkorderTypes.Service:
                        if (AyaBizUtils.AllowAutomaticMRUOnUpdate)
                            AyaBizUtils.MRU.Add(RootObjectTypes.Workorder, mID);
                        break;
                    case WorkorderTypes.Quote:
                        if (AyaBizUtils.AllowAutomaticMRUOnUpdate)
                            AyaBizUtils.MRU.Add(RootObjectTypes.WorkorderQuote, this.WorkorderQuote.ID);
                        break;
                    case WorkorderTypes.PreventiveMaintenance:
                        if (AyaBizUtils.AllowAutomaticMRUOnUpdate)
                            AyaBizUtils.MRU.Add(RootObjectTypes.WorkorderPreventiveMaintenance, this.WorkorderPreventiveMaintenance.ID);
                        break;
                    case WorkorderTypes.TemplateService:
                        if (AyaBizUtils.AllowAutomaticMRUOnUpdate)
                            AyaBizUtils.MRU.Add(RootObjectTypes.WorkorderServiceTemplate, mID);
                        break;
                    case WorkorderTypes.TemplateQuote:
                        if (AyaBizUtils.AllowAutomaticMRUOnUpdate)
                            AyaBizUtils.MRU.Add(RootObjectTypes.WorkorderQuoteTemplate, this.WorkorderQuote.ID);
                        break;
                    case WorkorderTypes.TemplatePreventiveMaintenance:
                        if (AyaBizUtils.AllowAutomaticMRUOnUpdate)
                            AyaBizUtils.MRU.Add(RootObjectTypes.WorkorderPreventiveMaintenanceTemplate, this.WorkorderPreventiveMaintenance.ID);
                        break;
                }
            }
            // Read-only is decided from rights alone. A service workorder additionally locks its
            // items when it is closed and not read-only, or otherwise when it is completed.
            bReadOnly = this.mRights < SecurityLevelTypes.ReadWrite;
            if (!bReadOnly && (mWorkorderType == WorkorderTypes.Service && mClosed))//closed service workorders are readonly
                mWorkorderItems.SetReadOnly(true);
            else
                if (mWorkorderType == WorkorderTypes.Service && mServiceCompleted)//set workorder items readonly if workorder is lock
                    mWorkorderItems.SetReadOnly(true);
        }

        protected override void DataPortal_Update()
        {
            //only check if not new
            if (!IsNew)
            {
                // For existing records the loaded modification stamp and ID go to
                // DBUtil.CheckSafeToUpdate before any write, for both delete and save.
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aWorkorder");
            }
            // Deletion is refused while part requests are on order, matching IsDeleteable.
            if (IsDeleted)
            {
                //Deleteable check
                if (this.HasPartRequestsOnOrder)
                    throw new ApplicationException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Object.NotDeleteable"), LocalizedTextTable.GetLocalizedTextDirect("O.Workorder")) + " when it has part requests on order");
                // A new object marked deleted has no stored rows, so only existing records run the
                // delete statements.
                if (!IsNew)
                {
                    // Inside one serializable transaction, client and unit references to this
                    // workorder are cleared first. Then items, the three kind-specific tables, the
                    // header, keywords and documents are removed, and a failure rolls all of it
                    // back.
                    DBCommandWrapper cm1 = DBUtil.GetCommandFromSQL("UPDATE ACLIENT SET ALASTWORKORDERID = null, ALASTSERVICEDATE = null WHERE ALASTWORKORDERID = @WORKORDERID");
                    cm1.AddInParameter("@WORKORDERID", DbType.Guid, mID);
                    DBCommandWrapper cm2 = DBUtil.GetCommandFromSQL("UPDATE AUNIT SET ALASTWORKORDERID = null, ALASTSERVICEDATE = null WHERE ALASTWORKORDERID = @WORKORDERID");
                    cm2.AddInParameter("@WORKORDERID", DbType.Guid, mID);
                    DBCommandWrapper cm3 = DBUtil.GetCommandFromSQL("DELETE FROM aWorkorderPreventiveMaintenance WHERE aWorkorderID = @ID;");
                    cm3.AddInParameter("@ID", DbType.Guid, mID);
                    DBCommandWrapper cm4 = DBUtil.GetCommandFromSQL("DELETE FROM aWorkorderService WHERE aWorkorderID = @ID;");
                    cm4.AddInParameter("@ID", DbType.Guid, mID);
                    DBCommandWrapper cm5 = DBUtil.GetCommandFromSQL("DELETE FROM aWorkorderQuote WHERE aWorkorderID = @ID;");
                    cm5.AddInParameter("@ID", DbType.Guid, mID);
                    DBCommandWrapper cm6 = DBUtil.GetCommandFromSQL("DELETE FROM aWorkorder WHERE aID = @ID;");
                    cm6.AddInParameter("@ID", DbType.Guid, mID);

                    // The connection is closed in finally whether the commit or the rollback ran.
                    using (var connection = DBUtil.DB.GetConnection())
                    {
                        connection.Open();
                        var trans = connection.BeginTransaction(IsolationLevel.Serializable);
                        try
                        {
                            DBUtil.DB.ExecuteNonQuery(cm1, trans);
                            DBUtil.DB.ExecuteNonQuery(cm2, trans);
                            WorkorderItems.DeleteItems(mID, trans);
                            DBUtil.DB.ExecuteNonQuery(cm3, trans);
                            DBUtil.DB.ExecuteNonQuery(cm4, trans);
                            DBUtil.DB.ExecuteNonQuery(cm5, trans);
                            DBUtil.DB.ExecuteNonQuery(cm6, trans);
                            DBUtil.RemoveKeywords(trans, RootObjectTypes.Workorder, mID);
                            DBUtil.RemoveDocs(trans, RootObjectTypes.Workorder, mID);
                            trans.Commit();
                        }
                        catch
                        {
                            trans.Rollback();
                            throw;
                        }
                        finally
                        {
                            connection.Close();
                        }
                    }
                    //Remove any notify events related to this object if notify engine is enabled
                    if(AyaBizUtils.GlobalSettings.UseNotification)
                    {
                        // Notify events are removed after the commit, outside the transaction.
                        NotifyEvent.RemoveAllEventsForObject(mID);
                    }
                }
                // After deletion the object is marked new, so it no longer represents a stored
                // record.
                MarkNew();
            }
            else
            {
                // The same timestamp is written to aModified and, after the commit, copied to
                // mModified, so the next update's check uses the stamp that was stored.
                DateTime dirtyDate = DBUtil.CurrentWorkingDateTime;

                //Get command ready to insert or update
                DBCommandWrapper dbCommandWrapper = null;
                // An insert sets both creator and modifier to the current user. The UPDATE below
                // leaves aCreated and aCreator as stored.
                if (IsNew)
                {
                    //always store creation date in database in Universal time ** 5a **
                    dbCommandWrapper = DBUtil.GetCommandFromSQL("INSERT INTO aWorkorder (aID, aClientID, aProjectID, aInternalReferenceNumber, aCustomerReferenceNumber, aOnsite, aCustomerContactName, aWorkorderType, aFormLayoutID, aSummary, aTemplateDescription, aWorkorderCategoryID, aCreated,aModified,aCreator,aModifier, aClosed, aServiceCompleted, aFromQuoteID, aFromPMID, aRegionID, ATEMPLATEFRESHPRICE) VALUES (@ID,@ClientID, @ProjectID,@InternalReferenceNumber,@CustomerReferenceNumber, @Onsite,@CustomerContactName, @WorkorderType,@FormLayoutID, @Summary, @TemplateDescription, @WorkorderCategoryID, @Created, @Modified,@CurrentUserID,@CurrentUserID, @Closed,@ServiceCompleted, @FromQuoteID, @FromPMID, @RegionID, @TEMPLATEFRESHPRICE)");
                }
                else
                {
                    dbCommandWrapper = DBUtil.GetCommandFromSQL("UPDATE aWorkorder SET aID=@ID, aClientID=@ClientID, aProjectID=@ProjectID, aInternalReferenceNumber=@InternalReferenceNumber, aCustomerReferenceNumber=@CustomerReferenceNumber, aOnsite=@Onsite, aCustomerContactName=@CustomerContactName, aWorkOrderType=@WorkOrderType, aFormLayoutID=@FormLayoutID, aSummary=@Summary, aTemplateDescription=@TemplateDescription, aWorkorderCategoryID=@WorkorderCategoryID,  aModifier=@CurrentUserID,  aModified=@Modified, aClosed=@Closed, aServiceCompleted=@ServiceCompleted, aFromQuoteID=@FromQuoteID, aFromPMID=@FromPMID, aRegionID=@RegionID, ATEMPLATEFRESHPRICE=@TEMPLATEFRESHPRICE WHERE aID=@ID");
                }

                // Parameters are shared by both statements, so the same list serves insert and
                // update.
                dbCommandWrapper.AddInParameter("@ID", DbType.Guid, mID);
                dbCommandWrapper.AddInParameter("@ClientID", DbType.Guid, mClientID);
                dbCommandWrapper.AddInParameter("@ProjectID", DbType.Guid, mProjectID);
                dbCommandWrapper.AddInParameter("@InternalReferenceNumber", DbType.String, mInternalReferenceNumber);
                dbCommandWrapper.AddInParameter("@CustomerReferenceNumber", DbType.String, mCustomerReferenceNumber);
                dbCommandWrapper.AddInParameter("@Onsite", DbType.Boolean, mOnsite);
                dbCommandWrapper.AddInParameter("@CustomerContactName", DbType.String, mCustomerContactName);
                dbCommandWrapper.AddInParameter("@RegionID", DbType.Guid, mRegionID);
                dbCommandWrapper.AddInParameter("@Summary", DbType.String, mSummary);
                dbCommandWrapper.AddInParameter("@TemplateDescription", DbType.String, mTemplateDescription);
                dbCommandWrapper.AddInParameter("@FormLayoutID", DbType.Guid, mFormLayoutID);
                dbCommandWrapper.AddInParameter("@WorkorderType", DbType.Int16, (int)mWorkorderType);
                dbCommandWrapper.AddInParameter("@WorkorderCategoryID", DbType.Guid, mWorkorderCategoryID);

                dbCommandWrapper.AddInParameter("@ServiceCompleted", DbType.Boolean, mServiceCompleted);
                dbCommandWrapper.AddInParameter("@Closed", DbType.Boolean, mClosed);

                dbCommandWrapper.AddInParameter("@FromQuoteID", DbType.Guid, mFromQuoteID);
                dbCommandWrapper.AddInParameter("@FromPMID", DbType.Guid, mFromPMID);
                dbCommandWrapper.AddInParameter("@TEMPLATEFRESHPRICE", DbType.Boolean, mTemplateFreshPrice);

                dbCommandWrapper.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);

                // Dates are written in UTC.
                dbCommandWrapper.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
                dbCommandWrapper.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dirtyDate));

                using (var connection = DBUtil.DB.GetConnection())
                {
                    connection.Open();
                    // The header, the kind's child, items, documents and keywords are all written
                    // under this one transaction.
                    var trans = connection.BeginTransaction(IsolationLevel.Serializable);
                    try
                    {
                        //save workorder
                        DBUtil.DB.ExecuteNonQuery(dbCommandWrapper, trans);

                        //Save type specific data
                        switch (this.WorkorderType)
                        {
                            case WorkorderTypes.PreventiveMaintenance:
                            case WorkorderTypes.TemplatePreventiveMaintenance:
                                mWorkorderPreventiveMaintenance.Update(this, trans);
                                break;
                            case WorkorderTypes.Quote:
                            case WorkorderTypes.TemplateQuote:
                                mQuote.Update(this, trans);
                                break;
                            case WorkorderTypes.Service:
                            case WorkorderTypes.TemplateService:
                                // For service kinds that are closed, the client and every item's
                                // unit get this workorder and its service date as their last
                                // service, within the same transaction.
                                mService.Update(this, trans);
                                //Update CLIENT and UNIT if closed **5e**
                                if (mClosed)//then it is job done and closed
                                {//Set client's last serviced date and workorder item             

                                    //DO NOT update this via AyaObject tree as that would possibly (probably) create a different sql timestamp which would then be going into the database
                                    //AFTER the one saved with the workorder which would make it appear out of date!!!!
                                    //since we can't change the aTimeStamp, we will let the database do that
                                    //by saving no matter what here
                                    DBCommandWrapper updateTS = DBUtil.GetCommandFromSQL("UPDATE aClient SET aLastWorkorderID=@WorkorderID, aLastServiceDate=@LastServiceDate WHERE aID=@ClientID");
                                    updateTS.AddInParameter("@ClientID", DbType.Guid, mClientID);
                                    updateTS.AddInParameter("@WorkorderID", DbType.Guid, mID);
                                    updateTS.AddInParameter("@LastServiceDate", DbType.DateTime, DBUtil.ToUTC(mService.sdServiceDate).DBValue);//**5a**
                                    DBUtil.DB.ExecuteNonQuery(updateTS, trans);

                                    //and any units on this workorder
                                    foreach (WorkorderItem item in mWorkorderItems)
                                    {
                                        // Items without a unit are skipped, and a unit on several
                                        // items is updated once per item.
                                        if (item.UnitID != Guid.Empty)
                                        {
                                            DBCommandWrapper unitService =
                                            DBUtil.GetCommandFromSQL("UPDATE aUnit SET aLastWorkorderID=@WorkorderID, aLastServiceDate=@LastServiceDate WHERE aID=@UnitID");
                                            unitService.AddInParameter("@UnitID", DbType.Guid, item.UnitID);
                                            unitService.AddInParameter("@WorkorderID", DbType.Guid, mID);
                                            unitService.AddInParameter("@LastServiceDate", DbType.DateTime, DBUtil.ToUTC(mService.sdServiceDate).DBValue);//**5a**
                                            DBUtil.DB.ExecuteNonQuery(unitService, trans);
                                        }
                                    }
                                }



                                break;
                        }


                        //WORKORDER ITEMS
                        mWorkorderItems.Update(this, trans);

                        //DOCS
                        mDocs.Update(trans);

                        //KEYWORDS
                        DBUtil.ProcessKeywords(trans, mID, RootObjectTypes.Workorder, IsNew, AyaBizUtils.Break(false,
                        this.mInternalReferenceNumber,
                        this.mCustomerReferenceNumber,
                        this.mCustomerContactName,
                        this.mSummary,
                        this.mTemplateDescription));

                        // bWasNew must be read before MarkOld, which clears IsNew.
                        bWasNew = IsNew;
                        MarkOld();
                        trans.Commit();
                    }
                    catch
                    {
                        trans.Rollback();
                        throw;
                    }
                    finally
                    {
                        connection.Close();
                    }
                }

                // Updated only after a successful commit, so a failed save keeps the old stamp.
                mModified.Date = dirtyDate;

                //MRU
                switch (mWorkorderType)
                {
                    // MRU after a save follows the same per-kind IDs as fetch, here the header ID
                    // for service templates.
                    case WorkorderTypes.Service:
                        if (AyaBizUtils.AllowAutomaticMRUOnUpdate)
                            AyaBizUtils.MRU.Add(RootObjectTypes.Workorder, mID);
                        break;
                    case WorkorderTypes.Quote:
                        if (AyaBizUtils.AllowAutomaticMRUOnUpdate)
                            AyaBizUtils.MRU.Add(RootObjectTypes.WorkorderQuote, this.WorkorderQuote.ID);
                        break;
                    case WorkorderTypes.PreventiveMaintenance:
                        if (AyaBizUtils.AllowAutomaticMRUOnUpdate)
                            AyaBizUtils.MRU.Add(RootObjectTypes.WorkorderPreventiveMaintenance, this.WorkorderPreventiveMaintenance.ID);
                        break;
                    case WorkorderTypes.TemplateService:
                        if (AyaBizUtils.AllowAutomaticMRUOnUpdate)
                            AyaBizUtils.MRU.Add(RootObjectTypes.WorkorderServiceTemplate, this.ID);
                        break;
                    case WorkorderTypes.TemplateQuote:
                        if (AyaBizUtils.AllowAutomaticMRUOnUpdate)
                            AyaBizUtils.MRU.Add(RootObjectTypes.WorkorderQuoteTemplate, this.WorkorderQuote.ID);
                        break;
                    case WorkorderTypes.TemplatePreventiveMaintenance:
                        if (AyaBizUtils.AllowAutomaticMRUOnUpdate)
                            AyaBizUtils.MRU.Add(RootObjectTypes.WorkorderPreventiveMaintenanceTemplate, this.WorkorderPreventiveMaintenance.ID);
                        break;
                }

                //Notify (Client Service Requests)
                if (mClosed)
                {
                    // Called on every save of a closed workorder, whether or not notification is
                    // enabled.
                    ClientServiceRequest.CloseFlag(mID);
                }

                //Notify (NOTIFY RULES ENGINE)
                if (AyaBizUtils.GlobalSettings.UseNotification)
                {
                    //Service
                    if ((mWorkorderType == WorkorderTypes.Service) && (mService != null))
                    {
                        //if service type workorder and is new do the new workorder received rule
                        if (bWasNew)
                        {
                            // The new-workorder client event fires only on the save that inserted
                            // the row.
                            ClientNotifyEvent.ProcessEvent(
                            ClientNotifyEventType.NewWorkorder,
                            this.mClientID,
                            this.mService.WorkorderStatusID,
                            this.mService.ServiceNumber.ToString(),
                            this.mCustomerContactName,
                            this.mCustomerReferenceNumber, "",
                            this.mID, this.mSummary, "");
                        }

                        // When the service child's mStatusSignificant flag is set, a status-set
                        // event is raised for both the notify engine and the client.
                        if (mService.mStatusSignificant)
                        {
                            //status set event
                            NotifyEvent.AddOrUpdateEvent(RootObjectTypes.Workorder, mID, 1, System.Guid.Empty, new CSLA.SmartDate(), mService.WorkorderStatusID);

                            //also notify client
                            ClientNotifyEvent.ProcessEvent(
                            ClientNotifyEventType.WorkorderStatusSet,
                            this.mClientID,
                            this.mService.WorkorderStatusID,
                            this.mService.ServiceNumber.ToString(),
                            this.mCustomerContactName,
                            this.mCustomerReferenceNumber, "",
                            this.mID, this.mSummary, "");

                            // The flag is reset so the next save does not repeat the status
                            // events.
                            mService.mStatusSignificant = false;

                        }
                        // While closed, each save removes pending close-by-date events (event 2)
                        // and sends the closed and follow-up client events.
                        if (Closed)//Also, remove any CloseByDatePassed events if closed
                        {
                            NotifyEvent.RemoveSpecificEventForObject(mID, 2);

                            //also notify client
                            ClientNotifyEvent.ProcessEvent(
                            ClientNotifyEventType.WorkorderClosed,
                            this.mClientID,
                            this.mService.WorkorderStatusID,
                            this.mService.ServiceNumber.ToString(),
                            this.mCustomerContactName,
                            this.mCustomerReferenceNumber, "",
                            this.mID, this.mSummary, "");

                            ClientNotifyEvent.ProcessEvent(
                            ClientNotifyEventType.WorkorderFollowUp,
                            this.mClientID,
                            this.mService.WorkorderStatusID,
                            this.mService.ServiceNumber.ToString(),
                            this.mCustomerContactName,
                            this.mCustomerReferenceNumber, "",
                            this.mID, this.mSummary, "");
                        }
                        else
                        {
                            // When the close-by date changed, an empty date removes the event and
                            // a set date adds or updates it.
                            if (mService.mCloseByDateSignificant)
                            {
                                //close by date passed event
                                if (mService.sdCloseByDate.IsEmpty)
                                {
                                    NotifyEvent.RemoveSpecificEventForObject(mID, 2);
                                }
                                else
                                {
                                    NotifyEvent.AddOrUpdateEvent(RootObjectTypes.Workorder, mID, 2, System.Guid.Empty, mService.sdCloseByDate, System.Guid.Empty);
                                }

                            }
                        }
                    }
                    //Quote
                    if ((mWorkorderType == WorkorderTypes.Quote) && (mQuote != null))
                    {
                        // A significant quote status change sends a client event carrying the
                        // quote status, and every save of a quote adds or updates its
                        // quote-updated event.
                        if (mQuote.mStatusSignificant)
                        {
                            //notify client
                            ClientNotifyEvent.ProcessEvent(
                            ClientNotifyEventType.QuoteStatusSet,
                            this.mClientID,
                            System.Guid.Empty,
                            this.mQuote.QuoteNumber.ToString(),
                            this.mCustomerContactName,
                            this.mCustomerReferenceNumber, "",
                            this.mID, this.mSummary, "",
                            mQuote.QuoteStatus);

                        }

                        //quote updated event
                        NotifyEvent.AddOrUpdateEvent(RootObjectTypes.Workorder, mID, 3);

                    }
                }
            }
        }
        #endregion

        #region Validation methods
        /// <summary>
        /// Combines the header's own rules with the child for its kind, the items and the
        /// documents. An unknown kind counts as invalid.
        /// </summary>
        public override bool IsValid
        {
            get
            {
                switch (WorkorderType)
                {
                    case WorkorderTypes.PreventiveMaintenance:
                    case WorkorderTypes.TemplatePreventiveMaintenance:
                        return base.IsValid && mWorkorderPreventiveMaintenance.IsValid && mWorkorderItems.IsValid && mDocs.IsValid;
                    case WorkorderTypes.Quote:
                    case WorkorderTypes.TemplateQuote:
                        return base.IsValid && mQuote.IsValid && mWorkorderItems.IsValid && mDocs.IsValid;
                    case WorkorderTypes.Service:
                    case WorkorderTypes.TemplateService:
                        return base.IsValid && mService.IsValid && mWorkorderItems.IsValid && mDocs.IsValid;
                }
                return false;
            }
        }
        /// <summary>
        /// Dirty when the header or any of its parts is dirty, using only the child for its kind.
        /// An unknown kind reports not dirty.
        /// </summary>
        public override bool IsDirty
        {
            get
            {
                switch (WorkorderType)
                {
                    case WorkorderTypes.PreventiveMaintenance:
                    case WorkorderTypes.TemplatePreventiveMaintenance:
                        return base.IsDirty || mWorkorderPreventiveMaintenance.IsDirty || mWorkorderItems.IsDirty || mDocs.IsDirty;
                    case WorkorderTypes.Quote:
                    case WorkorderTypes.TemplateQuote:
                        return base.IsDirty || mQuote.IsDirty || mWorkorderItems.IsDirty || mDocs.IsDirty;
                    case WorkorderTypes.Service:
                    case WorkorderTypes.TemplateService:
                        return base.IsDirty || mService.IsDirty || mWorkorderItems.IsDirty || mDocs.IsDirty;
                }
                return false;
            }
        }
        #endregion


        #region Nested helper classes

        /// <summary>
        /// Move class that does the actual update
        /// </summary>
        [Serializable()]
        [System.ComponentModel.Browsable(false)]
        public class WorkorderItemMover
        {
            /// <summary>
            /// The three IDs carried through the data portal to DataPortal_Update.
            /// </summary>
            private Guid _ToWorkorderID;
            private Guid _FromWorkorderID;
            private Guid _WorkorderItemID;
            public WorkorderItemMover(Guid FromWorkorderID, Guid ToWorkorderID, Guid WorkorderItemID)
            {
                _FromWorkorderID = FromWorkorderID;
                _ToWorkorderID = ToWorkorderID;
                _WorkorderItemID = WorkorderItemID;
            }
            /// <summary>
            /// Runs the update through the data portal as a command object holding the three IDs.
            /// </summary>
            public static void Move(Guid FromWorkorderID, Guid ToWorkorderID, Guid WorkorderItemID)
            {
                DataPortal.Update(new WorkorderItemMover(FromWorkorderID, ToWorkorderID, WorkorderItemID));
            }

            public void DataPortal_Update()
            {
                DBCommandWrapper cm = null;

                // The WHERE clause requires the item to belong to the source workorder, so a wrong
                // source ID updates no rows and raises no error.
                cm = DBUtil.GetCommandFromSQL("UPDATE aWorkorderItem SET aWorkorderID=@ToWorkorderID WHERE aWorkorderID=@FromWorkorderID AND aID=@WorkorderItemID");
                cm.AddInParameter("@FromWorkorderID", DbType.Guid, _FromWorkorderID);
                cm.AddInParameter("@ToWorkorderID", DbType.Guid, _ToWorkorderID);
                cm.AddInParameter("@WorkorderItemID", DbType.Guid, _WorkorderItemID);
                DBUtil.DB.ExecuteNonQuery(cm);
            }
        }

        /// <summary>
        /// Reopener class that does the actual update
        /// </summary>
        [Serializable()]
        [System.ComponentModel.Browsable(false)]
        public class WorkorderReopener
        {
            private Guid _WorkorderID;
            public WorkorderReopener(Guid WorkorderID)
            {
                _WorkorderID = WorkorderID;
            }
            public static void Open(Guid WorkorderID)
            {
                DataPortal.Update(new WorkorderReopener(WorkorderID));
            }

            /// <summary>
            /// Runs three separate statements: clear the closed flag, clear client and unit
            /// last-service references that point at this workorder, then remove its notify events.
            /// </summary>
            public void DataPortal_Update()
            {
                DBCommandWrapper cm = null;
                //re open the workorder
                cm = DBUtil.GetCommandFromSQL("UPDATE aWorkorder SET aClosed=@FALSE WHERE aWorkorder.AID=@WorkorderID ");
                cm.AddInParameter("@WorkorderID", DbType.Guid, _WorkorderID);
                cm.AddInParameter("@FALSE", DbType.Boolean, false);
                DBUtil.DB.ExecuteNonQuery(cm);


                //also clear any last service history pertaining to this workorder...
                cm = DBUtil.GetCommandFromSQL("UPDATE aClient SET aLastWorkorderID=NULL, aLastServiceDate=NULL WHERE aLastWorkorderID=@WorkorderID");
                cm.AddInParameter("@WorkorderID", DbType.Guid, _WorkorderID);
                DBUtil.DB.ExecuteNonQuery(cm);

                cm = DBUtil.GetCommandFromSQL("UPDATE aUnit SET aLastWorkorderID=NULL, aLastServiceDate=NULL WHERE aLastWorkorderID=@WorkorderID");
                cm.AddInParameter("@WorkorderID", DbType.Guid, _WorkorderID);
                DBUtil.DB.ExecuteNonQuery(cm);

                //Remove any notify events related to this object
                NotifyEvent.RemoveAllEventsForObject(_WorkorderID);

            }
        }
        #endregion

    }
}
