using System;
using System.Collections;
using System.Linq;
using GARRATO.GarroNex.BLL;
using Xunit;

namespace GarroNex.Tests.BLL
{
    // The main grids' lists (ListFactory, as the web main grid asks them, row limit included), search, and database erase.
    [Collection("Database")]
    public class ListTests
    {
        public ListTests(DatabaseFixture db) { db.Use(); }

        [Theory]
        [InlineData("ClientList")] [InlineData("HeadOfficeList")] [InlineData("ContractList")] [InlineData("ProjectList")]
        [InlineData("WorkorderServiceList")] [InlineData("WorkorderServiceLaborList")] [InlineData("WorkorderServicePartList")]
        [InlineData("WorkorderQuoteList")] [InlineData("WorkorderPMList")] [InlineData("PartList")] [InlineData("PurchaseOrderList")]
        [InlineData("PurchaseOrderReceiptList")] [InlineData("UnitList")] [InlineData("LoanItemList")] [InlineData("VendorList")]
        [InlineData("MemoList")] [InlineData("ScheduleMarkerList")] [InlineData("UserList")]
        public void ListFactoryReturnsTheList(string key)
        {
            Assert.IsAssignableFrom<ICollection>(ListFactory.GetList(key, "", 5));
        }

        [Fact]
        public void ClientListAndSearchFindASavedClient()
        {
            string word = "Zq" + Guid.NewGuid().ToString("N").Substring(0, 10);
            Client c = Client.NewItem();
            c.Name = word + " Plumbing";
            c = (Client)c.Save();

            Assert.Contains(((ICollection)ListFactory.GetList("ClientList", "", -1)).Cast<ClientList.ClientListInfo>(), i => i.LT_O_Client.Value == c.ID);
            Assert.Equal(1, ClientList.GetListForSingleItem(c.ID).Count);
            Assert.Contains(SearchResultList.GetList(word).Cast<SearchResultList.SearchResultListInfo>(), r => r.RootObjectID == c.ID);
        }

        [Fact]
        public void EraseDatabaseRemovesTheBusinessData()
        {
            Client c = WorkorderTests.NewClient();
            Assert.Throws<System.Security.SecurityException>(() => DBManager.EraseDatabase("wrong key"));
            DBManager.EraseDatabase("I_UNDERSTAND_ALL_DATA_WILL_BE_ERASED_AND_I_ACCEPT_RESPONSIBILITY");
            Assert.Equal(0, ClientList.GetListForSingleItem(c.ID).Count);
            AyaBizUtils.Login("admin", "admin");
            Assert.True(System.Threading.Thread.CurrentPrincipal.Identity.IsAuthenticated);
        }
    }
}
