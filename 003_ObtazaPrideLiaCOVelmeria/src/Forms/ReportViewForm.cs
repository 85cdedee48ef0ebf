/*
 * Main window for one report type. Its toolbar runs a report into ReportBookControl, opens the
 * selected report as HTML, or exports to a spreadsheet. Running asks ReportRunForm for criteria
 * and hands them to the book control, which holds the report tabs; the HTML and export buttons
 * work on what the book holds. InitializeForm must be called before use, because it stores the
 * report type passed to each run, adds the buttons and initializes the book control. Each handler
 * shows the busy cursor only around its slow part, resets it in finally and passes errors to
 * HandleError.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Obtaza.CodeBase;
using Obtaza.PrideLia.COVelmeria.Controls;
using Obtaza.PrideLia.COVelmeria.Report;
using Obtaza.PrideLia.UI.Forms;
using Obtaza.Windows.Forms;
using Resources = Obtaza.PrideLia.Resources;

namespace Obtaza.PrideLia.COVelmeria.Forms
{
    /// <summary>
    /// Runs reports into tabs and shows the selected one as HTML or exports them to Excel.
    /// </summary>
    public class ReportViewForm : ContentFormBase
    {
        #region Fields

        private ReportTypeEnum _reportType;
        private ReportBookControl reportBookControl1;

        #endregion

        #region Constructor

        public ReportViewForm()
        {
            InitializeComponent();
        }

        #endregion

        #region Public Methods

        public void InitializeForm(ReportTypeEnum reportType)
        {
            _reportType = reportType;
            // Any type other than ProfitAndLoss gets the balance sheet title.
            InitializeForm(reportType == ReportTypeEnum.ProfitAndLoss ? "Profit & Loss Reports" : "Balance Sheet Reports");
            Component.SetFormLargeSize(this);

            toolBar.AddButton("Run Report...", Resources.Icons.Report.ToBitmap(), toolRunReport_Click);
            toolBar.AddButton("View HTML", Resources.Icons.ViewDetails.ToBitmap(), toolViewHTML_Click);
            toolBar.AddButton("Export to Excel", Resources.Icons.Excel.ToBitmap(), toolExportToExcel_Click);

            reportBookControl1.InitializeControl();
        }

        #endregion

        #region Event Handlers

        private void toolRunReport_Click(object sender, EventArgs e)
        {
            try
            {
                ReportRunForm form = new ReportRunForm();
                // false requests the normal run: every report of this type and a free choice of
                // department.
                form.InitializeForm(_reportType, false);
                // Cancel returns before the cursor is set to busy; the finally block still runs
                // CursorDefault.
                if (form.ShowDialog() != DialogResult.OK) { return; }

                CursorBusy();
                reportBookControl1.AddReport(form.SelectedCriteria);
            }
            catch (Exception ex)
            {
                HandleError(ex);
            }
            finally
            {
                CursorDefault();
            }
        }

        /// <summary>
        /// Writes the selected report as an HTML page to the temp folder and opens it.
        /// </summary>
        private void toolViewHTML_Click(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();
                ReportViewControl view = reportBookControl1.SelectedReport;
                if (view == null)
                    throw new Exception("There is no report to show!");

                // The file goes in the temp folder and is named from the criteria, so reports with
                // the same ExcelFileNameBase share one file and the later write replaces the
                // earlier one.
                string fileName = MyFile.Join(ComponentManager.ApplicationFolderPathTemp, string.Format("{0}.html", view.TheReportCriteria.ExcelFileNameBase));
                File.WriteAllText(fileName, HTMLReportBuilder.GenerateHTMLReport(view.TheReportCriteria, view.TheReport));
                MyApplication.StartExternalAppForFile(fileName);
            }
            catch (Exception ex)
            {
                HandleError(ex);
            }
            finally
            {
                CursorDefault();
            }
        }

        private void toolExportToExcel_Click(object sender, EventArgs e)
        {
            try
            {
                // The options are new on every export, so apart from the folder and the
                // single-file choice the defaults apply: the selected report only, open the file
                // afterwards, landscape pages.
                ExcelExportOptions options = new ExcelExportOptions();
                options.ReportFolder = ComponentManager.ApplicationFolderPathTemp;
                // The question is asked only when there is more than one tab. A no, or a single
                // tab, leaves SelectedOnly in place.
                if (reportBookControl1.TabPages.Count > 1 && MyMessageBox.IsConfirmed("Do you want to export all the reports into one file?"))
                    options.ExportReports = ExcelExportOptions.ExportReportsEnum.AllAsSingleFile;

                // The cursor is set to busy after the question, so it stays normal while the
                // message box waits for an answer.
                CursorBusy();
                reportBookControl1.ExportToExcel(options);
            }
            catch (Exception ex)
            {
                HandleError(ex);
            }
            finally
            {
                CursorDefault();
            }
        }

        #endregion

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.reportBookControl1 = new ReportBookControl();
            this.reportBookControl1.Dock = DockStyle.Fill;
            this.mainContainerPanel.Controls.Add(this.reportBookControl1);
            this.Name = "ReportViewForm";
        }

        #endregion
    }
}
