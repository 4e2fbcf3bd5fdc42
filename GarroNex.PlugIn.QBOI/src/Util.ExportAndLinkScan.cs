#region Using

using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;

#endregion Using

namespace GarroNex.PlugIn.QBOI
{
    public partial class Util
    {
        #region Import methods

        //IMPORT METHODS

        #region VENDOR/MANUFACTURER

        ///<summary>
        ///Add or update a vendor/manufacturer to QB
        ///</summary>
        public static void ImportAyaVendor(Guid VendorID, ArrayList alErrors)
        {
            if (!Vendor.Exists(VendorID, ""))
            {
                alErrors.Add("Vendor" + VendorID.ToString() + " does not exist, can not import to QB");
                return;
            }
            Vendor AyaVen = Vendor.GetItem(VendorID);
            try
            {
                Intuit.Ipp.Data.Vendor QBVen = new Intuit.Ipp.Data.Vendor();
                CopyVendorToQBVendor(AyaVen, QBVen);

                //Check to see if the QB name will be truncated upon save, if so, throw the warning.
                if (QBVen.DisplayName != AyaVen.Name)
                {
                    alErrors.Add("Vendor" + AyaVen.Name + " will have name truncated on QuickBooks from " + QBVen.DisplayName);
                }

                //============aya row
                DataRow QBRow = vendorTable.NewRow();
                QBRow[QDCN_Name] = QBVen.DisplayName;
                QBRow[QDCN_ShipAddressA] = new Address();
                QBRow[QDCN_BillAddressA] = new Address();
                QBRow[QDCN_Phone] = "";
                QBRow[QDCN_Phone2] = "";
                QBRow[QDCN_Fax] = "";
                QBRow[QDCN_URL] = "";
                QBRow[QDCN_Note] = "";
                QBRow[QDCN_DE] = DateTime.MinValue;
                QBRow[QDCN_DL] = DateTime.MinValue;
                QBRow[QDCN_EMail] = "";

                // Tokens are refreshed right before the DataService is built from serviceContext, so the call
                // uses current credentials.
                RefreshTokens();
                //============aya row

                Intuit.Ipp.DataService.DataService service = new Intuit.Ipp.DataService.DataService(serviceContext);
                Intuit.Ipp.Data.Vendor resultVen = service.Add<Intuit.Ipp.Data.Vendor>(QBVen);  //--QUICKBOOKS SDK ERROR IS MOST LIKELY HERE

                // The Id returned by QuickBooks becomes the row key and, below, the map's
                // ForeignID.
                QBRow[QDCN_ListID] = resultVen.Id;
                //============
                vendorTable.Rows.Add(QBRow);
                //==============

                IntegrationMap iMap = QBOIntegration.Maps.Add(QBOIntegration);
                iMap.Name = resultVen.DisplayName;
                iMap.RootObjectID = AyaVen.ID;
                iMap.RootObjectType = RootObjectTypes.Vendor;
                iMap.LastSync = DateTime.Now;
                iMap.ForeignID = resultVen.Id;

                // The map is saved after the cached row is added. If the save throws, the error is
                // recorded but the row stays in vendorTable.
                QBOIntegration = (Integration)QBOIntegration.Save();
            }
            catch (Exception ex)
            {
                alErrors.Add("Vendor" + AyaVen.Name + " import problem:" + CrackException(ex));
                return;
            }
        }

        #endregion VENDOR/MANUFACTURER

        #region PART

        ///<summary>
        ///Add or update a list of part selections to QB
        ///</summary>
        public static void RefreshQBPartFromGarroNex(List<Guid> objectIDList)
        {
            foreach (Guid id in objectIDList)
            {
                try
                {
                    Part W = Part.GetItem(id);
                    // Each part is handled on its own. An exception for one part is swallowed and
                    // the loop moves on to the next.
                    RefreshQBPartFromGarroNex(W);
                }
                catch { }//just swallow, error handling here is hit or miss right now
            }
        }

        ///<summary>
        ///Add or update a part to QB
        ///</summary>
        public static void RefreshQBPartFromGarroNex(Part A)
        {
            IntegrationMap iMap = QBOIntegration.Maps[A.ID];
            // Only parts that already have a map entry are refreshed. Unlinked parts are left
            // alone.
            if (iMap == null) { return; }

            //VERIFY THAT THIS ITEM EXISTS ON QUICKBOOKS, E.G. WHAT IF IT USED TO BE SYNC BUT SOMEONE REMOVED IT FROM QUICKBOOKS?
            DataRow QBRow = itemTable.Rows.Find(iMap.ForeignID);
            // Parts whose mapped ID is missing from the cached itemTable table are skipped silently. No
            // update is attempted.
            if (QBRow == null) { return; }

            //NOW ATTEMPT TO RESYNC THIS ITEM
            try
            {
                // An update needs the entity's current SyncToken. A token from an earlier read is
                // rejected once the item has changed on QuickBooks.
                string QBST = GetInventoryItemSyncToken(iMap.ForeignID);
                if (String.IsNullOrEmpty(QBST))
                {
                    //problem so exit
                    System.Windows.Forms.DialogResult dr = System.Windows.Forms.MessageBox.Show("Problem retrieving inventory part token from QuickBooks, assuming object is deleted, unlinking GarroNex from QuickBooks");
                    return;
                }
                Intuit.Ipp.Data.Item QBIS = new Intuit.Ipp.Data.Item();
                // Id and SyncToken are set before conversion. ConvertPartA2Q does not touch either
                // field.
                QBIS.Id = iMap.ForeignID;
                QBIS.SyncToken = QBST;
                ConvertPartA2Q(A, QBIS);
                RefreshTokens();
                Intuit.Ipp.DataService.DataService service = new Intuit.Ipp.DataService.DataService(serviceContext);
                Intuit.Ipp.Data.Item resultItem = service.Update<Intuit.Ipp.Data.Item>(QBIS);
                // LastSync and the map name are updated only after the service accepts the update,
                // so a failed call leaves the map unchanged.
                iMap.LastSync = DateTime.Now;
                iMap.Name = resultItem.Name;
                QBOIntegration = (Integration)(QBOIntegration.Save());
            }
            catch (Exception ex)
            {
                CopyableMessageBox msgbox = new CopyableMessageBox("Part update problem, P/N:" + A.PartNumber + " " + CrackException(ex));
                msgbox.ShowDialog();
            }
        }

        ///<summary>
        ///Add a singlar Part
        ///</summary>
        public static void ImportAyaPart(List<Guid> objectIDList, bool ImportAsTypeInventoryItem)
        {
            ArrayList alErrors = new ArrayList();

            foreach (Guid id in objectIDList)
            {
                try
                {
                    // Failures normally land in alErrors. The catch only covers exceptions raised
                    // before ImportAyaPart's own try block.
                    ImportAyaPart(id, alErrors, ImportAsTypeInventoryItem);
                }
                catch
                {
                    //just swallow, error handling here is hit or miss right now
                }
            }
            if (alErrors.Count != 0)
            {
                StringBuilder sb = new StringBuilder();
                sb.Append("The following items were not imported:\n");
                foreach (Object o in alErrors)
                {
                    sb.Append((string)o + "\n");
                }
                CopyableMessageBox msgbox = new CopyableMessageBox(sb.ToString());
                msgbox.ShowDialog();
                msgbox.Dispose();
            }
        }

        ///<summary>
        ///Add or update a part to QB
        ///</summary>
        public static void ImportAyaPart(Guid PartID, ArrayList alErrors, bool ImportAsTypeInventoryItem)
        {
            if (!Part.Exists(PartID, ""))
            {
                alErrors.Add("Part" + PartID.ToString() + " does not exist, can not import to QB");
                return;
            }
            //If not QUSA config then we need a default taxcode to set
            if (!QUSA)
            {
                // A non-QUSA company needs a tax code for each item, so the import stops before
                // any QuickBooks call when none is chosen.
                if (String.IsNullOrWhiteSpace(_ImportPartToQBDefaultTaxCodeId))
                {
                    alErrors.Add("Export aborted because no tax code is chosen in the Imported Items tab");
                    return;
                }
            }
            Part AyaPart = Part.GetItem(PartID);
            try
            {
                Intuit.Ipp.Data.Item QBItem = new Intuit.Ipp.Data.Item();
                ConvertPartA2Q(AyaPart, QBItem);

                //table qbitempartsanddata--------------------------------
                DataRow QBRow = itemTable.NewRow();
                QBRow[QDPCN_Name] = QBItem.Name;

                // The cached row is recorded as Inventory even when the item is created as
                // NonInventory.
                QBRow[QDPCN_Type] = qbitemtype.Inventory;
                QBRow[QDPCN_SalesPrice] = AyaPart.Retail;
                QBRow[QDPCN_PurchaseCost] = AyaPart.Cost;
                QBRow[QDPCN_Description] = QBItem.Description;
                QBRow[QDPCN_Taxable] = 0;
                QBRow[QDPCN_DL] = DateTime.MinValue;        //This is no longer in use in code but don't want to screw up existing flows until I refactor and preserve
                QBRow[QDPCN_WholesalerID] = AyaPart.WholesalerID.ToString();

                //IncomeAccountRef
                QBItem.IncomeAccountRef = new Intuit.Ipp.Data.ReferenceType();
                QBItem.IncomeAccountRef.Value = QDat.QBInventoryIncomeAccountReference;
                //Different fields set depending upon import type
                if (QUSA)
                {
                    QBItem.Taxable = QDat.ImportItemTaxable;
                    QBItem.TaxableSpecified = true;
                }
                else
                {
                    QBItem.SalesTaxCodeRef = new Intuit.Ipp.Data.ReferenceType();
                    QBItem.SalesTaxCodeRef.Value = _ImportPartToQBDefaultTaxCodeId;
                }
                if (ImportAsTypeInventoryItem)
                {
                    //COGSAccountRef  - use in quickbooks inventory functions
                    //PurchaseDesc - can use PO description for this field
                    //PurchaseCost can use purchase cost
                    //PrefVendorRef - can use this to link manufacturer
                    //SalesDesc
                    //SalesPrice
                    //AssetAccountRef - links to asset account Can track item by serial number, quantity on hand, quantity on sales order, quantity on purchase order and reorder level.
                    QBItem.Type = Intuit.Ipp.Data.ItemTypeEnum.Inventory;
                    QBItem.TypeSpecified = true;

                    //Assign the expense account
                    QBItem.ExpenseAccountRef = new Intuit.Ipp.Data.ReferenceType();
                    QBItem.ExpenseAccountRef.Value = QDat.QBInventoryCOGSAccountRef;

                    //Assign the Inventory Asset Account
                    QBItem.AssetAccountRef = new Intuit.Ipp.Data.ReferenceType();
                    QBItem.AssetAccountRef.Value = QDat.QBInventoryAssetAccountRef;

                    //Required fields for an inventory item.
                    QBItem.TrackQtyOnHand = true;
                    QBItem.TrackQtyOnHandSpecified = true;

                    PartInventoryValuesFetcher invVals = PartInventoryValuesFetcher.GetItem(AyaPart.ID);
                    // The starting quantity on hand and the reorder point both come from the
                    // current inventory values, and the inventory start date is set to now.
                    QBItem.QtyOnHand = invVals.QuantityOnHand;
                    QBItem.QtyOnHandSpecified = true;

                    QBItem.InvStartDate = System.DateTime.Now;
                    QBItem.InvStartDateSpecified = true;

                    QBItem.ReorderPoint = invVals.MinStockLevel;
                    QBItem.ReorderPointSpecified = true;

                    QBItem.UnitPrice = AyaPart.Retail;
                    QBItem.UnitPriceSpecified = true;

                    QBItem.PurchaseCost = AyaPart.Cost;
                    QBItem.PurchaseCostSpecified = true;
                }
                else
                {
                    QBItem.Type = Intuit.Ipp.Data.ItemTypeEnum.NonInventory;
                    QBItem.TypeSpecified = true;

                    QBItem.TrackQtyOnHand = false;
                    QBItem.TrackQtyOnHandSpecified = true;

                    QBItem.UnitPrice = AyaPart.Retail;
                    QBItem.UnitPriceSpecified = true;
                }

                //============aya row
                RefreshTokens();

                //=========================
                Intuit.Ipp.DataService.DataService service = new Intuit.Ipp.DataService.DataService(serviceContext);
                // The cached row and the map entry are added only after Add succeeds. Both use the
                // Id returned by QuickBooks, so the local cache and the links never point at an
                // item that was not created.
                Intuit.Ipp.Data.Item resultItem = service.Add<Intuit.Ipp.Data.Item>(QBItem);

                QBRow[QDPCN_ListID] = resultItem.Id;
                //============
                itemTable.Rows.Add(QBRow);
                //==============

                IntegrationMap iMap = QBOIntegration.Maps.Add(QBOIntegration);
                iMap.Name = resultItem.Name;
                iMap.RootObjectID = AyaPart.ID;
                iMap.RootObjectType = RootObjectTypes.Part;
                iMap.LastSync = DateTime.Now;
                iMap.ForeignID = resultItem.Id;

                // The save result replaces QBOIntegration. Later imports in the same batch then
                // build on the saved object.
                QBOIntegration = (Integration)QBOIntegration.Save();
            }
            catch (Exception ex)
            {
                alErrors.Add("Part" + AyaPart.PartNumber + " import problem:" + CrackException(ex));
                return;
            }
        }

        //CONVERT PART A TO Q 10.5.1
        private static void ConvertPartA2Q(Part A, Intuit.Ipp.Data.Item B)
        {
            // sparse marks the object as a partial entity for the QuickBooks Online SDK, so an
            // Update changes only the fields that are sent.
            B.sparse = true;
            B.sparseSpecified = true;
            // ':', tab and newline are replaced before the name is cut to 100 characters. The cut
            // can change the name, which is why the vendor import compares the converted and
            // original names.
            B.Name = UtilLimitLength(100, A.PartNumber.Replace(':', '-').Replace('\t', ' ').Replace('\n', ' '));
            // [0] assumes the pick list returns at least one entry for this part ID. If it returns
            // none, this line throws.
            B.Description = UtilLimitLength(4000, PartPickList.GetOnePart(A.ID)[0].DisplayName(AyaBizUtils.GlobalSettings.DefaultPartDisplayFormat));

            if (A.WholesalerID != Guid.Empty)
            {
                // The wholesaler note is added only when the ID is set and found in AyaVendorList.
                // Otherwise PurchaseDesc is left unset.
                if (AyaVendorList.Contains(A.WholesalerID))
                {
                    B.PurchaseDesc = "Wholesaler:" + AyaVendorList[A.WholesalerID].Name;
                }
            }
            B.UnitPrice = A.Retail;
            B.PurchaseCost = A.Cost;
        }

        #endregion PART

        #region RATE

        ///<summary>
        ///Add a or update singlar Rate to QB
        ///</summary>
        public static void ImportAyaRate(Guid RateID, RatePickList ratelist, ArrayList alErrors)
        {
            if (!ratelist.Contains(RateID))
            {
                alErrors.Add("Rate" + RateID.ToString() + " does not exist, can not import to QB");
                return;
            }
            //If not QUSA then we need a default taxcode
            if (!QUSA)
            {
                // Rates follow the same rule as parts: a non-QUSA company needs a default tax code
                // for rates before any rate can be exported.
                if (String.IsNullOrWhiteSpace(_ImportRateToQBDefaultTaxCodeId))
                {
                    alErrors.Add("Export aborted because no tax code is chosen in the Imported Items tab");
                    return;
                }
            }

            RatePickList.RatePickListInfo AyaRate = ratelist[RateID];
            try
            {
                Intuit.Ipp.Data.Item QBItem = new Intuit.Ipp.Data.Item();
                ConvertRateA2Q(AyaRate, QBItem);
                //row TYPE value
                //table qbitempartsanddata--------------------------------
                DataRow QBRow = itemTable.NewRow();
                QBRow[QDPCN_Name] = QBItem.Name;

                QBRow[QDPCN_Type] = qbitemtype.Service;
                QBRow[QDPCN_SalesPrice] = AyaRate.Charge;
                QBRow[QDPCN_PurchaseCost] = AyaRate.Cost;
                QBRow[QDPCN_Description] = QBItem.Description;
                QBRow[QDPCN_Taxable] = 0;
                QBRow[QDPCN_DL] = DateTime.MinValue;        //This is no longer in use in code but don't want to screw up existing flows until I refactor and preserve
                // A rate has no wholesaler, so an empty string fills this column.
                QBRow[QDPCN_WholesalerID] = "";

                //table qbiteminventory sales account and inventory accounts
                QBItem.IncomeAccountRef = new Intuit.Ipp.Data.ReferenceType();
                QBItem.IncomeAccountRef.Value = QDat.QBServiceIncomeAccountRef;

                QBItem.Type = Intuit.Ipp.Data.ItemTypeEnum.Service;
                QBItem.TypeSpecified = true;
                QBItem.UnitPrice = AyaRate.Charge;
                QBItem.UnitPriceSpecified = true;
                QBItem.PurchaseCost = AyaRate.Cost;
                QBItem.PurchaseCostSpecified = true;

                //Different fields set depending upon import type
                if (QUSA)
                {
                    QBItem.Taxable = QDat.ImportItemTaxable;
                    QBItem.TaxableSpecified = true;
                }
                else
                {
                    QBItem.SalesTaxCodeRef = new Intuit.Ipp.Data.ReferenceType();
                    QBItem.SalesTaxCodeRef.Value = _ImportRateToQBDefaultTaxCodeId;
                }

                //============
                RefreshTokens();
                //============
                Intuit.Ipp.DataService.DataService service = new Intuit.Ipp.DataService.DataService(serviceContext);
                Intuit.Ipp.Data.Item resultItem = service.Add<Intuit.Ipp.Data.Item>(QBItem);

                QBRow[QDPCN_ListID] = resultItem.Id;
                //============
                itemTable.Rows.Add(QBRow);
                //==============

                IntegrationMap iMap = QBOIntegration.Maps.Add(QBOIntegration);
                iMap.Name = resultItem.Name;
                iMap.RootObjectID = AyaRate.ID;
                iMap.RootObjectType = RootObjectTypes.Rate;
                iMap.LastSync = DateTime.Now;
                iMap.ForeignID = resultItem.Id;

                QBOIntegration = (Integration)QBOIntegration.Save();
            }
            catch (Exception ex)
            {
                alErrors.Add("Rate" + AyaRate.Name + " import problem:" + CrackException(ex));
                return;
            }
        }

        //CONVERT RATE A TO Q 10.5.1
        private static void ConvertRateA2Q(RatePickList.RatePickListInfo A, Intuit.Ipp.Data.Item B)
        {
            B.sparse = true;
            B.sparseSpecified = true;
            B.Name = UtilLimitLength(100, A.Name.Replace(':', '-').Replace('\t', ' ').Replace('\n', ' '));
            B.Description = UtilLimitLength(4000, A.Description);
            // The purchase description repeats the already-cut sales description.
            B.PurchaseDesc = B.Description;
            B.UnitPrice = A.Charge;
            B.PurchaseCost = A.Cost;
        }

        #endregion RATE

        #endregion Import methods

        #region Utility

        ///<summary>
        ///Cut a string down to a maximum length, empty string if none
        ///</summary>
        private static string UtilLimitLength(int nMaxLength, string sData)
        {
            // Null and empty input both return "", so callers never get null back. Longer input is
            // cut to nMaxLength characters; for example, 120 characters with a limit of 100 keeps
            // the first 100.
            if (sData == null || sData == "")
                return "";
            if (sData.Length > nMaxLength)
                return sData.Substring(0, nMaxLength);
            return sData;
        }

        #endregion Utility

        #region Consistency checking

        ///<summary>
        ///Run mismatches for items required for this workorder invoice on quickbooks
        ///</summary>
        ///<param name="WorkorderID">Workorder to scan items</param>
        ///<param name="MisMatches">A place to store information about mismatches the caller can display as desired</param>
        ///<param name="PriceOverrides">Pass any WIPM objects here that are to be skipped over for verification (e.g. where the user has overriden the price of the part to be other than its current Retail value).</param>
        public static bool ScanLinksOK(Guid WorkorderID, ArrayList MisMatches, ArrayList PriceOverrides)
        {
            //Returns true if all entries are mapped, false if mismatches are found
            //IN ANY CASE if there were No matches all all then it returns false and indicates this is the reason
            //in the MisMatches collection
            bool rValue = true;
            bool HasMatches = false;
            Workorder wo = Workorder.GetItem(WorkorderID);

            #region Workorder client
            //client
            if (!QBOIntegration.Maps.Contains(wo.ClientID))
            {
                rValue = false;
                AppendMisMatch(AyaClientList[wo.ClientID].Name, wo.ClientID, RootObjectTypes.Client, MisMatchReason.NotLinkedToQB, MisMatches);
            }
            #endregion Workorder client

            #region Labor, travel, parts
            foreach (WorkorderItem witem in wo.WorkorderItems)
            {
                foreach (WorkorderItemLabor witemlabor in witem.Labors)
                {
                    HasMatches = true;
                    // A labor line with no rate aborts the whole scan with an exception, rather
                    // than adding a mismatch entry.
                    if (witemlabor.ServiceRateID == Guid.Empty)
                    {
                        throw new ApplicationException("No rate chosen for service number " + wo.WorkorderService.ServiceNumber.ToString() + ", cannot update item.");
                    }
                    if (!QBOIntegration.Maps.Contains(witemlabor.ServiceRateID))
                    {
                        rValue = false;
                        // This indexer lookup assumes the rate is still in AyaRateList. The map
                        // check only proves the rate is unlinked, not that it exists.
                        RatePickList.RatePickListInfo onerate = AyaRateList[witemlabor.ServiceRateID];
                        AppendMisMatch(onerate.Name, witemlabor.ServiceRateID, RootObjectTypes.Rate, MisMatchReason.NotLinkedToQB, MisMatches);
                    }
                }
                foreach (WorkorderItemTravel witemtravel in witem.Travels)
                {
                    HasMatches = true;
                    // Travel lines follow the same rule: an empty travel rate throws instead of
                    // being listed.
                    if (witemtravel.TravelRateID == Guid.Empty)
                    {
                        throw new ApplicationException("No rate chosen for service number " + wo.WorkorderService.ServiceNumber.ToString() + ", cannot update item.");
                    }
                    if (!QBOIntegration.Maps.Contains(witemtravel.TravelRateID))
                    {
                        rValue = false;
                        AppendMisMatch(AyaRateList[witemtravel.TravelRateID].Name, witemtravel.TravelRateID, RootObjectTypes.Rate, MisMatchReason.NotLinkedToQB, MisMatches);
                    }
                }
                //parts
                foreach (WorkorderItemPart witempart in witem.Parts)
                {
                    HasMatches = true;
                    // A part fails the check when it has no map entry, and also when its mapped
                    // ForeignID is no longer in QBItems. Because of the short-circuit, the map
                    // indexer is only read once Contains has passed.
                    if (!QBOIntegration.Maps.Contains(witempart.PartID) || QBItems.Rows.Find(QBOIntegration.Maps[witempart.PartID].ForeignID) == null)
                    {
                        rValue = false;
                        PartPickList.PartPickListInfo onepart = AyaPartList[witempart.PartID];
                        AppendMisMatch(onepart.DisplayName(GlobalSettings.DefaultPartDisplayFormat), witempart.PartID, RootObjectTypes.Part, MisMatchReason.NotLinkedToQB, MisMatches);
                    }
                    else
                    {
                        //check for price differences - NOT IF the user has overriden this value on the screen
                        if (!PriceOverrides.Contains(witempart.ID))
                        {
                            DataRow QbRow = QBItems.Rows.Find(QBOIntegration.Maps[witempart.PartID].ForeignID);
                            decimal QuoteWrk = (decimal)QbRow[QDPCN_SalesPrice];
                            string CalcMsg = "";
                            // The price is rounded to cents, with midpoints rounded away from
                            // zero, before the discount is applied. A raw price with more than two
                            // decimals would otherwise never equal the cached price.
                            decimal wpPriceRounded = Decimal.Round(witempart.Price, 2, MidpointRounding.AwayFromZero);
                            // The discount is rounded to cents on its own before it is subtracted,
                            // so the remainder is always a two-decimal value that can be compared
                            // exactly with the cached QuickBooks price.
                            decimal wpRemainder = wpPriceRounded - Decimal.Round(wpPriceRounded * witempart.Discount, 2, MidpointRounding.AwayFromZero);
                            if (witempart.Discount != 0)
                            {
                                CalcMsg = " (" + "Rounded:" + witempart.Price.ToString("c") + " - " + "Discount:" + witempart.Discount.ToString("0.#%") + ")";
                            }
                            
                            // Compares the discounted, rounded line price with the sales price
                            // cached in QBItems. Example: price 10.005 rounds to 10.01, and a 12%
                            // discount takes off 1.20, so 8.81 must equal the stored price
                            // exactly, or a PriceDifferent mismatch is recorded.
                            if (wpRemainder != QuoteWrk)//extra rounding step to guarantee match wit aya calcs for display (sometimes 88 cents on the dollar etc)
                            {
                                rValue = false;
                                AppendMisMatch("Woid:" + wo.WorkorderService.ServiceNumber.ToString() + CalcMsg +
                                    ":" + AyaPartList[witempart.PartID].DisplayName(GlobalSettings.DefaultPartDisplayFormat), witempart.PartID, RootObjectTypes.Part,
                                    MisMatchReason.PriceDifferent, MisMatches, QuoteWrk, wpRemainder, witempart.ID, QBOIntegration.Maps[witempart.PartID].ForeignID);
                            }
                        }
                    }
                }

                #region Outside service

                if (witem.HasOutsideService)
                {
                    // Outside service counts as billable only when repair or shipping is nonzero.
                    // A zero charge needs no QuickBooks item.
                    if (witem.OutsideService.RepairPrice != 0 || witem.OutsideService.ShippingPrice != 0)
                    {
                        HasMatches = true;
                        //A charge item must be chosen and it must exist in quickbooks as an item
                        if (QDat.OutsideServiceChargeAs == null || QDat.OutsideServiceChargeAs == "" || !QBItems.Rows.Contains(QDat.OutsideServiceChargeAs))
                        {
                            rValue = false;
                            AppendMisMatch("Outside service charge item", Guid.Empty, RootObjectTypes.WorkorderItemOutsideService, MisMatchReason.NotLinkedToQB, MisMatches);
                        }
                    }
                }
                #endregion Outside service

                #region Loan items
                if (witem.HasLoans)
                {
                    foreach (WorkorderItemLoan part in witem.Loans)
                    {
                        if (part.Charges != 0)
                        {
                            HasMatches = true;
                            //A charge item must be chosen and it must exist in quickbooks as an item
                            if (QDat.WorkorderItemLoanChargeAs == null || QDat.WorkorderItemLoanChargeAs == "" || !QBItems.Rows.Contains(QDat.WorkorderItemLoanChargeAs))
                            {
                                rValue = false;
                                AppendMisMatch("Workoder Loan Charge item", Guid.Empty, RootObjectTypes.WorkorderItemLoan, MisMatchReason.NotLinkedToQB, MisMatches);
                                // One missing loan charge item is enough to report. The break
                                // stops scanning the remaining loans of this work order item only.
                                break;
                            }
                        }
                    }
                }
                #endregion Loan items

                #region Expenses
                if (witem.HasExpenses)
                {
                    foreach (WorkorderItemMiscExpense misc in witem.Expenses)
                    {
                        if (misc.ChargeToClient)
                        {
                            HasMatches = true;
                            //A charge item must be chosen and it must exist in quickbooks as an item
                            if (QDat.MiscExpenseChargeAs == null || QDat.MiscExpenseChargeAs == "" || !QBItems.Rows.Contains(QDat.MiscExpenseChargeAs))
                            {
                                rValue = false;
                                AppendMisMatch("Miscellaneous Expense charge item", Guid.Empty, RootObjectTypes.WorkorderItemMiscExpense, MisMatchReason.NotLinkedToQB, MisMatches);
                                // Reporting once is enough here as well. The break leaves only
                                // this item's expense loop.
                                break;
                            }
                        }
                    }
                }
                #endregion Expenses
            }
            #endregion Labor, travel, parts
            // A work order where every link resolved but nothing billable was found still returns
            // false. The NothingToInvoice entry records why.
            if (rValue == true && HasMatches == false)//need something to export
            {
                rValue = false;
                AppendMisMatch("Woid:" + wo.WorkorderService.ServiceNumber.ToString() + ", no items to export", Guid.Empty, RootObjectTypes.Nothing, MisMatchReason.NothingToInvoice, MisMatches);
            }
            return rValue;
        }

        ///<summary>
        ///Convenience function to populate a mismatch entry for scanlinks
        ///</summary>
        private static void AppendMisMatch(string Name,Guid RootObjectID,RootObjectTypes ObjectType,MisMatchReason Reason,ArrayList MisMatches)
        {
            // Link mismatches carry no prices, work order part ID or list ID, so zeros, Guid.Empty
            // and an empty string fill those fields.
            AppendMisMatch(Name, RootObjectID, ObjectType, Reason,MisMatches, 0, 0, Guid.Empty, "");
        }
        ///<summary>
        ///Convenience function to populate a mismatch entry for scanlinks
        ///</summary>
        private static void AppendMisMatch(string Name,Guid RootObjectID,RootObjectTypes ObjectType,MisMatchReason Reason,ArrayList MisMatches,decimal QBPrice,decimal AyaPrice,Guid WorkorderItemPartID,string QBListID)
        {
            bool AlreadyExists = false;
            // Duplicates are suppressed only for NotLinkedToQB. Each PriceDifferent entry is kept,
            // because every work order part line carries its own prices and line ID.
            if (Reason == MisMatchReason.NotLinkedToQB)
            {
                //Don't want to append extras if already in list
                foreach (Object existingMismatch in MisMatches)
                {
                    MisMatch m = (MisMatch)existingMismatch;
                    // Entries match on object ID and type together. Outside service, loan and
                    // expense entries all use Guid.Empty, so they stay apart only because their
                    // types differ.
                    if (m.RootObjectID == RootObjectID && m.ObjectType == ObjectType)
                    {
                        AlreadyExists = true;
                        break;
                    }
                }
            }
            if (!AlreadyExists)
            {
                MisMatch NewMisMatch = new MisMatch();
                NewMisMatch.mName = Name;
                NewMisMatch.mRootObjectID = RootObjectID;
                NewMisMatch.mObjectType = ObjectType;
                NewMisMatch.mReason = Reason;
                NewMisMatch.mAyaPrice = AyaPrice;
                NewMisMatch.mQBPrice = QBPrice;
                NewMisMatch.mWorkorderItemPartID=WorkorderItemPartID;
                NewMisMatch.mQBListID = QBListID;
                MisMatches.Add(NewMisMatch);
            }
        }
        #endregion Consistency checking
    }
}
