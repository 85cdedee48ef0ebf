/*
 * Static entry points that gate the report forms on the budget-info store and the background
 * gathering service. RunReport and RunEvdeViaReport each refuse to run while the silent service is
 * loading. They then call ValidateDataAge, which may prompt the user and raise
 * RequestServiceStart, and re-check the record count so that an empty store never opens a form.
 * This class only raises the start request; whatever subscribes to the event does the actual
 * loading. SetFormLargeSize gives forms a fixed large size, or maximizes them on small screens.
 */
using System;
using System.Drawing;
using Obtaza.Windows.Forms;
using Obtaza.PrideLia.COVelmeria.Forms;
using Obtaza.PrideLia.COVelmeria.Report;
using System.Windows.Forms;
using Obtaza.PrideLia.UI.Forms;

namespace Obtaza.PrideLia.COVelmeria
{
    public class Component
    {
        // Events
		 public static event RequestServiceStartEventHandler RequestServiceStart;
		 /// <summary>
		 /// Raises the static event with a null sender and empty args; with no subscribers the
		 /// request is silently dropped.
		 /// </summary>
		 internal static void OnRequestServiceStart()
		 {
			if (RequestServiceStart != null)
			{
				RequestServiceStart(null, EventArgs.Empty);
			}
		 }
        // Static
        internal static void SetFormLargeSize(Form form)
        {
            // A working area narrower than the fixed 1000 px width cannot hold the form, so it is
            // maximized instead; e.g. an 800 px wide screen gets a maximized form, a 1280 px one
            // gets 1000x800.
            if (Screen.PrimaryScreen.WorkingArea.Width < 1000)
            {
                form.WindowState = FormWindowState.Maximized;
            }
            else
            {
                form.Size = new Size(1000, 800);
            }
        }

        // Public Interface
        public static void RefreshSettings()
        {
            // Budget info is refreshed first, then the silent service is reset; RfereshService
            // throws while a load is in progress, so this call fails during gathering.
            SageService.RefreshBudgetInfos();
            SageServiceSilent.RfereshService();
        }
        public static void OpenReportSettingsForm(ReportTypeEnum reportType)
        {
            ReportSettingsForm form = new ReportSettingsForm();
            form.InitializeForm(reportType);
            form.ShowDialog();
        }
        public static void RunReport(ReportTypeEnum reportType)
        {
            // Throws while gathering runs, so a report never reads the table while it is being
            // cleared and reloaded.
            SageServiceSilent.ValidateNotRunning();
            ValidateDataAge();
            // Checked again because ValidateDataAge only prompts and returns; it cannot stop this
            // method by itself.
            if (ObjectStore.BusinessObjects.NLBudgetInfos.CountRecords() == 0)
            {
                return;
            }
            ReportViewForm form = new ReportViewForm();
            form.InitializeForm(reportType);
            form.ShowDialog();
        }
        public static void RunEvdeViaReport()
        {
            SageServiceSilent.ValidateNotRunning();
            ValidateDataAge();
            if (ObjectStore.BusinessObjects.NLBudgetInfos.CountRecords() == 0)
            {
                return;
            }
            ReportRunForm form = new ReportRunForm();
            form.InitializeForm(ReportTypeEnum.ProfitAndLoss, true);
            // Only an OK close continues; the criteria picked in the run form drive the generator.
            if (form.ShowDialog() == DialogResult.OK)
            {
                EvdeViaReportGenerator generator = new EvdeViaReportGenerator(form.SelectedCriteria);
                // A false result means the build failed; the collected errors are shown in a
                // warning dialog instead of a report.
                if (!generator.BuildReport())
                {
                    ProcessErrorWarningForm pewf = new ProcessErrorWarningForm();
                    pewf.InitializeForm("Standard VelroTo's Report Generator - Error Report", generator.Errors);
                    pewf.ShowDialog();
                }
            }
        }

        // Internal Functions
        private static void ValidateDataAge()
        {
            if (ObjectStore.BusinessObjects.NLBudgetInfos.CountRecords() == 0)
            {
                if (MyMessageBox.IsConfirmed("There are no data available to run the P&L report, do you want to start the Sage Data Gathering service now?"))
                {
                    OnRequestServiceStart();
                }
                else
                {
                    MyMessageBox.ErrorBox("No report can be run without data from Sage!");
                }
                // After an empty-store prompt the callers do not open the report, whether or not
                // loading was requested.
                return;
            }
            // The prompt appears at most once per day: both timestamps are set to now before
            // asking, so declining also suppresses it until tomorrow. In the message, {0} is the
            // newline and {1} is the last refresh date.
            if (UserSettings.LastCOADataRefreshRequest < DateTime.Today)
            {
                UserSettings.LastCOADataRefreshRequest = DateTime.Now;
                UserSettings.LastCOADataRefreshRequestByDep = DateTime.Now;
                if (MyMessageBox.IsConfirmed(String.Format("You already have some data loaded on: {1}{0}{0}Do you want to start the Sage Data Gathering service now?", Environment.NewLine, ObjectStore.BusinessObjects.NLBudgetInfos.GetLastRefreshDate().ToString())))
                {
                    OnRequestServiceStart();
                }
            }
        }
    }
}
