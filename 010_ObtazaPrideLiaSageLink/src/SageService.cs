using System;
using System.Collections.Generic;
using System.Linq;
using SageDataObject280;
using Obtaza.SageLink.ObjectStore.NominalLedger;
using Obtaza.SageLine50;
using Obtaza.PrideLia.PersistentObjects;
using System.Data.Odbc;
using SageL50Shell.Core;
using Microsoft.Win32;
using Obtaza.Diagnostics;

namespace Obtaza.PrideLia.SageLink
{
    /// <remarks>Provides services for reading data from Sage.</remarks>
    public class SageService
    {
        /// <summary>Gets whether the user has full access to all functionality in Sage.</summary>
        private static bool? _isFullAccessLogin;
        /// <summary>
        /// Computed only on the first read and then cached in the nullable field. A false result
        /// produced by a failed lookup is cached as well, so later reads never check again.
        /// </summary>
        public static bool IsFullAccessLogin
        {
            get
            {
                // A null value means the access check has not run yet.
                if (_isFullAccessLogin == null)
                    _isFullAccessLogin = IsFullAccessLoginInternal();

                return (bool)_isFullAccessLogin;
            }
        }

        private static bool IsFullAccessLoginInternal()
        {
            SageDataObject280.AccessData accessData = null;
            try
            {
                // A user named manager, compared after trimming and in any letter case, gets full
                // access without the access table being opened.
                if (MySage.SageApplication.SageUserName.Trim().ToLower() == "manager")
                    return true;

                accessData = MySage.SageApplication.Line50.CreateObject("AccessData");
                accessData.Open(OpenMode.sdoRead);
                // Scans every access row until one whose trimmed, lower-cased NAME matches the
                // current Sage user name.
                while (accessData.MoveNext())
                {
                    if (accessData.Fields.Item("NAME").Value.ToString().Trim().ToLower() == MySage.SageApplication.SageUserName.Trim().ToLower())
                    {
                        // Each of the ten area fields must equal "4" after trimming. The first
                        // field that differs returns false: if BANK is "4" but COMPANY is "3", the
                        // remaining fields are never read.
                        if (accessData.Fields.Item("BANK").Value.ToString().Trim() != "4")
                            return false;

                        if (accessData.Fields.Item("COMPANY").Value.ToString().Trim() != "4")
                            return false;

                        if (accessData.Fields.Item("CUSTOMERS").Value.ToString().Trim() != "4")
                            return false;

                        if (accessData.Fields.Item("SUPPLIERS").Value.ToString().Trim() != "4")
                            return false;

                        if (accessData.Fields.Item("PRODUCTS").Value.ToString().Trim() != "4")
                            return false;

                        if (accessData.Fields.Item("FINANCIALS").Value.ToString().Trim() != "4")
                            return false;

                        if (accessData.Fields.Item("NOMINAL").Value.ToString().Trim() != "4")
                            return false;

                        if (accessData.Fields.Item("INVOICING").Value.ToString().Trim() != "4")
                            return false;

                        if (accessData.Fields.Item("SOP").Value.ToString().Trim() != "4")
                            return false;

                        if (accessData.Fields.Item("POP").Value.ToString().Trim() != "4")
                            return false;

                        return true;
                    }
                }

                // The loop ends without a match only when no access row names the current user.
                return false;
            }
            catch (Exception)
            {
                // Any error while reading Sage counts as not having full access instead of
                // propagating, and the property then caches that false.
                return false;
            }
            finally
            {
                // The finally block runs on every return, including the early returns inside the
                // loop. The null check covers the manager shortcut and any failure before the
                // object is created.
                if (accessData != null)
                    accessData.Close();
            }
        }

        /// <summary>
        /// Gets the description linked to the Sage nominal code.
        /// </summary>
        public static string GetNominalDescription(string sageNominalCode)
        {
            // The record comes from MySage.GetNominalCode, and its NAME field is returned as text.
            SageDataObject280.NominalRecord record = MySage.GetNominalCode(sageNominalCode);
            return record.Fields.Item("NAME").Value.ToString();
        }

        /// <summary>
        /// Gets the name linked to the Sage bank account.
        /// </summary>
        public static string GetBankName(string bankAccountNumber)
        {
            SageDataObject280.BankRecord record = MySage.GetBank(bankAccountNumber);
            return record.Fields.Item("NAME").Value.ToString();
        }

        /// <summary>
        /// Returns the value of the Actual Expected value for the nominal code.
        /// </summary>
        public static decimal GetActualValue(string nominalCode, int monthFrom, int monthTo)
        {
            // A new record object is used per call, so this search does not move the cursor of
            // another record. ACCOUNT_REF is set as the search key before Find.
            SageDataObject280.NominalRecord oNominalRecord = MySage.SageApplication.Line50.CreateObject("NominalRecord");

            oNominalRecord.Fields.Item("ACCOUNT_REF").Value = nominalCode;

            // An unknown nominal code yields 0 instead of an error.
            if (oNominalRecord.Find(false) == false)
                return 0;

            decimal actual = 0;
            // The month range is inclusive. For example, monthFrom 3 and monthTo 5 add
            // BALANCE_MTH3, BALANCE_MTH4 and BALANCE_MTH5. If monthFrom is greater than monthTo,
            // the loop does not run and the result is 0.
            for (int intCounter = monthFrom; intCounter <= monthTo; intCounter++)
            {
                actual += Convert.ToDecimal(oNominalRecord.Fields.Item(String.Format("BALANCE_MTH{0}", intCounter.ToString())).Value);
            }

            return actual;
        }

        /// Do not call FIRST before doing a Find or at all as this will reposition the record cursor
        /// Returns the value of the Budget Expected value for the nominal code.
        public static decimal GetBudgetValue(string nominalCode, int monthFrom, int monthTo, int currentFinancialYear)
        {
            SageDataObject280.NominalRecord oNominalRecord = MySage.SageApplication.Line50.CreateObject("NominalRecord");

            oNominalRecord.Fields.Item("ACCOUNT_REF").Value = nominalCode;

            if (oNominalRecord.Find(false) == false)
                return 0;

            decimal budgeted = 0;
            for (int intCounter = monthFrom; intCounter <= monthTo; intCounter++)
            {
                // GetBudget takes the month and year as 16-bit integers. Convert.ToInt16 throws
                // OverflowException for values outside -32768 to 32767.
                budgeted += Convert.ToDecimal(oNominalRecord.GetBudget(Convert.ToInt16(intCounter), Convert.ToInt16(currentFinancialYear)));
            }

            return budgeted;
        }

        /// <summary>Gets the current financial year.</summary>
        public static int GetCurrentFinancialYear()           
        {
            SageDataObject280.SetupData oSetup = MySage.SageApplication.Line50.CreateObject("SetupData");
            // Reads setup record 1 and returns its FINYEAR_YEAR field as an integer.
            oSetup.Read(1);
            return Convert.ToInt32(oSetup.Fields.Item("FINYEAR_YEAR").Value);
        }

        /// <summary>
        /// Loads a list of BudgetInfo objects given a current timeframe referring to the 
        /// selected month range and financial year extracted from the company file.
        /// Note: Only the budget information for the specified department is extracted 
        /// and is then grouped by nominal code in order to allow for quicker reporting.
        /// </summary>       
        public static BudgetInfos LoadBudgetInfos(int monthFrom, int monthTo, int currentFinancialYear, string sageDepot)
        {
            FinBudgets budgets = MySage.SageApplication.Line50.CreateFinancialBudgets();
            BudgetInfos buds = new BudgetInfos();

            foreach (SageDataObject280.FinBudget b in budgets)
            {
                // Keeps only budgets whose year and department match and whose period falls within
                // the inclusive month range. sageDepot is parsed on every iteration, so
                // non-numeric text throws FormatException.
                if ((b.Year == currentFinancialYear) && (b.DepartmentID == Convert.ToInt32(sageDepot)) && (b.Period >= monthFrom) && (b.Period <= monthTo))
                {
                    // Each matching budget is copied as its nominal reference, period, actual and
                    // budget values, in the order they are enumerated.
                    buds.Add(new BudgetInfo(b.NominalRefn, b.Period, b.Actual, b.Budget));
                }
            }

            return buds;
        }

        /// <summary>Some companies uses having a department and nominal budget entry ..
        /// this tests if this budget type is selected or something else.</summary>
        public static bool IsDepartmentAndNominalBudgetSet()
        {
            try
            {
                var setup = MySage.SageApplication.Line50.CreateObject("SetupData");
                setup.Read(1);                

                // The stored budgeting type is compared as text with the integer value of the
                // department-and-nominal enum member, also converted to text.
                if (setup.Fields.Item("BUDGETING_TYPE").Value.ToString() == Convert.ToInt32(SageDataObject280.BudgetingType.sdoDepartmentAndNominal).ToString())
                    return true;

                return false;
            }
            catch (Exception ex)
            {
                // Errors are logged and reported as false, so callers treat a failed read as the
                // other budgeting type.
                ComponentManager.HandleErrorOfLastResort("Obtaza.PrideLia.COVelmeria.SageService.IsDepartmentAndNominalBudgetSet", ex);
                return false;
            }
        }

        public static SageNominalCodes LoadNominalCodes()
        {
            // Each code in the list is fetched again to read its ACCOUNT_TYPE. Codes of type "2"
            // are left out, and a code whose lookup throws is skipped silently.
            var codes = MySage.GetNominalCodes();
            SageNominalCodes myCodes = new SageNominalCodes();

            foreach (var code in codes)
            {
                try
                {
                    if ((bool)(MySage.GetNominalCode(code.Reference).Fields.Item("ACCOUNT_TYPE").Value.ToString() != "2"))
                        myCodes.Add(code);
                }
                catch (Exception)
                { 
                }
            }

            return myCodes;
        }

        public static SageBankAccounts LoadBankAccounts()
        {
            SageBankAccounts myAccounts = new SageBankAccounts();
            var bank = MySage.SageApplication.Line50.CreateObject("BankRecord");

            // Find without a key set positions the cursor. The do-while then reads the current
            // record before MoveNext, so the first record is added before the cursor advances.
            bank.Find(false);
            do
            {
                string accountReference = bank.Fields.Item("ACCOUNT_REF").Value.ToString();
                string accountName = bank.Fields.Item("ACCOUNT_NAME").Value.ToString();
                myAccounts.Add(new SageBankAccount(accountReference, accountName));
            } while (bank.MoveNext());

            return myAccounts;
        }

        public static TraderAccounts LoadCustomers()
        {
            TraderAccounts traderAccounts = new TraderAccounts();
            SalesRecord accounts = MySage.SageApplication.Line50.CreateObject("SalesRecord");
            // MoveFirst positions the cursor, and the Count check keeps an empty sales ledger from
            // being read. The loop reads the current row, then advances until MoveNext returns
            // false.
            accounts.MoveFirst();
            if (accounts.Count > 0)
            {
                do
                {
                    var accountReference = accounts.Fields.Item("ACCOUNT_REF").Value.ToString();
                    var name = accounts.Fields.Item("NAME").Value.ToString();
                    traderAccounts.Add(new TraderAccount(accountReference, name));
                } while (accounts.MoveNext());
            }

            return traderAccounts;
        }

        public static TraderAccounts LoadSuppliers()
        {
            TraderAccounts traderAccounts = new TraderAccounts();
            PurchaseRecord suppliers = MySage.SageApplication.Line50.CreateObject("PurchaseRecord");
            // Follows the same pattern as LoadCustomers, but reads the purchase ledger.
            suppliers.MoveFirst();
            if (suppliers.Count > 0)
            {
                do
                {
                    var accountReference = suppliers.Fields.Item("ACCOUNT_REF").Value.ToString();
                    var name = suppliers.Fields.Item("NAME").Value.ToString();
                    traderAccounts.Add(new TraderAccount(accountReference, name));
                } while (suppliers.MoveNext());
            }

            return traderAccounts;
        }

        public static List<DepartmentCodeRecord> LoadDepartments()
        {
            List<DepartmentCodeRecord> records = MySage.GetDepartmentCodes();
            List<DepartmentCodeRecord> validRecords = new List<DepartmentCodeRecord>();
            foreach (DepartmentCodeRecord record in records)
            {
                // Departments whose name is null or empty are dropped, and the remaining records
                // keep their original order.
                if (!String.IsNullOrEmpty(record.Name))
                {
                    validRecords.Add(record);
                }
            }
            return validRecords;
        }

        /// <summary>
        /// Loaded from MySage on the first GetTaxCodeName call and kept for the process lifetime,
        /// so tax codes changed in Sage afterwards are not seen.
        /// </summary>
        private static List<TaxCodeRecord> _taxCodes;
        public static string GetTaxCodeName(int code)
        {
            if (_taxCodes == null)
                _taxCodes = MySage.GetTaxCodes();

            foreach (var x in _taxCodes)
            {
                // Builds the code text as T followed by the number; for example, 1 gives "T1". The
                // comparison is exact and case-sensitive, the first match returns its description,
                // and no match returns an empty string.
                string c = String.Format("T{0}", code);
                if (c == x.Code)
                    return x.Description;
            }

            return String.Empty;
        }

        public static void TestODBCConnection(string userName, string password)
        {
            // Opens and immediately closes a connection, so a bad configuration surfaces as the
            // exception thrown by ODBC_OpenConnection.
            OdbcConnection conn = ODBC_OpenConnection(userName, password);
            conn.Close();
        }

        public static OdbcConnection ODBC_OpenConnection()
        {
            // Credentials come from the component's parameter info. The cast throws
            // InvalidCastException if that object is not a PersistentSysParameter.
            return ODBC_OpenConnection(((PersistentSysParameter)Obtaza.PrideLia.ComponentManager.ParameterInfo).ReportingODBCUserName,
                                       ((PersistentSysParameter)Obtaza.PrideLia.ComponentManager.ParameterInfo).ReportingODBCUserPassword);
        }

        public static OdbcConnection ODBC_OpenConnection(string userName, string password)
        {
            OdbcConnection conn = new OdbcConnection();
            try
            {
                // The driver name embeds the Sage shell version after "v", and DIR points at the
                // open company's data path. The user name and password are placed in the string
                // unchanged.
                string connStr = string.Format("DRIVER=Sage Line 50 v{0};DIR={1};UID={2};PWD={3};",
                                               ODBC_GetSageLine50SDOVersion(),
                                               Component.SageApplication.CompanyPath,
                                               userName,
                                               password);
                conn.ConnectionString = connStr;
                conn.Open();
                // The caller owns the returned open connection and must close it.
                return conn;
            }
            catch (Exception ex)
            {
                // Every failure is logged first and then rethrown to the caller.
                Obtaza.PrideLia.ComponentManager.HandleErrorOfLastResort("Obtaza.PrideLia.COVelmeria.SageService.ODBC_OpenConnection", ex);
                // SQLSTATE 28000 is the standard ODBC code for invalid authorization. That case is
                // replaced by a message telling the user to correct the ODBC credentials in the
                // settings.
                if (ex.Message.StartsWith("ERROR [28000]"))
                {
                    throw new Exception(string.Format("The ODBC User Name or Password is incorrect!{0}{0}" +
                                         "Open the Restaurant Settings and make sure the " +
                                         "user name and password are correctly set.{0}{0}.", Environment.NewLine));
                }
                throw ex;
            }
        }

        private static string ODBC_GetSageLine50SDOVersion()
        {
            // The version text used in the driver name comes from Component.GetSageShellVersion.
            return Component.GetSageShellVersion();
        }
    }
}
