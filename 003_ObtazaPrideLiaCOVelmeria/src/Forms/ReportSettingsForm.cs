/*
 * Lets the user maintain the saved report definitions for one report type, either Profit & Loss or
 * Balance Sheet. After construction, InitializeForm must run: it loads every report of that type
 * into _allReports, binds the lookup to it and wires the remaining handlers. Choosing a report in
 * the lookup loads it into manageReportControl1. New, edited and removed reports are held in
 * memory, and deletions are staged in _deletedReports. Those changes reach storage only when Save
 * runs, and closing with pending changes asks for confirmation. The XML menu writes one report's
 * settings to a file, reads a file back in as a new report, or writes a copy to the temp folder
 * and mails it.
 */
using System;
using System.Windows.Forms;
using Obtaza.PrideLia.COVelmeria.Controls;
using Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects;
using Obtaza.PrideLia.COVelmeria.Properties;
using Obtaza.Windows.Forms;
using Obtaza.PrideLia.UI.Forms;
using Resources = Obtaza.PrideLia.Resources;
using COAProperties=Obtaza.PrideLia.COVelmeria.Properties;

namespace Obtaza.PrideLia.COVelmeria.Forms
{
    public class ReportSettingsForm : FormBase
    {
        #region Fields

        /// <summary>
        /// Set once in InitializeForm and used to choose titles, file extensions and the type given
        /// to new or loaded reports; any value other than ProfitAndLoss is handled as a balance
        /// sheet.
        /// </summary>
        private ReportTypeEnum _reportType;
        /// <summary>
        /// Working set shown in the lookup; additions, removals and in-place edits live here until
        /// Save calls Update on each entry.
        /// </summary>
        private NLReports _allReports;

        #endregion

        #region Fields : Deleted Items

        /// <summary>
        /// Reports removed by Delete that still exist in storage; they are deleted for real only on
        /// Save, and a non-empty list counts as a pending change when the form closes.
        /// </summary>
        private NLReports _deletedReports;

        #endregion

        #region Constructor

        /// <summary>
        /// Only builds the designer controls; the form holds no report data and has no closing
        /// check until InitializeForm runs.
        /// </summary>
        public ReportSettingsForm()
        {
            InitializeComponent();
        }

        #endregion

        #region Methods : Public

        public void InitializeForm(ReportTypeEnum reportType)
        {
            _reportType = reportType;
            // The lookup is a separate control placed over the top tool strip at x = 95 with width
            // 200, so the label becomes 200 + 95 = 295 wide and reserves the strip space under the
            // lookup.
            toolReportLabel.Width = this.reportLookUp1.Width + 95;

            // Both the caption passed to the base form and the window text follow the report type.
            if (_reportType == ReportTypeEnum.ProfitAndLoss)
            {
                base.InitializeForm("Profit & Loss Report Settings");
                this.Text = "Profit & Loss Report Settings";
            }
            else
            {
                base.InitializeForm("Balance Sheet Report Settings");
                this.Text = "Balance Sheet Report Settings";
            }

            Component.SetFormLargeSize(this);

            toolValidateReport.Image = Resources.Icons.Symbol_Check.ToBitmap();
            toolAddNew.Image = Resources.Icons.Symbol_Add.ToBitmap();
            toolStripButton1.Image = Resources.Icons.Symbol_Delete.ToBitmap();
            toolRefreshData.Image = COAProperties.Resources.Symbol_Refresh.ToBitmap();
            toolXML.Image = Resources.Icons.SaveBlue.ToBitmap();
            mnuLoadXML.Image = Resources.Icons.Folder.ToBitmap();
            mnuSaveAsXML.Image = Resources.Icons.SaveBlue.ToBitmap();
            mnuSaveAsXMLAndSend.Image = Resources.Icons.EnvisageSupportMail.ToBitmap();

            // Start with no staged deletions and a fresh load of the stored reports for this type.
            this._deletedReports = new NLReports();
            _allReports = new NLReports();
            _allReports.Load(reportType);
            this.reportLookUp1.EditValueChanged += reportLookUp1_EditValueChanged;
            this.reportLookUp1.DataBind(_allReports);

            // Shows the empty state for the report type until a report is selected, the same state
            // the selection handler uses for a null selection.
            this.manageReportControl1.InitializeControl(reportType);

            //Wire up the events
            toolStripButton1.Click += toolDelete_Click;

            this.FormClosing += ReportSettingsForm_FormClosing;
        }

        #endregion

        #region Event Handlers

        /// <summary>
        /// Pending changes mean either a modified report or a staged deletion; declining the prompt
        /// sets e.Cancel and keeps the form open. If the check itself throws, the error is shown
        /// and the close goes ahead.
        /// </summary>
        private void ReportSettingsForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                CursorBusy();

                //Check if any changes pending
                if(this._allReports.IsDirty || this._deletedReports.Count > 0)
                {
                    if(!MyMessageBox.ConfirmCancel())
                    {
                        e.Cancel = true;
                        return;
                    }
                }
            }
            catch(Exception ex)
            {
                HandleError(ex);
            }
            finally
            {
                CursorDefault();
            }
        }

        private void reportLookUp1_EditValueChanged(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();

                // A null selection happens, for example, after the last report is deleted; the
                // control is then reset to the type-only state instead of showing a stale report.
                if (this.reportLookUp1.SelectedReport == null)
                    this.manageReportControl1.InitializeControl(this._reportType);
                else
                    this.manageReportControl1.InitializeControl(this.reportLookUp1.SelectedReport);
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

        private void toolAddNew_Click(Object sender, EventArgs e)
        {
            try
            {
                CursorBusy();

                ManageReportDetailsForm frm = new ManageReportDetailsForm();
                // AddNew puts the report in the collection before the dialog edits it, so a
                // cancelled dialog must remove it again. On OK, selecting it loads it into the
                // management control, and the drop-down rows are resized to the new count.
                frm.InitializeForm(this._allReports.AddNew(this._reportType));
                if (frm.ShowDialog() != DialogResult.OK)
                {
                    this._allReports.Remove(frm.NLReport);
                }
                else
                {
                    this.reportLookUp1.EditValue = frm.NLReport;
                    this.reportLookUp1.SetDropDownRows(this._allReports.Count);
                }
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

        private void toolEdit_Click(Object sender, EventArgs e)
        {
            try
            {
                CursorBusy();

                // Edits are made in place on the selected object; the dialog result is ignored,
                // and any changes stay in memory until Save.
                if (this.reportLookUp1.SelectedReport == null)
                    throw new Exception("There is no report selected!");

                ManageReportDetailsForm frm = new ManageReportDetailsForm();
                frm.InitializeForm(this.reportLookUp1.SelectedReport);
                frm.ShowDialog();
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

        private void toolDelete_Click(Object sender, EventArgs e)
        {
            try
            {
                CursorBusy();
                if (this.reportLookUp1.SelectedReport == null)
                    throw new Exception("There is no report selected!");

                if (!MyMessageBox.IsConfirmed(string.Format("Are you sure you want to delete report: {0}",
                    this.reportLookUp1.SelectedReport.Name)))
                    return;

                // The report is staged for deletion before leaving the working set. Afterwards the
                // first remaining report is selected, or the selection is cleared when none
                // remain, which triggers the selection handler.
                this._deletedReports.Add(this.reportLookUp1.SelectedReport);
                this._allReports.Remove(this.reportLookUp1.SelectedReport);

                if (this._allReports.Count == 0)
                    this.reportLookUp1.EditValue = null;
                else
                    this.reportLookUp1.EditValue = this._allReports[0];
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

        private void toolSave_Click(Object sender, EventArgs e)
        {
            try
            {
                CursorBusy();
                bool hasErrors =false;

                // Each staged report is deleted by its ReportID through a fresh collection. A
                // failure is reported for that report only, and the loop goes on to the next one.
                foreach (NLReport report in this._deletedReports)
                {
                    try
                    {
                        NLReports reps = new NLReports();
                        reps.DeleteFull(report.ReportID);
                    }
                    catch (Exception ex)
                    {
                        hasErrors = true;
                        AdvancedErrorMessageForm.HandleHerror(string.Format("Error while deleting report: {1}{0}{0}Error Details:{0}{2}",
                            Environment.NewLine, report.Name, ex.Message));
                    }
                }

                // The staged list is cleared only if every deletion succeeded; after any failure
                // the whole list is kept and retried on the next Save.
                if(!hasErrors)
                    this._deletedReports.Clear();

                // Update is called for every report in the working set, whether modified or not.
                // Because hasErrors carries over from the deletions, a failed delete also prevents
                // the OK result.
                foreach (NLReport report in this._allReports)
                {
                    try
                    {
                        report.Update();
                    }
                    catch (Exception ex)
                    {
                        hasErrors = true;
                        AdvancedErrorMessageForm.HandleHerror(string.Format("Error while saving report: {1}{0}{0}Error Details:{0}{2}",
                            Environment.NewLine, report.Name, ex.Message));
                    }
                }

                if (!hasErrors)
                {
                    MyMessageBox.SaveCompleted();
                    // Setting DialogResult on a modally shown form closes it, which still passes
                    // through the FormClosing check.
                    this.DialogResult = DialogResult.OK;
                }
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
        /// Routing Cancel through Close gives it the same unsaved-changes prompt as the window's
        /// close button.
        /// </summary>
        private void toolCloseCancel_Click(Object sender, EventArgs e)
        {
            //Calls the FormClosing Event
            this.Close();
        }

        /// <summary>
        /// Only clears the service's cached budget information; the reports and controls on this
        /// form are left unchanged.
        /// </summary>
        private void toolRefreshData_Click(Object sender, EventArgs e)
        {
            try
            {
                CursorBusy();

                //Available and Sage Budget Data
                SageService.ClearBudgetInfos();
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

        private void mnuSaveAsXML_Click(Object sender, EventArgs e)
        {
            try
            {
                CursorBusy();

                if (this.reportLookUp1.SelectedReport == null)
                    throw new Exception("There is no report selected!");

                SaveFileDialog dlg = new SaveFileDialog();
                // P&L settings use the .mcrpl extension and all other types use .mcrbs, matching
                // the load and send handlers.
                if (_reportType == ReportTypeEnum.ProfitAndLoss)
                {
                    dlg.Filter = "PrideLiaions P&L Report Settings (*.mcrpl)|*.mcrpl";
                    dlg.Title = "Save PrideLiaions P&L Report Settings";
                }
                else
                {
                    dlg.Filter = "PrideLiaions Balance Sheet Report Settings (*.mcrbs)|*.mcrbs";
                    dlg.Title = "Save PrideLiaions Balance Sheet Report Settings";
                }
                // The report name is offered as the default file name.
                dlg.FileName = this.reportLookUp1.SelectedReport.Name;

                if (dlg.ShowDialog() == DialogResult.OK)
                {
                    this.reportLookUp1.SelectedReport.SaveAsXML(dlg.FileName);
                    MyMessageBox.Show("Report Settings successfully saved.");
                }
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

        private void mnuLoadXML_Click(Object sender, EventArgs e)
        {
            try
            {
                CursorBusy();

                OpenFileDialog dlg = new OpenFileDialog();
                if (this._reportType == ReportTypeEnum.ProfitAndLoss)
                {
                    dlg.Filter = "PrideLiaions P&L Report Settings (*.mcrpl)|*.mcrpl";
                    dlg.Title = "Open PrideLiaions P&L Report Settings";
                }
                else
                {
                    dlg.Filter = "PrideLiaions Balance Sheet Report Settings (*.mcrbs)|*.mcrbs";
                    dlg.Title = "Open PrideLiaions Balance Sheet Report Settings";
                }

                if (dlg.ShowDialog() != DialogResult.OK)
                    return;

                string fileName = dlg.FileName;

                // A blank report is added first so LoadFromXML fills an object already in the
                // collection. If loading fails it is removed and the exception is rethrown, so the
                // user sees the error and the list is unchanged.
                NLReport report = this._allReports.AddNew();
                try
                {
                    report.LoadFromXML(fileName, this._reportType);
                    this.reportLookUp1.EditValue = report;
                    this.reportLookUp1.SetDropDownRows(this._allReports.Count);
                }
                catch (Exception)
                {
                    this._allReports.Remove(report);
                    throw;
                }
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

        private void mnuSaveAsXMLAndSend_Click(Object sender, EventArgs e)
        {
            try
            {
                CursorBusy();

                if (this.reportLookUp1.SelectedReport == null)
                    throw new Exception("There is no report selected!");

                // For example, a P&L report named Main becomes Main.mcrpl inside the application
                // temp folder, and that file is what gets mailed.
                string fileName = CodeBase.MyFile.Join(ComponentManager.ApplicationFolderPathTemp,
                    this.reportLookUp1.SelectedReport.Name);

                if (_reportType == ReportTypeEnum.ProfitAndLoss)
                    fileName = string.Format("{0}.mcrpl", fileName);
                else
                    fileName = string.Format("{0}.mcrbs", fileName);

                this.reportLookUp1.SelectedReport.SaveAsXML(fileName);
                EMailService.SendObtazaMailReportSettings(fileName);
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

        private void toolValidateReport_Click(Object sender, EventArgs e)
        {
            try
            {
                CursorBusy();

                if (this.reportLookUp1.SelectedReport == null)
                    throw new Exception("There is no report selected!");

                // Validation needs the stored version of the report. Refusing to save throws, and
                // the error is shown through HandleError. Accepting calls Update on this report
                // alone, so staged deletions and other edits stay pending.
                if (this.reportLookUp1.SelectedReport.IsDirty)
                {
                    if (!MyMessageBox.IsConfirmed("The report has been modified but not saved" +
                        "\n\nDo you want to save it now?"))
                        throw new Exception("Validation routine cannot be run " +
                        "if the report is not saved!");

                    this.reportLookUp1.SelectedReport.Update();
                }

                ReportSettingValidationCriteriaForm frm = new ReportSettingValidationCriteriaForm();
                frm.InitializeForm(this.reportLookUp1.SelectedReport);
                frm.ShowDialog();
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

        #region Windows Form Designer generated code

        private System.ComponentModel.IContainer components = null;
        private ReportLookUp reportLookUp1;
        private ManageReportControl manageReportControl1;
        /// <summary>
        /// Bottom strip holding Cancel, Save and Refresh Data.
        /// </summary>
        internal System.Windows.Forms.ToolStrip ToolStrip2;
        internal System.Windows.Forms.ToolStripButton toolCloseCancel;
        internal System.Windows.Forms.ToolStripButton toolSave;
        /// <summary>
        /// Top strip holding the selection label, Validate, New, Edit, Delete and the XML
        /// drop-down.
        /// </summary>
        internal System.Windows.Forms.ToolStrip ToolStrip1;
        internal System.Windows.Forms.ToolStripLabel toolReportLabel;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripButton toolAddNew;
        private System.Windows.Forms.ToolStripButton toolEdit;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripButton toolRefreshData;
        /// <summary>
        /// The Delete button; its Click handler is attached in InitializeForm, not in the designer
        /// code.
        /// </summary>
        private System.Windows.Forms.ToolStripButton toolStripButton1;
        /// <summary>
        /// Drop-down with no click handler of its own; it only opens the save, load and send menu
        /// items.
        /// </summary>
        private System.Windows.Forms.ToolStripDropDownButton toolXML;
        private System.Windows.Forms.ToolStripMenuItem mnuSaveAsXML;
        private System.Windows.Forms.ToolStripMenuItem mnuLoadXML;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
        private System.Windows.Forms.ToolStripMenuItem mnuSaveAsXMLAndSend;
        private System.Windows.Forms.ToolStripButton toolValidateReport;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator4;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Lays out the top strip, a bottom strip docked at the foot of the form and the management
        /// control filling the space between them. The lookup is added as its own control over the
        /// top strip. Several designer images are replaced in InitializeForm, including Validate,
        /// which gets its only image there.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ReportSettingsForm));
            this.ToolStrip2 = new System.Windows.Forms.ToolStrip();
            this.toolCloseCancel = new System.Windows.Forms.ToolStripButton();
            this.toolSave = new System.Windows.Forms.ToolStripButton();
            this.toolRefreshData = new System.Windows.Forms.ToolStripButton();
            this.ToolStrip1 = new System.Windows.Forms.ToolStrip();
            this.toolReportLabel = new System.Windows.Forms.ToolStripLabel();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.toolAddNew = new System.Windows.Forms.ToolStripButton();
            this.toolEdit = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripButton1 = new System.Windows.Forms.ToolStripButton();
            this.toolXML = new System.Windows.Forms.ToolStripDropDownButton();
            this.mnuSaveAsXML = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuLoadXML = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuSaveAsXMLAndSend = new System.Windows.Forms.ToolStripMenuItem();
            this.manageReportControl1 = new ManageReportControl();
            this.reportLookUp1 = new ReportLookUp();
            this.toolValidateReport = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.ToolStrip2.SuspendLayout();
            this.ToolStrip1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.reportLookUp1.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // ToolStrip2
            // 
            this.ToolStrip2.AutoSize = false;
            this.ToolStrip2.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.ToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.ToolStrip2.ImageScalingSize = new System.Drawing.Size(24, 24);
            this.ToolStrip2.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolCloseCancel,
            this.toolSave,
            this.toolRefreshData});
            this.ToolStrip2.Location = new System.Drawing.Point(0, 630);
            this.ToolStrip2.Name = "ToolStrip2";
            this.ToolStrip2.Padding = new System.Windows.Forms.Padding(3, 0, 3, 0);
            this.ToolStrip2.Size = new System.Drawing.Size(784, 32);
            this.ToolStrip2.TabIndex = 24;
            this.ToolStrip2.Text = "ToolStrip2";
            // 
            // toolCloseCancel
            // 
            this.toolCloseCancel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.toolCloseCancel.Image = ((System.Drawing.Image)(resources.GetObject("toolCloseCancel.Image")));
            this.toolCloseCancel.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolCloseCancel.Name = "toolCloseCancel";
            this.toolCloseCancel.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.toolCloseCancel.Size = new System.Drawing.Size(71, 29);
            this.toolCloseCancel.Text = "Cancel";
            this.toolCloseCancel.Click += new System.EventHandler(this.toolCloseCancel_Click);
            // 
            // toolSave
            // 
            this.toolSave.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.toolSave.Image = ((System.Drawing.Image)(resources.GetObject("toolSave.Image")));
            this.toolSave.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolSave.Name = "toolSave";
            this.toolSave.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.toolSave.Size = new System.Drawing.Size(59, 29);
            this.toolSave.Text = "Save";
            this.toolSave.Click += new System.EventHandler(this.toolSave_Click);
            // 
            // toolRefreshData
            // 
            this.toolRefreshData.Image = ((System.Drawing.Image)(resources.GetObject("toolRefreshData.Image")));
            this.toolRefreshData.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolRefreshData.Name = "toolRefreshData";
            this.toolRefreshData.Size = new System.Drawing.Size(101, 29);
            this.toolRefreshData.Text = "Refresh Data";
            this.toolRefreshData.Click += new System.EventHandler(this.toolRefreshData_Click);
            // 
            // ToolStrip1
            // 
            this.ToolStrip1.AutoSize = false;
            this.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.ToolStrip1.ImageScalingSize = new System.Drawing.Size(24, 24);
            this.ToolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolReportLabel,
            this.toolStripSeparator1,
            this.toolValidateReport,
            this.toolStripSeparator4,
            this.toolAddNew,
            this.toolEdit,
            this.toolStripSeparator2,
            this.toolStripButton1,
            this.toolXML});
            this.ToolStrip1.Location = new System.Drawing.Point(0, 0);
            this.ToolStrip1.Name = "ToolStrip1";
            this.ToolStrip1.Padding = new System.Windows.Forms.Padding(3, 0, 3, 0);
            this.ToolStrip1.Size = new System.Drawing.Size(784, 32);
            this.ToolStrip1.TabIndex = 23;
            this.ToolStrip1.Text = "ToolStrip1";
            // 
            // toolReportLabel
            // 
            this.toolReportLabel.AutoSize = false;
            this.toolReportLabel.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.toolReportLabel.ForeColor = System.Drawing.Color.Teal;
            this.toolReportLabel.Name = "toolReportLabel";
            this.toolReportLabel.Size = new System.Drawing.Size(295, 29);
            this.toolReportLabel.Text = "Select Report :";
            this.toolReportLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(6, 32);
            // 
            // toolAddNew
            // 
            this.toolAddNew.Image = ((System.Drawing.Image)(resources.GetObject("toolAddNew.Image")));
            this.toolAddNew.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolAddNew.Name = "toolAddNew";
            this.toolAddNew.Size = new System.Drawing.Size(68, 29);
            this.toolAddNew.Text = "New...";
            this.toolAddNew.Click += new System.EventHandler(this.toolAddNew_Click);
            // 
            // toolEdit
            // 
            this.toolEdit.Image = ((System.Drawing.Image)(resources.GetObject("toolEdit.Image")));
            this.toolEdit.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolEdit.Name = "toolEdit";
            this.toolEdit.Size = new System.Drawing.Size(55, 29);
            this.toolEdit.Text = "Edit";
            this.toolEdit.Click += new System.EventHandler(this.toolEdit_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(6, 32);
            // 
            // toolStripButton1
            // 
            this.toolStripButton1.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButton1.Image")));
            this.toolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripButton1.Name = "toolStripButton1";
            this.toolStripButton1.Size = new System.Drawing.Size(68, 29);
            this.toolStripButton1.Text = "Delete";
            // 
            // toolXML
            // 
            this.toolXML.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.toolXML.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuSaveAsXML,
            this.mnuLoadXML,
            this.toolStripSeparator3,
            this.mnuSaveAsXMLAndSend});
            this.toolXML.Image = ((System.Drawing.Image)(resources.GetObject("toolXML.Image")));
            this.toolXML.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolXML.Name = "toolXML";
            this.toolXML.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.toolXML.Size = new System.Drawing.Size(150, 29);
            this.toolXML.Text = "Save / Load Settings";
            // 
            // mnuSaveAsXML
            // 
            this.mnuSaveAsXML.Name = "mnuSaveAsXML";
            this.mnuSaveAsXML.Size = new System.Drawing.Size(205, 22);
            this.mnuSaveAsXML.Text = "Save Report Settings";
            this.mnuSaveAsXML.Click += new System.EventHandler(this.mnuSaveAsXML_Click);
            // 
            // mnuLoadXML
            // 
            this.mnuLoadXML.Name = "mnuLoadXML";
            this.mnuLoadXML.Size = new System.Drawing.Size(205, 22);
            this.mnuLoadXML.Text = "Load Report Settings";
            this.mnuLoadXML.Click += new System.EventHandler(this.mnuLoadXML_Click);
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            this.toolStripSeparator3.Size = new System.Drawing.Size(202, 6);
            // 
            // mnuSaveAsXMLAndSend
            // 
            this.mnuSaveAsXMLAndSend.Name = "mnuSaveAsXMLAndSend";
            this.mnuSaveAsXMLAndSend.Size = new System.Drawing.Size(205, 22);
            this.mnuSaveAsXMLAndSend.Text = "Save and Send to Support";
            this.mnuSaveAsXMLAndSend.Click += new System.EventHandler(this.mnuSaveAsXMLAndSend_Click);
            // 
            // manageReportControl1
            // 
            this.manageReportControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.manageReportControl1.Location = new System.Drawing.Point(0, 32);
            this.manageReportControl1.Name = "manageReportControl1";
            this.manageReportControl1.Size = new System.Drawing.Size(784, 598);
            this.manageReportControl1.TabIndex = 3;
            // 
            // reportLookUp1
            // 
            this.reportLookUp1.Location = new System.Drawing.Point(95, 6);
            this.reportLookUp1.Name = "reportLookUp1";
            this.reportLookUp1.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.reportLookUp1.Properties.DropDownRows = 20;
            this.reportLookUp1.Properties.NullText = "";
            this.reportLookUp1.Properties.PopupWidth = 300;
            this.reportLookUp1.SelectedReport = null;
            this.reportLookUp1.SelectedReportID = 0;
            this.reportLookUp1.Size = new System.Drawing.Size(200, 20);
            this.reportLookUp1.TabIndex = 0;
            // 
            // toolValidateReport
            // 
            this.toolValidateReport.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolValidateReport.Name = "toolValidateReport";
            this.toolValidateReport.Size = new System.Drawing.Size(91, 29);
            this.toolValidateReport.Text = "Validate Report";
            this.toolValidateReport.Click += new System.EventHandler(this.toolValidateReport_Click);
            // 
            // toolStripSeparator4
            // 
            this.toolStripSeparator4.Name = "toolStripSeparator4";
            this.toolStripSeparator4.Size = new System.Drawing.Size(6, 32);
            // 
            // ReportSettingsForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(784, 662);
            this.Controls.Add(this.manageReportControl1);
            this.Controls.Add(this.reportLookUp1);
            this.Controls.Add(this.ToolStrip2);
            this.Controls.Add(this.ToolStrip1);
            this.Name = "ReportSettingsForm";
            this.Text = "ReportSettingsForm";
            this.ToolStrip2.ResumeLayout(false);
            this.ToolStrip2.PerformLayout();
            this.ToolStrip1.ResumeLayout(false);
            this.ToolStrip1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.reportLookUp1.Properties)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
