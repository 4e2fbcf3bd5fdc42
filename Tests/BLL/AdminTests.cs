/*
 * Exercises the administration records against the shared database fixture. Each test creates
 * records with GUID-based names through the BLL's NewItem and Save pair, fetches them again by ID
 * to confirm the stored values, and then deletes the ones it made. Save returns a new instance, so
 * every test reassigns its variable before reading the ID. The login test switches the thread's
 * identity and must restore it with db.Use() before its cleanup runs.
 */
using System;
using System.Linq;
using System.Threading;
using GARRATO.GarroNex.BLL;
using Xunit;

namespace GarroNex.Tests.BLL
{
    // Security groups and users (a new user logs in with the group's rights), regions, rates, contracts, projects.
    [Collection("Database")]
    public class AdminTests
    {
        /// <summary>
        /// Kept so a test that logs in as another user can call Use again afterwards.
        /// </summary>
        readonly DatabaseFixture db;
        public AdminTests(DatabaseFixture db) { this.db = db; db.Use(); }

        [Fact]
        public void SecurityGroupAndUserGiveTheirRightsAtLogin()
        {
            SecurityGroup g = SecurityGroup.NewItem();
            g.Name = "Readers " + Guid.NewGuid();
            // Only the client right is lowered to ReadOnly, and the login below checks that this
            // same right comes back.
            g.Rights["Object.Client"].SecurityLevel = SecurityLevelTypes.ReadOnly;
            g = (SecurityGroup)g.Save();

            // The prefix plus the first 8 hex digits of a GUID gives a 9-character login that is
            // unlikely to clash with logins from earlier runs on the same database.
            string login = "u" + Guid.NewGuid().ToString("N").Substring(0, 8);
            User u = User.NewItem();
            u.FirstName = "Rita";
            u.LastName = "Reader";
            u.Initials = "RR";
            u.Login = login;
            u.Password = "secret";
            u.MemberOfGroup = g.ID;
            // Checked before saving so that a broken rule shows its text in the failure message
            // rather than a bare save exception.
            Assert.True(u.IsValid, u.BrokenRulesText);
            u = (User)u.Save();
            Assert.Equal(g.ID, User.GetItem(u.ID).MemberOfGroup);
            Assert.Equal(SecurityLevelTypes.ReadOnly, SecurityGroup.GetItem(g.ID).Rights["Object.Client"].SecurityLevel);

            try
            {
                AyaBizUtils.Login(login, "secret");
                Assert.Equal(u.ID, User.CurrentThreadUserID);
                // Right returns the level as an int, so the enum is cast before the comparison.
                Assert.Equal((int)SecurityLevelTypes.ReadOnly, AyaBizUtils.Right("Object.Client"));
                // A read-only right is enough to refuse creation: NewItem itself throws
                // SecurityException, before any Save.
                Assert.Throws<System.Security.SecurityException>(() => Client.NewItem());
            }
            finally { db.Use(); }

            // These deletes run after the finally's db.Use(), not under the reader's login. The
            // user is removed before the group it belongs to.
            User.DeleteItem(u.ID);
            SecurityGroup.DeleteItem(g.ID);
            Assert.ThrowsAny<Exception>(() => User.GetItem(u.ID));
        }

        [Fact]
        public void RegionRateContractProjectSaveFetchDelete()
        {
            Region r = Region.NewItem();
            r.Name = "Region " + Guid.NewGuid();
            r = (Region)r.Save();
            Assert.Equal(r.Name, Region.GetItem(r.ID).Name);

            // Rates is edited as a whole collection: Add appends a row and the collection's Save
            // stores it, so the check reads a freshly fetched collection rather than the rate
            // object.
            Rates rates = Rates.GetItems(true);
            Rate rate = rates.Add();
            rate.Name = "Rate " + Guid.NewGuid();
            rate.Charge = 75m;
            rates.Save();
            Assert.Contains(Rates.GetItems(true).Cast<Rate>(), x => x.Name == rate.Name && x.Charge == 75m);

            Contract ct = Contract.NewItem();
            ct.Name = "Contract " + Guid.NewGuid();
            ct.RegionID = r.ID;
            ct = (Contract)ct.Save();
            // The contract's link to the region saved above must come back unchanged on fetch.
            Assert.Equal(r.ID, Contract.GetItem(ct.ID).RegionID);

            Project p = Project.NewItem();
            p.Name = "Project " + Guid.NewGuid();
            p = (Project)p.Save();
            Assert.Equal(p.Name, Project.GetItem(p.ID).Name);

            // Deletion runs in reverse of creation: the project, then the contract that points at
            // the region, then the region itself.
            Project.DeleteItem(p.ID);
            Contract.DeleteItem(ct.ID);
            Region.DeleteItem(r.ID);
            Assert.ThrowsAny<Exception>(() => Project.GetItem(p.ID));
            Assert.ThrowsAny<Exception>(() => Region.GetItem(r.ID));
        }

        [Fact]
        public void RegionWithWorkorderStatusNotificationIsDeleted()
        {
            // As the region editor adds a row to its status notification grid.
            Region r = Region.NewItem();
            r.Name = "Region " + Guid.NewGuid();
            // Add(r) returns the new row, so its status ID is set in the same statement; a random
            // GUID is enough because only the row count is checked.
            r.WoStatusNotifyItems.Add(r).NotifyWOStatusID = Guid.NewGuid();
            r = (Region)r.Save();
            Assert.Equal(1, Region.GetItem(r.ID).WoStatusNotifyItems.Count);
            // The delete has to go through while a child notify row is still attached.
            Region.DeleteItem(r.ID);
            Assert.ThrowsAny<Exception>(() => Region.GetItem(r.ID));
        }

        [Fact]
        public void ProjectWithoutNameIsRefused()
        {
            Project p = Project.NewItem();
            // The broken rule is reported as a comma-joined pair of keys, the error key and then
            // the field's label key, and it is present as soon as NewItem returns.
            Assert.Contains("Error.Object.RequiredFieldEmpty,Project.Label.Name", p.BrokenRulesText);
            Assert.ThrowsAny<Exception>(() => p.Save());
        }

        [Fact]
        public void AnotherUsersFormSettingIsSavedUnderThatUser()
        {
            Guid other = Guid.NewGuid();
            string form = "Form" + Guid.NewGuid().ToString("N");
            UIUserFormSettings settings = UIUserFormSettings.NewItems();
            UIUserFormSetting s = settings.Add(form);
            // The setting is stored under a random user ID that no login uses, not under the
            // current user.
            s.UserID = other;
            s.Layout = "first";
            settings.Save();

            // The setting is fetched again by that user ID and changed, so the second Save has to
            // update the stored row; the final fetch reads "second".
            settings = UIUserFormSettings.GetItems(other);
            settings[form].Layout = "second";
            settings.Save();
            Assert.Equal("second", UIUserFormSettings.GetItems(other)[form].Layout);
        }
    }
}
