/*
 * Collects the criteria for a report run in a dialog: the report, the start period, the
 * department, and whether to show items without values. InitializeForm must be called first; it
 * binds the three lookups and hooks the OK handler. Its isEvdeViaReport flag switches the title,
 * the list of reports and whether the department can be chosen, and the flag is carried into the
 * criteria. On OK the handler checks that a report and a period are chosen, builds a new
 * ReportCriteria and sets DialogResult. The caller then reads SelectedCriteria after ShowDialog
 * returns OK.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Obtaza.PrideLia.COVelmeria.Controls;
using Obtaza.PrideLia.UI.Controls;
using Obtaza.PrideLia.UI.Forms;

namespace Obtaza.PrideLia.COVelmeria.Forms
{
    /// <summary>
    /// Asks for the report, the period and the department of a report run.
    /// </summary>
    public class ReportRunForm : ContentFormBase
    {
        #region Fields

        private ReportCriteria _selectedCriteria;
        private ReportLookUp reportLookUp1;
        private SagePeriodLookUp sagePeriodLookUp1;
        private SageDepartmentLookUp sageDepartmentLookUp1;
        private CheckBox chkShowZeroValues;
        private bool _isEvdeViaReport;

        #endregion

        #region Public Properties

        /// <summary>
        /// Set when the form closes with OK.
        /// </summary>
        public ReportCriteria SelectedCriteria
        {
            get { return _selectedCriteria; }
        }

        #endregion

        #region Constructor

        public ReportRunForm()
        {
            InitializeComponent();
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// The standard run offers only the reports set as standard and covers every department.
        /// </summary>
        public void InitializeForm(ReportTypeEnum reportType, bool isEvdeViaReport)
        {
            _isEvdeViaReport = isEvdeViaReport;
            InitializeForm(isEvdeViaReport ? "Standard VelroTo's Report Generator" : "Run Report", new Size(430, 250));
            toolBar.Visible = false;

            if (isEvdeViaReport)
                reportLookUp1.DataBindEvdeViaStandards(reportType);
            else
                reportLookUp1.DataBind(reportType);
            sagePeriodLookUp1.DataBind();
            sageDepartmentLookUp1.DataBind();
            // In the standard run the department lookup is bound but cannot be changed by the
            // user.
            sageDepartmentLookUp1.Enabled = !isEvdeViaReport;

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
                if (reportLookUp1.SelectedReport == null)
                    throw new Exception("There is no report selected!");
                // Period numbers start at 1, so any value below 1 is treated as no period chosen.
                if (sagePeriodLookUp1.SelectedPeriodNo < 1)
                    throw new Exception("There is no period selected!");

                // A new object is created on each successful OK. When a check throws,
                // SelectedCriteria keeps its earlier value, which is null until the first success.
                _selectedCriteria = new ReportCriteria();
                _selectedCriteria.NLReport = reportLookUp1.SelectedReport;
                _selectedCriteria.StartPeriod = sagePeriodLookUp1.SelectedPeriodNo;
                _selectedCriteria.Department = Convert.ToString(sageDepartmentLookUp1.EditValue);
                _selectedCriteria.ShowZeroValues = chkShowZeroValues.Checked;
                // The flag travels with the criteria, so later steps can tell a standard run from
                // a normal one.
                _selectedCriteria.IsEvdeViasMRIReport = _isEvdeViaReport;
                this.DialogResult = DialogResult.OK;
            }
            catch (Exception ex)
            {
                HandleError(ex);
            }
        }

        #endregion

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.reportLookUp1 = new ReportLookUp();
            this.sagePeriodLookUp1 = new SagePeriodLookUp();
            this.sageDepartmentLookUp1 = new SageDepartmentLookUp();
            this.chkShowZeroValues = new CheckBox();

            AddRow("Report :", this.reportLookUp1, 15);
            AddRow("Period :", this.sagePeriodLookUp1, 45);
            AddRow("Department :", this.sageDepartmentLookUp1, 75);
            this.chkShowZeroValues.Text = "Show items without values";
            this.chkShowZeroValues.Location = new Point(110, 105);
            this.chkShowZeroValues.Size = new Size(250, 20);
            this.mainContainerPanel.Controls.Add(this.chkShowZeroValues);
            this.Name = "ReportRunForm";
        }

        private void AddRow(string caption, Control editor, int top)
        {
            Label label = new Label();
            label.Text = caption;
            // Each label sits 3 pixels lower than its editor on the same row. Rows are 30 pixels
            // apart (15, 45, 75), with the editors in the column at x 110.
            label.Location = new Point(15, top + 3);
            label.Size = new Size(90, 20);
            editor.Location = new Point(110, top);
            editor.Size = new Size(280, 20);
            this.mainContainerPanel.Controls.Add(label);
            this.mainContainerPanel.Controls.Add(editor);
        }

        #endregion
    }
}
