/*
 * Static service that loads and caches accounting data read from Sage for the P&L reports. It
 * covers budget info collections, periods, departments, financial year setup and nominal names.
 * Most caches are filled lazily on first access and cleared together by RefreshBudgetInfos, so the
 * next read reloads them. Tabular data comes from ODBC queries that each open a connection, fill a
 * DataTable and close the connection in a finally block. Department and setup data come from Sage
 * COM objects instead. While a load is running, a progress form reports rate and time left, and a
 * cancel click surfaces as an exception from UpdateProgressFormStatus.
 */
using System;
using System.Data;
using System.Data.Odbc;
using System.Text;
using System.Windows.Forms;
using Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects;
using static Obtaza.SageLine50.MySage;
using Obtaza.Windows.Forms;

namespace Obtaza.PrideLia.COVelmeria
{
    public class SageService
    {
        /// <summary>
        /// Departmental budget infos (budget type 1), loaded once by LoadBudgetInfos when the
        /// criteria is departmental.
        /// </summary>
        private static NLBudgetInfos _budgetInfoByDep;
        /// <summary>
        /// Nominal budget infos (budget type 0), loaded once by LoadBudgetInfos for
        /// non-departmental criteria.
        /// </summary>
        private static NLBudgetInfos _budgetInfo;
        /// <summary>
        /// Rebuilt on every non-departmental call to LoadBudgetInfos_OverCutOff rather than kept
        /// between calls.
        /// </summary>
        private static NLBudgetInfos _budgetInfo_OverCutOff;
        private static SagePeriods _periods = null;
        private static SageDepartments _sageDepartments;
        /// <summary>
        /// Zero means not loaded yet. GetSetupData fills both this field and the month start in one
        /// read.
        /// </summary>
        private static int _financialYear;
        private static int _financialYearMonthStart;
        /// <summary>
        /// When true, the progress form is still created and updated but never shown.
        /// </summary>
        private static bool _suppressProgressScreen;
        /// <summary>
        /// Set by the cancel handler and checked after each progress update; InitializeProgressForm
        /// resets it.
        /// </summary>
        private static bool _loadBudgetInfosByDepCancelled = false;
        private static DateTime _startedTime;
        private static ProgressForm _progressForm;

        public static SagePeriods Periods
        {
            get
            {
                // A fresh instance is created after RefreshBudgetInfos sets the field back to
                // null.
                if (_periods == null)
                {
                    _periods = new SagePeriods();
                }
                return _periods;
            }
        }

        public static SageDepartments SageDepartments
        {
            get
            {
                if (_sageDepartments == null)
                {
                    LoadSageDepartments();
                }
                return _sageDepartments;
            }
        }

        public static int FinancialYear
        {
            get
            {
                // Zero is the "not loaded" marker, so a setup year of 0 would trigger a setup read
                // on every access.
                if (_financialYear == 0)
                {
                    GetSetupData();
                }
                return _financialYear;
            }
        }

        public static int FinancialYearMonthStart
        {
            get
            {
                if (_financialYearMonthStart == 0)
                {
                    GetSetupData();
                }
                return _financialYearMonthStart;
            }
        }

        public static DateTime FinancialYearStartDate
        {
            get
            {
                // Builds the first day of the start month directly, e.g. month 4 of 2023 gives
                // 1 April 2023, whatever the current culture.
                return new DateTime(FinancialYear, FinancialYearMonthStart, 1);
            }
        }

        public static DateTime FinancialYearEndDate
        {
            get
            {
                // One year on, minus one day. For example, a start of 1 April 2023 becomes 1 April
                // 2024 and then 31 March 2024.
                DateTime financialYearEndDate;
                financialYearEndDate = FinancialYearStartDate;
                financialYearEndDate = financialYearEndDate.AddYears(1);
                financialYearEndDate = financialYearEndDate.AddDays(-1);
                return financialYearEndDate;
            }
        }

        public static bool SuppressProgressScreen
        {
            get
            {
                return _suppressProgressScreen;
            }
            set
            {
                _suppressProgressScreen = value;
            }
        }

        internal static void ClearBudgetInfos()
        {
            // Runs before anything else, so this method does its work only once that check
            // returns.
            SageServiceSilent.ValidateNotRunning();
            NLBudgetInfos chartInfos = new NLBudgetInfos();
            NLBudgetInfos deptInfos = new NLBudgetInfos();
            // Loads both stored sets with null criteria, only to decide what to tell the user and
            // which sync dates to show.
            chartInfos.LoadByBudgetType(0, null);
            deptInfos.LoadByBudgetType(1, null);
            // With nothing stored there is nothing to clear, so the user is only told that data
            // will load on the next report.
            if (chartInfos.Count == 0 && deptInfos.Count == 0)
            {
                MyMessageBox.Show("There are no data stored, next time a report is run the relevant information will be loaded from sage!");
                return;
            }

            string ChartSyncDate = "Never";
            if (chartInfos.Count > 0)
            {
                // The first record's SyncDate is shown as the sync date for the whole set.
                ChartSyncDate = chartInfos.First.SyncDate.ToString();
            }

            string DeptSyncDate = "Never";
            if (deptInfos.Count > 0)
            {
                DeptSyncDate = deptInfos.First.SyncDate.ToString();
            }

            string store = string.Format("Data where last synchronized on:{0}{0}Nominal Reports: {1}{0}Departmental Reports: {2}{0}{0}Reloading data from Sage can take up to half an hour.{0}{0}Are you sure you want to reload data from Sage?", Environment.NewLine, ChartSyncDate, DeptSyncDate);
            if (!MyMessageBox.IsConfirmed(store))
            {
                return;
            }
            // The in-memory caches are reset before the stored tables are cleared, so no cached
            // collection outlives the data it came from.
            RefreshBudgetInfos();
            new NLBudgetInfos().ClearTable(0);
            new NLBudgetInfos().ClearTable(1);
            // If the user declines to start the service, the data is reloaded lazily by the next
            // report run instead.
            if (MyMessageBox.IsConfirmed("Do you wish to start the Sage Data Gathering Service for P&L Report?"))
            {
                Component.OnRequestServiceStart();
                return;
            }
            MyMessageBox.Show("Next time a report is run the relevant information will be reloaded from sage");
        }

        /// <summary>
        /// Only drops references; nothing is loaded until a property or Load method is next used.
        /// _nominalCodes is not reset here.
        /// </summary>
        public static void RefreshBudgetInfos()
        {
            _budgetInfo = null;
            _budgetInfo_OverCutOff = null;
            _budgetInfoByDep = null;
            _periods = null;
            _sageDepartments = null;
            _financialYear = 0;
            _financialYearMonthStart = 0;
        }

        /// <summary>
        /// The criteria only matters on the first load for each type. Later calls return the cached
        /// collection even if the criteria differ.
        /// </summary>
        public static NLBudgetInfos LoadBudgetInfos(ReportCriteria criteria)
        {
            if (!criteria.IsDepartmental)
            {
                if (_budgetInfo == null)
                {
                    _budgetInfo = new NLBudgetInfos();
                    _budgetInfo.LoadByBudgetType(0, criteria);
                }
                else
                {
                    return _budgetInfo;
                }
            }
            else
            {
                if (_budgetInfoByDep == null)
                {
                    _budgetInfoByDep = new NLBudgetInfos();
                    _budgetInfoByDep.LoadByBudgetType(1, criteria);
                }
                return _budgetInfoByDep;
            }
            return _budgetInfo;
        }

        /// <summary>
        /// For departmental criteria nothing is loaded: the caller gets the previous collection or
        /// the empty one created below.
        /// </summary>
        public static NLBudgetInfos LoadBudgetInfos_OverCutOff(ReportCriteria criteria)
        {
            if (_budgetInfo_OverCutOff == null)
            {
                _budgetInfo_OverCutOff = new NLBudgetInfos();
            }

            if (!criteria.IsDepartmental)
            {
                _budgetInfo_OverCutOff = new NLBudgetInfos();
                _budgetInfo_OverCutOff.LoadByBudgetType_OverCutOff(0, criteria);
            }

            return _budgetInfo_OverCutOff;
        }

        internal static DataTable GetFinacialBudgetInfo()
        {
            OdbcConnection cn = Obtaza.PrideLia.SageLink.SageService.ODBC_OpenConnection();
            try
            {
                string sql = @"Select * from FINANCIAL_BUDGET where YEAR >= {0} and PERIOD > 0";
                // The year filter is one year before the financial year start. For example, a
                // start in 2023 gives YEAR >= 2022, and rows with PERIOD 0 are excluded.
                OdbcCommand cmd = new OdbcCommand(string.Format(sql, FinancialYearStartDate.AddYears(-1).Year), cn);
                cmd.CommandType = CommandType.Text;
                OdbcDataAdapter da = new OdbcDataAdapter(cmd);
                DataTable dtResult = new DataTable();
                da.Fill(dtResult);
                return dtResult;
            }
            catch (Exception)
            {
                // Rethrows unchanged; the finally block still closes the connection whether the
                // fill succeeds or fails.
                throw;
            }
            finally
            {
                cn.Close();
            }
        }

        internal static DataTable GetSplitTransationInfo()
        {
            // An empty code means no NOMINAL_CODE filter is added, so all codes are returned.
            return GetSplitTransationInfo(string.Empty);
        }

        internal static DataTable GetSplitTransationInfo(string nominalCode)
        {
            OdbcConnection cn = Obtaza.PrideLia.SageLink.SageService.ODBC_OpenConnection();
            try
            {
                StringBuilder sql1 = new StringBuilder();
                sql1.AppendLine("Select  TRAN_NUMBER, TYPE, DATE, NOMINAL_CODE, NET_AMOUNT, DEPT_NUMBER, DEPT_NAME, DETAILS");
                sql1.AppendLine("from    AUDIT_SPLIT");
                sql1.AppendLine("where     DELETED_FLAG = 0");
                sql1.AppendLine("and     DETAILS <> 'Ledger Year End'");
                if (!string.IsNullOrEmpty(nominalCode))
                {
                    // Single quotes are doubled so the code stays inside the SQL string literal;
                    // O'1 becomes O''1.
                    sql1.AppendLine(string.Format("and     NOMINAL_CODE = '{0}'", nominalCode.Replace("'", "''")));
                }

                // If nothing departmental is stored yet (year 0), the search starts one year
                // before the financial year start. For example, 1 April 2023 gives '2022-04-01'.
                // Otherwise it starts on 1 January after the latest stored year, so 2022 gives
                // '2023-01-01'.
                int syncYear = NLBudgetInfos.GetLatestYear(1);
                if (syncYear == 0)
                {
                    sql1.AppendLine(string.Format("and     DATE >= '{0}'", FinancialYearStartDate.AddYears(-1).ToString("yyyy-MM-dd")));
                }
                else
                {
                    sql1.AppendLine(string.Format("and     DATE >= '{0}-01-01'", syncYear + 1));
                }
                // Rows come back ordered by date, then nominal code, then department.
                sql1.AppendLine("order by DATE, NOMINAL_CODE, DEPT_NUMBER");

                OdbcCommand cmd = new OdbcCommand(sql1.ToString(), cn);
                cmd.CommandType = CommandType.Text;
                OdbcDataAdapter da = new OdbcDataAdapter(cmd);
                DataTable dtResult = new DataTable();
                da.Fill(dtResult);
                return dtResult;
            }
            catch (Exception)
            {
                throw;
            }
            finally
            {
                cn.Close();
            }
        }

        /// <summary>
        /// The first entry is always "All Departments" with an empty reference, ahead of the real
        /// departments.
        /// </summary>
        private static void LoadSageDepartments()
        {
            _sageDepartments = new SageDepartments();
            _sageDepartments.Add(new SageDepartment("All Departments", string.Empty));

            SageDataObject280.DepartmentData oDept = (SageDataObject280.DepartmentData)SageApplication.Line50.CreateObject("DepartmentData");
            // Reads record numbers 1 to 999 and stops at the first record with an empty name.
            for (int i = 1; i < 1000; i++)
            {
                try
                {
                    oDept.Read(i);
                    string name = Read(oDept, "Name").ToString();
                    if (string.IsNullOrEmpty(name))
                    {
                        break;
                    }
                    string nominal = Read(oDept, "DEPT_REF").ToString();
                    _sageDepartments.Add(new SageDepartment(name, nominal));
                }
                catch (Exception)
                {
                }
            }
        }

        public static object Read(object oObject, string fname)
        {
            object fieldName = fname;
            // The Fields property is fetched through late-bound reflection, so it works for any
            // Sage data object that exposes Fields.
            SageDataObject280.Fields fields = (SageDataObject280.Fields)oObject.GetType().InvokeMember("Fields", System.Reflection.BindingFlags.GetProperty, null, oObject, null);
            // Item takes its key by ref as an object, which is why the name is boxed into
            // fieldName first.
            return fields.Item(ref fieldName).Value;
        }

        /// <summary>
        /// Starts the clock that UpdateProgressFormStatus uses for its elapsed and remaining time.
        /// </summary>
        private static void InitializeProgressForm()
        {
            _loadBudgetInfosByDepCancelled = false;
            _startedTime = DateTime.Now;
            _progressForm = new ProgressForm();
            _progressForm.ProgressTitle = "Loading Budget Info Data from Sage...";
            _progressForm.ProgressStepDescription = "Loading records...";
            _progressForm.ProgressValue = 0;
            if (!_suppressProgressScreen)
            {
                _progressForm.TopMost = false;
                _progressForm.Show(Form.ActiveForm);
            }
            // Removing the handler before adding it keeps a single subscription on this form
            // instance.
            _progressForm.OnCancelPressed -= new ProgressForm.OnCancelPressedEventHandler(frm_OnCancelPressed);
            _progressForm.OnCancelPressed += new ProgressForm.OnCancelPressedEventHandler(frm_OnCancelPressed);
        }

        /// <summary>
        /// Expects InitializeProgressForm to have run. Otherwise the null form throws, the error is
        /// swallowed, and only the cancel check in finally has any effect.
        /// </summary>
        private static void UpdateProgressFormStatus()
        {
            try
            {
                _progressForm.ProgressValue++;
                TimeSpan elapsed = DateTime.Now - _startedTime;
                int iLeft = _progressForm.ProgressMax - _progressForm.ProgressValue;
                // The rate is records per second. For example, 50 done after 25 seconds gives 2,
                // and with a ProgressMax of 200 the 150 left take 75 seconds, shown as 01:15 at
                // 25.0%.
                decimal rate = Convert.ToDecimal(_progressForm.ProgressValue) / Convert.ToDecimal(elapsed.TotalSeconds);
                // If no time has elapsed yet, the division by zero throws and the catch skips this
                // status update.
                int total = Convert.ToInt32(iLeft / rate);
                int min = total / 60;
                total = total - (min * 60);
                TimeSpan left = new TimeSpan(0, min, total);
                decimal iPercent;
                iPercent = 0;
                if (_progressForm.ProgressMax > 0)
                {
                    iPercent = (Convert.ToDecimal(_progressForm.ProgressValue) / Convert.ToDecimal(_progressForm.ProgressMax)) * 100;
                }
                string status = "Record {0} of {1} - {2}% - Elapsed: {3} - Left: {4}";
                // Only the minutes and seconds parts are formatted, so any hours part is not
                // shown.
                string sElapsed = string.Format("{0}:{1}", elapsed.Minutes.ToString("00"), elapsed.Seconds.ToString("00"));
                string sLeft = string.Format("{0}:{1}", left.Minutes.ToString("00"), left.Seconds.ToString("00"));
                _progressForm.ProgressStepDescription = string.Format(status, _progressForm.ProgressValue.ToString(), _progressForm.ProgressMax.ToString(), iPercent.ToString("N1"), sElapsed, sLeft);
                _progressForm.Refresh();
            }
            catch (Exception)
            {
                //Don't stop the process when the progress form fails
                return;
            }
            finally
            {
                // DoEvents lets a pending Cancel click run frm_OnCancelPressed before the flag is
                // checked.
                Application.DoEvents();
                if (_loadBudgetInfosByDepCancelled)
                {
                    // Thrown from finally, so it escapes even after the catch has returned. The
                    // caller's load loop must expect this exception.
                    throw new Exception("Process was cancelled!");
                }
            }
        }

        /// <summary>
        /// Does nothing when no form exists, and any error while closing or disposing is ignored.
        /// </summary>
        private static void CloseProgressForm()
        {
            try
            {
                if (_progressForm != null)
                {
                    _progressForm.Close();
                    _progressForm.Dispose();
                    _progressForm = null;
                }
            }
            catch (Exception)
            {
            }
        }

        private static void frm_OnCancelPressed()
        {
            _loadBudgetInfosByDepCancelled = true;
        }

        private static void GetSetupData()
        {
            // Reads setup record 1 once and fills both financial-year fields from it.
            SageDataObject280.SetupData setup = (SageDataObject280.SetupData)SageApplication.Line50.CreateObject("SetupData");
            setup.Read(1);
            _financialYear = Convert.ToInt32(setup.Fields["FINYEAR_YEAR"].Value);
            _financialYearMonthStart = Convert.ToInt32(setup.Fields["FINYEAR_MONTH"].Value);
            // The stored month value is increased by one before use. For example, a stored 3 gives
            // month 4 for FinancialYearStartDate.
            _financialYearMonthStart++;
        }

        /// <summary>
        /// Periods 1 to 3 map to quarter 1, 4 to 6 to quarter 2, 7 to 9 to quarter 3, and anything
        /// from 10 up to quarter 4. Zero or negative periods give quarter 1.
        /// </summary>
        public static int GetQuarterFromPeriod(int period)
        {
            if (period < 4)
            {
                return 1;
            }
            if (period < 7)
            {
                return 2;
            }
            if (period < 10)
            {
                return 3;
            }
            return 4;
        }

        internal static DataTable GetChartOfAccount(int chartID)
        {
            OdbcConnection cn = Obtaza.PrideLia.SageLink.SageService.ODBC_OpenConnection();
            try
            {
                StringBuilder sql1 = new StringBuilder();
                sql1.AppendLine("select  *");
                sql1.AppendLine("from    CATEGORY");
                // The integer chart id is formatted straight into the SQL, so no quoting is
                // needed.
                sql1.AppendLine(string.Format("where CHART = {0}", chartID));
                // Rows are ordered by category and then by sort order within each category.
                sql1.AppendLine("order by CATEGORY, SORT_ORDER");

                OdbcCommand cmd = new OdbcCommand(sql1.ToString(), cn);
                cmd.CommandType = CommandType.Text;
                OdbcDataAdapter da = new OdbcDataAdapter(cmd);
                DataTable dtResult = new DataTable();
                da.Fill(dtResult);
                return dtResult;
            }
            catch (Exception)
            {
                throw;
            }
            finally
            {
                cn.Close();
            }
        }

        internal static DataTable GetChartOfAccountCategories(int chartID)
        {
            OdbcConnection cn = Obtaza.PrideLia.SageLink.SageService.ODBC_OpenConnection();
            try
            {
                StringBuilder sql1 = new StringBuilder();
                sql1.AppendLine("select  *");
                sql1.AppendLine("from    CAT_TITLE");
                // No ORDER BY here, so callers get rows in whatever order the driver returns them.
                sql1.AppendLine(string.Format("where CHART = {0}", chartID));

                OdbcCommand cmd = new OdbcCommand(sql1.ToString(), cn);
                cmd.CommandType = CommandType.Text;
                OdbcDataAdapter da = new OdbcDataAdapter(cmd);
                DataTable dtResult = new DataTable();
                da.Fill(dtResult);
                return dtResult;
            }
            catch (Exception)
            {
                throw;
            }
            finally
            {
                cn.Close();
            }
        }

        internal static DataTable GetNominalList()
        {
            OdbcConnection cn = Obtaza.PrideLia.SageLink.SageService.ODBC_OpenConnection();
            try
            {
                StringBuilder sql1 = new StringBuilder();
                // Only the account reference and name are selected. GetNominalName looks rows up
                // by ACCOUNT_REF.
                sql1.AppendLine("select  ACCOUNT_REF, NAME");
                sql1.AppendLine("from    NOMINAL_LEDGER");

                OdbcCommand cmd = new OdbcCommand(sql1.ToString(), cn);
                cmd.CommandType = CommandType.Text;
                OdbcDataAdapter da = new OdbcDataAdapter(cmd);
                DataTable dtResult = new DataTable();
                da.Fill(dtResult);
                return dtResult;
            }
            catch (Exception)
            {
                throw;
            }
            finally
            {
                cn.Close();
            }
        }

        /// <summary>
        /// Loaded once by NominalCodes or GetNominalName and never cleared by RefreshBudgetInfos.
        /// </summary>
        private static DataTable _nominalCodes;
        public static DataTable NominalCodes
        {
            get
            {
                if (_nominalCodes == null)
                {
                    _nominalCodes = GetNominalList();
                }
                return _nominalCodes;
            }
        }

        public static string GetNominalName(int nominalCode)
        {
            try
            {
                if (_nominalCodes == null)
                {
                    _nominalCodes = GetNominalList();
                }
                DataView rows = new DataView(_nominalCodes);
                // The code is zero-padded to four digits before matching, so 42 is looked up as
                // '0042'.
                rows.RowFilter = string.Format("ACCOUNT_REF = '{0}'", nominalCode.ToString("0000"));
                if (rows.Count == 0)
                {
                    // Returns an empty string when no row matches, and "UNKNOWN" when a row
                    // matches but has an empty name.
                    return string.Empty;
                }
                string detail = rows[0]["NAME"].ToString();
                if (string.IsNullOrEmpty(detail))
                {
                    detail = "UNKNOWN";
                }
                return detail;
            }
            catch
            {
                // Any failure, including the query that fills the cache, returns "ERROR" instead
                // of throwing.
                return "ERROR";
            }
        }
    }
}
