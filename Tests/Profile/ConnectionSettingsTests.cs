/*
 * Each test writes a config.txt body, builds GarroNexConnectionSettings and calls
 * GetConnectionData, then checks the parsed connection type, database type, connection string and
 * portal server, or the ApplicationException text for a missing or invalid setting. The file's
 * prior content is captured when the test instance is built and put back by Dispose.
 */
using System;
using System.IO;
using GARRATO.Profile;
using Xunit;

namespace GarroNex.Tests.Profile
{
    // GARRATO.Profile reads config.txt from the folder of GARRATO.Profile.dll; each test writes that file.
    [Collection("config.txt")]
    public class ConnectionSettingsTests : IDisposable
    {
        static readonly string ConfigFile = Path.Combine(
            Path.GetDirectoryName(typeof(GarroNexConnectionSettings).Assembly.Location), "config.txt");
        /// <summary>
        /// xUnit builds a new instance per test, so this captures the file as it stood before each
        /// test; null means there was none, so Dispose deletes it.
        /// </summary>
        readonly string saved = File.Exists(ConfigFile) ? File.ReadAllText(ConfigFile) : null;

        public void Dispose()
        {
            if (saved == null) File.Delete(ConfigFile); else File.WriteAllText(ConfigFile, saved);
        }

        static GarroNexConnectionSettings Read(string body)
        {
            // Each call replaces the whole file, so no setting from an earlier test carries over.
            File.WriteAllText(ConfigFile, "<configuration>" + body + "</configuration>");
            var s = new GarroNexConnectionSettings();
            // Exceptions raised while reading surface straight out of Read, which lets
            // MissingOrInvalidSettingIsRefused catch them.
            s.GetConnectionData();
            return s;
        }

        [Fact]
        public void DataBaseConnectionReadsTypeAndStringAndUntokenizesAllUsersProfile()
        {
            var s = Read("<ConnectionType>DataBase</ConnectionType><DataBaseType>FireBird</DataBaseType>" +
                         "<DataBaseConnectionString>Database=%AllUsersProfile%/g.fdb;ServerType=1</DataBaseConnectionString>");
            Assert.Equal(GarroNexConnectionSettings.ConnectionType.DataBase, s.CNType);
            Assert.Equal(GarroNexConnectionSettings.DataBaseType.FireBird, s.DBType);
            Assert.False(s.UsingDataPortal);
            Assert.True(s.SingleUserConnection);
            // Only the %AllUsersProfile% token is replaced, by the CommonApplicationData folder
            // path; "/g.fdb;ServerType=1" stays as written.
            Assert.Equal("Database=" + Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "/g.fdb;ServerType=1",
                         s.DataBaseConnectionStringUnTokenized);
        }

        [Fact]
        public void DataPortalConnectionReadsPortalServer()
        {
            var s = Read("<ConnectionType>DataPortal</ConnectionType><PortalServer>http://localhost/portal</PortalServer>");
            Assert.True(s.IsRemote);
            Assert.Equal("http://localhost/portal", s.DataPortalConnection);
        }

        [Theory]
        [InlineData("<DataBaseType>FireBird</DataBaseType>", "ConnectionType is not set")]
        [InlineData("<ConnectionType>DataBase</ConnectionType><DataBaseType>FireBird</DataBaseType>", "DataBaseConnectionString is not set")]
        [InlineData("<ConnectionType>DataBase</ConnectionType><DataBaseType>Oracle</DataBaseType>", "not valid")]
        [InlineData("<ConnectionType>DataPortal</ConnectionType>", "PortalServer is not set")]
        public void MissingOrInvalidSettingIsRefused(string body, string message)
        {
            // Assert.Contains matches part of the message, so each case gives only a fragment.
            var e = Assert.Throws<ApplicationException>(() => Read(body));
            Assert.Contains(message, e.Message);
        }
    }
}
