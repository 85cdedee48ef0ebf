// Stand-in for the Sage 50 Accounts shell: what the shell does for the add-on at start and at exit.
using System;
using System.IO;
using Mono.Data.Sqlite;
using Obtaza.Data.Core;
using Obtaza.PrideLia;
using Obtaza.SageLine50;
using SageL50Shell.Core;

namespace SageL50Shell
{
    static class AddIn
    {
        /// <summary>
        /// Opens the add-on's database (made from PrideLia.sql when the file is missing), logs into
        /// the Sage company as SAGE_USER (manager) and logs the user into the add-on.
        /// </summary>
        public static void Start()
        {
            string database = Path.Combine(Component.GetBaseApplicationPath(), "PrideLia.mdb");
            bool created = !File.Exists(database);
            if (created)
                using (SqliteConnection sqlite = new SqliteConnection("Data Source=" + database))
                {
                    sqlite.Open();
                    string script = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PrideLia.sql");
                    new SqliteCommand(File.ReadAllText(script), sqlite).ExecuteNonQuery();
                }

            OleDbServerConnection server = new OleDbServerConnection();
            server.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + database;
            server.Open();
            Component.DataServer = server;

            string companyPath = Environment.GetEnvironmentVariable("SAGE_COMPANY_PATH");
            if (string.IsNullOrEmpty(companyPath))
                companyPath = Path.Combine(Component.GetBaseApplicationPath(), "Company", "ACCDATA") + "\\";
            Component.SageApplication.CompanyPath = companyPath;
            Component.SageApplication.SageUserName = Environment.GetEnvironmentVariable("SAGE_USER") ?? "manager";
            Component.SageApplication.RunningInstance = MySage.SageApplication.Line50;
            dynamic setup = MySage.SageApplication.Line50.CreateObject("SetupData");
            setup.Read(1);
            Component.SageApplication.CompanyName = Convert.ToString(setup.Fields.Item("COMPANY_NAME").Value);
            Component.ComponentIsInitialized = true;

            if (created)
            {
                // The reports read the company's ledgers through ODBC as this user.
                ComponentManager.ParameterInfo.ReportingODBCUserName = Component.SageApplication.SageUserName;
                ComponentManager.ParameterInfo.Update();
                ComponentManager.RefreshSettings();
            }
            ComponentManager.UserLogIn(Component.SageApplication.SageUserName);

            // The restaurants' daily files are fetched once a day, when the add-on starts.
            if (Obtaza.PrideLia.Retail.DTS.AutoImport.ImportIsRequired())
                Obtaza.PrideLia.Retail.DTS.AutoImport.StartDownaloadTherad();
        }

        public static void Stop()
        {
            ComponentManager.UserLogOut(Component.SageApplication.SageUserName);
        }
    }
}
