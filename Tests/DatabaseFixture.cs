using System;
using System.Diagnostics;
using System.IO;
using System.Security.Principal;
using System.Threading;
using GARRATO.GarroNex.BLL;
using Xunit;

namespace GarroNex.Tests
{
    // Shared fixture of the tests that need a real database: once per run it (re)creates a test
    // database on the local Firebird 3 server from GARRATO.GarroNex.BLL/db/schema.sql with
    // isql-fb (as SYSDBA, password from /etc/firebird/3.0/SYSDBA.password), writes config.txt beside
    // the tests' GARRATO.Profile.dll pointing at it, starts the business layer, logs in as the
    // seeded administrator (admin/admin) and, as the desktop does, runs the program's schema upgrade
    // when the database is older than the program requires. The database file is GARRONEX_TEST_DB or
    // /var/lib/firebird/3.0/data/garronex-test.fdb. Each test calls Use() on its own thread to act
    // as the administrator (the business layer reads the thread's principal).
    public class DatabaseFixture
    {
        static readonly object Gate = new object();
        static IPrincipal principal;

        public static readonly string DbPath =
            Environment.GetEnvironmentVariable("GARRONEX_TEST_DB") ?? "/var/lib/firebird/3.0/data/garronex-test.fdb";

        public DatabaseFixture()
        {
            lock (Gate)
            {
                if (principal == null) Setup();
            }
            Use();
        }

        /// <summary>The schema version of the database as created from schema.sql, before the program's upgrade.</summary>
        public static int SchemaAtStart { get; private set; }

        public void Use()
        {
            Thread.CurrentPrincipal = principal;
        }

        /// <summary>The repository's root (the folder holding Directory.Build.props).</summary>
        public static string RepoRoot
        {
            get
            {
                string d = Path.GetDirectoryName(typeof(DatabaseFixture).Assembly.Location);
                while (d != null && !File.Exists(Path.Combine(d, "Directory.Build.props")))
                    d = Path.GetDirectoryName(d);
                if (d == null) throw new InvalidOperationException("Repository root not found above the test assembly");
                return d;
            }
        }

        static void Setup()
        {
            string pw = null;
            foreach (string l in File.ReadAllLines("/etc/firebird/3.0/SYSDBA.password"))
                if (l.StartsWith("ISC_PASSWORD="))
                    pw = l.Substring("ISC_PASSWORD=".Length).Trim('"', '\'');
            if (string.IsNullOrEmpty(pw)) throw new InvalidOperationException("No SYSDBA password");

            string db = "127.0.0.1:" + DbPath;
            Isql(pw, "DROP DATABASE;", db, false);
            Isql(pw, "CREATE DATABASE '" + db + "' PAGE_SIZE 16384 DEFAULT CHARACTER SET UTF8;", null, true);
            Isql(pw, null, "-bail -i \"" + Path.Combine(RepoRoot, "GARRATO.GarroNex.BLL", "db", "schema.sql") + "\" " + db, true);

            string cs = "DataSource=127.0.0.1;Port=3050;Database=" + DbPath + ";User=SYSDBA;Password=" + pw +
                        ";Dialect=3;Charset=UTF8;ServerType=0;Pooling=true";
            File.WriteAllText(Path.Combine(Path.GetDirectoryName(typeof(GARRATO.Profile.GarroNexConnectionSettings).Assembly.Location), "config.txt"),
                "<?xml version=\"1.0\" encoding=\"utf-8\"?>\n<configuration>\n\t<ConnectionType>DataBase</ConnectionType>\n" +
                "\t<DataBaseType>FireBird</DataBaseType>\n\t<DataBaseConnectionString>" +
                System.Security.SecurityElement.Escape(cs) + "</DataBaseConnectionString>\n</configuration>\n");

            AyaBizUtils.Initialize();
            AyaBizUtils.Login("admin", "admin");
            SchemaAtStart = AyaBizUtils.GlobalX.DBSchemaVersion;
            if (AyaBizUtils.SchemaOutdated)
            {
                AyaBizUtils.UpdateSchema();
                AyaBizUtils.Initialize();
                AyaBizUtils.Login("admin", "admin");
            }
            if (!Thread.CurrentPrincipal.Identity.IsAuthenticated)
                throw new InvalidOperationException("Login as admin failed on the test database");
            principal = Thread.CurrentPrincipal;
        }

        // Runs isql-fb with the given input (or arguments) against a database (or none, for CREATE).
        static void Isql(string pw, string input, string args, bool mustSucceed)
        {
            ProcessStartInfo si = new ProcessStartInfo("isql-fb", "-q -user SYSDBA -password " + pw + (args == null ? "" : " " + args));
            si.UseShellExecute = false;
            si.RedirectStandardInput = true;
            si.RedirectStandardOutput = true;
            si.RedirectStandardError = true;
            using (Process p = Process.Start(si))
            {
                if (input != null) p.StandardInput.WriteLine(input);
                p.StandardInput.Close();
                string err = p.StandardError.ReadToEnd();
                p.StandardOutput.ReadToEnd();
                p.WaitForExit();
                if (mustSucceed && (p.ExitCode != 0 || err.Trim() != ""))
                    throw new InvalidOperationException("isql-fb " + args + " failed: " + err);
            }
        }
    }

    [CollectionDefinition("Database")]
    public class DatabaseCollection : ICollectionFixture<DatabaseFixture>
    {
    }
}
