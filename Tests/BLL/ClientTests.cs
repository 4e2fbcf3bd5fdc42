/*
 * Saves, fetches and deletes clients and head offices, and checks the required-name rule. It also
 * checks a contract date round trip under a time-zone override on the thread's principal, and the
 * hours balance of a client's service bank.
 */
using System;
using GARRATO.GarroNex.BLL;
using Xunit;

namespace GarroNex.Tests.BLL
{
    // Clients and head offices: new, save, fetch, delete through the BLL's factory methods.
    [Collection("Database")]
    public class ClientTests
    {
        public ClientTests(DatabaseFixture db) { db.Use(); }

        [Fact]
        public void HeadOfficeAndClientSaveFetchDelete()
        {
            HeadOffice h = HeadOffice.NewItem();
            h.Name = "HO " + Guid.NewGuid();
            h = (HeadOffice)h.Save();

            Client c = Client.NewItem();
            c.Name = "Client " + Guid.NewGuid();
            // The client refers to the head office saved above and is billed through it; both
            // values must come back on fetch.
            c.HeadOfficeID = h.ID;
            c.BillHeadOffice = true;
            c.GoToAddress.City = "Springfield";
            c = (Client)c.Save();

            Client f = Client.GetItem(c.ID);
            Assert.Equal(c.Name, f.Name);
            Assert.Equal(h.ID, f.HeadOfficeID);
            Assert.True(f.BillHeadOffice);
            Assert.Equal("Springfield", f.GoToAddress.City);
            Assert.Equal(h.Name, HeadOffice.GetItem(h.ID).Name);

            // The client is deleted before the head office it refers to.
            Client.DeleteItem(c.ID);
            HeadOffice.DeleteItem(h.ID);
            Assert.ThrowsAny<Exception>(() => Client.GetItem(c.ID));
            Assert.ThrowsAny<Exception>(() => HeadOffice.GetItem(h.ID));
        }

        [Fact]
        public void HeadOfficeContractExpiryKeepsItsTimeInAnotherTimeZone()
        {
            // The cast throws unless the thread's principal is a CSLA BusinessPrincipal.
            var p = (CSLA.Security.BusinessPrincipal)System.Threading.Thread.CurrentPrincipal;
            // With an offset of -5 and the override on, a time of 12:00 that is saved must still
            // read 12:00 on fetch. The finally puts the offset back to 0 and turns the override
            // off.
            p.TimeZoneOffset = -5;
            p.OverrideTimeZone = true;
            try
            {
                HeadOffice h = HeadOffice.NewItem();
                h.Name = "HO " + Guid.NewGuid();
                h.ContractExpires = new DateTime(2030, 6, 1, 12, 0, 0);
                h = (HeadOffice)h.Save();
                // ContractExpires is cast to DateTime, so the fetched value must not be null.
                Assert.Equal(new DateTime(2030, 6, 1, 12, 0, 0), (DateTime)HeadOffice.GetItem(h.ID).ContractExpires);
                HeadOffice.DeleteItem(h.ID);
            }
            finally
            {
                p.TimeZoneOffset = 0;
                p.OverrideTimeZone = false;
            }
        }

        [Fact]
        public void ClientWithoutNameIsRefused()
        {
            Client c = Client.NewItem();
            Assert.False(c.IsValid);
            Assert.Contains("Error.Object.RequiredFieldEmpty,Client.Label.Name", c.BrokenRulesText);
            Assert.ThrowsAny<Exception>(() => c.Save());
        }

        [Fact]
        public void ServiceBankBalanceKeepsAnEntryBuiltEarlierButSavedLater()
        {
            Client c = WorkorderTests.NewClient();
            // Pauses of 20 ms separate the moments when the entries are built and saved: a is
            // built first but saved after b.
            ServiceBank a = Bank(c.ID, 1m);
            System.Threading.Thread.Sleep(20);
            ServiceBank b = Bank(c.ID, 2m);
            b.Save();
            System.Threading.Thread.Sleep(20);
            a.Save();
            // The third entry's balance sums all three entries: 1 + 2 + 4 = 7. This shows that an
            // entry built earlier but saved later still counts.
            ServiceBank z = (ServiceBank)Bank(c.ID, 4m).Save();
            Assert.Equal(7m, ServiceBank.GetItem(z.ID).HoursBalance);
        }

        /// <summary>
        /// Builds an unsaved bank entry with the given hours for a client and no source record; the
        /// caller decides when to save it.
        /// </summary>
        static ServiceBank Bank(Guid clientID, decimal hours)
        {
            ServiceBank t = ServiceBank.NewItem();
            t.AppliesToRootObjectType = RootObjectTypes.Client;
            t.AppliesToRootObjectID = clientID;
            t.SourceRootObjectType = RootObjectTypes.Nothing;
            t.Description = "Banked";
            t.Hours = hours;
            return t;
        }
    }
}
