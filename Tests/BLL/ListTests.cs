/*
 * Exercises the main-grid lists that ListFactory builds from a list key, a criteria XML string and
 * a row limit. It also covers full-text search, a column filter assembled the way the web grid
 * builds it, the lists seen by a user in another region, and erasing the database. Tests that log
 * in as their own user restore the fixture with db.Use() in finally.
 */
using System;
using System.Collections;
using System.Linq;
using GARRATO.GarroNex.BLL;
using Xunit;

namespace GarroNex.Tests.BLL
{
    // The main grids' lists (ListFactory, as the web main grid asks them, row limit and column filter included), search, and database erase.
    [Collection("Database")]
    public class ListTests
    {
        /// <summary>
        /// Kept so the region test can restore the fixture after logging in as its own user.
        /// </summary>
        readonly DatabaseFixture db;
        public ListTests(DatabaseFixture db) { this.db = db; db.Use(); }

        [Theory]
        [InlineData("ClientList")] [InlineData("HeadOfficeList")] [InlineData("ContractList")] [InlineData("ProjectList")]
        [InlineData("WorkorderServiceList")] [InlineData("WorkorderServiceLaborList")] [InlineData("WorkorderServicePartList")]
        [InlineData("WorkorderQuoteList")] [InlineData("WorkorderPMList")] [InlineData("PartList")] [InlineData("PurchaseOrderList")]
        [InlineData("PurchaseOrderReceiptList")] [InlineData("UnitList")] [InlineData("LoanItemList")] [InlineData("VendorList")]
        [InlineData("MemoList")] [InlineData("ScheduleMarkerList")] [InlineData("UserList")]
        public void ListFactoryReturnsTheList(string key)
        {
            // Each key only needs to return a collection for empty criteria and a limit of 5 rows;
            // the contents are not checked.
            Assert.IsAssignableFrom<ICollection>(ListFactory.GetList(key, "", 5));
        }

        [Fact]
        public void ClientListAndSearchFindASavedClient()
        {
            // A random word starting with "Zq" keeps the search from matching rows made by other
            // tests.
            string word = "Zq" + Guid.NewGuid().ToString("N").Substring(0, 10);
            Client c = Client.NewItem();
            c.Name = word + " Plumbing";
            c = (Client)c.Save();

            // Passes -1 here instead of 5, because the new client must be found among the rows
            // returned. The LT_O_Client cell's Value holds the client ID.
            Assert.Contains(((ICollection)ListFactory.GetList("ClientList", "", -1)).Cast<ClientList.ClientListInfo>(), i => i.LT_O_Client.Value == c.ID);
            Assert.Equal(1, ClientList.GetListForSingleItem(c.ID).Count);
            // Search finds the client by the word at the start of its name.
            Assert.Contains(SearchResultList.GetList(word).Cast<SearchResultList.SearchResultListInfo>(), r => r.RootObjectID == c.ID);
        }

        [Fact]
        public void SearchFindsAnAttachedDocument()
        {
            string word = "Zq" + Guid.NewGuid().ToString("N").Substring(0, 10);
            Client c = Client.NewItem();
            c.Name = "Documented " + Guid.NewGuid();
            // The document is added to the unsaved client's Docs and is saved along with it.
            AssignedDoc d = c.Docs.Add(RootObjectTypes.Client, c.ID, RootObjectTypes.Client); // as the editors' file drop adds it
            d.Description = word + " wiring.pdf";
            d.URL = "/srv/docs/wiring.pdf";
            c.Save();
            // The hit is the document itself, with the client as its ancestor, so the word was
            // found in the description and not in the client.
            Assert.Contains(SearchResultList.GetList(word).Cast<SearchResultList.SearchResultListInfo>(), r => r.RootObjectID == d.ID && r.AncestorRootObjectID == c.ID);
        }

        [Fact]
        public void ServiceRequestListFiltersByItsWorkorderColumn()
        {
            // As the web main grid filters a column: its distinct value, type and SQL column into the criteria XML.
            Client c = WorkorderTests.NewClient();
            ClientServiceRequest r = ClientServiceRequest.NewItem(c.ID);
            r.Title = "Leak";
            r = (ClientServiceRequest)r.Save();
            // Accepting the request creates a new work order linked to it; that link fills the
            // LT_O_Workorder column that is filtered on below.
            Workorder w = r.AcceptToNewWorkorder();

            object list = ListFactory.GetList("ClientServiceRequestList", "", -1);
            const string col = "LT_O_Workorder";
            // Picks the distinct column value whose cell points at this work order; its Key and
            // Value become the filter item.
            var value = GridFilterHelper.GetUniqueColumnValues(col, list).First(kv => ((GridNameValueCellItem)kv.Value).Value == w.ID);
            // The SQL column name is read by reflection from the attribute on the list row's
            // property.
            var sa = (SqlColumnNameAttribute)typeof(ClientServiceRequestList.ClientServiceRequestListInfo).GetProperty(col).GetCustomAttributes(typeof(SqlColumnNameAttribute), true)[0];
            // Starts from empty criteria and adds one "=" filter on the column with its data type;
            // the resulting XML is passed to GetList.
            string xml = GridFilterHelper.UpdateSortFilterXML("<GRIDCRITERIA></GRIDCRITERIA>", col,
                new System.Collections.Generic.List<GridFilterHelper.AyFilterItem> { new GridFilterHelper.AyFilterItem("=", value.Key, value.Value) },
                GridFilterHelper.GetColumnDataType(col, list.GetType()), sa);

            var found = ((ICollection)ListFactory.GetList("ClientServiceRequestList", xml, -1)).Cast<ClientServiceRequestList.ClientServiceRequestListInfo>().ToList();
            // Only the one request accepted into w passes the filter.
            Assert.Equal(r.ID, Assert.Single(found).LT_O_ClientServiceRequest.Value);
        }

        [Fact]
        public void ListsWithTheirWhereOnANewLineTakeTheRegionFilterOfAUserOutsideTheDefaultRegion()
        {
            Region rg = Region.NewItem();
            rg.Name = "Region " + Guid.NewGuid();
            rg = (Region)rg.Save();
            Client c = Client.NewItem();
            c.Name = "Regional " + Guid.NewGuid();
            c.RegionID = rg.ID;
            c = (Client)c.Save();
            Workorder w = Workorder.NewItem(WorkorderTypes.Service);
            w.ClientID = c.ID;
            WorkorderItem wi = w.WorkorderItems[0];
            WorkorderItemMiscExpense x = wi.Expenses.Add(wi);
            x.Name = "Parking";
            x.UserID = User.AdministratorID;
            w = (Workorder)w.Save();

            SecurityGroup g = SecurityGroup.NewItem();
            g.Name = "All " + Guid.NewGuid();
            // Every right is set to full access, so only the user's region can limit what the
            // lists show.
            for (int i = 0; i < g.Rights.Count; i++) g.Rights[i].SecurityLevel = SecurityLevelTypes.ReadWriteDelete;
            g = (SecurityGroup)g.Save();
            string login = "r" + Guid.NewGuid().ToString("N").Substring(0, 8);
            User u = User.NewItem();
            u.FirstName = "Reggie";
            u.LastName = "Onal";
            u.Initials = "RO";
            u.Login = login;
            u.Password = "secret";
            u.MemberOfGroup = g.ID;
            // The user is placed in the new region rather than the default one.
            u.RegionID = rg.ID;
            u = (User)u.Save();
            try
            {
                AyaBizUtils.Login(login, "secret");
                // The expense list must still show the work order of the region's client under
                // this user's region filter. The other two lists only need to return a collection.
                Assert.Contains(((ICollection)ListFactory.GetList("WorkorderServiceExpenseList", "", -1)).Cast<WorkorderServiceExpenseList.WorkorderServiceExpenseListInfo>(), i => i.LT_Workorder_Label_ID == w.ID);
                Assert.IsAssignableFrom<ICollection>(ListFactory.GetList("WorkorderServiceCustomList", "", -1));
                Assert.IsAssignableFrom<ICollection>(ListFactory.GetList("WorkorderQuoteScheduledUserList", "", -1));
            }
            finally { db.Use(); }
        }

        [Fact]
        public void EraseDatabaseRemovesTheBusinessData()
        {
            Client c = WorkorderTests.NewClient();
            // A wrong confirmation key is refused with SecurityException.
            Assert.Throws<System.Security.SecurityException>(() => DBManager.EraseDatabase("wrong key"));
            DBManager.EraseDatabase("I_UNDERSTAND_ALL_DATA_WILL_BE_ERASED_AND_I_ACCEPT_RESPONSIBILITY");
            // The erased client no longer appears in its single-item list.
            Assert.Equal(0, ClientList.GetListForSingleItem(c.ID).Count);
            // Logging in as admin/admin still succeeds after the erase.
            AyaBizUtils.Login("admin", "admin");
            Assert.True(System.Threading.Thread.CurrentPrincipal.Identity.IsAuthenticated);
        }
    }
}
