/*
 * Checks that every work order editor type fails to open, then saves a service work order with one
 * of each sub-item straight through the business objects and reads it back. The failing open is
 * reached through Util.EditRecord on the UI thread; the save test builds its client, part and loan
 * item first, because the sub-items refer to their IDs.
 */
using System;
using GARRATO.GarroNex.BLL;
using GarroNex;
using Xunit;

namespace GarroNex.Tests.Desktop
{
    // Work orders. The work order screen's designer builds a Guid from a hidden string
    // (new Guid(A.W.A(10217))), which is no Guid, so the screen cannot be constructed as written:
    // opening it throws FormatException. What the screen saves is driven below it, through the
    // work order objects it edits: items, labor, travel, parts, expenses, loans, tasks, outside
    // service and part requests.
    [Collection("Desktop")]
    public class JobsAWorkorderTests
    {
        readonly DesktopFixture fx;
        public JobsAWorkorderTests(DesktopFixture fx) { this.fx = fx; fx.MainWindow(); }

        [Theory]
        [InlineData(RootObjectTypes.WorkorderService)]
        [InlineData(RootObjectTypes.WorkorderQuote)]
        [InlineData(RootObjectTypes.WorkorderPreventiveMaintenance)]
        public void WorkorderScreenStopsAtItsHiddenGuid(RootObjectTypes type)
        {
            // The exception thrown on the UI thread reaches the test wrapped, so the
            // FormatException is its inner exception.
            Exception e = Assert.ThrowsAny<Exception>(() => fx.Ui(() => Util.EditRecord(type, AyaBizUtils.NewObjectGuid)));
            Assert.IsType<FormatException>(e.InnerException);
        }

        [Fact]
        public void WorkorderWithEverySubItemSaves()
        {
            Client c = Client.NewItem();
            c.Name = JobsBKit.Name("wo client");
            c = (Client)c.Save();
            Part p = Part.NewItem();
            p.PartNumber = JobsBKit.Name("part");
            p = (Part)p.Save();
            LoanItem li = LoanItem.NewItem();
            li.Name = JobsBKit.Name("loan");
            li.Serial = JobsBKit.Name("loan sn");
            li = (LoanItem)li.Save();

            Workorder w = Workorder.NewItem(WorkorderTypes.Service);
            w.ClientID = c.ID;
            w.Summary = "Every sub item";
            // The new work order already holds an item at index 0, which every sub-item below is
            // added to.
            WorkorderItem wi = w.WorkorderItems[0];
            wi.Summary = "Item";
            // Each sub-item collection's Add takes the parent item.
            WorkorderItemLabor l = wi.Labors.Add(wi);
            l.UserID = User.AdministratorID;
            // Labor runs from two hours ago to one hour ago, and travel from three to two hours
            // ago, so every stop date is after its start date.
            l.ServiceStartDate = DateTime.Now.AddHours(-2);
            l.ServiceStopDate = DateTime.Now.AddHours(-1);
            l.ServiceRateQuantity = 1;
            WorkorderItemTravel t = wi.Travels.Add(wi);
            t.UserID = User.AdministratorID;
            t.TravelStartDate = DateTime.Now.AddHours(-3);
            t.TravelStopDate = DateTime.Now.AddHours(-2);
            t.TravelRateQuantity = 1;
            t.Distance = 12;
            WorkorderItemPart wp = wi.Parts.Add(wi);
            wp.PartID = p.ID;
            wp.Quantity = 2;
            WorkorderItemMiscExpense x = wi.Expenses.Add(wi);
            x.Name = "Parking";
            x.UserID = User.AdministratorID;
            x.ChargeAmount = 5;
            WorkorderItemLoan ln = wi.Loans.Add(wi);
            ln.LoanItemID = li.ID;
            ln.OutDate = DateTime.Now;
            WorkorderItemPartRequest pr = wi.PartRequests.Add(wi);
            pr.PartID = p.ID;
            pr.Quantity = 3;
            wi.OutsideService.RMANumber = "RMA-1";
            // One Save on the work order writes the item and all its sub-items.
            w = (Workorder)w.Save();

            // Reloaded from the database, so the assertions check stored values rather than the
            // objects built above.
            WorkorderItem f = Workorder.GetItem(w.ID).WorkorderItems[0];
            Assert.Equal(1, f.Labors.Count);
            Assert.Equal(12m, f.Travels[0].Distance);
            Assert.Equal(2m, f.Parts[0].Quantity);
            Assert.Equal("Parking", f.Expenses[0].Name);
            Assert.Equal(li.ID, f.Loans[0].LoanItemID);
            Assert.Equal(3m, f.PartRequests[0].Quantity);
            Assert.Equal("RMA-1", f.OutsideService.RMANumber);
        }
    }
}
