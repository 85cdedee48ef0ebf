/*
 * Runs in the background and rebuilds the budget-info table from Sage in one pass. It clears the
 * table, loads every nominal account for every period, then loads either departmental budget rows
 * or transaction splits, as ReportingDataSourceID selects. StartLoadingTherad runs the lazily
 * created singleton Service on a new thread. _isRunning stops a second run from starting, and
 * ValidateNotRunning blocks readers and RfereshService while a run is in progress. Progress events
 * fire every 100 items and carry a Cancel flag that aborts the run by throwing. Any failure stores
 * the error and clears the table again, and the finally block then resets the flag, refreshes
 * SageService and raises the error or completed event.
 */
using System;
using Obtaza.Data.Core;
using Obtaza.PrideLia.SageLink;
using static SageL50Shell.Core.Component;
using System.Data;
using SageDataObject280;
using Obtaza.CodeBase;

namespace Obtaza.PrideLia.COVelmeria
{
    public class SageServiceSilent
    {
        /// <summary>
        /// One timestamp per run, passed to every Update call so that all rows written in a run
        /// share the same sync time.
        /// </summary>
        private DateTime _startedTime;
        /// <summary>
        /// A new connection is opened at the start of each run and shared by every NLBudgetInfos
        /// collection built during that run.
        /// </summary>
        private OleDbServerConnection _connection;
        private static System.Threading.Thread _serviceThread;
        /// <summary>
        /// Set under _startLock by StartLoadingTherad, set again inside the run, and cleared in the
        /// run's finally block.
        /// </summary>
        private bool _isRunning;
        private static SageServiceSilent _service;
        /// <summary>
        /// Makes the check and set of IsRunning atomic, so two callers cannot start two loading
        /// threads.
        /// </summary>
        private static readonly object _startLock = new object();
        private Exception _error;
        /// <summary>
        /// Stays empty until the first LogEntry call, then is fixed for the life of the instance,
        /// so later runs on the same instance append to the same file.
        /// </summary>
        private string _logFileName;
        private bool _enableLogging;

        // Events
        public event SageServiceSilentProcessEventHandler ProcessStarted;
        public event SageServiceSilentProcessEventHandler ProcessProgress;
        public event SageServiceSilentProcessEventHandler ProcessCompleted;
        public event SageServiceSilentProcessEventHandler ProcessError;

        // Event Dispatchers
        protected void OnProcessStarted(SageServiceSilentEventArgs e)
        {
            if (ProcessStarted != null)
            {
                // Handlers always receive a null sender and must rely on the args alone.
                ProcessStarted(null, e);
            }
        }
        /// <summary>
        /// Returns the same args object so the caller can read the Cancel flag a handler may have
        /// set.
        /// </summary>
        protected SageServiceSilentEventArgs OnProcessProgress(SageServiceSilentEventArgs e)
        {
            if (ProcessProgress != null)
            {
                ProcessProgress(null, e);
            }
            return e;
        }
        protected void OnProcessError(SageServiceSilentEventArgs e)
        {
            if (this.ProcessError != null)
            {
                this.ProcessError(null, e);
            }
        }
        protected void OnProcessCompleted(SageServiceSilentEventArgs e)
        {
            if (ProcessCompleted != null)
            {
                ProcessCompleted(null, e);
            }
        }

        // Properties
        public bool IsRunning
        {
            get { return _isRunning; }
        }
        public static SageServiceSilent Service
        {
            get
            {
                // Created on first access; it is replaced only after RfereshService sets it back
                // to null.
                if (_service == null)
                {
                    _service = new SageServiceSilent();
                }
                return _service;
            }
        }
        public Exception Error
        {
            get { return _error; }
        }
        public bool HasError
        {
            get { return _error != null; }
        }

        // Static Methods
        public static void StartLoadingTherad()
        {
            try
            {
                lock (_startLock)
                {
                    // The flag is set before the thread starts, so IsRunning is already true when
                    // this method returns.
                    if (Service.IsRunning) { return; }
                    Service._isRunning = true;
                    _serviceThread = new System.Threading.Thread(Service.LoadBudgetInfos);
                    _serviceThread.Start();
                }
            }
            catch (Exception ex)
            {
                // Resets the flag if creating or starting the thread failed; otherwise IsRunning
                // would stay true and block every later start.
                Service._isRunning = false;
                ComponentManager.HandleErrorOfLastResort(String.Format("{0}.StartLoadingTherad", typeof(SageServiceSilent).Namespace), ex);
            }
        }
        public static void ValidateNotRunning()
        {
            if (Service.IsRunning)
            {
                throw new Exception("The Sage Data Gathering Service for P&L Report is currently running!");
            }
        }
        public static void RfereshService()
        {
            ValidateNotRunning();
            // The next Service access builds a fresh instance; handlers attached to the old
            // instance are not carried over to it.
            _service = null;
        }

        // Public Interface
        public void LoadBudgetInfos()
        {
            try
            {
                // Thread entry point: anything escaping the inner method is caught here, because
                // an unhandled exception on a thread would end the process.
                LoadBudgetInfos_Inner();
            }
            catch (Exception ex)
            {
                ComponentManager.HandleErrorOfLastResort(String.Format("{0}.LoadBudgetInfos", typeof(SageServiceSilent).FullName), ex);
            }
        }

        internal void LoadBudgetInfos_Inner()
        {
            try
            {
                OnProcessStarted(new SageServiceSilentEventArgs("P&L Report Data Gathering Started..."));
                LogEntry("P&L Report Data Gathering Started...");
                // The check runs before _isRunning is set here, so a failure reports an error
                // through the finally block, which clears IsRunning.
                if (!Obtaza.PrideLia.SageLink.SageService.IsDepartmentAndNominalBudgetSet() && ComponentManager.ParameterInfo.ReportingDataSourceID == 0)
                {
                    throw new Exception("The departmental budgeting in Sage is not set but the report settings are set to get data from Budgeting info, please enable the departmental budgeting in Sage or change the settings in PrideLiaions!");
                }
                LogEntry("setting variables...");
                _error = null;
                _isRunning = true;
                _startedTime = DateTime.Now;
                LogEntry("open OleDb connection");
                // A new connection is opened per run, using the data server's connection string.
                _connection = new OleDbServerConnection();
                _connection.ConnectionString = SageL50Shell.Core.Component.DataServer.ConnectionString;
                _connection.Open();
                LogEntry("Clear Budget Info");
                // The table is emptied before reloading; the duplicate check in the per-nominal
                // AddBudgetInfo assumes this empty start.
                ClearBudgetInfo();
                LogEntry("Load Budget Info by Nominal");
                LoadBudgetInfosByNominal();
                LogEntry("Load Budget Info by Departments");
                // A value of 0 loads departmental budget rows; any other value rebuilds
                // departmental figures from transaction splits.
                if (ComponentManager.ParameterInfo.ReportingDataSourceID == 0)
                {
                    LoadBudgetInfosByDepartments();
                }
                else
                {
                    LoadBudgetInfosByDepartmentsFromSplits();
                }
            }
            catch (Exception ex)
            {
                LogEntry(String.Format("ERROR: {0}", ex.Message));
                _error = ex;
                // Clearing again means a failed run leaves no partial data. If this clear throws
                // as well, the finally block still runs and the exception reaches LoadBudgetInfos.
                ClearBudgetInfo();
            }
            finally
            {
                _isRunning = false;
                // Refreshing after every run, successful or not, lets readers see the new data or
                // the emptied table.
                SageService.RefreshBudgetInfos();
                if (HasError)
                {
                    OnProcessError(new SageServiceSilentEventArgs("P&L Report Data Gathering generated an error, click here to see error message."));
                }
                else
                {
                    OnProcessCompleted(new SageServiceSilentEventArgs("P&L Report Data Gathering Completed"));
                }
                LogEntry(String.Format("Completed with errors: {0}", HasError));
            }
        }

        private void ClearBudgetInfo()
        {
            try
            {
                ObjectStore.BusinessObjects.NLBudgetInfos existingBudgetInfos = new ObjectStore.BusinessObjects.NLBudgetInfos(_connection);
                // Table 0 is always cleared completely. Table 1 is cleared either fully or only
                // for the financial year, and if the year-limited clear fails, the error is logged
                // and the code falls back to a full clear.
                existingBudgetInfos.ClearTable(0);
                if (ComponentManager.ParameterInfo.ReportingDataSourceID == 0)
                {
                    existingBudgetInfos.ClearTable(1);
                }
                else
                {
                    try
                    {
                        existingBudgetInfos.ClearTable(1, SageService.FinancialYearStartDate.Year);
                    }
                    catch (Exception ex)
                    {
                        ComponentManager.HandleErrorOfLastResort(String.Format("{0}.ClearBudgetInfo", typeof(SageServiceSilent).FullName), ex);
                        existingBudgetInfos.ClearTable(1);
                    }
                }
            }
            catch (Exception ex)
            {
                // The rethrown exception carries only the original message text.
                throw new Exception(String.Format("Could not clear data, error:{0}{0}{1}", Environment.NewLine, ex.Message));
            }
        }

        private string GetProcessStepCount(int currentStep)
        {
            // The run has two reported stages, so the result reads e.g. "[1 of 2]".
            return String.Format("[{0} of 2]", currentStep);
        }
        private void LoadBudgetInfosByNominal()
        {
            OnProcessProgress(new SageServiceSilentEventArgs(String.Format("{0} Loading Nominal Accounts...", GetProcessStepCount(1))));
            ObjectStore.BusinessObjects.NLBudgetInfos budgetInfos = new ObjectStore.BusinessObjects.NLBudgetInfos(_connection);
            NominalRecord nominalRecord = (NominalRecord)Obtaza.SageLine50.MySage.SageApplication.Line50.CreateObject("NominalRecord");
            nominalRecord.MoveFirst();
            int currentCount = 0;
            // Total work is records times periods; for example, 50 accounts and 12 periods give
            // 600, with progress reported at 100, 200 and so on up to 600.
            int maxCount = nominalRecord.Count * SageService.Periods.Count;
            // MoveFirst has already positioned the record, so the do/while handles the first
            // account before the first MoveNext.
            do
            {
                foreach (SagePeriod period in SageService.Periods)
                {
                    ++currentCount;
                    AddBudgetInfo(budgetInfos, nominalRecord, period, _startedTime);
                    if (currentCount % 100 == 0)
                    {
                        if (OnProcessProgress(new SageServiceSilentEventArgs(String.Format("{0} [{1}/{2}] Loading Nominal Accounts Totals...", GetProcessStepCount(1), currentCount, maxCount), maxCount, currentCount)).Cancel)
                        {
                            throw new Exception("Process cancelled by the user!");
                        }
                    }
                }
            } while (nominalRecord.MoveNext());
            UserSettings.LastCOADataRefreshRequest = DateTime.Now;
        }
        private void AddBudgetInfo(ObjectStore.BusinessObjects.NLBudgetInfos budgetInfos, NominalRecord nominalRecord, SagePeriod period, DateTime syncTime)
        {
            // ACCOUNT_REF must be numeric; a non-numeric value throws and aborts the whole run.
            Int32 nominalCode = Convert.ToInt32(nominalRecord.Fields["ACCOUNT_REF"].Value);

            // The following is not needed any more on insertion because a duplicate record will never be added
            // but this will ensure data intefrity 
            foreach (ObjectStore.BusinessObjects.NLBudgetInfo info in budgetInfos)
            {
                if (info.NominalCode == nominalCode && info.Period == period.PeriodNo)
                {
                    throw new Exception(String.Format("Nominal Code: [{0}] - Period: [{1}] - This item is already on the list", nominalCode.ToString(), period.PeriodName.ToString()));
                }
            }
            ObjectStore.BusinessObjects.NLBudgetInfo budgetInfo = budgetInfos.AddNew();
            budgetInfo.LoadFromSageObject(nominalRecord, period);
            budgetInfo.Update(syncTime);
        }
        private void LoadBudgetInfosByDepartments()
        {
            // This method is called only when ReportingDataSourceID is 0, so the step label is "[2
            // of 2]".
            Int32 processStep = 2 + ComponentManager.ParameterInfo.ReportingDataSourceID;
            OnProcessProgress(new SageServiceSilentEventArgs(String.Format("{0} Loading Department's Budget Info...", GetProcessStepCount(processStep))));
            ObjectStore.BusinessObjects.NLBudgetInfos budgetInfos = new ObjectStore.BusinessObjects.NLBudgetInfos(_connection);
            DataTable budgetInfoss = SageService.GetFinacialBudgetInfo();               
            int currentCount = 0;
            int maxCount = budgetInfoss.Rows.Count;
            foreach (DataRow item in budgetInfoss.Rows)
            {
                currentCount++;
                // Rows with an empty account reference are skipped but still counted toward
                // progress.
                if (!String.IsNullOrEmpty(item["ACCOUNT_REF"].ToString()))
                {
                    AddBudgetInfo(budgetInfos, item, _startedTime);
                }
                if (currentCount % 100 == 0)
                {
                    if (OnProcessProgress(new SageServiceSilentEventArgs(String.Format("{0} [{1}/{2}] Loading Department's Budget Info...", GetProcessStepCount(processStep), currentCount, maxCount), maxCount, currentCount)).Cancel)
                    {
                        throw new Exception("Process cancelled by the user!");
                    }
                }
            }
            UserSettings.LastCOADataRefreshRequestByDep = DateTime.Now;
        }
        private void AddBudgetInfo(ObjectStore.BusinessObjects.NLBudgetInfos budgetInfos, DataRow budgetInfo, DateTime syncTime)
        {
            // First weed out all non budget recordsthat do not belong to the Current year and current & previous Period
            SagePeriod period = SageService.Periods.GetPeriod(Convert.ToInt32(budgetInfo["PERIOD"]));
            // A row with an unknown period is not filtered out; a known period is kept only if it
            // counts as current or previous for the row's YEAR.
            if (period != null && !period.IsCurrentOrPrevious(Convert.ToInt32(budgetInfo["YEAR"]))) return;

            // Update the existing budget info if it exists
            foreach (ObjectStore.BusinessObjects.NLBudgetInfo item in budgetInfos)
            {
                // A matching entry already in the collection is refreshed in place, so a repeated
                // key does not produce a second row.
                if (item.IsEqual(budgetInfo))
                {
                    item.RefreshBudgetInfo(budgetInfo);
                    return;
                }
            }
            ObjectStore.BusinessObjects.NLBudgetInfo newBudgetInfo = budgetInfos.AddNew();
            newBudgetInfo.LoadFromSageObject(budgetInfo);
            newBudgetInfo.Update(syncTime);
        }
        private void LoadBudgetInfosByDepartmentsFromSplits()
        {
            OnProcessProgress(new SageServiceSilentEventArgs(String.Format("{0} Loading Transaction Splits...", GetProcessStepCount(2))));
            ObjectStore.BusinessObjects.NLBudgetInfos budgetInfos = new ObjectStore.BusinessObjects.NLBudgetInfos(_connection);
            DataTable sagData = SageService.GetSplitTransationInfo();
            int currentCount = 0;
            int maxCount = sagData.Rows.Count;
            foreach (DataRow item in sagData.Rows)
            {
                currentCount++;
                AddBudgetInfoSplit(item);
                if (currentCount % 100 == 0)
                {
                    if (OnProcessProgress(new SageServiceSilentEventArgs(String.Format("{0} [{1}/{2}] Loading Transaction Splits...", GetProcessStepCount(2), currentCount, maxCount), maxCount, currentCount)).Cancel)
                    {
                        throw new Exception("Process cancelled by the user!");
                    }
                }
            }
            UserSettings.LastCOADataRefreshRequestByDep = DateTime.Now;
        }
        /// <summary>
        /// Each split builds its own collection, loaded by nominal code, department and date. If a
        /// record exists, the first one receives the split through LoadFromSplitRecord; otherwise a
        /// new record is created.
        /// </summary>
        private void AddBudgetInfoSplit(DataRow item)
        {
            DateTime date = Convert.ToDateTime(item["DATE"]);
            int nominalCode = Convert.ToInt32(item["NOMINAL_CODE"]);
            int deptNo = Convert.ToInt32(item["DEPT_NUMBER"]);
            ObjectStore.BusinessObjects.NLBudgetInfo budgetInfo = null;
            ObjectStore.BusinessObjects.NLBudgetInfos budgetInfos = new ObjectStore.BusinessObjects.NLBudgetInfos(_connection);
            if (budgetInfos.Load(nominalCode, deptNo, date))
            {
                if (budgetInfos.Count > 1)
                {
                    budgetInfo = budgetInfos.First;
                }
                budgetInfo = budgetInfos.First;
            }
            else
            {
                budgetInfo = budgetInfos.AddNew();
            }
            budgetInfo.LoadFromSplitRecord(item);
            budgetInfo.Update(_startedTime);
        }

        private void LogEntry(string message)
        {
            try
            {
                // The first call fixes the file name, timestamped to the second, and reads
                // EnableLogging once; config changes made later are not seen by this instance.
                if (String.IsNullOrEmpty(_logFileName))
                {
                    _enableLogging = SageServiceSilent.EnableLogging;
                    _logFileName = MyFile.Join(ComponentManager.ApplicationFolderPathLog, String.Format("{0}_SageDataGathering.log", DateTime.Now.ToString("yyyy.MM.dd_HH.mm.ss")));
                }
                if (!_enableLogging) return;
                System.IO.File.AppendAllText(_logFileName, String.Format("{0} - {1}{2}", DateTime.Now.ToString("HH:mm:ss"), message, Environment.NewLine));
            }
            catch (Exception ex)
            {
                // Logging failures are reported but never interrupt the load.
                ComponentManager.HandleErrorOfLastResort(String.Format("{0}.LogEntry", typeof(SageServiceSilent).FullName), ex);
            }
        }
        private static string ConfigFileName
        {
            get
            {
                return MyFile.Join(ComponentManager.ApplicationFolderPath, "SageDataGathering.config");
            }
        }
        private static bool ConfigFileReadValue(int line, bool deafult)
        {
            try
            {
                // Reads the zero-based line `line` and parses the text after the first colon as a
                // boolean; e.g. a line "EnableLogging:true" gives true. A missing file, a missing
                // line, a line with no colon or text that is not a boolean falls back to the
                // default.
                return Convert.ToBoolean(System.IO.File.ReadAllLines(ConfigFileName)[line].Split(':')[1]);
            }
            catch (Exception ex)
            {
                ComponentManager.HandleErrorOfLastResort(String.Format("{0}.ConfigFileReadValue", typeof(SageServiceSilent).FullName), ex);
                return deafult;
            }
        }
        public static bool DoNotUseThread
        {
            get
            {
                return ConfigFileReadValue(0, false);
            }
        }
        public static bool EnableLogging
        {
            get
            {
                return ConfigFileReadValue(1, false);
            }
        }
    }
}
