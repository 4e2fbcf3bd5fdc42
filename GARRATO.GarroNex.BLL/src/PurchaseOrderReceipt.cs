/*
 * Models a receipt of parts against one or more purchase orders, built from
 * PurchaseOrderReceiptItems. A new receipt gets its ID, its items collection and current dates in
 * the private constructor. AddContentsOfPurchaseOrder then fills items from a purchase order's
 * open lines. Saving goes through DataPortal_Update, which only accepts new receipts. In one
 * serializable transaction it inserts the receipt and its items, raises each order line's received
 * quantity, moves warehouse quantities from on order to on hand, and re-derives each touched
 * order's status. After commit it adds the received parts to the workorders that requested them. A
 * fetched receipt is marked read-only, so every setter then throws.
 */
using System;
using System.Data;
using System.Security;
using System.Collections;
using System.Collections.Generic;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    [Serializable]
    public class PurchaseOrderReceipt : BusinessBase
    {
        #region SetReadOnly
        /// <summary>
        /// Set only by DataPortal_Fetch. Once true, each setter calls ThrowSetError instead of
        /// changing a field.
        /// </summary>
        private Boolean bReadOnly;
        #endregion

        #region Business Methods
        private Guid mID;
        private SmartDate mCreated;
        private SmartDate mModified;
        private Guid mCreator;
        private Guid mModifier;
        private SmartDate mReceivedDate;
        private Guid mVendorID;
        private PurchaseOrderReceiptItems mItems;
        private string mText1 = "";
        private string mText2 = "";

        public PurchaseOrderReceiptItems Items
        {
            get { return mItems; }
        }
        public System.Guid ID
        {
            get { return mID; }
        }
        public String Created
        {
            get { return mCreated.ToString(); }
        }
        public String Modified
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
        public Object ReceivedDate
        {
            get { return mReceivedDate.DBValue; }
            set
            {
                // ThrowSetError always throws, so the return after it is never reached.
                if (bReadOnly) { ThrowSetError(); return; }
                // A value equal to the current date leaves the object clean and skips the rule
                // check. The required-date rule is asserted only when the value changes.
                if (!AyaBizUtils.SmartDateEquals(mReceivedDate, value))
                {
                    mReceivedDate.DBValue = value;
                    //brokenrules
                    BrokenRules.Assert("ReceivedDateRequired", "Error.Object.RequiredFieldEmpty,PurchaseOrderReceipt.Label.ReceivedDate", "ReceivedDate", mReceivedDate.IsEmpty);
                    MarkDirty();
                }
            }
        }

        public Guid VendorID
        {
            get { return mVendorID; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mVendorID != value)
                {
                    mVendorID = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// The method quietly does nothing for an empty ID, an order with no lines, or an order
        /// whose status is neither OpenOrdered nor OpenPartialReceived.
        /// </summary>
        public void AddContentsOfPurchaseOrder(Guid PurchaseOrderID)
        {
            if (PurchaseOrderID == System.Guid.Empty) { return; }
            PurchaseOrder po = PurchaseOrder.GetItem(PurchaseOrderID);
            if (po.OrderItems.Count < 1) { return; }
            if (po.Status != PurchaseOrderStatus.OpenOrdered &&
            po.Status != PurchaseOrderStatus.OpenPartialReceived) { return; }
            //get a record for each item from PO items if it's not already in received items

            foreach (PurchaseOrderItem p in po.OrderItems)
            {
                // A line is skipped if it already has a receipt item, which makes repeated calls
                // for the same order add nothing twice. It is also skipped if it ordered zero, is
                // closed, or is already fully received.
                if (!Items.ContainsPurchaseOrderItem(p.ID) &&
                p.QuantityOrdered != 0M && !p.Closed && p.QuantityOrdered != p.QuantityReceived)
                {
                    PurchaseOrderReceiptItem R = Items.Add(this);
                    R.PurchaseOrderID = po.ID;
                    R.PartID = p.PartID;
                    R.PurchaseOrderItemID = p.ID;
                    // The receipt item proposes the outstanding balance. For example, 10 ordered
                    // with 3 already received gives 7.
                    R.QuantityReceived = p.QuantityOrdered - p.QuantityReceived;
                    R.ReceiptCost = p.PurchaseOrderCost;
                    R.PartWarehouseID = p.PartWarehouseID;
                }
            }
        }

        /// <summary>
        /// Returns each distinct warehouse ID once, in the order the items first use it.
        /// </summary>
        public List<Guid> ListOfPartWarehousesSelected()
        {
            List<Guid> warehouses = new List<Guid>();
            foreach (PurchaseOrderReceiptItem it in Items)
                if (!warehouses.Contains(it.PartWarehouseID))
                    warehouses.Add(it.PartWarehouseID);
            return warehouses;
        }

        public String Text1
        {
            get { return mText1; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mText1 != value)
                {
                    mText1 = value;
                    //broken rules
                    BrokenRules.Assert("Text1Length", "Error.Object.FieldLengthExceeded255,PurchaseOrderReceipt.Label.Text1", "Text1", value.Length > 255);
                    MarkDirty();
                }
            }
        }
        public String Text2
        {
            get { return mText2; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mText2 != value)
                {
                    mText2 = value;
                    //broken rules
                    BrokenRules.Assert("Text2Length", "Error.Object.FieldLengthExceeded255,PurchaseOrderReceipt.Label.Text2", "Text2", value.Length > 255);
                    MarkDirty();
                }
            }
        }
        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.PurchaseOrderReceipt")));
        }
        public override String ToString()
        {
            return "PurchaseOrderReceipt" + mID.ToString();
        }
        public override Boolean Equals(Object obj)
        {
            if ((obj == null) || (this.GetType() != obj.GetType())) { return false; }
            PurchaseOrderReceipt Compare = (PurchaseOrderReceipt)obj;
            return (mID == Compare.mID);
        }
        //GETHASHCODE
        public override int GetHashCode()
        {
            // The hash is built from the same ID that Equals compares, so equal receipts give
            // equal hashes.
            return ("PurchaseOrderReceipt" + mID.ToString()).GetHashCode();
        }
        #endregion
        #region Factory Methods

        private PurchaseOrderReceipt()
        {
            bReadOnly = false;
            mID = System.Guid.NewGuid();
            mItems = PurchaseOrderReceiptItems.NewItems();
            // A new receipt defaults its received date and created date to the current working
            // date-time. Modified stays empty until the first save.
            mReceivedDate = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = System.Guid.Empty;
            mModifier = System.Guid.Empty;
        }
        public static PurchaseOrderReceipt NewItem()
        {
            // Creating needs a rights level above 2. Retrieving, in GetItem, needs a level above
            // 1.
            if (AyaBizUtils.Right("Object.PurchaseOrder") <= 2)
                throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.PurchaseOrderReceipt")));
            return new PurchaseOrderReceipt();
        }
        public static PurchaseOrderReceipt GetItem(Guid _ID)
        {
            if (AyaBizUtils.Right("Object.PurchaseOrder") <= 1)
                throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.PurchaseOrderReceipt")));
            return (PurchaseOrderReceipt)DataPortal.Fetch(new Criteria(_ID));
        }
        #endregion
        #region Data Access
        [Serializable()]
        private class Criteria
        {
            public Guid ID;
            public Criteria(Guid _ID)
            { ID = _ID; }
        }
        protected override void DataPortal_Fetch(Object Criteria)
        {
            bReadOnly = false;
            Criteria crit = (Criteria)Criteria;
            CSLA.Data.SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aPurchaseOrderReceipt WHERE aID=@ID;", crit.ID);
                // When no row matches the ID, ThrowFetchError is called before any field is read.
                if (!dr.Read())
                {
                    DBUtil.ThrowFetchError("PurchaseOrderReceipt ID: " + crit.ID.ToString());
                }
                //Core
                mID = dr.GetGuid("aID");
                mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                mCreator = dr.GetGuid("aCreator");
                mModifier = dr.GetGuid("aModifier");
                //Object Specific
                mReceivedDate = DBUtil.ToLocal(dr.GetSmartDate("aReceivedDate"));
                mVendorID = dr.GetGuid("aVendorID");
                mText1 = dr.GetString("aText1");
                mText2 = dr.GetString("aText2");

                //NOTE: the following two must go into an open datareader after the above has been closed!
                dr.Close();

                //items
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aPurchaseOrderReceiptItem WHERE (aPurchaseOrderReceiptItem.aPurchaseOrderReceiptID = @ID)", crit.ID);
                // The item collection is built from a second reader opened on the receipt ID. It
                // is closed in the finally block.
                mItems = PurchaseOrderReceiptItems.GetItems(dr);
            }
            finally
            {
                if (dr != null)
                {
                    dr.Close();
                }
            }
            //bizrules
            MarkOld();
            // The read-only flag is set only after a fetch succeeds. A new receipt keeps it false
            // and stays editable until it is saved.
            bReadOnly = true;
        }
        /// <summary>
        /// Saving applies only to new, undeleted receipts. The whole save runs as one transaction,
        /// then workorders are updated outside it.
        /// </summary>
        protected override void DataPortal_Update()
        {
            //BizRule: must be new
            if (!(this.IsNew))
                throw new System.ApplicationException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Object.NotChangeable"), LocalizedTextTable.GetLocalizedTextDirect("O.PurchaseOrderReceipt")));

            //BizRule: must not be deleted
            if (this.IsDeleted)
                throw new System.ApplicationException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Object.NotDeleteable"), LocalizedTextTable.GetLocalizedTextDirect("O.PurchaseOrderReceipt")));

            // One timestamp is taken here and reused for every modified date written by this save,
            // and for mModified afterwards.
            DateTime dtNOW = DBUtil.CurrentWorkingDateTime;
            GARRATO.Data.DBCommandWrapper cmdTemp = DBUtil.GetCommandFromSQL("INSERT INTO aPurchaseOrderReceipt (aID, aVendorID, aReceivedDate, aCreated,aModified,aCreator,aModifier,aText1, aText2) VALUES (@ID,@VendorID, @ReceivedDate,@Created,@Modified,@CurrentUserID,@CurrentUserID,@Text1,@Text2)");
            cmdTemp.AddInParameter("@ID", DbType.Guid, mID);
            //Dual Date fix
            cmdTemp.AddInParameter("@ReceivedDate", DbType.DateTime, DBUtil.ToUTC(mReceivedDate).DBValue);
            cmdTemp.AddInParameter("@VendorID", DbType.Guid, mVendorID);
            cmdTemp.AddInParameter("@Text1", DbType.String, mText1);
            cmdTemp.AddInParameter("@Text2", DbType.String, mText2);

            cmdTemp.AddInParameter("@CurrentUserID", DbType.Guid, this.CurrentUserID);
            //Dual Date fix
            cmdTemp.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
            cmdTemp.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtNOW));
            using (IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction tx = cn.BeginTransaction(System.Data.IsolationLevel.Serializable);
                try
                {
                    // The receipt row is inserted before its items, and both go through the same
                    // transaction.
                    DBUtil.DB.ExecuteNonQuery(cmdTemp, tx);
                    mItems.Update(this, tx);
                    //Update the PO items and the part warehouse inventory for each received item

                    foreach (PurchaseOrderReceiptItem I in mItems)
                    {
                        // Only positive quantities change anything. Zero or negative received
                        // amounts are left out of the order and inventory updates.
                        if (!(I.QuantityReceived < 0M || I.QuantityReceived == 0M))
                        {
                            // EnsureItem runs before the fetch, so a warehouse inventory row
                            // exists for the fetcher to read and the UPDATE below to change.
                            PartByWarehouseInventoryManager.EnsureItem(I.PartID, I.PartWarehouseID, tx);
                            PartByWarehouseInventoryValuesFetcher f = PartByWarehouseInventoryValuesFetcher.GetItem(I.PartID, I.PartWarehouseID, tx);
                            Guid g = Guid.Empty;
                            decimal fqtyreceived = 0M;
                            decimal fqtyordered = 0M;

                            SafeDataReader sdr = DBUtil.GetReaderFromSQLString("SELECT aQuantityReceived, aQuantityOrdered, aWorkorderItemPartRequestID FROM aPurchaseOrderItem WHERE aID=@ID", I.PurchaseOrderItemID, tx);
                            if (!sdr.Read())
                            {
                                DBUtil.ThrowFetchError("PurchaseOrderReceipt.Update fetching received balance for po ID: " + I.PurchaseOrderItemID);
                            }
                            // The balance is read back inside the transaction, so quantities from
                            // earlier receipts are included.
                            fqtyreceived = sdr.GetDecimal("aQuantityReceived");
                            fqtyordered = sdr.GetDecimal("aQuantityOrdered");
                            g = sdr.GetGuid("aWorkorderItemPartRequestID");
                            I.mPartRequestID = g;   //could exist for pickList code after transaction succeeds
                            sdr.Close();
                            //adjust the received quantity to the new balance
                            fqtyreceived = fqtyreceived + I.QuantityReceived;

                            //update the PO item received amount						
                            DBCommandWrapper cmdTempU1 = DBUtil.GetCommandFromSQL("UPDATE aPurchaseOrderItem SET aQuantityReceived=@QuantityReceived, aClosed=@Closed, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
                            cmdTempU1.AddInParameter("@ID", DbType.Guid, I.PurchaseOrderItemID);
                            cmdTempU1.AddInParameter("@QuantityReceived", DbType.Decimal, fqtyreceived);
                            //If received >= ordered then close the item since it's done
                            cmdTempU1.AddInParameter("@Closed", DbType.Boolean, fqtyreceived >= fqtyordered);

                            cmdTempU1.AddInParameter("@CurrentUserID", DbType.Guid, this.CurrentUserID);
                            cmdTempU1.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtNOW));
                            DBUtil.DB.ExecuteNonQuery(cmdTempU1, tx);

                            //update partwarehouse record with new balance
                            DBCommandWrapper cmdTempU = null;
                            // When the order line carries a workorder part request, the received
                            // amount comes off the committed on-order quantity. Otherwise it comes
                            // off the plain on-order quantity.
                            if (g != Guid.Empty)
                            {
                                cmdTempU = DBUtil.GetCommandFromSQL("UPDATE aPartByWarehouseInventory SET aQtyOnOrderCommitted=@NewQtyOnOrderCommitted, aQuantityOnHand=@NewOnHandQuantity, aModifier=@CurrentUserID, aModified=@Modified WHERE (aPartID = @PartID) AND (aPartWarehouseID = @PartWarehouseID)");
                                cmdTempU.AddInParameter("@NewQtyOnOrderCommitted", DbType.Decimal, f.QtyOnOrderCommitted - I.QuantityReceived);
                            }
                            else
                            {
                                cmdTempU = DBUtil.GetCommandFromSQL("UPDATE aPartByWarehouseInventory SET aQuantityOnOrder=@NewOnOrderQuantity, aQuantityOnHand=@NewOnHandQuantity, aModifier=@CurrentUserID, aModified=@Modified WHERE (aPartID = @PartID) AND (aPartWarehouseID = @PartWarehouseID)");
                                cmdTempU.AddInParameter("@NewOnOrderQuantity", DbType.Decimal, f.QuantityOnOrder - I.QuantityReceived);
                            }
                            cmdTempU.AddInParameter("@PartID", DbType.Guid, I.PartID);
                            cmdTempU.AddInParameter("@PartWarehouseID", DbType.Guid, I.PartWarehouseID);
                            cmdTempU.AddInParameter("@CurrentUserID", DbType.Guid, this.CurrentUserID);
                            cmdTempU.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtNOW));

                            // On hand always rises by the received amount. For example, 5 on hand
                            // and 4 received gives 9.
                            cmdTempU.AddInParameter("@NewOnHandQuantity", DbType.Decimal, f.QuantityOnHand + I.QuantityReceived);

                            DBUtil.DB.ExecuteNonQuery(cmdTempU, tx);
                            if (g != Guid.Empty)
                            {
                                // Runs inside the transaction, so the part request update rolls
                                // back together with the inventory changes.
                                WorkorderItemPartRequest.ProcessPartsReceived(g, I.QuantityReceived, tx);
                            }
                        }
                    }
                    //update each uniquely affected PO's status									
                    ArrayList A = mItems.UniquePurchaseOrderGuids;
                    // Each order touched by this receipt gets its status re-derived once, after
                    // all its lines have been updated above.
                    for (int i = 0; i < A.Count; i++)
                    {
                        DBCommandWrapper cmdTempPo1 = DBUtil.DB.GetSqlStringCommandWrapper("SELECT aPurchaseOrder.aStatus, aPurchaseOrderItem.aClosed FROM aPurchaseOrder INNER JOIN aPurchaseOrderItem ON aPurchaseOrder.aID = aPurchaseOrderItem.aPurchaseOrderID WHERE (aPurchaseOrderItem.aPurchaseOrderID = @ID) AND (aPurchaseOrderItem.aClosed = @False)");
                        cmdTempPo1.AddInParameter("@ID", DbType.Guid, ((Guid)A[i]));
                        cmdTempPo1.AddInParameter("@False", DbType.Boolean, false);
                        SafeDataReader drTempPo1 = new SafeDataReader(DBUtil.DB.ExecuteReader(cmdTempPo1, tx));
                        //update po
                        DBCommandWrapper cmdTempPo2 = DBUtil.GetCommandFromSQL("UPDATE aPurchaseOrder SET aStatus=@NewStatus, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
                        cmdTempPo2.AddInParameter("@CurrentUserID", DbType.Guid, this.CurrentUserID);
                        cmdTempPo2.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtNOW));
                        cmdTempPo2.AddInParameter("@ID", DbType.Guid, ((Guid)A[i]));


                        //no rows means there is no open item so po is complete
                        if (!drTempPo1.Read())
                        {
                            drTempPo1.Close();
                            cmdTempPo2.AddInParameter("@NewStatus", DbType.Int16, (int)PurchaseOrderStatus.ClosedFullReceived);
                            DBUtil.DB.ExecuteNonQuery(cmdTempPo2, tx);
                        }
                        else if (drTempPo1.GetInt16("aStatus") < (int)PurchaseOrderStatus.OpenPartialReceived)
                        {
                            drTempPo1.Close();
                            cmdTempPo2.AddInParameter("@NewStatus", DbType.Int16, (int)PurchaseOrderStatus.OpenPartialReceived);
                            DBUtil.DB.ExecuteNonQuery(cmdTempPo2, tx);
                        }
                        else drTempPo1.Close();
                    }

                    // The object is marked old before Commit. If Commit throws, the catch rolls
                    // back and rethrows.
                    MarkOld();
                    tx.Commit();
                }
                catch
                {
                    tx.Rollback();
                    throw;
                }
                finally
                {
                    cn.Close();
                }
            }
            // Everything from here on runs after the commit and outside the transaction, so a
            // failure saving a workorder leaves the receipt and inventory changes in place.
            mModified.Date = dtNOW;
            //add the received parts to the workorders that requested them
            foreach (PurchaseOrderReceiptItem I in mItems)
            {
                if (!(I.QuantityReceived < 0M || I.QuantityReceived == 0M))
                {
                    if (I.mPartRequestID != Guid.Empty)
                    {
                        //go find the workorder holding this part request item						
                        Workorder workorder = Workorder.GetWorkorderByRelativeNoMRU(RootObjectTypes.WorkorderItemPartRequest, I.mPartRequestID);
                        if (workorder != null)
                        {
                            Guid WIGuid = workorder.GetWorkorderItemIDFromDescendant(RootObjectTypes.WorkorderItemPartRequest, I.mPartRequestID);
                            if (WIGuid != Guid.Empty)
                            {
                                WorkorderItem WI = workorder.WorkorderItems[WIGuid];
                                if (WI != null)
                                {
                                    //if found workorder and item then add a part to pick list
                                    decimal percent = 0M;

                                    //reuse existing 0 qty unused price line item if possible
                                    PartPickList onePart = PartPickList.GetOnePart(I.PartID);
                                    Guid existingID = Guid.Empty;
                                    // Only the first zero-quantity, unused line for this part is
                                    // looked at. Its ID and discount are kept only if its price
                                    // equals the part's retail price and it has no description.
                                    foreach (WorkorderItemPart p in WI.Parts)
                                    {
                                        if (p.Quantity == 0 && p.PartID == I.PartID && !p.Used)
                                        {
                                            if (p.Price == onePart[0].Retail && String.IsNullOrEmpty(p.Description))
                                            {
                                                existingID = p.ID;
                                                percent = p.Discount;
                                            }
                                            break;
                                        }
                                    }
                                    // The new line takes the receipt's warehouse, the received
                                    // quantity, the part's cost and retail price, and any discount
                                    // carried over from the reused line.
                                    WorkorderItemPart newPart = WI.Parts.Add(WI);
                                    newPart.PartID = I.PartID;
                                    //use the receipt item's warehouse rather than one tied to the technician;
                                    //warehouses are strongly tied to POs so they make far more sense
                                    newPart.PartWarehouseID = I.PartWarehouseID;
                                    newPart.Quantity = I.QuantityReceived;
                                    //Roughly estimate cost off existing stock
                                    newPart.Cost = onePart[0].Cost;
                                    newPart.Price = onePart[0].Retail;
                                    newPart.Discount = percent;
                                    //serial number tracking for parts received on purchase orders
                                    if (onePart[0].TrackSerialNumber)
                                    {
                                        newPart.PartSerialID = I.SerialNumbers[0].ID;
                                    }
                                    // The new line is saved first. The matched placeholder line is
                                    // removed and saved in a second step, each save replacing the
                                    // local workorder reference.
                                    workorder = (Workorder)workorder.Save();
                                    //Now after adding new item from above, remove the existing 0 price line items
                                    if (existingID != Guid.Empty)
                                    {
                                        WI.Parts.Remove(existingID);
                                        workorder = (Workorder)workorder.Save();
                                    }
                                }
                            }
                        }
                    }
                }
            }
            return;
        }
        public override Boolean IsValid
        {
            // Validity and dirtiness include the item collection and its grandchildren, so a
            // change or broken rule in any item affects the whole receipt.
            get { return base.IsValid && mItems.IsValid && mItems.GrandChildIsValid(); }
        }
        public override Boolean IsDirty
        {
            get { return base.IsDirty || mItems.IsDirty || mItems.GrandChildIsDirty(); }
        }
        #endregion
    }
}
