/*
 * Shows accounting documents, a nominal and tax drill-down and supplier invoices in three tabs,
 * all driven by one shared date-range and document-number filter. The form is constructed, then
 * InitializeForm must be called with a layout, which wires the filter's Refresh event and picks
 * one of three toolbar and tab setups. The two pending layouts load data at once; the posted
 * layout only sets default dates and waits for Refresh. Refresh reloads posted or pending data
 * according to the stored layout, and posting runs a confirm, post and report cycle through
 * TransactionService before reloading the pending data.
 */
using System;
using System.Windows.Forms;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.Franchise.PersistentObjects;
using Obtaza.PrideLia.Franchise.SageLink;
using Obtaza.PrideLia.Franchise.UI.Controls;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.UI;
using Obtaza.PrideLia.UI.Forms;
using Obtaza.Windows.Forms;
using System.Drawing;
using Obtaza.PrideLia.Franchise.DrillDown;

namespace Obtaza.PrideLia.Franchise.UI.Forms
{
    public partial class SageTransactionForm : ContentFormBase
    {
        #region Declarations

        /// <summary>
        /// Kept so the refresh handler can choose between the posted and pending loaders after
        /// initialisation.
        /// </summary>
        SageTransactionFormLayoutEnum _layout;
        /// <summary>
        /// Replaced by every load, so in the ViewPosted layout it holds posted invoices, not
        /// pending ones.
        /// </summary>
        FCSupplierInvoices _pendingInvoices;

        #endregion Declarations

        #region Constructors

        public SageTransactionForm()
        {
            InitializeComponent();
        }

        #endregion Constructors

        #region Methods

        /// <summary>
        /// Call once, before the form is shown: each call adds another RefreshClick subscription
        /// and more toolbar buttons.
        /// </summary>
        public void InitializeForm(SageTransactionFormLayoutEnum layout)
        {
            _layout = layout;
            Size = Obtaza.PrideLia.UI.ComponentManager.GetScreenSize(Obtaza.PrideLia.UI.ComponentManager.ScreenSizeEnum.Large);
            transactionFilterControl1.InitializeControl();
            documentsViewerControl1.InitializeControl(true, false);
            documentDrillDownGrid1.InitializeGrid();
            // The drill-down rows are grouped by their SageDepartment column.
            documentDrillDownGrid1.GroupBy("SageDepartment", false);

            // The export button is bound only to the documents grid; the cast throws
            // InvalidCastException if the parameter object is not a PersistentFCParameter.
            toolBar.AddGridExtensionButton(documentsViewerControl1.DocumentsGrid, ((PersistentFCParameter)Obtaza.PrideLia.Franchise.ComponentManager.ParameterInfo).ExportPath, "FCSageTransactions");

            transactionFilterControl1.RefreshClick += new RefreshClickEventHandler(transactionFilterControl1_RefreshClick);

            // Any other layout value throws, but _layout and the controls have already been set up
            // by then.
            switch (layout)
            {
                case SageTransactionFormLayoutEnum.ViewPending:
                    SetViewPendingLayout();
                    break;
                case SageTransactionFormLayoutEnum.PostPending:
                    SetPostPendingLayout();
                    break;
                case SageTransactionFormLayoutEnum.ViewPosted:
                    SetViewPostedLayout();
                    break;
                default:
                    throw new Exception("Invalid Layout");
            }
        }
        #endregion Methods

        #region Private Methods
        /// <summary>
        /// Read-only pending view: it loads straight away, using whatever values the filter control
        /// holds after InitializeControl.
        /// </summary>
        void SetViewPendingLayout()
        {
            this.Text = "View Pending Transaction";
            toolBar.AddButton("View Document", FranchiseIcons.Invoice.ToBitmap(), viewDocument_Click);
            toolBar.AddSeparator();
            toolBar.AddButton("Extended Drill Down Enquiry", Icons.DrillDown.ToBitmap(), extendedDrillDownEnquiry_Click);
            fcSupplierInvoiceGrid1.InitializeGrid(true);
            LoadPendingTransactions();
        }

        /// <summary>
        /// Same as the pending view, plus a Post Transactions button that drives
        /// postTransactions_Click.
        /// </summary>
        void SetPostPendingLayout()
        {
            this.Text = "Post Pending Transaction";
            toolBar.AddButton("View Document", FranchiseIcons.Invoice.ToBitmap(), viewDocument_Click);
            toolBar.AddSeparator();
            toolBar.AddButton("Extended Drill Down Enquiry", Icons.DrillDown.ToBitmap(), extendedDrillDownEnquiry_Click);
            toolBar.AddSeparator();
            toolBar.AddButton("Post Transactions", Icons.Sage.ToBitmap(), postTransactions_Click);
            fcSupplierInvoiceGrid1.InitializeGrid(true);
            LoadPendingTransactions();
        }

        /// <summary>
        /// Nothing is loaded here; the default date range is placed in the filter, so the first
        /// Refresh click queries posted data for that range.
        /// </summary>
        void SetViewPostedLayout()
        {
            this.Text = "View Posted Transaction";
            toolBar.AddButton("View Document", FranchiseIcons.Invoice.ToBitmap(), viewDocument_Click);
            toolBar.AddSeparator();
            toolBar.AddButton("Extended Drill Down Enquiry", Icons.DrillDown.ToBitmap(), extendedDrillDownEnquiry_Click);
            this.xtraTabPage1.Text = "Posted Documents";
            this.xtraTabPage3.Text = "Posted Supplier Invoices";
            fcSupplierInvoiceGrid1.InitializeGrid(true);
            transactionFilterControl1.SetFilters(Obtaza.PrideLia.ComponentManager.DefaultDateFrom, Obtaza.PrideLia.ComponentManager.DefaultDateTo);
            // The invoices tab is shown first in this layout, whereas the designer selects the
            // documents tab.
            xtraTabControl1.SelectedTabPage = xtraTabPage3;
        }

        /// <summary>
        /// Runs three separate queries with the same date range and document number, feeding the
        /// drill-down grid, the documents viewer and the supplier invoice grid in turn.
        /// </summary>
        private void LoadPendingTransactions()
        {
            System.Data.DataTable documentDrillDown = DrillDownManager.GetDrillDown(PostedFilterEnum.Pending, transactionFilterControl1.DateFrom, transactionFilterControl1.DateTo, transactionFilterControl1.DocumentNumber);

            documentDrillDownGrid1.RefreshGrid(documentDrillDown);

            FCPendInvoiceCredits _document = new FCPendInvoiceCredits();

            _document.Load(transactionFilterControl1.DateFrom, transactionFilterControl1.DateTo, transactionFilterControl1.DocumentNumber);
            documentsViewerControl1.RefreshControl(_document);

            _pendingInvoices = new FCSupplierInvoices();
            _pendingInvoices.LoadPending(transactionFilterControl1.DateFrom, transactionFilterControl1.DateTo, transactionFilterControl1.DocumentNumber);
            fcSupplierInvoiceGrid1.RefreshGrid(_pendingInvoices);
        }

        /// <summary>
        /// Mirrors LoadPendingTransactions with the posted filter, the posted document class and
        /// LoadPosted.
        /// </summary>
        private void LoadPostedTransactions()
        {
            System.Data.DataTable documentDrillDown = DrillDownManager.GetDrillDown(PostedFilterEnum.Posted, transactionFilterControl1.DateFrom, transactionFilterControl1.DateTo, transactionFilterControl1.DocumentNumber);

            documentDrillDownGrid1.RefreshGrid(documentDrillDown);

            FCPostInvoiceCredits _document = new FCPostInvoiceCredits();

            _document.Load(transactionFilterControl1.DateFrom, transactionFilterControl1.DateTo, transactionFilterControl1.DocumentNumber);
            documentsViewerControl1.RefreshControl(_document);

            _pendingInvoices = new FCSupplierInvoices();
            _pendingInvoices.LoadPosted(transactionFilterControl1.DateFrom, transactionFilterControl1.DateTo, transactionFilterControl1.DocumentNumber);
            fcSupplierInvoiceGrid1.RefreshGrid(_pendingInvoices); 
  
        }
        #endregion Private Methods

        #region Event Handlers

        /// <summary>
        /// Acts only on the selected tab; on the drill-down tab the click does nothing.
        /// </summary>
        private void viewDocument_Click(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();
                if (xtraTabControl1.SelectedTabPage == xtraTabPage1)
                {
                    documentsViewerControl1.ViewDocument();
                }
                else if (xtraTabControl1.SelectedTabPage == xtraTabPage3)
                {
                    fcSupplierInvoiceGrid1.ViewDocument();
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
        /// Builds the postings from the current filter, lets the user review them, posts them, then
        /// reloads the pending data.
        /// </summary>
        private void postTransactions_Click(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();
                //look for pending transactioon

                TransactionService _service = new TransactionService(transactionFilterControl1.DateFrom, transactionFilterControl1.DateTo, transactionFilterControl1.DocumentNumber);
                _service.PrepareForPostings();

                SupplierInvoicePostingListForm form = new SupplierInvoicePostingListForm();
                form.InitializeForm(_service.Postings);
                // Cancelling returns before anything is posted; the finally block still restores
                // the cursor.
                if (form.ShowDialog() != DialogResult.OK)
                {
                    return;
                }

                CursorBusy();
                // Processes pending window messages so the form can repaint after the dialog
                // closes and before posting starts.
                Application.DoEvents();

                // A false result means some postings failed; the same list dialog is shown again
                // so each failure's Error Message column can be read.
                if (!_service.PostPendingTransaction())
                {
                    MyMessageBox.Show("Some error occurred while posting transactions to Sage, please refer to Error Message column for further details");
                    SupplierInvoicePostingListForm errorForm = new SupplierInvoicePostingListForm();
                    errorForm.InitializeForm(_service.Postings);
                    errorForm.ShowDialog();
                }

                // Reloads whether or not posting fully succeeded, so postings that went through
                // leave the pending tabs.
                LoadPendingTransactions();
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
        /// Errors from either loader are reported through HandleError instead of escaping the
        /// event.
        /// </summary>
        void transactionFilterControl1_RefreshClick(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();
                if (_layout == SageTransactionFormLayoutEnum.ViewPosted)
                {
                    LoadPostedTransactions();
                }
                else
                {
                    LoadPendingTransactions();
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
        /// Opens the enquiry modally; it does not receive the current filter values.
        /// </summary>
        private void extendedDrillDownEnquiry_Click(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();

                DrillDownEnquiryForm _form = new DrillDownEnquiryForm();
                _form.InitializeForm();
                _form.ShowDialog();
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
        #endregion Event Handlers

    }
}
