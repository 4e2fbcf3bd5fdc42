using System;
using System.Linq;
using GARRATO.GarroNex.BLL;
using Xunit;

namespace GarroNex.Tests.BLL
{
    // Work orders (service with items, labor and parts; quote; preventive maintenance) and PM generation.
    [Collection("Database")]
    public class WorkorderTests
    {
        public WorkorderTests(DatabaseFixture db) { db.Use(); }

        internal static Client NewClient()
        {
            Client c = Client.NewItem();
            c.Name = "WO client " + Guid.NewGuid();
            return (Client)c.Save();
        }

        [Fact]
        public void ServiceWorkorderWithLaborAndPartSaveFetchDelete()
        {
            Client c = NewClient();
            Part p = Part.NewItem();
            p.PartNumber = "P-" + Guid.NewGuid();
            p = (Part)p.Save();

            Workorder w = Workorder.NewItem(WorkorderTypes.Service);
            w.ClientID = c.ID;
            w.Summary = "Fix the pump";
            WorkorderItem wi = w.WorkorderItems[0];
            wi.Summary = "Pump";
            WorkorderItemLabor l = wi.Labors.Add(wi);
            l.UserID = User.AdministratorID;
            l.ServiceStartDate = DateTime.Now.AddHours(-2);
            l.ServiceStopDate = DateTime.Now.AddHours(-1);
            l.ServiceRateQuantity = 1;
            WorkorderItemPart wp = wi.Parts.Add(wi);
            wp.PartID = p.ID;
            wp.Quantity = 2;
            w = (Workorder)w.Save();
            Assert.True(w.WorkorderService.ServiceNumber > 0);

            Workorder f = Workorder.GetItem(w.ID);
            Assert.Equal("Fix the pump", f.Summary);
            Assert.Equal(c.ID, f.ClientID);
            Assert.Equal(1, f.WorkorderItems[0].Labors.Count);
            Assert.Equal(2m, f.WorkorderItems[0].Parts[0].Quantity);

            f.Delete();
            f.Save();
            Assert.ThrowsAny<Exception>(() => Workorder.GetItem(w.ID));
        }

        [Fact]
        public void LaborOfADeletedUserStillNamesItsUser()
        {
            User u = User.NewItem();
            u.FirstName = "Gone";
            u.LastName = "Tech";
            u.Initials = "GT";
            u.Login = "t" + Guid.NewGuid().ToString("N").Substring(0, 8);
            u.Password = "secret";
            u.MemberOfGroup = new Guid("{FF0DE42A-0EA0-429B-9643-64355703E8D1}");
            u = (User)u.Save();
            Workorder w = Workorder.NewItem(WorkorderTypes.Service);
            w.ClientID = NewClient().ID;
            WorkorderItemLabor l = w.WorkorderItems[0].Labors.Add(w.WorkorderItems[0]);
            l.UserID = u.ID;
            l.ServiceRateQuantity = 1;
            w = (Workorder)w.Save();
            User.DeleteItem(u.ID);
            // the work order's labor user picker names the selected user
            Guid labor = Workorder.GetItem(w.ID).WorkorderItems[0].Labors[0].UserID;
            Assert.Equal("-", PickListFactory.GetItemName(labor, "user"));
        }

        [Fact]
        public void QuoteAndPreventiveMaintenanceSaveFetch()
        {
            Client c = NewClient();
            Workorder q = Workorder.NewItem(WorkorderTypes.Quote);
            q.ClientID = c.ID;
            q = (Workorder)q.Save();
            Assert.True(Workorder.GetItem(q.ID).WorkorderQuote.QuoteNumber > 0);

            Workorder pm = Workorder.NewItem(WorkorderTypes.PreventiveMaintenance);
            pm.ClientID = c.ID;
            pm.WorkorderPreventiveMaintenance.GenerateSpan = 3;
            pm = (Workorder)pm.Save();
            Assert.Equal(3, Workorder.GetItem(pm.ID).WorkorderPreventiveMaintenance.GenerateSpan);
        }

        [Fact]
        public void QuoteAndPreventiveMaintenanceMakeServiceWorkordersWithTheirPartCost()
        {
            Client c = NewClient();
            Part p = Part.NewItem();
            p.PartNumber = "P-" + Guid.NewGuid();
            p.Cost = 5m;
            p = (Part)p.Save();
            Guid[] sources = new Guid[2];
            foreach (WorkorderTypes t in new[] { WorkorderTypes.Quote, WorkorderTypes.PreventiveMaintenance })
            {
                Workorder w = Workorder.NewItem(t);
                w.ClientID = c.ID;
                if (t == WorkorderTypes.PreventiveMaintenance)
                {
                    w.WorkorderPreventiveMaintenance.Active = true;
                    w.WorkorderPreventiveMaintenance.NextServiceDate = DateTime.Now.AddDays(1);
                }
                WorkorderItemPart wp = w.WorkorderItems[0].Parts.Add(w.WorkorderItems[0]);
                wp.PartID = p.ID;
                wp.Quantity = 1;
                wp.Cost = 3m;
                sources[t == WorkorderTypes.Quote ? 0 : 1] = ((Workorder)w.Save()).ID;
            }
            // as the web main list's quote and PM commands make them
            Workorder fromQuote = (Workorder)Workorder.NewServiceWorkorderFromQuote(sources[0]).Save();
            Workorder fromPM = (Workorder)Workorder.NewServiceWorkorderFromPM(sources[1]).Save();
            Assert.Equal(3m, Workorder.GetItem(fromQuote.ID).WorkorderItems[0].Parts[0].Cost);
            Assert.Equal(3m, Workorder.GetItem(fromPM.ID).WorkorderItems[0].Parts[0].Cost);
        }

        [Fact]
        public void ServiceNumberStartAtTheHighestNumberInUseIsRefused()
        {
            Client c = NewClient();
            Workorder w = Workorder.NewItem(WorkorderTypes.Service);
            w.ClientID = c.ID;
            int n = ((Workorder)w.Save()).WorkorderService.ServiceNumber;
            Assert.ThrowsAny<Exception>(() => WorkorderService.SetVisibleIDNumber(n)); // as global settings set it
            Workorder next = Workorder.NewItem(WorkorderTypes.Service);
            next.ClientID = c.ID;
            Assert.Equal(n + 1, ((Workorder)next.Save()).WorkorderService.ServiceNumber);
        }

        [Fact]
        public void DuePreventiveMaintenanceGeneratesAServiceWorkorder()
        {
            Client c = NewClient();
            Workorder pm = Workorder.NewItem(WorkorderTypes.PreventiveMaintenance);
            pm.ClientID = c.ID;
            pm.Summary = "Quarterly check";
            pm.WorkorderPreventiveMaintenance.NextServiceDate = DateTime.Now.AddDays(-1);
            pm = (Workorder)pm.Save();
            Func<bool> due = () => WorkorderPMReadyForServiceList.GetList().Cast<WorkorderPMReadyForServiceList.WorkorderPMReadyForServiceListInfo>().Any(i => i.PMWorkorderID == pm.ID);
            AyaBizUtils.TG = true; // as the desktop's generator timer runs it
            try
            {
                Assert.True(due());
                GenProcessPM.GeneratePMWorkorders();
                Assert.False(due());
            }
            finally { AyaBizUtils.TG = false; }
            Assert.True((DateTime)Workorder.GetItem(pm.ID).WorkorderPreventiveMaintenance.NextServiceDate > DateTime.Now);
        }
    }
}
