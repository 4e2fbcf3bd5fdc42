/*
 * Builds a service work order, a quote, a preventive-maintenance order, a purchase order and its
 * receipt. It then fetches each one's detailed report data set by ID and walks it from a single
 * header row through named DataRelations to the child rows. Column names are the label keys the
 * printout binds to. Cells are compared as boxed objects, so each cell must hold the exact CLR
 * type of the expected value.
 */
using System;
using System.Data;
using GARRATO.GarroNex.BLL;
using Xunit;

namespace GarroNex.Tests.BLL
{
    // The detailed report data (the data set of a work order's, purchase order's or receipt's printout),
    // fetched as the record screens and the web printout ask it: GetItem of the record's id.
    [Collection("Database")]
    public class DetailedReportDataTests
    {
        public DetailedReportDataTests(DatabaseFixture db) { db.Use(); }

        /// <summary>
        /// Fails unless exactly one row came back, then returns that row; it is used for header
        /// rows and child rows alike.
        /// </summary>
        static DataRow Only(DataRow[] rows)
        {
            Assert.Single(rows);
            return rows[0];
        }

        [Fact]
        public void ServiceWorkorderDetailedDataHoldsItsItemLaborAndPart()
        {
            Client c = WorkorderTests.NewClient();
            Part p = Part.NewItem();
            p.PartNumber = "RPT-" + Guid.NewGuid();
            p.Name = "Valve kit";
            p = (Part)p.Save();
            Workorder w = Workorder.NewItem(WorkorderTypes.Service);
            w.ClientID = c.ID;
            w.Summary = "Print me";
            // A new service work order already holds one item, which the test fills instead of
            // adding another.
            WorkorderItem wi = w.WorkorderItems[0];
            wi.Summary = "Boiler";
            WorkorderItemLabor l = wi.Labors.Add(wi);
            // The labor is booked to the administrator over an hour in the past.
            l.UserID = User.AdministratorID;
            l.ServiceStartDate = DateTime.Now.AddHours(-2);
            l.ServiceStopDate = DateTime.Now.AddHours(-1);
            l.ServiceRateQuantity = 1.5m;
            l.ServiceDetails = "Replaced the valve";
            WorkorderItemPart wp = wi.Parts.Add(wi);
            wp.PartID = p.ID;
            wp.Quantity = 2;
            wp.Price = 12.5m;
            // Save returns the stored order, so the service number read below comes from that
            // stored copy.
            w = (Workorder)w.Save();

            ReportDataSet ds = WorkorderServiceDetailedReportData.GetItem(w.ID);

            DataRow h = Only(ds.Tables["WorkorderHeader"].Select());
            // The ID cell holds a Guid, so it is cast before the comparison.
            Assert.Equal(w.ID, (Guid)h["ID"]);
            Assert.Equal(c.Name, h["LT_O_Client"]);
            Assert.Equal("Print me", h["LT_Workorder_Label_Summary"]);
            // The header shows the service number as text, so the number is converted with
            // ToString.
            Assert.Equal(w.WorkorderService.ServiceNumber.ToString(), h["LT_O_Workorder"]);
            DataRow item = Only(h.GetChildRows("WorkorderHeader_WorkorderItem"));
            Assert.Equal("Boiler", item["LT_WorkorderItem_Label_Summary"]);
            DataRow labor = Only(item.GetChildRows("WorkorderItem_WorkorderItemLabor"));
            // Comparing a decimal with an object cell compares them as objects, so the column must
            // hold a decimal; a double 1.5 would fail.
            Assert.Equal(1.5m, labor["LT_WorkorderItemLabor_Label_ServiceRateQuantity"]);
            Assert.Equal("Replaced the valve", labor["LT_WorkorderItemLabor_Label_ServiceDetails"]);
            DataRow part = Only(item.GetChildRows("WorkorderItem_WorkorderItemPart"));
            Assert.Equal(2m, part["LT_WorkorderItemPart_Label_Quantity"]);
            // Net value is quantity times price: 2 × 12.5 = 25.
            Assert.Equal(25m, part["LT_UI_Label_NetValue"]);
            // The part cell holds display text that includes the part name, so only containment is
            // checked.
            Assert.Contains("Valve kit", (string)part["LT_WorkorderItemPart_Label_PartID"]);
        }

        [Fact]
        public void QuotePMPurchaseOrderAndReceiptDetailedData()
        {
            Client c = WorkorderTests.NewClient();
            Workorder q = Workorder.NewItem(WorkorderTypes.Quote);
            q.ClientID = c.ID;
            q.WorkorderItems[0].Summary = "Quoted item";
            q = (Workorder)q.Save();
            DataRow h = Only(WorkorderQuoteDetailedReportData.GetItem(q.ID).Tables["WorkorderHeader"].Select());
            Assert.Equal(c.Name, h["LT_O_Client"]);
            // The quote number is read from a fresh fetch of the quote.
            Assert.Equal(Workorder.GetItem(q.ID).WorkorderQuote.QuoteNumber.ToString(), h["LT_O_WorkorderQuote"]);
            Assert.Equal("Quoted item", Only(h.GetChildRows("WorkorderHeader_WorkorderItem"))["LT_WorkorderItem_Label_Summary"]);

            Workorder pm = Workorder.NewItem(WorkorderTypes.PreventiveMaintenance);
            pm.ClientID = c.ID;
            pm.WorkorderPreventiveMaintenance.GenerateSpan = 3;
            pm = (Workorder)pm.Save();
            h = Only(WorkorderPMDetailedReportData.GetItem(pm.ID).Tables["WorkorderHeader"].Select());
            Assert.Equal(Workorder.GetItem(pm.ID).WorkorderPreventiveMaintenance.PreventiveMaintenanceNumber.ToString(), h["LT_O_WorkorderPreventiveMaintenance"]);
            // The cell is compared with an int literal as objects, so the span column must hold an
            // Int32.
            Assert.Equal(3, h["LT_WorkorderPreventiveMaintenance_Label_GenerateSpan"]);

            Vendor v = Vendor.NewItem();
            v.Name = "Report vendor " + Guid.NewGuid();
            v = (Vendor)v.Save();
            Part p = Part.NewItem();
            p.PartNumber = "RPO-" + Guid.NewGuid();
            p = (Part)p.Save();
            PurchaseOrder po = PurchaseOrder.NewItem();
            po.VendorID = v.ID;
            PurchaseOrderItem poi = po.OrderItems.Add(po);
            poi.PartID = p.ID;
            poi.QuantityOrdered = 4;
            poi.PurchaseOrderCost = 2.5m;
            po.Status = PurchaseOrderStatus.OpenOrdered;
            po = (PurchaseOrder)po.Save();
            h = Only(PurchaseOrderDetailedReportData.GetItem(po.ID).Tables["PurchaseOrder"].Select());
            Assert.Equal(po.PONumber.ToString(), h["LT_PurchaseOrder_Label_PONumber"]);
            Assert.Equal(v.Name, h["LT_O_Vendor"]);
            // Only the count matters here: the vendor must yield exactly one address-and-contact
            // row.
            Only(h.GetChildRows("PurchaseOrder_VendorPostalAddressAndContact"));
            DataRow item = Only(h.GetChildRows("PurchaseOrder_Item"));
            Assert.Equal(4m, item["LT_PurchaseOrderItem_Label_QuantityOrdered"]);
            // Net value is 4 ordered × 2.5 cost = 10.
            Assert.Equal(10m, item["LT_UI_Label_NetValue"]);

            PurchaseOrderReceipt r = PurchaseOrderReceipt.NewItem();
            r.VendorID = v.ID;
            r.ReceivedDate = DateTime.Now;
            // The receipt takes its item from the purchase order, so its quantity is the 4 ordered
            // and it carries the order's number as text.
            r.AddContentsOfPurchaseOrder(po.ID);
            r = (PurchaseOrderReceipt)r.Save();
            h = Only(PurchaseOrderReceiptDetailedReportData.GetItem(r.ID).Tables["PurchaseOrderReceipt"].Select());
            Assert.Equal(v.Name, h["LT_O_Vendor"]);
            item = Only(h.GetChildRows("PurchaseOrderReceipt_Item"));
            Assert.Equal(4m, item["LT_PurchaseOrderReceiptItem_Label_QuantityReceived"]);
            Assert.Equal(po.PONumber.ToString(), item["LT_PurchaseOrder_Label_PONumber"]);
        }
    }
}
