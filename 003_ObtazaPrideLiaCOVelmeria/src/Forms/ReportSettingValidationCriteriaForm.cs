/*
 * Lets the user pick one of two checks on a saved NLReport and runs it with a new
 * ReportValidatorService when OK is pressed. The chart check takes the chart number and the
 * do-not-use flag from the form; the overlap check takes only the report. A success message
 * appears only when the chosen check returns true; when it returns false, this handler shows
 * nothing more. Errors from either check go to HandleError, and the cursor is reset in finally in
 * every case.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects;
using Obtaza.PrideLia.UI.Controls;
using Obtaza.PrideLia.UI.Forms;
using Obtaza.Windows.Forms;

namespace Obtaza.PrideLia.COVelmeria.Forms
{
    /// <summary>
    /// Runs a check of a saved report: against a Sage chart of accounts, or for nominal codes
    /// that more than one item takes.
    /// </summary>
    public class ReportSettingValidationCriteriaForm : ContentFormBase
    {
        #region Fields

        private NLReport _nlReport;
        private RadioButton optChartOfAccounts;
        private RadioButton optOverlap;
        private NumericUpDown numChartID;
        private CheckBox chkIgnoreDoNotUse;

        #endregion

        #region Constructor

        public ReportSettingValidationCriteriaForm()
        {
            InitializeComponent();
        }

        #endregion

        #region Public Methods

        public void InitializeForm(NLReport report)
        {
            _nlReport = report;
            InitializeForm(string.Format("Validate Report: {0}", report.Name), new Size(460, 250));
            toolBar.Visible = false;
            // The chart check is preselected, so a new form always has one of the two options
            // chosen.
            optChartOfAccounts.Checked = true;

            dialogButtonPanel.ButtonLayout = DialogButtonPanelLayoutEnum.OkCancel;
            dialogButtonPanel.ButtonClick += dialogButtonPanel_ButtonClick;
        }

        #endregion

        #region Event Handlers

        private void dialogButtonPanel_ButtonClick(object sender, DialogButtonPanelClickEventArgs e)
        {
            if (e.Button != DialogButtonEnum.Ok) { return; }
            try
            {
                CursorBusy();
                ReportValidatorService service = new ReportValidatorService();
                bool isValid;
                if (optChartOfAccounts.Checked)
                    isValid = service.VlidateReport(_nlReport, Convert.ToInt32(numChartID.Value), chkIgnoreDoNotUse.Checked);
                else
                    isValid = service.ValidateOverlap(_nlReport);

                if (isValid)
                    MyMessageBox.Show("The validation found no exceptions.");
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
            this.optChartOfAccounts = new RadioButton();
            this.optOverlap = new RadioButton();
            this.numChartID = new NumericUpDown();
            this.chkIgnoreDoNotUse = new CheckBox();

            this.optChartOfAccounts.Text = "Nominal codes of the Sage Chart of Accounts not in the report, Chart No.:";
            this.optChartOfAccounts.Location = new Point(15, 15);
            this.optChartOfAccounts.Size = new Size(330, 20);
            this.numChartID.Location = new Point(350, 15);
            this.numChartID.Size = new Size(60, 20);
            this.numChartID.Minimum = 1;
            this.numChartID.Value = 1;
            this.chkIgnoreDoNotUse.Text = "Ignore nominal codes and categories marked \"do not use\"";
            this.chkIgnoreDoNotUse.Location = new Point(35, 40);
            this.chkIgnoreDoNotUse.Size = new Size(380, 20);
            this.chkIgnoreDoNotUse.Checked = true;
            this.optOverlap.Text = "Nominal codes in more than one report item";
            this.optOverlap.Location = new Point(15, 75);
            this.optOverlap.Size = new Size(380, 20);
            this.mainContainerPanel.Controls.AddRange(new Control[] { this.optChartOfAccounts, this.numChartID, this.chkIgnoreDoNotUse, this.optOverlap });
            this.Name = "ReportSettingValidationCriteriaForm";
        }

        #endregion
    }
}
