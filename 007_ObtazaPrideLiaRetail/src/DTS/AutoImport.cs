/*
 * Decides whether a shop import should run, starts the download service on its own thread, and
 * builds a sales import file manager for a shop's sales and cash files. The service instance and
 * its thread are static and shared by all callers, and StartDownaloadTherad refuses to start while
 * the previous thread is alive. Both public CreateImportManager overloads pass to the private one.
 * That overload converts the sales file and, when cash lodgement is split and no cash path is
 * given, derives the cash path from the converted sales path.
 */
using System;
using System.IO;
using System.Data.OleDb;
using System.Threading;
using System.Reflection;
using Obtaza.Data.Core;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia;
using Obtaza.PrideLia.DTS;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia.Retail;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.Retail.PersistentObjects;
using SageL50Shell.Core;

namespace Obtaza.PrideLia.Retail.DTS
{
	/// <summary>
	/// This class will contain functions regarding to import sales and cash sheet files from each shop.
	/// </summary>
	public class AutoImport
	{
        /// <summary>
        /// Replaced by CASHFILE_BASENAME when a cash path is derived, so "S1_NetSales.csv" becomes
        /// "S1_CashSheet.csv".
        /// </summary>
        public const string SALESFILE_BASENAME = "_NetSales";
        public const string CASHFILE_BASENAME = "_CashSheet";
        public const string CASHFILE_NOTIMPLEMENTED = "<Not Implemented>";
        public const string FILE_NOTREQUIRED = "<Not Required>";

        public const string FIELD_DATE = "ICADAY";
        public const string FIELD_CASHDATE = "DPTDAY";
        public const string FIELD_CASHCURR = "DPTCUR";

        public const string ERRMSG_ProcessCancelled = "Cancelled by user!";

        private static System.Threading.Thread _serviceThread;
        private static AutoImportMcNetCopyService _service;
        public static bool _forcePrcess = false;
        /// <summary>
        /// Created on first access and then reused, so every started thread runs StartDownload on
        /// the same instance.
        /// </summary>
        public static AutoImportMcNetCopyService Service
        {
            get
            {
                if (_service == null)
                {
                    _service = new AutoImportMcNetCopyService();
                }
                return _service;
            }
        }

        public static bool ForceProcess
        {
            get { return  _forcePrcess;  }
            set { _forcePrcess = value;  }
        }

        /// <summary>
        /// Returns at once. Errors, including the already-running refusal, go to
        /// HandleErrorOfLastResort and are not passed to the caller.
        /// </summary>
        public static void StartDownaloadTherad()
        {
            try
            {
                // The service marks itself running only once its thread has started, so a thread
                // still starting counts as running too.
                if (_serviceThread != null && _serviceThread.IsAlive) throw new Exception("The service is currently running!");
                Service.ValidateNotRunning();
                _serviceThread = new System.Threading.Thread(new ThreadStart(Service.StartDownload));
                _serviceThread.Start();
            }
            catch (Exception ex)
            {
                Obtaza.PrideLia.ComponentManager.HandleErrorOfLastResort("Obtaza.PrideLia.Retail.DTS.AutoImportService.StartDownaloadTherad", ex);
            }
        }

        #region NonService Date Remote Lookup Functions

        /// <summary>
        /// Returns false whenever the VPN option is off. Otherwise it returns true when there is no
        /// log, when the last run was on an earlier day, or when the last run failed.
        /// </summary>
        public static bool ImportIsRequired()
        {
            if (!ComponentManager.ParameterInfo.McDVPNEnabled)
            {
                return false;
            }

            RCAutoImportLog lastLog = RCAutoImportLogs.GetLast();
            if (lastLog == null)
            {
                return true;
            }

            // Only dates are compared: a run at 23:59 and a check at 00:01 the next day give
            // TotalDays 1, so an import is due.
            TimeSpan span = DateTime.Today - lastLog.RunDate.Date;

            if (span.TotalDays >= 1)
            {
                return true;
            }

            if (lastLog.Status == AutoImportLogStatusEnum.Failure)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// this method used for returning a new manager by specifing shop import log
        /// </summary>
        /// <param name="shopImport">shop import log holding the file locations</param>
        /// <param name="connection">database connection to import into</param>
        /// <returns>return new sales import file manager</returns>
        public static SalesImportFileManager CreateImportManager(RCAutoImportLogShop shopImport, OleDbServerConnection connection)
        {

            // A stored cash path is passed on as given, so it is neither derived nor converted.
            return CreateImportManager(
                shopImport.SalesFilePath,
                shopImport.CashFilePath,
                shopImport.Shop,
                System.DateTime.MinValue,
                System.DateTime.MinValue,
                connection);
        }

        /// <summary>
        /// this method used for returning a new manager by specifing a sales file
        /// </summary>
        /// <param name="salesFilePath">file location</param>
        /// <returns>return new sales import file manager</returns>
        public static SalesImportFileManager CreateImportManager(string salesFilePath, SysShop shop, DateTime fromDate, DateTime toDate)
        {

            // Because the cash path is empty, the cash path is always derived when
            // SplitCashLodgement is on.
            return CreateImportManager(
                salesFilePath,
                string.Empty,
                shop,
                fromDate,
                toDate,
                null);
        }

        private static SalesImportFileManager CreateImportManager(string salesFilePath, string cashFilePath, SysShop shop, DateTime fromDate, DateTime toDate, OleDbServerConnection connection)
        {

            salesFilePath = DBFFileConverterToCSV.ConvertDBFFile(salesFilePath);

            if (ComponentManager.ParameterInfo.SplitCashLodgement)
            {
                if (string.IsNullOrEmpty(cashFilePath))
                {
					// Swaps the shop's sales file name for its cash file name, then _NetSales for
					// _CashSheet. With names "S1_NetSales.dbf" and "S1_CashSheet.dbf",
					// "C:\in\S1_NetSales.csv" becomes "C:\in\S1_CashSheet.csv".
					cashFilePath = salesFilePath.Replace(
						System.IO.Path.GetFileNameWithoutExtension(shop.McDVPNSalesFileName), 
						System.IO.Path.GetFileNameWithoutExtension(shop.McDVPNCashFileName)).Replace(SALESFILE_BASENAME, CASHFILE_BASENAME);
                    // Falls back to a .dbf file of the same name when no .csv exists. Replace is
                    // case-sensitive and changes every ".csv" in the path.
                    if (!File.Exists(cashFilePath) && (File.Exists(cashFilePath.Replace(".csv", ".dbf"))))
                    {
                        cashFilePath = cashFilePath.Replace(".csv", ".dbf");
                    }
                    // If neither file exists, the derived path is passed on unconverted.
                    if (File.Exists(cashFilePath))
                    {
                        cashFilePath = DBFFileConverterToCSV.ConvertDBFFile(cashFilePath);
                    }
                }
            }

            return new SalesImportFileManager(salesFilePath, cashFilePath, shop, fromDate, toDate, connection);
        }

        #endregion
    }
}
