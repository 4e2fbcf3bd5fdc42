using System.Threading;
using GARRATO.GarroNex.BLL;
using Xunit;

namespace GarroNex.Tests.BLL
{
    // Login and rights through AyaBizUtils, as the desktop's and web apps' login forms call them, and the
    // schema upgrade (the fixture logs in as the administrator and runs AyaBizUtils.UpdateSchema, as the desktop does).
    [Collection("Database")]
    public class LoginTests
    {
        readonly DatabaseFixture db;
        public LoginTests(DatabaseFixture db) { this.db = db; }

        [Fact]
        public void AdminLogsInAndHoldsFullRights()
        {
            AyaBizUtils.Login("admin", "admin");
            Assert.True(Thread.CurrentPrincipal.Identity.IsAuthenticated);
            Assert.Equal(User.AdministratorID, User.CurrentThreadUserID);
            Assert.Equal((int)SecurityLevelTypes.ReadWriteDelete, AyaBizUtils.Right("Object.Client"));
            Assert.True(AyaBizUtils.CanWrite(RootObjectTypes.Part));
        }

        [Fact]
        public void ShippedSchemaIsUpgradedToTheRequiredVersion()
        {
            Assert.Equal(4, DatabaseFixture.SchemaAtStart);
            Assert.Equal(136, AyaBizUtils.GlobalX.DBSchemaVersion);
            Assert.False(AyaBizUtils.SchemaOutdated);
        }

        [Fact]
        public void WrongPasswordIsRefused()
        {
            AyaBizUtils.Login("admin", "wrong");
            Assert.False(Thread.CurrentPrincipal.Identity.IsAuthenticated);
            Assert.Equal((int)SecurityLevelTypes.NoAccess, AyaBizUtils.Right("Object.Client"));
            db.Use();
        }
    }
}
