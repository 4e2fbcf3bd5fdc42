using System;
using System.Text;
using System.Data;
#if SILVERLIGHT
#else
using System.Data.SqlClient;
using CSLA.Data;
using GARRATO.Data;
#endif
using CSLA;
using System.Security;
using System.Collections.Generic;


namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class WorkorderItem : BusinessBase
    {
        #region Business Methods

        private bool bReadOnly;

        private Guid mID;
        public Guid ID
        {
            get { return mID; }
        }
        private SmartDate mCreated;
        public string Created
        {
            get
            {
                return mCreated.ToString();
            }
        }
        private SmartDate mModified;
        public string Modified
        {
            get
            {
                return mModified.ToString();
            }
        }

        private Guid mCreator;
        public Guid Creator
        {
            get { return mCreator; }
        }
        private Guid mModifier;
        public Guid Modifier
        {
            get { return mModifier; }
        }


        private Guid mWorkorderID;

        private SmartDate mRequestDate;

        private string mSummary = "";
        private string mTechNotes = "";

        private Guid mPriorityID;

        private Guid mTypeID;

        private Guid mWorkorderStatusID;


        private WorkorderItemParts mParts;
        private WorkorderItemPartRequests mPartRequests;
        private WorkorderItemScheduledUsers mScheduledUsers;
        private WorkorderItemLabors mLabors;
        private WorkorderItemMiscExpenses mExpenses;
        private WorkorderItemTravels mTravels;
        private WorkorderItemTasks mTasks;
        private WorkorderItemOutsideService mOutsideService;
        private WorkorderItemLoans mLoans;

        private Guid mUnitID;
        private Guid mWorkorderItemUnitServiceTypeID;
        private bool mWarrantyService;

        internal bool mMoved;

        #region Object Data

        public string TechNotes
        {
            get { return mTechNotes; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mTechNotes != value)
                {
                    mTechNotes = value;
                    MarkDirty();
                }
            }
        }

        public WorkorderItemMiscExpenses Expenses
        {
            get { return mExpenses; }
        }
        public WorkorderItemLoans Loans
        {
            get { return mLoans; }
        }

        public WorkorderItemLabors Labors
        {
            get { return mLabors; }
        }

        public WorkorderItemOutsideService OutsideService
        {
            get { return mOutsideService; }
        }

        public WorkorderItemParts Parts
        {
            get { return mParts; }
        }

        public WorkorderItemPartRequests PartRequests
        {
            get { return mPartRequests; }
        }

        public WorkorderItemScheduledUsers ScheduledUsers
        {
            get { return mScheduledUsers; }
        }

        public WorkorderItemTasks Tasks
        {
            get { return mTasks; }
        }

        public WorkorderItemTravels Travels
        {
            get { return mTravels; }
        }

        public Guid WorkorderItemUnitServiceTypeID
        {
            get { return mWorkorderItemUnitServiceTypeID; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mWorkorderItemUnitServiceTypeID != value)
                {
                    mWorkorderItemUnitServiceTypeID = value;
                    MarkDirty();
                }

            }
        }

        public Guid WorkorderStatusID
        {
            get { return mWorkorderStatusID; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mWorkorderStatusID != value)
                {
                    mWorkorderStatusID = value;
                    MarkDirty();
                }

            }
        }

        public Guid UnitID
        {
            get { return mUnitID; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mUnitID != value)
                {
                    mUnitID = value;
                    MarkDirty();
                }

            }
        }

        public bool WarrantyService
        {
            get { return mWarrantyService; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mWarrantyService != value)
                {
                    mWarrantyService = value;
                    MarkDirty();
                }

            }
        }

        public Guid PriorityID
        {
            get { return mPriorityID; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mPriorityID != value)
                {
                    mPriorityID = value;
                    MarkDirty();
                }

            }
        }

        public object RequestDate
        {
            get { return (object)mRequestDate.DBValue; }
            set
            {
                if (!AyaBizUtils.IsGenerator && bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (!AyaBizUtils.SmartDateEquals(mRequestDate, value))
                {
                    mRequestDate.DBValue = value;
                    MarkDirty();
                }
            }
        }
        internal DateTime dtRequestDate
        {
            get { return mRequestDate.Date; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mRequestDate.Date != value)
                {
                    mRequestDate.Date = value;
                    MarkDirty();
                }
            }
        }

        public Guid TypeID
        {
            get { return mTypeID; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mTypeID != value)
                {
                    mTypeID = value;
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
                {
                    ThrowSetError();
                    return;
                }
                if (mSummary != value)
                {
                    mSummary = value;
                    MarkDirty();
                }
            }
        }

        //PROPERTIES
        public bool HasLabor { get { return mLabors.Count > 0; } }
        public bool HasUnit { get { return mUnitID != Guid.Empty; } }
        public bool HasParts { get { return mParts.Count > 0 || mPartRequests.Count > 0; } }
        public bool HasTravel { get { return mTravels.Count > 0; } }
        public bool HasScheduledUsers { get { return mScheduledUsers.Count > 0; } }
        public bool HasTasks { get { return mTasks.Count > 0; } }
        public bool HasExpenses { get { return mExpenses.Count > 0; } }
        public bool HasLoans { get { return mLoans.Count > 0; } }
        public bool HasOutsideService { get { return mOutsideService.VendorSentToID != Guid.Empty; } }
        public bool HasMeteredUnit { get { return mUnitID != Guid.Empty ? Unit.IsMetered(mUnitID) : false; } }
        public bool HasRequestDate { get { return !mRequestDate.IsEmpty; } }

        public string UnitName
        {
            get
            {
                if (HasUnit)
                {
                    return UnitNameFetcher.GetUnitNameFromWorkorderItemID(mID);
                }
                else
                    return String.Empty;
            }
        }

        #region user defined fields
        private string mCustom1 = "";

        public string Custom1
        {
            get { return mCustom1; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mCustom1 != value)
                {
                    mCustom1 = value;
                    BrokenRules.Assert("Custom1Length", "Error.Object.FieldLengthExceeded500,WorkorderItem.Label.Custom1", "Custom1", value.Length > 500);
                    MarkDirty();
                }
            }
        }

        private string mCustom2 = "";

        public string Custom2
        {
            get { return mCustom2; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mCustom2 != value)
                {
                    mCustom2 = value;
                    BrokenRules.Assert("Custom2Length", "Error.Object.FieldLengthExceeded500,WorkorderItem.Label.Custom2", "Custom2", value.Length > 500);
                    MarkDirty();
                }
            }
        }

        private string mCustom3 = "";

        public string Custom3
        {
            get { return mCustom3; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mCustom3 != value)
                {
                    mCustom3 = value;
                    BrokenRules.Assert("Custom3Length", "Error.Object.FieldLengthExceeded500,WorkorderItem.Label.Custom3", "Custom3", value.Length > 500);
                    MarkDirty();
                }
            }
        }

        private string mCustom4 = "";

        public string Custom4
        {
            get { return mCustom4; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mCustom4 != value)
                {
                    mCustom4 = value;
                    BrokenRules.Assert("Custom4Length", "Error.Object.FieldLengthExceeded500,WorkorderItem.Label.Custom4", "Custom4", value.Length > 500);
                    MarkDirty();
                }
            }
        }

        private string mCustom5 = "";

        public string Custom5
        {
            get { return mCustom5; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mCustom5 != value)
                {
                    mCustom5 = value;
                    BrokenRules.Assert("Custom5Length", "Error.Object.FieldLengthExceeded500,WorkorderItem.Label.Custom5", "Custom5", value.Length > 500);
                    MarkDirty();
                }
            }
        }

        private string mCustom6 = "";

        public string Custom6
        {
            get { return mCustom6; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mCustom6 != value)
                {
                    mCustom6 = value;
                    BrokenRules.Assert("Custom6Length", "Error.Object.FieldLengthExceeded500,WorkorderItem.Label.Custom6", "Custom6", value.Length > 500);
                    MarkDirty();
                }
            }
        }

        private string mCustom7 = "";

        public string Custom7
        {
            get { return mCustom7; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mCustom7 != value)
                {
                    mCustom7 = value;
                    BrokenRules.Assert("Custom7Length", "Error.Object.FieldLengthExceeded500,WorkorderItem.Label.Custom7", "Custom7", value.Length > 500);
                    MarkDirty();
                }
            }
        }

        private string mCustom8 = "";

        public string Custom8
        {
            get { return mCustom8; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mCustom8 != value)
                {
                    mCustom8 = value;
                    BrokenRules.Assert("Custom8Length", "Error.Object.FieldLengthExceeded500,WorkorderItem.Label.Custom8", "Custom8", value.Length > 500);
                    MarkDirty();
                }
            }
        }

        private string mCustom9 = "";

        public string Custom9
        {
            get { return mCustom9; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mCustom9 != value)
                {
                    mCustom9 = value;
                    BrokenRules.Assert("Custom9Length", "Error.Object.FieldLengthExceeded500,WorkorderItem.Label.Custom9", "Custom9", value.Length > 500);
                    MarkDirty();
                }
            }
        }

        private string mCustom0 = "";

        public string Custom0
        {
            get { return mCustom0; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mCustom0 != value)
                {
                    mCustom0 = value;
                    BrokenRules.Assert("Custom0Length", "Error.Object.FieldLengthExceeded500,WorkorderItem.Label.Custom0", "Custom0", value.Length > 500);
                    MarkDirty();
                }
            }
        }
        #endregion user defined fields

        internal WorkorderTypes mWorkorderType;

        internal SecurityLevelTypes mHeaderRights;

        #endregion Object Data
        #region Related Methods
        public void SetReadOnly(bool RO)
        {
            this.bReadOnly = RO;
            mParts.SetReadOnly(RO);
            mPartRequests.SetReadOnly(RO);
            mScheduledUsers.SetReadOnly(RO);
            mLabors.SetReadOnly(RO);
            mExpenses.SetReadOnly(RO);
            mLoans.SetReadOnly(RO);
            mTravels.SetReadOnly(RO);
            mTasks.SetReadOnly(RO);
            mOutsideService.SetReadOnly(RO);

        }

        public void SetAllPartsToUsedInService()
        {
            //mark all as used in service when closing service order or validating a quote
            foreach (WorkorderItemPart p in Parts)
            {
                if (!p.Used)
                    p.Used = true;
            }
        }
        public void MovePartToRequest(Guid WorkorderItemPartID, decimal QuantityToMove)
        {
            WorkorderItemPart part = Parts[WorkorderItemPartID];
            if (part == null) throw new ArgumentException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Object.FieldValueNotValid"), LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItem") + ":MovePartToRequest:" + LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItemPart.ID")));
            Guid PartID = part.PartID;
            Guid WarehouseID = part.PartWarehouseID;
            if (PartID == Guid.Empty || WarehouseID == Guid.Empty)
                return;
            WorkorderItemPartRequest NewPartRequest = PartRequests.Add(this);
            NewPartRequest.PartID = Parts[WorkorderItemPartID].PartID;
            NewPartRequest.PartWarehouseID = Parts[WorkorderItemPartID].PartWarehouseID;
            NewPartRequest.Quantity = QuantityToMove;

            if (Parts[WorkorderItemPartID].Quantity == QuantityToMove)
            {
                Parts[WorkorderItemPartID].Quantity = 0;
            }
            else
                Parts[WorkorderItemPartID].Quantity -= QuantityToMove;
        }//eof movepart(s)To request



        public bool HasPartRequestsOnOrder { get { foreach (WorkorderItemPartRequest pr in PartRequests) if (pr.OnOrder) return true; return false; } }

        public bool HasPartRequestsUnOrdered { get { foreach (WorkorderItemPartRequest pr in PartRequests) if (pr.Unordered) return true; return false; } }



        public List<Guid> ListOfPartsSelected()
        {
            List<Guid> l = new List<Guid>();
            foreach (WorkorderItemPart p in this.mParts)
            {
                if (!l.Contains(p.PartID))
                {
                    l.Add(p.PartID);
                }
            }
            return l;
        }//eof ListOfPartsSelected

        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(String.Format(
                LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"),
                LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItem")));
        }

        public override string ToString()
        {
            return "WorkorderItem" + mID.ToString();
        }

        public override bool Equals(object obj)
        {
            if (obj == null)
                return false;
            if (this.GetType() != obj.GetType())
                return false;
            WorkorderItem other = (WorkorderItem)obj;
            return mID == other.mID;
        }

        public override int GetHashCode()
        {
            return ("WorkorderItem" + mID.ToString()).GetHashCode();
        }

        #region Search
        public static GARRATO.GarroNex.BLL.SearchResult GetSearchResult(Guid ID, string[] searchTerms)
        {
            if (AyaBizUtils.Right("Object.WorkorderItem") < 2)
            {
                return default(SearchResult);
            }
            SearchResult sr = new SearchResult();
            StringBuilder searchText = new StringBuilder();
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString(
                    "SELECT AWORKORDERITEM.aID, AWORKORDERITEM.aCreator,  AWORKORDERITEM.aModifier, AWORKORDERITEM.aCreated,  " +
                    "AWORKORDERITEM.aModified, AWORKORDERITEM.aTechNotes,  AWORKORDERITEM.aSummary, AWORKORDERITEM.aCustom1,  " +
                    "AWORKORDERITEM.aCustom2, AWORKORDERITEM.aCustom3,  AWORKORDERITEM.aCustom4, AWORKORDERITEM.aCustom5,  " +
                    "AWORKORDERITEM.aCustom6, AWORKORDERITEM.aCustom7,  AWORKORDERITEM.aCustom8, AWORKORDERITEM.aCustom9,  " +
                    "AWORKORDERITEM.aCustom0, AWORKORDERSERVICE.ASERVICENUMBER,  AWORKORDERQUOTE.AQUOTENUMBER, " +
                    "AWORKORDERPREVENTIVEMAINTENANCE.APREVENTIVEMAINTENANCENUMBER,  ACLIENT.ANAME AS ACLIENTNAME, " +
                    "aClient.aRegionID AS ACLIENTREGION, AWORKORDER.aWorkorderType FROM AWORKORDERITEM " +
                    "LEFT OUTER JOIN AWORKORDER ON AWORKORDERITEM.AWORKORDERID = AWORKORDER.AID " +
                    "LEFT OUTER JOIN ACLIENT ON AWORKORDER.ACLIENTID = ACLIENT.AID " +
                    "LEFT OUTER JOIN AWORKORDERPREVENTIVEMAINTENANCE ON AWORKORDER.AID = AWORKORDERPREVENTIVEMAINTENANCE.AWORKORDERID " +
                    "LEFT OUTER JOIN AWORKORDERQUOTE ON AWORKORDER.AID = AWORKORDERQUOTE.AWORKORDERID " +
                    "LEFT OUTER JOIN AWORKORDERSERVICE ON AWORKORDER.AID = AWORKORDERSERVICE.AWORKORDERID " +
                    "WHERE (aWorkorderItem.aID = @ID)", ID);

                if (!dr.Read()) return default(SearchResult);
                if (!AyaBizUtils.InYourRegion(dr.GetGuid("ACLIENTREGION")))
                    return default(SearchResult);

                switch ((WorkorderTypes)dr.GetInt16("aWorkorderType"))
                {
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

                searchText.Append(dr.GetString("aTechNotes"));
                searchText.Append(" ");
                searchText.Append(dr.GetString("aSummary"));
                searchText.Append(" ");
                searchText.Append(dr.GetString("aCustom0"));
                searchText.Append(" ");
                searchText.Append(dr.GetString("aCustom1"));
                searchText.Append(" ");
                searchText.Append(dr.GetString("aCustom2"));
                searchText.Append(" ");
                searchText.Append(dr.GetString("aCustom3"));
                searchText.Append(" ");
                searchText.Append(dr.GetString("aCustom4"));
                searchText.Append(" ");
                searchText.Append(dr.GetString("aCustom5"));
                searchText.Append(" ");
                searchText.Append(dr.GetString("aCustom6"));
                searchText.Append(" ");
                searchText.Append(dr.GetString("aCustom7"));
                searchText.Append(" ");
                searchText.Append(dr.GetString("aCustom8"));
                searchText.Append(" ");
                searchText.Append(dr.GetString("aCustom9"));
                sr.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                sr.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                sr.Creator = dr.GetGuid("aCreator");
                sr.Modifier = dr.GetGuid("aModifier");
            }
            finally
            {
                if (dr != null) dr.Close();
            }
            ExtractAndRank ar = new ExtractAndRank();
            ar.Process(searchText.ToString().Trim(), searchTerms);
            sr.Extract = ar.Extract;
            sr.Rank = ar.Ranking;
            sr.AncestorRootObjectID = ID;
            sr.AncestorRootObjectType = RootObjectTypes.WorkorderItem;

            return sr;
        }//eof getSearchResult
        #endregion search



        #endregion Related Methods
        #region Factory Methods

        internal static WorkorderItem NewItem(Workorder obj)
        {
            if (AyaBizUtils.IsGenerator || (obj.Rights > SecurityLevelTypes.ReadOnly && AyaBizUtils.Right("Object.WorkorderItem") > 2))
            {
                var n = new WorkorderItem() { mHeaderRights = obj.Rights, mWorkorderID = obj.ID };
                n.mOutsideService = WorkorderItemOutsideService.NewItem(n);
                n.mWorkorderType = obj.WorkorderType;
                return n;

            }
            else
                throw new System.Security.SecurityException(String.Format(
                    LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"),
                    LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItem")));

        }

        internal static WorkorderItem GetItem(SafeDataReader dr, WorkorderTypes type, Workorder obj)
        {
            if (obj.Rights > SecurityLevelTypes.NoAccess && AyaBizUtils.Right("Object.WorkorderItem") > 1)
            {
                WorkorderItem n = new WorkorderItem() { mHeaderRights = obj.Rights, mWorkorderType = type };

                n.Fetch(dr);
                return n;
            }
            else
                throw new System.Security.SecurityException(String.Format(
                    LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"),
                    LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItem")));
        }


        protected void Fetch(SafeDataReader dr)
        {
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mCreator = dr.GetGuid("aCreator");
            mModifier = dr.GetGuid("aModifier");
            mID = dr.GetGuid("aID");
            mCustom1 = dr.GetString("aCustom1");
            mCustom2 = dr.GetString("aCustom2");
            mCustom3 = dr.GetString("aCustom3");
            mCustom4 = dr.GetString("aCustom4");
            mCustom5 = dr.GetString("aCustom5");
            mCustom6 = dr.GetString("aCustom6");
            mCustom7 = dr.GetString("aCustom7");
            mCustom8 = dr.GetString("aCustom8");
            mCustom9 = dr.GetString("aCustom9");
            mCustom0 = dr.GetString("aCustom0");
            mTechNotes = dr.GetString("aTechNotes");
            mWorkorderID = dr.GetGuid("aWorkorderID");
            mRequestDate = DBUtil.ToLocal(dr.GetSmartDate("aRequestDate"));
            mSummary = dr.GetString("aSummary");
            mPriorityID = dr.GetGuid("aPriorityID");
            mTypeID = dr.GetGuid("aTypeID");
            mWorkorderStatusID = dr.GetGuid("aWorkorderStatusID");
            mUnitID = dr.GetGuid("aUnitID");
            mWorkorderItemUnitServiceTypeID = dr.GetGuid("aWorkorderItemUnitServiceTypeID");
            mWarrantyService = dr.GetBoolean("aWarrantyService");
            mParts = WorkorderItemParts.GetItems(this);
            mPartRequests = WorkorderItemPartRequests.GetItems(this);
            mScheduledUsers = WorkorderItemScheduledUsers.GetItems(this);
            mLabors = WorkorderItemLabors.GetItems(this);
            mExpenses = WorkorderItemMiscExpenses.GetItems(this);
            mLoans = WorkorderItemLoans.GetItems(this);
            mTravels = WorkorderItemTravels.GetItems(this);
            mTasks = WorkorderItemTasks.GetItems(this);
            mOutsideService = WorkorderItemOutsideService.GetItem(this);
            this.bReadOnly = AyaBizUtils.Right("Object.WorkorderItem") < 3;//3=Read Write
            MarkOld();
        }

        private WorkorderItem()
        {
            //preset new
            bReadOnly = false;
            MarkAsChild();
            mID = Guid.NewGuid();
            mRequestDate = new SmartDate();//Need empty date on non req's
            mParts = WorkorderItemParts.NewItems();
            mPartRequests = WorkorderItemPartRequests.NewItems();
            mScheduledUsers = WorkorderItemScheduledUsers.NewItems();
            mLabors = WorkorderItemLabors.NewItems();
            mExpenses = WorkorderItemMiscExpenses.NewItems();
            mTravels = WorkorderItemTravels.NewItems();
            mTasks = WorkorderItemTasks.NewItems();
            mLoans = WorkorderItemLoans.NewItems();
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;

            mUnitID = Guid.Empty;

        }

        #endregion Factory Methods
        #region Data Access - Persistence methods
        internal void Update(Workorder obj, IDbTransaction tr)
        {
            // if we're not dirty then don't update the database 
            if (!this.IsDirty) return;
            if (!this.IsNew)
                DBUtil.CheckSafeToUpdateInsideTransaction(this.mModified.Date, this.mID, "aWorkorderItem", tr);
            if (this.IsDeleted)
            {
                if (!this.IsNew)
                {
                    //CHECK FOR ANY ON ORDER PARTS AND DO NOT DELETE IF SO/ error message
                    if (HasPartRequestsOnOrder)
                        throw new ApplicationException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Object.NotDeleteable"), LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItem")));
                    DeleteItems(this.mID, tr);
                }
                MarkNew();
                return;
            }

            DateTime nowDt = DBUtil.CurrentWorkingDateTime;
            DBCommandWrapper dbCommandWrapper = null;
            if (this.IsNew)
            {
                dbCommandWrapper = DBUtil.GetCommandFromSQL("INSERT INTO aWorkorderItem (aWorkorderID, aID, aTechNotes, aWorkorderStatusID, aPriorityID, " +
" aRequestDate, aSummary, aTypeID, aUnitID, aWorkorderItemUnitServiceTypeID, aWarrantyService, aCreated,aModified,aCreator, aModifier, aCustom1, aCustom2, aCustom3, aCustom4, aCustom5, aCustom6, aCustom7, aCustom8, aCustom9, aCustom0) VALUES (@WorkorderID,@ID,@TechNotes, @WorkorderStatusID,@PriorityID, @RequestDate, @Summary,@TypeID,@UnitID,@WorkorderItemUnitServiceTypeID, " +
" @WarrantyService,@Created, @Modified,@CurrentUserID, @CurrentUserID, @Custom1,@Custom2,@Custom3,@Custom4, @Custom5,@Custom6,@Custom7,@Custom8,@Custom9, @Custom0)");
            }
            else
            {
                dbCommandWrapper = DBUtil.GetCommandFromSQL("UPDATE aWorkorderItem SET aWorkorderID=@WorkorderID, aID=@ID, aTechNotes=@TechNotes, aWorkorderStatusID=@WorkorderStatusID, aPriorityID=@PriorityID, aRequestDate=@RequestDate, aSummary=@Summary, aTypeID=@TypeID, aUnitID=@UnitID, aWorkorderItemUnitServiceTypeID=@WorkorderItemUnitServiceTypeID, aWarrantyService=@WarrantyService, aModifier=@CurrentUserID, aModified=@Modified, aCustom1=@Custom1, aCustom2=@Custom2, aCustom3=@Custom3, aCustom4=@Custom4, aCustom5=@Custom5, aCustom6=@Custom6, aCustom7=@Custom7, aCustom8=@Custom8, aCustom9=@Custom9, aCustom0=@Custom0 WHERE aID=@ID");
            }
            dbCommandWrapper.AddInParameter("@ID", DbType.Guid, mID);
            dbCommandWrapper.AddLargeStringInParameter("@TechNotes", mTechNotes);
            dbCommandWrapper.AddInParameter("@WorkorderID", DbType.Guid, mWorkorderID);
            dbCommandWrapper.AddInParameter("@RequestDate", DbType.DateTime, DBUtil.ToUTC(mRequestDate).DBValue);
            dbCommandWrapper.AddInParameter("@Summary", DbType.String, mSummary);
            dbCommandWrapper.AddInParameter("@PriorityID", DbType.Guid, mPriorityID);
            dbCommandWrapper.AddInParameter("@TypeID", DbType.Guid, mTypeID);
            dbCommandWrapper.AddInParameter("@WorkorderStatusID", DbType.Guid, mWorkorderStatusID);
            dbCommandWrapper.AddInParameter("@UnitID", DbType.Guid, mUnitID);
            dbCommandWrapper.AddInParameter("@WorkorderItemUnitServiceTypeID", DbType.Guid, mWorkorderItemUnitServiceTypeID);
            dbCommandWrapper.AddInParameter("@WarrantyService", DbType.Boolean, mWarrantyService);
            dbCommandWrapper.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            dbCommandWrapper.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
            dbCommandWrapper.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(nowDt));
            //user defined fields
            dbCommandWrapper.AddLargeStringInParameter("@Custom1", mCustom1);
            dbCommandWrapper.AddLargeStringInParameter("@Custom2", mCustom2);
            dbCommandWrapper.AddLargeStringInParameter("@Custom3", mCustom3);
            dbCommandWrapper.AddLargeStringInParameter("@Custom4", mCustom4);
            dbCommandWrapper.AddLargeStringInParameter("@Custom5", mCustom5);
            dbCommandWrapper.AddLargeStringInParameter("@Custom6", mCustom6);
            dbCommandWrapper.AddLargeStringInParameter("@Custom7", mCustom7);
            dbCommandWrapper.AddLargeStringInParameter("@Custom8", mCustom8);
            dbCommandWrapper.AddLargeStringInParameter("@Custom9", mCustom9);
            dbCommandWrapper.AddLargeStringInParameter("@Custom0", mCustom0);
            DBUtil.DB.ExecuteNonQuery(dbCommandWrapper, tr);

            //CALL UPDATE ON COLLECTIONS HERE
            mParts.Update(this, tr);
            mPartRequests.Update(this, tr);
            mScheduledUsers.Update(this, tr);
            mLabors.Update(this, tr);
            mExpenses.Update(this, tr);
            mLoans.Update(this, tr);
            mTravels.Update(this, tr);
            mTasks.Update(this, tr);
            mOutsideService.Update(this, tr);

            DBUtil.ProcessKeywords(tr, mID, RootObjectTypes.WorkorderItem, this.IsNew,
                AyaBizUtils.Break(false, mTechNotes, mSummary, mCustom1, mCustom2, mCustom3, mCustom4, mCustom5, mCustom6, mCustom7, mCustom8, mCustom9, mCustom0));

            //update fields in object
            MarkOld();
            mModified.Date = nowDt;

        }
        #endregion
        #region Delete support
        internal static void DeleteItems(Guid WorkorderItemID, IDbTransaction transaction)
        {
            //## WorkorderItemPartRequest
            WorkorderItemPartRequests.DeleteItems(WorkorderItemID, transaction);

            //## WorkorderItemLabor
            WorkorderItemLabors.DeleteItems(WorkorderItemID, transaction);

            //## WorkorderItemPart 
            WorkorderItemParts.DeleteItems(WorkorderItemID, transaction);

            //## WorkorderItemScheduledUser
            WorkorderItemScheduledUsers.DeleteItems(WorkorderItemID, transaction);

            //## WorkorderItemMiscExpense
            WorkorderItemMiscExpenses.DeleteItems(WorkorderItemID, transaction);

            //## WorkorderItemTravel
            WorkorderItemTravels.DeleteItems(WorkorderItemID, transaction);

            //## WorkorderItemTask
            WorkorderItemTasks.DeleteItems(WorkorderItemID, transaction);

            //## WorkorderItemOutsideService
            WorkorderItemOutsideService.DeleteItem(WorkorderItemID, transaction);

            //## WorkorderItemLoan
            WorkorderItemLoans.DeleteItems(WorkorderItemID, transaction);


            //<<client service request
            DBCommandWrapper dbCommandWrapperP = DBUtil.GetCommandFromSQL("UPDATE aclientservicerequest "
            + "SET aworkorderitemid=null, astatus=0 "
            + "WHERE aworkorderitemid=@ID;");
            dbCommandWrapperP.AddInParameter("@ID", DbType.Guid, WorkorderItemID);
            DBUtil.DB.ExecuteNonQuery(dbCommandWrapperP, transaction);
            //client service request>>


            //Delete related unit meter reading records
            DBCommandWrapper dbCommandWrapperZ = DBUtil.GetCommandFromSQL("DELETE FROM AUNITMETERREADING WHERE AUNITMETERREADING.AWORKORDERITEMID = @ID;");
            dbCommandWrapperZ.AddInParameter("@ID", DbType.Guid, WorkorderItemID);
            DBUtil.DB.ExecuteNonQuery(dbCommandWrapperZ, transaction);

            DBCommandWrapper dbCommandWrapper = DBUtil.GetCommandFromSQL("DELETE FROM aWorkorderItem WHERE aID=@ID;");
            dbCommandWrapper.AddInParameter("@ID", DbType.Guid, WorkorderItemID);
            DBUtil.DB.ExecuteNonQuery(dbCommandWrapper, transaction);
            DBUtil.RemoveKeywords(transaction, RootObjectTypes.WorkorderItem, WorkorderItemID);
        }

        #endregion
        public override bool IsValid
        {
            get
            {
                return base.IsValid && mParts.IsValid && mPartRequests.IsValid && mScheduledUsers.IsValid && mLabors.IsValid && mExpenses.IsValid && mTravels.IsValid && mTasks.IsValid && mOutsideService.IsValid && mLoans.IsValid;
            }
        }

        public override bool IsDirty
        {
            get
            {
                return base.IsDirty || mParts.IsDirty || mPartRequests.IsDirty || mScheduledUsers.IsDirty || mLabors.IsDirty || mExpenses.IsDirty || mTravels.IsDirty || mTasks.IsDirty || mOutsideService.IsDirty || mLoans.IsDirty;
            }
        }

        #endregion




    }
}
