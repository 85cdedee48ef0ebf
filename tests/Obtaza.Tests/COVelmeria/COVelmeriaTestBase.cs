using System;
using System.Data;
using System.Data.Odbc;
using System.Globalization;
using System.IO;
using System.Threading;
using Mono.Data.Sqlite;
using Obtaza.Data.Core;
using Obtaza.PrideLia.COVelmeria;
using Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects;
using Component = SageL50Shell.Core.Component;

namespace Obtaza.Tests.COVelmeria
{
    /// <summary>
    /// What the shell sets up for the reports: a fresh PrideLia database from PrideLia.sql in a
    /// temporary folder as Component.DataServer, the Sage login and the reporting ODBC user.
    /// </summary>
    public abstract class COVelmeriaTestBase : IDisposable
    {
        protected readonly string _folder = Path.Combine(Path.GetTempPath(), "covelmeria-" + Guid.NewGuid().ToString("N"));

        protected COVelmeriaTestBase()
        {
            Thread.CurrentThread.CurrentCulture = new CultureInfo("en-GB");
            Directory.CreateDirectory(_folder);
            Environment.SetEnvironmentVariable("OBTAZA_APP_PATH", _folder);
            string database = Path.Combine(_folder, "PrideLia.mdb");
            using (SqliteConnection sqlite = new SqliteConnection("Data Source=" + database))
            {
                sqlite.Open();
                new SqliteCommand(File.ReadAllText(Path.Combine(Root, "002_ObtazaPrideLia/src/Database/PrideLia.sql")), sqlite).ExecuteNonQuery();
            }
            OleDbServerConnection server = new OleDbServerConnection();
            server.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + database;
            server.Open();
            Component.DataServer = server;
            Component.ComponentIsInitialized = true;
            Component.SageApplication.SageUserName = "MANAGER";
            Component.SageApplication.CompanyPath = Path.Combine(_folder, "ACCDATA") + "\\";
            Obtaza.PrideLia.ComponentManager.RefreshSettings();
            Obtaza.PrideLia.ComponentManager.ParameterInfo.ReportingODBCUserName = "manager";
            SageService.RefreshBudgetInfos();
        }

        /// <summary>The project's root (OBTAZA_ROOT of stubs/start-services.sh, else found above the test's folder).</summary>
        protected static string Root
        {
            get
            {
                string root = Environment.GetEnvironmentVariable("OBTAZA_ROOT");
                for (string dir = AppDomain.CurrentDomain.BaseDirectory; string.IsNullOrEmpty(root) && dir != null; dir = Path.GetDirectoryName(dir))
                    if (File.Exists(Path.Combine(dir, "Obtaza.sln"))) root = dir;
                return root;
            }
        }

        /// <summary>The last month that has postings, as a period of the current financial year.</summary>
        protected static SagePeriod LastPostedPeriod
        {
            get { return SageService.Periods.GetPeriodByMonth(DateTime.Today.AddMonths(-1).Month); }
        }

        /// <summary>A sum over the company's audit trail (credit notes taken off), read through the Sage ODBC driver.</summary>
        protected static decimal SumOfSplits(string nominalCode, string department, SagePeriod period)
        {
            using (OdbcConnection cn = Obtaza.PrideLia.SageLink.SageService.ODBC_OpenConnection())
            {
                OdbcCommand cmd = new OdbcCommand("select coalesce(sum(case when TYPE in ('SC', 'PC') then -NET_AMOUNT else NET_AMOUNT end), 0) from AUDIT_SPLIT where NOMINAL_CODE = ? and DATE between ? and ?" + (department == null ? "" : " and DEPT_NUMBER = " + Convert.ToInt32(department)), cn);
                cmd.Parameters.AddWithValue("n", nominalCode);
                cmd.Parameters.AddWithValue("f", period.PeriodStartDate);
                cmd.Parameters.AddWithValue("t", period.PeriodEndDate);
                return Convert.ToDecimal(cmd.ExecuteScalar());
            }
        }

        /// <summary>Loads the Sage data into the report store, as the data gathering service does.</summary>
        protected static void LoadSageData()
        {
            SageServiceSilent.Service.LoadBudgetInfos();
            Xunit.Assert.False(SageServiceSilent.Service.HasError, SageServiceSilent.Service.HasError ? SageServiceSilent.Service.Error.ToString() : null);
        }

        /// <summary>The standard profit and loss layout, saved.</summary>
        protected static NLReport SaveStandardProfitAndLoss()
        {
            NLReport report = new NLReports().AddNew(ReportTypeEnum.ProfitAndLoss);
            report.CreateStandardEvdeViaReport();
            report.Update();
            return report;
        }

        public void Dispose()
        {
            Component.DataServer.ActiveConnection.Dispose();
            try { Directory.Delete(_folder, true); } catch (IOException) { }
        }
    }
}
