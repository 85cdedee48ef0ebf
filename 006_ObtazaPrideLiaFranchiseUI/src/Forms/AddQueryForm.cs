/*
 * A four-step wizard dialog that turns checked documents and lines of a supplier invoice into
 * customer service request records, saves them, and can email them. InitializeForm must run after
 * construction and before the form is shown, because it binds the grids and wires the handlers.
 * The user checks documents and lines, where SpareBit1 holds each checkbox state. Each Next click
 * goes through MoveNext, which validates the current step and advances ShowNextItem over two
 * shared index fields. The last step calls SaveQuery, and closing without an OK result asks for
 * confirmation.
 */
using System;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.UI.Forms;
using System.Collections.Generic;
using Obtaza.PrideLia.Resources;
using System.Drawing;
using System.Windows.Forms;
using Obtaza.Windows.Forms;

namespace Obtaza.PrideLia.Franchise.UI.Forms
{
    public class AddQueryForm : FormBase
    {
        /// <summary>
        /// Invoice whose documents are shown; after a save its query info is refreshed and it is
        /// passed to the mail service.
        /// </summary>
        private FCSupplierInvoice _supplierInvoice;
        /// <summary>
        /// Null until the first Next on the document step; InitializeWizard then builds one
        /// transaction per checked document.
        /// </summary>
        private FCQueryTransactions _queryTransactions;
        /// <summary>
        /// Starts at -1, meaning no transaction shown yet. After that it indexes
        /// _queryTransactions, and a value past the last index means all transactions are done.
        /// </summary>
        private Int32 _currentQueryTransactionIdx;
        /// <summary>
        /// Index into the current transaction's Lines; reaching Lines.Count switches the wizard to
        /// that transaction's summary panel.
        /// </summary>
        private Int32 _currentQueryTransactionLineIdx;

        private System.ComponentModel.IContainer components;
        private Obtaza.PrideLia.Franchise.UI.Controls.DocumentsViewerControl documentsViewerControl1;
        private DevExpress.XtraEditors.PanelControl panelControl1;
        private DevExpress.XtraEditors.PanelControl panelControl2;
        private DevExpress.XtraEditors.SimpleButton nextButton;
        private DevExpress.XtraEditors.PanelControl wizardPanel01_SelectDocuments;
        private DevExpress.XtraEditors.PanelControl wizardPanel02_SetQueryLines;
        private DevExpress.XtraEditors.PanelControl wizardPanel03_QuerySummary;
        private DevExpress.XtraEditors.PanelControl wizardPanel04_Finish;
        private Obtaza.PrideLia.Franchise.UI.Controls.QueryTransactionLineInfoControl queryTransactionLineInfoControl1;
        private Obtaza.PrideLia.Franchise.UI.Controls.QueryTransactionInfoControl queryTransactionDetailsControl1;
        private DevExpress.XtraEditors.RadioGroup radioGroup1;
        private DevExpress.XtraEditors.SimpleButton cancelButton;
        private DevExpress.XtraEditors.LabelControl stepMessageLabel;
        private DevExpress.XtraEditors.LabelControl stepTitleLabel;
        private Obtaza.PrideLia.UI.Controls.TitlePanel warningPanel;

        public AddQueryForm()
        {
            InitializeComponent();
        }

        public void InitializeForm(FCSupplierInvoice supplierInvoice)
        {
            _supplierInvoice = supplierInvoice;
            // Runs before the grids are bound; the grid handlers, MoveNext and InitializeWizard
            // all read SpareBit1 as the checked flag.
            _supplierInvoice.ClearSpareBit1Values();

            Text = String.Format("Add Customer Service Request on Supplier Invoice File: [{0}]",
                supplierInvoice.DocumentNumber);

            // Replaces the designer's title, subtitle and empty image at run time.
            warningPanel.TitleImage = Icons.Symbol_Exclamation.ToBitmap();
            warningPanel.Title = "Important Notice on Customer Support Request System";
            warningPanel.SubTitle = "This system must be used only for queries directly related to invoice documents" +
                                    " values and/or quantities.";

            documentsViewerControl1.InitializeControl(false, true);
            documentsViewerControl1.RefreshControl(supplierInvoice.Documents);

            queryTransactionLineInfoControl1.InitializeControl();
            // All four panels are docked Fill on top of each other, so visibility alone decides
            // which step shows. MoveNext relies on exactly one of them being visible.
            wizardPanel01_SelectDocuments.Dock = DockStyle.Fill;
            wizardPanel01_SelectDocuments.Visible = true;
            wizardPanel02_SetQueryLines.Visible = false;
            wizardPanel03_QuerySummary.Visible = false;
            wizardPanel04_Finish.Visible = false;
            wizardPanel02_SetQueryLines.Dock = DockStyle.Fill;
            wizardPanel03_QuerySummary.Dock = DockStyle.Fill;
            wizardPanel04_Finish.Dock = DockStyle.Fill;

            stepTitleLabel.Text = "Select the documents to include in the Customer Service Request";
            stepMessageLabel.Text = "Check all documents you wish to include in the request" +
                    " on the top grid and the relevant lines on the bottom grid," +
                    " then click on the 'Next' button below to continue.";

            documentsViewerControl1.DocumentsGrid.EasyCheckBoxColumnClick += 
                DocumentsGrid_EasyCheckBoxColumnClick;
            documentsViewerControl1.DocumentLinesGrid.EasyCheckBoxColumnClick += 
                DocumentLinesGrid_EasyCheckBoxColumnClick;
            this.FormClosing += AddQueryForm_FormClosing;
        }

        private void AddQueryForm_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            try
            {
                CursorBusy();

                // Only SaveQuery sets OK, so a successful save closes without a prompt. The Cancel
                // button, whose DialogResult is Cancel, and the window close both go through
                // ConfirmCancel, and a declined answer keeps the form open.
                if (DialogResult != System.Windows.Forms.DialogResult.OK && !MyMessageBox.ConfirmCancel())
                {
                    e.Cancel = true;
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

        private void nextButton_Click(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();
                // Any exception from a step, including the validation messages MoveNext throws,
                // ends in HandleError, and the wizard stays on the current step.
                MoveNext();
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

        private void DocumentLinesGrid_EasyCheckBoxColumnClick(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();

                // Keeps the document's check in line with its lines. For example, with lines [off,
                // on, off] the document is checked, and unchecking the last checked line unchecks
                // the document.
                if (documentsViewerControl1.DocumentsGrid.CurrentDocument != null)
                {
                    var isChecked = false;

                    foreach (IDocumentLine dl in documentsViewerControl1.DocumentsGrid.CurrentDocument.DocumentLines)
                    {
                        if (dl.SpareBit1)
                        {
                            isChecked = true;
                            break;
                        }
                    }

                    documentsViewerControl1.DocumentsGrid.CurrentDocument.SpareBit1 = isChecked;
                    documentsViewerControl1.DocumentsGrid.Refresh();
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

        private void DocumentsGrid_EasyCheckBoxColumnClick(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();

                if (documentsViewerControl1.DocumentsGrid.CurrentDocument != null)
                {
                    // Only single-line documents follow their document's check. With several lines
                    // the user must pick lines by hand, which MoveNext then enforces.
                    if (documentsViewerControl1.DocumentsGrid.CurrentDocument.DocumentLines.Count == 1)
                    {
                        // automatically include this document line for querying
                        documentsViewerControl1.DocumentsGrid.CurrentDocument.DocumentLines[0].SpareBit1 =
                            documentsViewerControl1.DocumentsGrid.CurrentDocument.SpareBit1;
                        documentsViewerControl1.DocumentLinesGrid.Refresh();
                    }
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

        private void MoveNext()
        {
            // The visible panel is the current step; each branch validates it and switches panels.
            if (wizardPanel01_SelectDocuments.Visible)
            {
                List<IDocument> docs = documentsViewerControl1.DocumentsGrid.GetCheckedDocuments();

                if (docs.Count == 0)
                {
                    throw new Exception("Please, select at least one document to include in the request");
                }

                // Requiring a checked line in every checked document means each transaction
                // InitializeWizard builds has at least one line, so ShowNextItem's Lines[...]
                // lookup has an item at index 0.
                foreach (var doc in docs)
                {
                    var isChecked = false;

                    foreach (IDocumentLine docLine in doc.DocumentLines)
                    {
                        if (docLine.SpareBit1)
                        {
                            isChecked = true;
                            break;
                        }
                    }

                    if (!isChecked)
                    {
                        throw new Exception(String.Format(
                            "Document {0} has been included in the request but no line items have been selected!",
                            doc.DocumentNumber));
                    }
                }
                // _queryTransactions is still null here, so this call builds the transactions and
                // shows the first line of the first one; its return value is not needed.
                ShowNextItem();

                wizardPanel01_SelectDocuments.Visible = false;
                wizardPanel02_SetQueryLines.Visible = true;
                return;
            }

            // are we currently showing some query details form
            if (wizardPanel02_SetQueryLines.Visible || wizardPanel03_QuerySummary.Visible)
            {
                // True only once the index has passed the last transaction, which moves the wizard
                // to the finish panel.
                if (ShowNextItem())
                {
                    stepTitleLabel.Text = "Customer Service Request Wizard Complete";
                    stepMessageLabel.Text = "Specify a logging method and click on finish.";
                    nextButton.Text = "Finish";

                    wizardPanel03_QuerySummary.Visible = false;
                    wizardPanel04_Finish.Visible = true;
                }
            }
            else if (wizardPanel04_Finish.Visible)
            {
                SaveQuery();
                return;
            }
        }

        private bool ShowNextItem()
        {
            if (_queryTransactions == null)
            {
                InitializeWizard();
            }

            // what to do when we finish last query item specification
            if (_currentQueryTransactionIdx > _queryTransactions.Count - 1)
            {
                return true;
            }

            if (_currentQueryTransactionIdx >= 0)
            {
                // Leaving a summary validates the whole transaction and moves to the first line of
                // the next one. If ValidateForUpdate throws, the increments after it never run, so
                // the same panel stays shown.
                if (wizardPanel03_QuerySummary.Visible)
                {
                    _queryTransactions[_currentQueryTransactionIdx].ValidateForUpdate();
                    _currentQueryTransactionLineIdx = 0;
                    _currentQueryTransactionIdx++;
                    if (_currentQueryTransactionIdx > _queryTransactions.Count - 1)
                    {
                        return true;
                    }
                }
                else
                {
                    // Leaving a line panel validates only that line, then steps to the next line.
                    _queryTransactions[_currentQueryTransactionIdx].Lines[_currentQueryTransactionLineIdx].ValidateForUpdate();
                    _currentQueryTransactionLineIdx++;
                }

                // Past the last line, the summary panel for the same transaction is shown instead
                // of another line.
                if (_currentQueryTransactionLineIdx > _queryTransactions[_currentQueryTransactionIdx].Lines.Count - 1)
                {

                    stepTitleLabel.Text = "Specify Customer Service Request Comment for the Document";
                    stepMessageLabel.Text = "Enter an over all comment to include in the " +
                        "Customer Service Request for this document ";

                    wizardPanel02_SetQueryLines.Visible = false;
                    wizardPanel03_QuerySummary.Visible = true;
                    queryTransactionDetailsControl1.RefreshControl(_queryTransactions[_currentQueryTransactionIdx]);
                    return false;
                }
            }
            else
            {
                // First call after InitializeWizard: -1 becomes 0 and the line index is already 0,
                // so the first line of the first transaction is shown.
                _currentQueryTransactionIdx = 0;
            }

            if (_currentQueryTransactionIdx > _queryTransactions.Count - 1)
            {
                return true;
            }

            FCQueryTransaction qt = _queryTransactions[_currentQueryTransactionIdx];

            stepTitleLabel.Text = "Specify Customer Service Request type and notes for the Document Line ";
            stepMessageLabel.Text = "Select a Customer Service Request type and enter some notes for the specified document line";

            wizardPanel02_SetQueryLines.Visible = true;
            wizardPanel03_QuerySummary.Visible = false;

            FCQueryTransactionLine qtl = qt.Lines[_currentQueryTransactionLineIdx];

            queryTransactionLineInfoControl1.RefreshControl(qtl);

            return false;
        }

        /// <summary>
        /// Builds one transaction per checked document, copying its identifying fields, and adds
        /// one line per checked document line. Back references to the source document, document
        /// line and parent transaction are kept.
        /// </summary>
        private void InitializeWizard()
        {

            _currentQueryTransactionIdx = -1;
            _currentQueryTransactionLineIdx = 0;
            _queryTransactions = new FCQueryTransactions();

            foreach (IDocument doc in documentsViewerControl1.DocumentsGrid.GetCheckedDocuments())
            {
                FCQueryTransaction qt = _queryTransactions.AddNew();

                qt.SupplierInvoiceID = doc.SupplierInvoiceID;
                qt.ShopID = doc.ShopID;
                qt.SupplierCode = doc.SupplierCode;
                qt.DocumentTypeID = (Int32)doc.DocumentTypeID;
                qt.DocumentNumber = doc.DocumentNumber;

                qt.Document = doc;

                foreach (IDocumentLine docLine in doc.DocumentLines)
                {
                    if (docLine.SpareBit1)
                    {
                        FCQueryTransactionLine qtl = qt.Lines.AddNew();

                        qtl.LineNumber = (Int32)docLine.LineNumber;
                        qtl.ProductCode = docLine.ProductCode;
                        qtl.DocumentLine = docLine;
                        qtl.ParentQueryTransaction = qt;
                    }
                }

            }
        }

        /// <summary>
        /// Saves all transactions first, then refreshes the invoice, so the invoice passed to the
        /// mail service already reflects the new records. Errors are handled here, and DialogResult
        /// stays unset on failure, so the form stays open.
        /// </summary>
        private void SaveQuery()
        {
            try
            {
                CursorBusy();

                _queryTransactions.SaveCollections();

                _supplierInvoice.RefreshQueryInfo();

                // Index 0 is the first radio item, which logs the request now; any other index
                // only saves.
                if (radioGroup1.SelectedIndex == 0)
                {
                    DocumentQueryEMailService.SendMartinBrowerSupportMail(_supplierInvoice);
                }
                else
                {
                    MyMessageBox.Show("Customer Service Request details have been successfully saved but not logged.");
                }

                // Setting OK closes the dialog, and FormClosing then skips the cancel
                // confirmation.
                DialogResult = System.Windows.Forms.DialogResult.OK;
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
        /// Disposes the designer container when disposing explicitly, then lets the base form
        /// release the rest.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout places the wizard panels at fixed spots, but InitializeForm later docks
        /// them all to Fill. The Next button is wired here to nextButton_Click.
        /// </summary>
        private void InitializeComponent()
        {
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.stepMessageLabel = new DevExpress.XtraEditors.LabelControl();
            this.stepTitleLabel = new DevExpress.XtraEditors.LabelControl();
            this.panelControl2 = new DevExpress.XtraEditors.PanelControl();
            this.cancelButton = new DevExpress.XtraEditors.SimpleButton();
            this.nextButton = new DevExpress.XtraEditors.SimpleButton();
            this.wizardPanel01_SelectDocuments = new DevExpress.XtraEditors.PanelControl();
            this.documentsViewerControl1 = new Obtaza.PrideLia.Franchise.UI.Controls.DocumentsViewerControl();
            this.wizardPanel02_SetQueryLines = new DevExpress.XtraEditors.PanelControl();
            this.queryTransactionLineInfoControl1 = new Obtaza.PrideLia.Franchise.UI.Controls.QueryTransactionLineInfoControl();
            this.wizardPanel03_QuerySummary = new DevExpress.XtraEditors.PanelControl();
            this.queryTransactionDetailsControl1 = new Obtaza.PrideLia.Franchise.UI.Controls.QueryTransactionInfoControl();
            this.wizardPanel04_Finish = new DevExpress.XtraEditors.PanelControl();
            this.radioGroup1 = new DevExpress.XtraEditors.RadioGroup();
            this.warningPanel = new Obtaza.PrideLia.UI.Controls.TitlePanel();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl2)).BeginInit();
            this.panelControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.wizardPanel01_SelectDocuments)).BeginInit();
            this.wizardPanel01_SelectDocuments.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.wizardPanel02_SetQueryLines)).BeginInit();
            this.wizardPanel02_SetQueryLines.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.wizardPanel03_QuerySummary)).BeginInit();
            this.wizardPanel03_QuerySummary.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.wizardPanel04_Finish)).BeginInit();
            this.wizardPanel04_Finish.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.radioGroup1.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // panelControl1
            // 
            this.panelControl1.Appearance.BackColor = System.Drawing.Color.White;
            this.panelControl1.Appearance.Options.UseBackColor = true;
            this.panelControl1.Controls.Add(this.stepMessageLabel);
            this.panelControl1.Controls.Add(this.stepTitleLabel);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelControl1.Location = new System.Drawing.Point(0, 0);
            this.panelControl1.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat;
            this.panelControl1.LookAndFeel.UseDefaultLookAndFeel = false;
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Padding = new System.Windows.Forms.Padding(7);
            this.panelControl1.Size = new System.Drawing.Size(1011, 69);
            this.panelControl1.TabIndex = 1;
            // 
            // stepMessageLabel
            // 
            this.stepMessageLabel.Appearance.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.stepMessageLabel.Appearance.Options.UseFont = true;
            this.stepMessageLabel.Appearance.Options.UseTextOptions = true;
            this.stepMessageLabel.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top;
            this.stepMessageLabel.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal;
            this.stepMessageLabel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.stepMessageLabel.Location = new System.Drawing.Point(10, 31);
            this.stepMessageLabel.Name = "stepMessageLabel";
            this.stepMessageLabel.Size = new System.Drawing.Size(991, 28);
            this.stepMessageLabel.TabIndex = 1;
            this.stepMessageLabel.Text = "Step Description";
            // 
            // stepTitleLabel
            // 
            this.stepTitleLabel.Appearance.Font = new System.Drawing.Font("Tahoma", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.stepTitleLabel.Appearance.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))));
            this.stepTitleLabel.Appearance.Options.UseFont = true;
            this.stepTitleLabel.Appearance.Options.UseForeColor = true;
            this.stepTitleLabel.Appearance.Options.UseTextOptions = true;
            this.stepTitleLabel.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top;
            this.stepTitleLabel.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal;
            this.stepTitleLabel.Dock = System.Windows.Forms.DockStyle.Top;
            this.stepTitleLabel.Location = new System.Drawing.Point(10, 10);
            this.stepTitleLabel.Name = "stepTitleLabel";
            this.stepTitleLabel.Size = new System.Drawing.Size(991, 21);
            this.stepTitleLabel.TabIndex = 0;
            this.stepTitleLabel.Text = "Step Title";
            // 
            // panelControl2
            // 
            this.panelControl2.Controls.Add(this.cancelButton);
            this.panelControl2.Controls.Add(this.nextButton);
            this.panelControl2.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelControl2.Location = new System.Drawing.Point(0, 606);
            this.panelControl2.Name = "panelControl2";
            this.panelControl2.Size = new System.Drawing.Size(1011, 35);
            this.panelControl2.TabIndex = 2;
            // 
            // cancelButton
            // 
            this.cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cancelButton.Location = new System.Drawing.Point(5, 5);
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.Size = new System.Drawing.Size(75, 23);
            this.cancelButton.TabIndex = 1;
            this.cancelButton.Text = "Cancel";
            // 
            // nextButton
            // 
            this.nextButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.nextButton.Location = new System.Drawing.Point(931, 5);
            this.nextButton.Name = "nextButton";
            this.nextButton.Size = new System.Drawing.Size(75, 23);
            this.nextButton.TabIndex = 0;
            this.nextButton.Text = "Next";
            this.nextButton.Click += new System.EventHandler(this.nextButton_Click);
            // 
            // wizardPanel01_SelectDocuments
            // 
            this.wizardPanel01_SelectDocuments.Controls.Add(this.documentsViewerControl1);
            this.wizardPanel01_SelectDocuments.Controls.Add(this.warningPanel);
            this.wizardPanel01_SelectDocuments.Location = new System.Drawing.Point(12, 75);
            this.wizardPanel01_SelectDocuments.Name = "wizardPanel01_SelectDocuments";
            this.wizardPanel01_SelectDocuments.Padding = new System.Windows.Forms.Padding(3);
            this.wizardPanel01_SelectDocuments.Size = new System.Drawing.Size(300, 300);
            this.wizardPanel01_SelectDocuments.TabIndex = 3;
            // 
            // documentsViewerControl1
            // 
            this.documentsViewerControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.documentsViewerControl1.Location = new System.Drawing.Point(5, 5);
            this.documentsViewerControl1.Name = "documentsViewerControl1";
            this.documentsViewerControl1.Size = new System.Drawing.Size(290, 219);
            this.documentsViewerControl1.TabIndex = 0;
            // 
            // wizardPanel02_SetQueryLines
            // 
            this.wizardPanel02_SetQueryLines.Controls.Add(this.queryTransactionLineInfoControl1);
            this.wizardPanel02_SetQueryLines.Location = new System.Drawing.Point(318, 75);
            this.wizardPanel02_SetQueryLines.Name = "wizardPanel02_SetQueryLines";
            this.wizardPanel02_SetQueryLines.Padding = new System.Windows.Forms.Padding(3);
            this.wizardPanel02_SetQueryLines.Size = new System.Drawing.Size(300, 300);
            this.wizardPanel02_SetQueryLines.TabIndex = 4;
            // 
            // queryTransactionLineInfoControl1
            // 
            this.queryTransactionLineInfoControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.queryTransactionLineInfoControl1.Location = new System.Drawing.Point(5, 5);
            this.queryTransactionLineInfoControl1.Name = "queryTransactionLineInfoControl1";
            this.queryTransactionLineInfoControl1.Size = new System.Drawing.Size(290, 290);
            this.queryTransactionLineInfoControl1.TabIndex = 0;
            // 
            // wizardPanel03_QuerySummary
            // 
            this.wizardPanel03_QuerySummary.Controls.Add(this.queryTransactionDetailsControl1);
            this.wizardPanel03_QuerySummary.Location = new System.Drawing.Point(624, 75);
            this.wizardPanel03_QuerySummary.Name = "wizardPanel03_QuerySummary";
            this.wizardPanel03_QuerySummary.Padding = new System.Windows.Forms.Padding(3);
            this.wizardPanel03_QuerySummary.Size = new System.Drawing.Size(300, 300);
            this.wizardPanel03_QuerySummary.TabIndex = 5;
            // 
            // queryTransactionDetailsControl1
            // 
            this.queryTransactionDetailsControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.queryTransactionDetailsControl1.Location = new System.Drawing.Point(5, 5);
            this.queryTransactionDetailsControl1.Name = "queryTransactionDetailsControl1";
            this.queryTransactionDetailsControl1.Size = new System.Drawing.Size(290, 290);
            this.queryTransactionDetailsControl1.TabIndex = 0;
            // 
            // wizardPanel04_Finish
            // 
            this.wizardPanel04_Finish.Controls.Add(this.radioGroup1);
            this.wizardPanel04_Finish.Location = new System.Drawing.Point(12, 381);
            this.wizardPanel04_Finish.Name = "wizardPanel04_Finish";
            this.wizardPanel04_Finish.Padding = new System.Windows.Forms.Padding(3);
            this.wizardPanel04_Finish.Size = new System.Drawing.Size(620, 150);
            this.wizardPanel04_Finish.TabIndex = 6;
            // 
            // radioGroup1
            // 
            this.radioGroup1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.radioGroup1.Location = new System.Drawing.Point(8, 8);
            this.radioGroup1.Name = "radioGroup1";
            this.radioGroup1.Properties.Appearance.Font = new System.Drawing.Font("Tahoma", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.radioGroup1.Properties.Appearance.Options.UseFont = true;
            this.radioGroup1.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Save and Log Customer Service Request now (recommended)"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Just Save the request, I will log it later")});
            this.radioGroup1.Size = new System.Drawing.Size(604, 78);
            this.radioGroup1.TabIndex = 0;
            // 
            // warningPanel
            // 
            this.warningPanel.BackColor = System.Drawing.Color.White;
            this.warningPanel.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.warningPanel.Location = new System.Drawing.Point(5, 224);
            this.warningPanel.Name = "warningPanel";
            this.warningPanel.Size = new System.Drawing.Size(290, 71);
            this.warningPanel.SubTitle = "This Customer Support Request System must be used only for queries directly related to invoice documents, values and/or quantities.";
            this.warningPanel.SubTitleForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))));
            this.warningPanel.TabIndex = 4;
            this.warningPanel.Title = "Important Notice on Customer Support Request";
            this.warningPanel.TitleForeColor = System.Drawing.Color.Red;
            this.warningPanel.TitleImage = null;
            // 
            // AddQueryForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1011, 641);
            this.Controls.Add(this.wizardPanel04_Finish);
            this.Controls.Add(this.wizardPanel03_QuerySummary);
            this.Controls.Add(this.wizardPanel02_SetQueryLines);
            this.Controls.Add(this.wizardPanel01_SelectDocuments);
            this.Controls.Add(this.panelControl2);
            this.Controls.Add(this.panelControl1);
            this.Name = "AddQueryForm";
            this.Text = "AddQueryForm";
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.panelControl2)).EndInit();
            this.panelControl2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.wizardPanel01_SelectDocuments)).EndInit();
            this.wizardPanel01_SelectDocuments.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.wizardPanel02_SetQueryLines)).EndInit();
            this.wizardPanel02_SetQueryLines.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.wizardPanel03_QuerySummary)).EndInit();
            this.wizardPanel03_QuerySummary.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.wizardPanel04_Finish)).EndInit();
            this.wizardPanel04_Finish.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.radioGroup1.Properties)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
