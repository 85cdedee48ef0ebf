/*
 * Each test gets its own folder under the temp path, named by a new GUID. The constructor creates
 * the schema there with SQLite from PrideLia.sql and opens the same file through an OLE DB Jet
 * connection as Component.DataServer. It then fills in the Sage login and calls RefreshSettings
 * last, after the data server and login are in place. Dispose closes that connection before
 * deleting the folder, because the database file lies inside it.
 */
using System;
using System.IO;
using Mono.Data.Sqlite;
using Obtaza.Data.Core;
using SageL50Shell.Core;

namespace Obtaza.Tests.Core
{
    /// <summary>
    /// What the shell sets up for the add-on: a fresh PrideLia database made from PrideLia.sql in a
    /// temporary folder (also the add-on's folder) as Component.DataServer, and the Sage login.
    /// </summary>
    public abstract class CoreTestBase : IDisposable
    {
        /// <summary>
        /// xUnit builds a new instance for each test, so this path, and with it the folder, is
        /// different for every test.
        /// </summary>
        protected readonly string _folder = Path.Combine(Path.GetTempPath(), "core-" + Guid.NewGuid().ToString("N"));

        protected CoreTestBase()
        {
            Directory.CreateDirectory(_folder);
            Environment.SetEnvironmentVariable("OBTAZA_APP_PATH", _folder);
            string database = Path.Combine(_folder, "PrideLia.mdb");
            using (SqliteConnection sqlite = new SqliteConnection("Data Source=" + database))
            {
                sqlite.Open();
                // If Root finds nothing it is null, and Path.Combine throws here, failing the test
                // before any database exists.
                new SqliteCommand(File.ReadAllText(Path.Combine(Root, "002_ObtazaPrideLia/src/Database/PrideLia.sql")), sqlite).ExecuteNonQuery();
            }
            OleDbServerConnection server = new OleDbServerConnection();
            server.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + database;
            server.Open();
            Component.DataServer = server;
            Component.ComponentIsInitialized = true;
            Component.SageApplication.SageUserName = "MANAGER";
            Component.SageApplication.CompanyName = "Stand-in Restaurants Ltd";
            Component.SageApplication.RunningInstance = Obtaza.SageLine50.MySage.SageApplication.Line50;
            Component.SageApplication.CompanyPath = Path.Combine(_folder, "ACCDATA") + "\\";
            Obtaza.PrideLia.ComponentManager.RefreshSettings();
        }

        /// <summary>The project's root (OBTAZA_ROOT of stubs/start-services.sh, else found above the test's folder).</summary>
        protected static string Root
        {
            get
            {
                string root = Environment.GetEnvironmentVariable("OBTAZA_ROOT");
                // A set OBTAZA_ROOT skips the loop. Otherwise it climbs from the test's base
                // folder to the nearest folder holding Obtaza.sln, and it stops at the filesystem
                // root, where GetDirectoryName returns null.
                for (string dir = AppDomain.CurrentDomain.BaseDirectory; string.IsNullOrEmpty(root) && dir != null; dir = Path.GetDirectoryName(dir))
                    if (File.Exists(Path.Combine(dir, "Obtaza.sln"))) root = dir;
                return root;
            }
        }

        public void Dispose()
        {
            Component.DataServer.ActiveConnection.Dispose();
            Directory.Delete(_folder, true);
        }
    }
}
