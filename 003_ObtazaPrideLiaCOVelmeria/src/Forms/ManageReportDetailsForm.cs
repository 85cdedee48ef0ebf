/*
 * Edits an NLReport's name, description and standard flag in a dialog. For a report not yet saved,
 * the user can also start it empty, as a copy of another report, or from the standard layout.
 * InitializeForm must be called before the form is shown: it decides between new and edit from the
 * row state, fills the controls and hooks the OK handler. On OK the handler checks the input,
 * applies the copy or the layout, and then writes the control values into the same NLReport, which
 * the caller reads back through the NLReport property.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Obtaza.PrideLia.COVelmeria.Controls;
using Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects;
using Obtaza.PrideLia.UI.Controls;
using Obtaza.PrideLia.UI.Forms;

namespace Obtaza.PrideLia.COVelmeria.Forms
{
    /// <summary>
    /// Name, description and standard flag of a report; a new report can start empty, as a copy
    /// of another report or with the standard layout.
    /// </summary>
    public class ManageReportDetailsForm : ContentFormBase
    {
        #region Fields

        private NLReport _nlReport;
        private TextBox txtName;
        private TextBox txtDescription;
        private CheckBox chkIsMcStandard;
        private RadioButton optEmpty;
        private RadioButton optCopy;
        private RadioButton optStandard;
        private ReportLookUp reportLookUp1;

        #endregion

        #region Public Properties

        public NLReport NLReport
        {
            get { return _nlReport; }
        }

        #endregion

        #region Constructor

        public ManageReportDetailsForm()
        {
            InitializeComponent();
        }

        #endregion

        #region Public Methods

        public void InitializeForm(NLReport report)
        {
            _nlReport = report;
            // Only a row in the Added state counts as new; an existing report opens with the start
            // options hidden.
            bool isNew = report.RowState == DataRowState.Added;
            InitializeForm(isNew ? "New Report" : "Edit Report", new Size(460, 320));
            toolBar.Visible = false;

            txtName.Text = report.Name;
            txtDescription.Text = report.Description;
            chkIsMcStandard.Checked = report.IsMcStandard;

            optEmpty.Visible = optCopy.Visible = optStandard.Visible = reportLookUp1.Visible = isNew;
            if (isNew)
            {
                optEmpty.Checked = true;
                // The lookup offers reports of the same type as the one being created.
                reportLookUp1.DataBind(report.ReportType);
            }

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
                // This check runs first, so a blank or whitespace-only name stops the dialog
                // before any copy or layout change touches the report.
                if (string.IsNullOrEmpty(txtName.Text.Trim()))
                    throw new Exception("Report Name cannot be left blank!");

                // Visible is also checked, so in edit mode, where the options are hidden, no copy
                // or layout is applied.
                if (optCopy.Visible && optCopy.Checked)
                {
                    if (reportLookUp1.SelectedReport == null)
                        throw new Exception("There is no report selected to copy from!");
                    _nlReport.Copy(reportLookUp1.SelectedReport, true);
                }
                else if (optStandard.Visible && optStandard.Checked)
                {
                    _nlReport.CreateStandardEvdeViaReport();
                }

                // These are set after Copy or CreateStandardEvdeViaReport, so the report keeps the
                // values typed in the form. Only the name is trimmed; the description is stored as
                // typed.
                _nlReport.Name = txtName.Text.Trim();
                _nlReport.Description = txtDescription.Text;
                // Choosing the standard layout marks the report as standard even when the box is
                // unchecked.
                _nlReport.IsMcStandard = chkIsMcStandard.Checked || (optStandard.Visible && optStandard.Checked);
                // This is reached only when no earlier step threw. On an error, HandleError
                // reports it and DialogResult stays unset.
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
            this.txtName = new TextBox();
            this.txtDescription = new TextBox();
            this.chkIsMcStandard = new CheckBox();
            this.optEmpty = new RadioButton();
            this.optCopy = new RadioButton();
            this.optStandard = new RadioButton();
            this.reportLookUp1 = new ReportLookUp();

            AddControl(new Label(), "Name :", 15, 18, 90);
            AddControl(this.txtName, string.Empty, 110, 15, 300);
            AddControl(new Label(), "Description :", 15, 48, 90);
            AddControl(this.txtDescription, string.Empty, 110, 45, 300);
            AddControl(this.chkIsMcStandard, "Standard VelroTo's report (only nominal codes can be edited)", 110, 75, 320);
            AddControl(this.optEmpty, "Empty report", 110, 110, 300);
            AddControl(this.optCopy, "Copy of report :", 110, 135, 120);
            AddControl(this.reportLookUp1, string.Empty, 235, 135, 175);
            AddControl(this.optStandard, "Standard VelroTo's report layout", 110, 160, 300);
            this.Name = "ManageReportDetailsForm";
        }

        private void AddControl(Control control, string text, int left, int top, int width)
        {
            // An empty text leaves the control's own text alone, as for the text boxes and the
            // lookup.
            if (!string.IsNullOrEmpty(text)) { control.Text = text; }
            control.Location = new Point(left, top);
            control.Size = new Size(width, 20);
            this.mainContainerPanel.Controls.Add(control);
        }

        #endregion
    }
}
