/*
 * Represents one part line on a workorder item as a CSLA child business object: it holds quantity,
 * pricing, warehouse, serial and tax values, applies validation rules as properties change, and
 * saves itself inside its parent's transaction. Instances come only from NewItem, a blank line
 * checked for create rights, or GetItem, which loads a row via Fetch. Update inserts, updates or
 * deletes the row. For service workorders with inventory enabled, it also calls InventoryUpdate to
 * move the warehouse quantity on hand and to mark a serial consumed or released. Fetch and Update
 * lock a line once it has affected inventory, so guarded setters then throw a SecurityException.
 * GetSearchResult builds a ranked search hit for one stored line.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class WorkorderItemPart : BusinessBase
    {
        /// <summary>
        /// When true, every guarded setter throws through ThrowSetError instead of assigning. It is
        /// set by the constructor, Fetch, Update and SetReadOnly.
        /// </summary>
        private bool bReadOnly;
        private Guid mID;
        private SmartDate mCreated;
        private SmartDate mModified;
        private Guid mCreator;
        private Guid mModifier;
        //---
        private Guid mWorkorderItemID;
        private Guid mPartID;
        private decimal mQuantity;
        private decimal mCost;
        private decimal mPrice;
        private decimal mDiscount;
        /// <summary>
        /// Workorder kind, copied from the parent item in NewItem or passed to GetItem. Only
        /// Service lines run the serial rule and the inventory adjustments.
        /// </summary>
        internal WorkorderTypes mWorkorderType;
        private WorkorderItemPartDiscountTypes mDiscountType;
        private string mDescription = "";
        private Guid mPartWarehouseID;
        /// <summary>
        /// Guid.Empty means no serial. A non-empty value pins Quantity to 1.
        /// </summary>
        private Guid mPartSerialID = Guid.Empty;
        /// <summary>
        /// Marks the line as consumed. On save, a used line that has not yet affected inventory
        /// triggers the stock deduction.
        /// </summary>
        private bool mUsed;
        /// <summary>
        /// Set once the deduction has been written. From then on the object is locked, and deleting
        /// it restocks the quantity.
        /// </summary>
        private bool mHasAffectedInventory;
        private Guid mTaxPartSaleID;
        private decimal mQuantityReserved;

        //General constructor
        private WorkorderItemPart()
        {
            // The constructor is private, so objects come only from the factory methods.
            // MarkAsChild makes this a CSLA child that is saved by its parent rather than on its
            // own. A new line starts in the default warehouse, with the global default tax and a
            // creation stamp of the current working time.
            bReadOnly = false;
            MarkAsChild();
            mID = Guid.NewGuid();
            mPartWarehouseID = PartWarehouse.DefaultWarehouseID;
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;
            mUsed = false;
            mHasAffectedInventory = false;

            mTaxPartSaleID = AyaBizUtils.GlobalSettings.TaxPartSaleID;
        }
        //-------------------------
        //--- PROPERTIES
        public Guid ID
        {
            get { return mID; }
        }

        public string Created
        {
            // Dates are exposed as SmartDate text rather than DateTime values.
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

        public Guid WorkorderItemID
        {
            get { return mWorkorderItemID; }
        }
        //---
        public Guid PartWarehouseID
        {
            get { return mPartWarehouseID; }
            // This is the guarded setter pattern used throughout: a read-only object throws, and
            // only a real change marks the object dirty.
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mPartWarehouseID != value)
                {
                    mPartWarehouseID = value;
                    MarkDirty();
                }
            }
        }
        public Guid TaxPartSaleID
        {
            get
            {
                return mTaxPartSaleID;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mTaxPartSaleID != value)
                {
                    mTaxPartSaleID = value;
                    MarkDirty();
                }

            }
        }
        public Guid PartID
        {
            get { return mPartID; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                //Note: this must be here to support forcing a getpartdata call incase customer changed after build results in different lrate
                if (mPartID != value || value == Guid.Empty)
                {
                    mPartID = value;
                    PartPickList pp = null;
                    if (mPartID != Guid.Empty)
                        {
                        // Loading a real part overwrites Cost with the cost from the pick list and
                        // leaves Price untouched. pp stays null for Empty, and the next test
                        // checks mPartID first, so pp[0] is read only when it was loaded.
                        pp = PartPickList.GetOnePart(mPartID);
                        //if switching just set prices for them
                        mCost = pp[0].Cost;
                    }
                    // A serial is required only when all of these hold: a part is chosen,
                    // inventory is on, the workorder is a service and the quantity is non-zero.
                    // For example, a serial-tracked part with quantity 2 and no serial breaks
                    // SerialNumberRequired, while quantity 0 clears it. Every other case clears
                    // the rule.
                    if (mPartID != Guid.Empty && AyaBizUtils.GlobalSettings.UseInventory
                        && mWorkorderType == WorkorderTypes.Service
                            && mQuantity != decimal.Zero)
                    {
                        if (pp[0].TrackSerialNumber) { 
                        //Can't save without a serial when in inventory mode ONLY IF 
                        //QTY!=0 or they will not be able to restock
                        BrokenRules.Assert("SerialNumberRequired", "Error.Object.RequiredFieldEmpty,WorkorderItemPart.Label.PartSerialID", "PartSerialID", mPartSerialID == Guid.Empty);
                    }
                        else
                        {
                            BrokenRules.Assert("SerialNumberRequired", "Error.Object.RequiredFieldEmpty,WorkorderItemPart.Label.PartSerialID", "PartSerialID", false);
                        }
                    }
                    else
                    {
                        BrokenRules.Assert("SerialNumberRequired", "Error.Object.RequiredFieldEmpty,WorkorderItemPart.Label.PartSerialID", "PartSerialID", false);
                    }
                    // PartRequired is broken exactly when the new value is Empty.
                    BrokenRules.Assert("PartRequired", "Error.Object.RequiredFieldEmpty,WorkorderItemPart.Label.PartID", "PartID", value == Guid.Empty);
                    MarkDirty();
                }
            }
        }
        //---
        public Guid PartSerialID
        {
            get
            {
                return mPartSerialID;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mPartSerialID != value)
                {
                    mPartSerialID = value;
                    // Choosing a serial satisfies the serial rule. Clearing the serial leaves the
                    // rule's state as it was.
                    if (mPartSerialID != Guid.Empty)
                    {
                        BrokenRules.Assert("SerialNumberRequired", "Error.Object.RequiredFieldEmpty,WorkorderItemPart.Label.PartSerialID", "PartSerialID", false);
                    }
                    if (mPartSerialID != Guid.Empty)
                    {
                        // Goes through the Quantity setter, so the serial rule is re-evaluated
                        // there. If the quantity is already 1, that setter does nothing.
                        Quantity = 1;
                    }
                    MarkDirty();
                }
            }
        }
        //---
        public string Description
        {
            get { return mDescription; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mDescription != value)
                {
                    mDescription = value;
                    MarkDirty();
                }
            }
        }
        //---
        public decimal Cost
        {
            get { return mCost; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mCost != value)
                {
                    mCost = value;
                    MarkDirty();
                }
            }
        }
        //---
        public decimal Price
        {
            get { return mPrice; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mPrice != value)
                {
                    mPrice = value;
                    MarkDirty();
                }
            }
        }
        //---
        //in case need to force a price override only
        [System.ComponentModel.Browsable(false)]
        public decimal PriceOverride
        {
            // Writes the price without the read-only check that Price applies, so it still changes
            // a locked line.
            set
            {
                if (mPrice != value)
                {
                    mPrice = value;
                    MarkDirty();
                }
            }
        }
        //---
        public decimal Quantity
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
                    // One serial means one unit: setting 5 with a serial present stores 1. The
                    // change test compared the requested value, so the object is still marked
                    // dirty.
                    if (mPartSerialID != Guid.Empty)
                    {
                        //always 1 if serial specified
                        mQuantity = 1;
                    }
                    // Re-runs the same serial rule as PartID against the new quantity, fetching
                    // the part again to learn whether it tracks serials.
                    if (mPartID != Guid.Empty && AyaBizUtils.GlobalSettings.UseInventory
                        && mWorkorderType == WorkorderTypes.Service
                        && mQuantity != decimal.Zero)
                    {
                        PartPickList pp = PartPickList.GetOnePart(mPartID);
                        if (pp[0].TrackSerialNumber)
                        {
                            //Can't save without a serial when in inventory mode ONLY IF 
                            //QTY!=0 or they will not be able to restock
                            BrokenRules.Assert("SerialNumberRequired", "Error.Object.RequiredFieldEmpty,WorkorderItemPart.Label.PartSerialID", "PartSerialID", mPartSerialID == Guid.Empty);
                        }
                        else
                        {
                            BrokenRules.Assert("SerialNumberRequired", "Error.Object.RequiredFieldEmpty,WorkorderItemPart.Label.PartSerialID", "PartSerialID", false);
                        }
                    }
                    else
                    {
                        BrokenRules.Assert("SerialNumberRequired", "Error.Object.RequiredFieldEmpty,WorkorderItemPart.Label.PartSerialID", "PartSerialID", false);
                    }
                    MarkDirty();
                }
            }
        }
        //---
        public decimal QuantityReserved
        {
            get { return mQuantityReserved; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mQuantityReserved != value)
                {
                    mQuantityReserved = value;
                    MarkDirty();
                }
            }
        }
        //---
        public WorkorderItemPartDiscountTypes DiscountType
        {
            get { return mDiscountType; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mDiscountType != value)
                {
                    mDiscountType = value;
                    MarkDirty();
                }
            }
        }
        //---
        public decimal Discount
        {
            get { return mDiscount; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mDiscount != value)
                {
                    mDiscount = value;
                    MarkDirty();
                }
            }
        }
        //---
        public void SetReadOnly(bool RO)
        {
            // Lets the parent lock or unlock the line directly, with no rights check.
            bReadOnly = RO;
        }
        //---
        public bool Used
        {
            get { return mUsed; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mUsed != value)
                {
                    mUsed = value;
                    // Toggling Used re-checks PartRequired against the current part ID.
                    BrokenRules.Assert("PartRequired", "Error.Object.RequiredFieldEmpty,WorkorderItemPart.Label.PartID", "PartID", mPartID == Guid.Empty);
                    MarkDirty();
                }
            }
        }
        //---
        public bool HasAffectedInventory
        {
            // No setter is exposed; only Fetch and Update change this flag.
            get { return mHasAffectedInventory; }
        }
        //---
        [System.ComponentModel.Browsable(false)]
        public bool webMode
        {
            set
            {
                // Setting true clears PartRequired, so a line without a part can pass validation.
                // Setting false does nothing.
                if (value == true)
                {
                    BrokenRules.Assert("PartRequired", "Error.Object.RequiredFieldEmpty,WorkorderItemPart.Label.PartID", "PartID", false);
                }
            }
        }
        //---
        //--------------------------------------
        //--- UTILITY METHODS

        private void ThrowSetError()
        {
            // Raised by every guarded setter while bReadOnly is set. The message names the object
            // type in the user's language.
            throw new System.Security.SecurityException(string.Format(
                    /*Error.Security.NotAuthorizedToChange=You are not authorized to change {0} data (Insufficient rights to FORM)*/
                    LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItemPart")));
        }

        public override string ToString()
        {
            // Type name followed directly by the ID, with no separator.
            return "WorkorderItemPart" + mID.ToString();
        }

        public override bool Equals(object obj)
        {
            // Equality is by ID alone and requires the exact same runtime type, so two loaded
            // copies of the same stored line compare equal.
            if (obj == null || this.GetType() != obj.GetType())
            {
                return false;
            }

            WorkorderItemPart it = (WorkorderItemPart)obj;
            return mID == it.mID;
        }

        public override int GetHashCode()
        {
            // Hashes the same text that ToString builds, so equal IDs give equal hashes,
            // consistent with Equals.
            return ("WorkorderItemPart" + mID.ToString()).GetHashCode();
        }
        //
        //----  Searchable interface implementation

        public static SearchResult GetSearchResult(Guid ID, string[] searchTerms)
        {
            //RIGHTS: To access this they need rights to the workorder it's embedded in
            //RootObjectID = Workorder ID
            if (Workorder.RightsToWorkorder(WorkorderIDFetcher.GetWorkorderByRelative(RootObjectTypes.WorkorderItemPart, ID)
                ) < SecurityLevelTypes.ReadOnly)
                return new SearchResult();


            // An empty SearchResult is returned when the user lacks rights to the workorder, no
            // row matches, or the client is outside the user's region. Otherwise the description
            // names the workorder kind, its number and the client.
            SearchResult l = new SearchResult();
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            SafeDataReader dr = null;
            try
            {
                // The part row is inner-joined to its item, while the workorder, client and the
                // three number tables are left joins. This lets the number column matching the
                // workorder type be read.
                dr = DBUtil.GetReaderFromSQLString("SELECT AWORKORDERITEMPART.aID, AWORKORDERITEMPART.aCreator, " +
                        " AWORKORDERITEMPART.aModifier, AWORKORDERITEMPART.aCreated, " +
                        " AWORKORDERITEMPART.aModified, AWORKORDERITEMPART.aDescription, AWORKORDERSERVICE.ASERVICENUMBER, " +
                        " AWORKORDERQUOTE.AQUOTENUMBER, AWORKORDERPREVENTIVEMAINTENANCE.APREVENTIVEMAINTENANCENUMBER, " +
                        " ACLIENT.ANAME AS ACLIENTNAME, aClient.aRegionID AS ACLIENTREGION, AWORKORDER.aWorkorderType FROM AWORKORDERITEMPART INNER JOIN AWORKORDERITEM ON AWORKORDERITEMPART.AWORKORDERITEMID = AWORKORDERITEM.AID LEFT OUTER JOIN AWORKORDER ON AWORKORDERITEM.AWORKORDERID = AWORKORDER.AID LEFT OUTER JOIN ACLIENT ON AWORKORDER.ACLIENTID = ACLIENT.AID LEFT OUTER JOIN AWORKORDERPREVENTIVEMAINTENANCE ON AWORKORDER.AID = AWORKORDERPREVENTIVEMAINTENANCE.AWORKORDERID LEFT OUTER JOIN AWORKORDERQUOTE ON AWORKORDER.AID = AWORKORDERQUOTE.AWORKORDERID LEFT OUTER JOIN AWORKORDERSERVICE ON AWORKORDER.AID = AWORKORDERSERVICE.AWORKORDERID WHERE (AWORKORDERITEMPART.aID = @ID)",
                    ID);
                if (dr.Read())
                {
                    // Returning inside try still closes the reader in the finally block.
                    if (!AyaBizUtils.InYourRegion(dr.GetGuid("ACLIENTREGION")))
                        return new SearchResult();

                    // aWorkorderType picks the label and number column. Any other type leaves
                    // Description unset.
                    switch ((WorkorderTypes)dr.GetInt16("aWorkorderType"))
                    {
                        case WorkorderTypes.Service:
                            l.Description = LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderService") + " " + dr.GetInt32("aServiceNumber") + " " + dr.GetString("ACLIENTNAME");
                            break;
                        case WorkorderTypes.Quote:
                            l.Description = LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderQuote") + " " + dr.GetInt32("AQUOTENUMBER") + " " + dr.GetString("ACLIENTNAME");
                            break;
                        case WorkorderTypes.PreventiveMaintenance:
                            l.Description = LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderPreventiveMaintenance") + " " + dr.GetInt32("APREVENTIVEMAINTENANCENUMBER") + " " + dr.GetString("ACLIENTNAME");
                            break;
                    }
                    // Only the line's own description text is ranked against the search terms.
                    sb.Append(dr.GetString("aDescription"));
                    l.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                    l.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                    l.Creator = dr.GetGuid("aCreator");
                    l.Modifier = dr.GetGuid("aModifier");
                }
                else
                {
                    return new SearchResult();
                }
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
            string buf = sb.ToString();
            //----        
            ExtractAndRank ranker = new ExtractAndRank();
            // The ranker works on the trimmed text and supplies both the extract and the rank.
            ranker.Process(buf.Trim(), searchTerms);
            // Prepare the search result.                            
            l.Extract = ranker.Extract;
            l.Rank = ranker.Ranking;
            // The ancestor points at this line itself, not at the workorder.
            l.AncestorRootObjectID = ID;
            l.AncestorRootObjectType = RootObjectTypes.WorkorderItemPart;

            return l;
        }

        //---
        //--- INTERNAL FACTORY METHODS 
        internal static WorkorderItemPart NewItem(WorkorderItem obj)
        {
            // Creation needs read-write rights on both the workorder header and the item-part
            // object, unless running as generator, which skips both checks.
            if (!AyaBizUtils.IsGenerator && ((int)obj.mHeaderRights < (int)SecurityLevelTypes.ReadWrite || AyaBizUtils.Right("Object.WorkorderItemPart") < (int)SecurityLevelTypes.ReadWrite))
                //INSUFFICIENT Rights to NEW
                throw new System.Security.SecurityException(string.Format(
                /*Error.Security.NotAuthorizedToCreate=You are not authorized to create new {0} data*/
                LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItemPart")));

            // The initializer copies the workorder type before assigning PartID = Guid.Empty
            // through the property. That breaks PartRequired, so a new line is invalid until a
            // part is chosen.
            return new WorkorderItemPart
            {
                mWorkorderItemID = obj.ID,
                mWorkorderType = obj.mWorkorderType,
                PartID = Guid.Empty
            };
        }

        internal static WorkorderItemPart GetItem(SafeDataReader dr, WorkorderTypes type, WorkorderItem obj)
        {
            // Retrieval needs at least read-only rights on both the header and the object, with no
            // generator bypass.
            if ((int)obj.mHeaderRights < (int)SecurityLevelTypes.ReadOnly || AyaBizUtils.Right("Object.WorkorderItemPart") < (int)SecurityLevelTypes.ReadOnly)
                //INSUFFICIENT Rights to get
                throw new System.Security.SecurityException(string.Format(
                /*Error.Security.NotAuthorizedToRetrieve=You are not authorized to retrieve {0} data*/
                    LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItemPart")));

            WorkorderItemPart c = new WorkorderItemPart();
            // The type is set before Fetch, because Fetch does not read it from the row.
            c.mWorkorderType = type;
            c.Fetch(dr);
            return c;
        }

        //---
        protected void Fetch(SafeDataReader dr)
        {
            // Loads each column straight into fields, bypassing setters and their rules. It then
            // locks the line for users without read-write rights or once inventory was affected,
            // and marks the object old so it counts as saved and clean.
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mCreator = dr.GetGuid("aCreator");
            mModifier = dr.GetGuid("aModifier");
            mID = dr.GetGuid("aID");
            mWorkorderItemID = dr.GetGuid("aWorkorderItemID");
            mCost = dr.GetDecimal("aCost");
            mDiscount = dr.GetDecimal("aDiscount");
            mDiscountType = (WorkorderItemPartDiscountTypes)dr.GetInt16("aDiscountType");
            mPartID = dr.GetGuid("aPartID");
            mPartWarehouseID = dr.GetGuid("aPartWarehouseID");
            mPrice = dr.GetDecimal("aPrice");
            mQuantity = dr.GetDecimal("aQuantity");
            mDescription = dr.GetString("aDescription");
            mPartSerialID = dr.GetGuid("aPartSerialID");
            mUsed = dr.GetBoolean("aUsed");
            mHasAffectedInventory = dr.GetBoolean("aHasAffectedInventory");
            mTaxPartSaleID = dr.GetGuid("aTaxPartSaleID");
            mQuantityReserved = dr.GetDecimal("aQuantityReserved");

            //set read only if no rights due to insufficient rights
            bReadOnly = AyaBizUtils.Right("Object.WorkorderItemPart") < (int)SecurityLevelTypes.ReadWrite;

            //This is set after insert transaction is complete and cost deducted
            //via the update command and that's the only way to change it
            //so no need to force it here with parent
            if (mHasAffectedInventory)
            {
                //to prevent accidental cost deduction again later (who knows what the app might do)
                //can't change these objects anyway once they've been deducted once
                bReadOnly = true;
            }
            //mark old
            MarkOld();
        }

        //---
        internal void Update(WorkorderItem obj, IDbTransaction tr)
        {
            // Called by the parent inside its transaction. Clean objects return at once without
            // writing.
            if (!this.IsDirty)
                return;

            // Existing rows go through CheckSafeToUpdateInsideTransaction with the modified date
            // held since fetch, before any write or delete.
            if (!IsNew)
                DBUtil.CheckSafeToUpdateInsideTransaction(mModified.Date, mID, "aWorkorderItemPart", tr);

            if (this.IsDeleted)
            {
                if (!IsNew)
                {
                    // Restocks with the negated quantity, then deletes with false so DeleteItem
                    // does not restock a second time. For example, a used line of 3 at a warehouse
                    // holding 7 brings it back to 10. InventoryUpdate runs first because it finds
                    // the workorder type through this row.
                    if (mHasAffectedInventory && mWorkorderType == WorkorderTypes.Service)
                        InventoryUpdate(mID, mPartSerialID, mPartID, -mQuantity, mPartWarehouseID, tr);
                    //service transaction that affected inventory and now deleted so remove the consumed serial/part qty

                    DeleteItem(mID, false, tr);

                    // Clears the lock and inventory flags so the object, now treated as new, is
                    // editable again.
                    bReadOnly = false;
                    mHasAffectedInventory = false;
                    mUsed = false;
                }
                // A deleted line that was never saved just becomes new again, without touching the
                // database.
                MarkNew();
                return;
            }

            // One timestamp serves both the stored Modified value and the in-memory copy set after
            // the write.
            DateTime dtNow = DBUtil.CurrentWorkingDateTime;

            //Determine if new insert or old update
            bool bAffectInventory = false;
            DBCommandWrapper command = null;
            if (IsNew)
            {
                // A new line saved as used deducts stock on its first save.
                if (mUsed)
                {
                    bAffectInventory = true;
                    // Set before the parameters are added, so the written row already records the
                    // deduction.
                    mHasAffectedInventory = true;
                }

                command = DBUtil.GetCommandFromSQL("INSERT INTO aWorkorderItemPart (aWorkorderItemID, aID, " +
                    "aDescription, aPartSerialID, aPartID, aQuantity, aCost,  aPrice, aDiscount, " +
                     " aDiscountType, aPartWarehouseID, " +
                    "aCreated,aModified,aCreator,aModifier, aUsed, aHasAffectedInventory, aTaxPartSaleID, aQuantityReserved) VALUES (" +
                    "@WorkorderItemID, @ID,@Description,@PartSerialID,@PartID,@Quantity, @Cost, @Price,@Discount,@DiscountType, @PartWarehouseID,@Created,@Modified,@CurrentUserID,@CurrentUserID, @Used,@HasAffectedInventory,@TaxPartSaleID,@QuantityReserved)");
            }
            else
            {
                // An existing line deducts only on its first save as used; mHasAffectedInventory
                // stops a second deduction.
                if (mUsed && !mHasAffectedInventory)
                {
                    bAffectInventory = true;
                    mHasAffectedInventory = true;
                }
                command = DBUtil.GetCommandFromSQL("UPDATE aWorkorderItemPart SET " +
                    "aWorkorderItemID=@WorkorderItemID, aID=@ID, aDescription=@Description, aPartSerialID=@PartSerialID, " +
                    "aPartID=@PartID, aQuantity=@Quantity, " +
                    "aCost=@Cost, aPrice=@Price, aDiscount=@Discount, aDiscountType=@DiscountType, " +
                    "aPartWarehouseID=@PartWarehouseID, aModifier=@CurrentUserID, " +
                    "aModified=@Modified, aUsed=@Used, aHasAffectedInventory=@HasAffectedInventory, aTaxPartSaleID=@TaxPartSaleID, aQuantityReserved=@QuantityReserved WHERE aID=@ID");

            }
            //--

            //--- Add update or insert specific parameters
            command.AddInParameter("@ID", DbType.Guid, mID);
            // The same parameter set serves both the insert and the update text; the update text
            // does not use @Created.
            command.AddInParameter("@WorkorderItemID", DbType.Guid, mWorkorderItemID);
            command.AddInParameter("@Discount", DbType.Decimal, mDiscount);
            command.AddInParameter("@Cost", DbType.Decimal, mCost);
            command.AddInParameter("@DiscountType", DbType.Int16, (short)mDiscountType);
            command.AddInParameter("@PartID", DbType.Guid, mPartID);
            command.AddInParameter("@PartWarehouseID", DbType.Guid, mPartWarehouseID);
            command.AddInParameter("@Price", DbType.Decimal, mPrice);
            command.AddInParameter("@Quantity", DbType.Decimal, mQuantity);
            command.AddInParameter("@Description", DbType.String, mDescription);
            command.AddInParameter("@PartSerialID", DbType.Guid, mPartSerialID);
            command.AddInParameter("@Used", DbType.Boolean, mUsed);
            command.AddInParameter("@HasAffectedInventory", DbType.Boolean, mHasAffectedInventory);
            command.AddInParameter("@TaxPartSaleID", DbType.Guid, mTaxPartSaleID);
            command.AddInParameter("@QuantityReserved", DbType.Decimal, mQuantityReserved);
            //common
            command.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            // Local times are converted to UTC for storage, and Fetch converts them back with
            // ToLocal.
            command.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
            command.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtNow));
            //--
            DBUtil.DB.ExecuteNonQuery(command, tr);
            //InventoryCost transaction adjustment
            if (mWorkorderType == WorkorderTypes.Service)
            {
                // Runs after the row is written, so InventoryUpdate can find the workorder type
                // through it. A positive quantity subtracts from stock.
                if (bAffectInventory)
                    InventoryUpdate(mID, mPartSerialID, mPartID, mQuantity, mPartWarehouseID, tr);
                //---
                //adjust part inventory and subtract/, remove restock allowed flag from serialized item
            }

            // ProcessKeywords runs before MarkOld, so IsNew still tells it whether this save was
            // an insert.
            DBUtil.ProcessKeywords(tr, mID, RootObjectTypes.WorkorderItemPart, IsNew,
                AyaBizUtils.Break(false /*Do NOT break it in halves*/, new string[]{mDescription}));

            //mark old
            MarkOld();

            //Ensure back in sync
            mModified.Date = dtNow;

            //since object saved as used must be readonly
            if (mHasAffectedInventory)
            {
                // Locks the line once the deduction has happened, matching what Fetch does on
                // reload.
                bReadOnly = true;
            }
        }

        //------------------
        //--- INTERNAL UTILITY FUNCTIONS
        //---
        internal static void DeleteItem(Guid WorkorderItemPartID, bool bHasAffectedInventory, IDbTransaction transaction)
        {
            // The stored values are read back so the restock returns what was actually deducted,
            // not edited values held in memory. A missing row raises a fetch error.
            if (bHasAffectedInventory)
            {
                //restock the usage before deleting
                //can't read cost from the object because if they change the cost and then delete the user would get the new amount back
                //instead of the old as it was when it was placed
                SafeDataReader dr = DBUtil.GetReaderFromSQLString(
                   "SELECT aPartID, aQuantity, aPartWarehouseID, aPartSerialID FROM aWorkorderItemPart WHERE aID=@ID",
                        WorkorderItemPartID);
                if (!dr.Read())
                    DBUtil.ThrowFetchError("WorkorderItemPart ID: " + WorkorderItemPartID.ToString() + " @ WorkorderItemPart:DeleteItem");
                Guid psid = dr.GetGuid("aPartSerialID");
                Guid pid = dr.GetGuid("aPartID");
                Guid wid = dr.GetGuid("aPartWarehouseID");
                // Negated so InventoryUpdate adds the units back.
                decimal qty = -dr.GetDecimal("aQuantity");

                // The reader is closed before the inventory and delete commands run on the same
                // transaction.
                dr.Close();

                // The restock runs before the DELETE because InventoryUpdate looks up the
                // workorder type through this row.
                InventoryUpdate(WorkorderItemPartID, psid, pid, qty, wid, transaction);
            }

            DBCommandWrapper command = DBUtil.GetCommandFromSQL("DELETE FROM aWorkorderItemPart WHERE aID=@ID;");
            command.AddInParameter("@ID", DbType.Guid, WorkorderItemPartID);
            DBUtil.DB.ExecuteNonQuery(command, transaction);
            // The line's search keywords are removed together with it.
            DBUtil.RemoveKeywords(transaction, RootObjectTypes.WorkorderItemPart, WorkorderItemPartID);
        }
        
        //---
        internal static void InventoryUpdate(Guid workorderItemPartID, Guid partSerialID, Guid partID, decimal quantity, Guid partWarehouseID, IDbTransaction transaction)
        {
            //Is this a service
            object val = DBUtil.GetScalarFromSQLString(
                 "SELECT    AWORKORDER.AWORKORDERTYPE FROM   AWORKORDERITEM   INNER JOIN AWORKORDER ON (AWORKORDERITEM.AWORKORDERID = AWORKORDER.AID)   INNER JOIN AWORKORDERITEMPART ON (AWORKORDERITEM.AID = AWORKORDERITEMPART.AWORKORDERITEMID)   WHERE aworkorderitempart.aid=@ID ",
                        workorderItemPartID, transaction);
            // Does nothing unless the row's workorder is a service. A missing row or a null type
            // also returns early.
            if (val == null || val == DBNull.Value || (short)val != (short)WorkorderTypes.Service)
                return;

            //Inventory turned off?
            if (!AyaBizUtils.GlobalSettings.UseInventory) return;

            //applies now check the qty by warehouse and subtract the difference
            PartByWarehouseInventoryManager.EnsureItem(partID, partWarehouseID, transaction);
            // EnsureItem runs first so a per-warehouse row exists to read and update. The new
            // level is on hand minus quantity: 10 minus 3 gives 7 on use, and 10 minus -3 gives 13
            // on return.
            decimal newLevel = PartByWarehouseInventoryValuesFetcher.GetItem(partID, partWarehouseID, transaction).QuantityOnHand;
            newLevel = newLevel - quantity;

            //update the part inventory at this warehouse
            DBCommandWrapper command = null;
            command = DBUtil.GetCommandFromSQL("UPDATE aPartByWarehouseInventory SET " +
                "aQuantityOnHand=@NewQuantity, aModifier=@CurrentUserID, " +
                "aModified=@Modified WHERE (aPartID = @PartID) AND (aPartWarehouseID = @PartWarehouseID)");
            command.AddInParameter("@PartID", DbType.Guid, partID);
            command.AddInParameter("@PartWarehouseID", DbType.Guid, partWarehouseID);
            command.AddInParameter("@CurrentUserID", DbType.Guid, User.CurrentThreadUserID);
            command.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(DBUtil.CurrentWorkingDateTime));
            command.AddInParameter("@NewQuantity", DbType.Decimal, newLevel);
            DBUtil.DB.ExecuteNonQuery(command, transaction);


            // Unserialized parts need only the quantity change.
            if (partSerialID == Guid.Empty)
                return;//done!

            //handle serial consumption
            DBCommandWrapper command2 = null;
            command2 = DBUtil.GetCommandFromSQL("UPDATE aPartSerial SET " +
                (quantity == -1 ?
                    "aDateConsumed=@DateConsumed, aWorkorderItemPartID=@WorkorderItemPartID, AAVAILABLE=@Available, "
                    :
                    "aDateConsumed=@DateConsumed, aWorkorderItemPartID=@WorkorderItemPartID, AAVAILABLE=@Available, "
                ) +
                "aModifier=@CurrentUserID, aModified=@Modified WHERE aPartSerial.aID=@PartSerialID");
            command2.AddInParameter("@PartSerialID", DbType.Guid, partSerialID);
            command2.AddInParameter("@CurrentUserID", DbType.Guid, User.CurrentThreadUserID);
            command2.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(DBUtil.CurrentWorkingDateTime));

            // A quantity of -1 is the return of a serialized unit: the serial is unlinked, made
            // available, and its consumed date set to an empty SmartDate's database value. Any
            // other quantity links the serial to this line, marks it unavailable and stamps the
            // current time.
            if (quantity == -1)
            {//return
                SmartDate sd = new SmartDate();
                command2.AddInParameter("@WorkorderItemPartID", DbType.Guid, Guid.Empty);
                command2.AddInParameter("@Available", DbType.Decimal, 1);
                command2.AddInParameter("@DateConsumed", DbType.DateTime, sd.DBValue);
            }
            else
            {//new use
                command2.AddInParameter("@WorkorderItemPartID", DbType.Guid, workorderItemPartID);
                command2.AddInParameter("@Available", DbType.Decimal, 0);
                command2.AddInParameter("@DateConsumed", DbType.DateTime, DBUtil.ToUTC(DBUtil.CurrentWorkingDateTime));
            }

            DBUtil.DB.ExecuteNonQuery(command2, transaction);
        }

    }
}
