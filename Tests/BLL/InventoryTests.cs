/*
 * Covers stock records: vendors, parts, units and loan items are saved, fetched and deleted.
 * Purchase orders, receipts and used work-order parts are then checked for the on-hand and
 * on-order counts they leave in the default warehouse. The Stock helper fetches those counts again
 * after each step. Several tests reuse WorkorderTests.NewClient for the client that a unit or work
 * order needs. Tax codes are edited through their collection, and the detailed purchase-order list
 * computes tax for each line.
 */
using System;
using System.Linq;
using GARRATO.GarroNex.BLL;
using Xunit;

namespace GarroNex.Tests.BLL
{
    // Vendors, parts, units, loan items, purchase orders and their receipts, and the stock they move.
    [Collection("Database")]
    public class InventoryTests
    {
        public InventoryTests(DatabaseFixture db) { db.Use(); }

        [Fact]
        public void VendorPartUnitLoanItemSaveFetchDelete()
        {
            Vendor v = Vendor.NewItem();
            v.Name = "Vendor " + Guid.NewGuid();
            v = (Vendor)v.Save();
            Part p = Part.NewItem();
            p.PartNumber = "PN-" + Guid.NewGuid();
            // The part's wholesaler is the vendor just saved, and the fetch must return that link.
            p.WholesalerID = v.ID;
            p = (Part)p.Save();
            Client c = WorkorderTests.NewClient();
            Unit u = Unit.NewItem();
            u.ClientID = c.ID;
            u.Serial = "SN-" + Guid.NewGuid();
            u = (Unit)u.Save();
            LoanItem li = LoanItem.NewItem();
            li.Name = "Loaner " + Guid.NewGuid();
            li = (LoanItem)li.Save();

            Assert.Equal(v.Name, Vendor.GetItem(v.ID).Name);
            Assert.Equal(v.ID, Part.GetItem(p.ID).WholesalerID);
            Assert.Equal(c.ID, Unit.GetItem(u.ID).ClientID);
            Assert.Equal(li.Name, LoanItem.GetItem(li.ID).Name);

            // Records are removed in reverse of the order they were made, ending with the vendor
            // the part refers to.
            LoanItem.DeleteItem(li.ID);
            Unit.DeleteItem(u.ID);
            Part.DeleteItem(p.ID);
            Vendor.DeleteItem(v.ID);
            Assert.ThrowsAny<Exception>(() => Vendor.GetItem(v.ID));
            Assert.ThrowsAny<Exception>(() => Unit.GetItem(u.ID));
        }

        [Fact]
        public void UnitWithoutSerialIsRefused()
        {
            Unit u = Unit.NewItem();
            // Uses the same broken-rule key form as other records: the error key, then the field
            // label key.
            Assert.Contains("Error.Object.RequiredFieldEmpty,Unit.Label.Serial", u.BrokenRulesText);
            Assert.ThrowsAny<Exception>(() => u.Save());
        }

        [Fact]
        public void PurchaseOrderIsOrderedAndReceived()
        {
            Vendor v = Vendor.NewItem();
            v.Name = "PO vendor " + Guid.NewGuid();
            v = (Vendor)v.Save();
            Part p = Part.NewItem();
            p.PartNumber = "PO-" + Guid.NewGuid();
            p = (Part)p.Save();

            PurchaseOrder po = PurchaseOrder.NewItem();
            po.VendorID = v.ID;
            po.OrderedDate = DateTime.Now;
            po.ExpectedReceiveDate = DateTime.Now.AddDays(7);
            PurchaseOrderItem poi = po.OrderItems.Add(po);
            poi.PartID = p.ID;
            poi.QuantityOrdered = 5;
            poi.PurchaseOrderCost = 2.5m;
            // The order is saved as OpenOrdered, and its 5 units then count as on order.
            po.Status = PurchaseOrderStatus.OpenOrdered;
            po = (PurchaseOrder)po.Save();
            Assert.Equal(5m, PurchaseOrder.GetItem(po.ID).OrderItems[0].QuantityOrdered);
            Assert.Equal(5m, Stock(p.ID).QuantityOnOrder);

            PurchaseOrderReceipt r = PurchaseOrderReceipt.NewItem();
            r.VendorID = v.ID;
            r.ReceivedDate = DateTime.Now;
            // Copies the order's lines into the receipt; one ordered line gives one receipt item.
            r.AddContentsOfPurchaseOrder(po.ID);
            Assert.Equal(1, r.Items.Count);
            r = (PurchaseOrderReceipt)r.Save();

            Assert.Equal(1, PurchaseOrderReceipt.GetItem(r.ID).Items.Count);
            PurchaseOrder f = PurchaseOrder.GetItem(po.ID);
            // Receiving all 5 units closes the order as fully received, moves 5 to on hand and
            // leaves 0 on order.
            Assert.Equal(PurchaseOrderStatus.ClosedFullReceived, f.Status);
            Assert.Equal(5m, f.OrderItems[0].QuantityReceived);
            Assert.Equal(5m, Stock(p.ID).QuantityOnHand);
            Assert.Equal(0m, Stock(p.ID).QuantityOnOrder);
        }

        [Fact]
        public void PartPickListSearchFindsAPartNumberTypedAsItIsStored()
        {
            Part p = Part.NewItem();
            // The number is upper-case hex, and the search is given it exactly as stored.
            p.PartNumber = "QV-" + Guid.NewGuid().ToString("N").ToUpperInvariant();
            p = (Part)p.Save();
            Assert.Contains(PartPickList.GetAllParts(p.PartNumber).Cast<PartPickList.PartPickListInfo>(), i => i.ID == p.ID);
        }

        [Fact]
        public void PurchaseOrderDetailedListChargesTaxBOfACodeExemptOnlyFromTaxA()
        {
            TaxCodes tcs = TaxCodes.GetItems();
            TaxCode t = tcs.Add();
            t.Name = "B only " + Guid.NewGuid();
            t.TaxA = 0.05m;
            t.TaxB = 0.1m;
            // TaxA is exempt, so only TaxB applies to lines that use this code.
            t.TaxAExempt = true;
            tcs.Save();
            Part p = Part.NewItem();
            p.PartNumber = "TX-" + Guid.NewGuid();
            p = (Part)p.Save();
            Vendor v = Vendor.NewItem();
            v.Name = "Tax vendor " + Guid.NewGuid();
            v = (Vendor)v.Save();
            PurchaseOrder po = PurchaseOrder.NewItem();
            po.VendorID = v.ID;
            PurchaseOrderItem poi = po.OrderItems.Add(po);
            poi.PartID = p.ID;
            poi.QuantityOrdered = 2;
            poi.PurchaseOrderCost = 10m;
            poi.PurchaseTaxCodeID = t.ID;
            po = (PurchaseOrder)po.Save();
            PurchaseOrderListDetailed l = PurchaseOrderListDetailed.GetListForSingleItem(po.ID);
            // Net is 2 × 10 = 20. TaxB at 10% of 20 gives 2, and TaxA's 5% is left out, so the
            // line total is 20 + 2 = 22 rather than 23.
            Assert.Equal(2m, l[0].LT_TaxCode_Label_TaxB);
            Assert.Equal(22m, l[0].LT_PurchaseOrderItem_Label_LineTotal);
        }

        /// <summary>
        /// Reads a part's counts in the default warehouse from the database on each call, so every
        /// assertion sees the state after the latest save.
        /// </summary>
        static PartByWarehouseInventoryValuesFetcher Stock(Guid partID)
        {
            return PartByWarehouseInventoryValuesFetcher.GetItem(partID, PartWarehouse.DefaultWarehouseID);
        }

        [Fact]
        public void PartUsedOnServiceWorkorderLeavesStockAndRemovedComesBack()
        {
            Part p = Part.NewItem();
            p.PartNumber = "WO-" + Guid.NewGuid();
            p = (Part)p.Save();
            Workorder w = Workorder.NewItem(WorkorderTypes.Service);
            w.ClientID = WorkorderTests.NewClient().ID;
            WorkorderItem wi = w.WorkorderItems[0];
            wi.Summary = "Stock";
            WorkorderItemPart wp = wi.Parts.Add(wi);
            wp.PartID = p.ID;
            wp.Quantity = 3;
            // Used marks the part as consumed. With no stock received, using 3 leaves on hand at
            // -3.
            wp.Used = true;
            w = (Workorder)w.Save();
            Assert.Equal(-3m, Stock(p.ID).QuantityOnHand);

            // Removing the line from the saved order and saving again must delete the line and
            // give the 3 back, bringing on hand to 0.
            w.WorkorderItems[0].Parts.Remove(w.WorkorderItems[0].Parts[0]);
            w.Save();
            Assert.Equal(0, Workorder.GetItem(w.ID).WorkorderItems[0].Parts.Count);
            Assert.Equal(0m, Stock(p.ID).QuantityOnHand);
        }
    }
}
