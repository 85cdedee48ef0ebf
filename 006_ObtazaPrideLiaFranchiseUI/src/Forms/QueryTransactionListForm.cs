/*
 * Shows the customer service requests of one supplier invoice. A toolbar lets the user add a
 * request, close the selected one, or mail the pending ones. InitializeForm must run before the
 * form is used, because it stores the invoice, creates the toolbar buttons and binds the list
 * control. Each toolbar action calls RefreshData in its finally block, so the invoice's query info
 * is reloaded and the list redrawn even after an error or a cancelled dialog. The close button
 * follows the selected row, and the mail button follows the pending count.
 */
using System;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.UI;
using Obtaza.PrideLia.UI.Forms;

namespace Obtaza.PrideLia.Franchise.UI.Forms
{
    public partial class QueryTransactionListForm : ContentFormBase
    {
        /// <summary>
        /// Kept so RefreshData can re-enable or disable it from the pending count after every
        /// action.
        /// </summary>
        private System.Windows.Forms.ToolStripButton _toolLogQuery;

        /// <summary>
        /// Kept so the row-change handler can toggle it for the selected transaction.
        /// </summary>
        private System.Windows.Forms.ToolStripButton _toolCloseQuery;

        /// <summary>
        /// Null until InitializeForm stores it; every handler and RefreshData use it.
        /// </summary>
        private FCSupplierInvoice _supplierInvoice;
        #region Constructors
        public QueryTransactionListForm()
        {
            InitializeComponent();
        }
        #endregion

        #region Public Methods

        public void InitializeForm(FCSupplierInvoice supplierInvoice)
        {
            _supplierInvoice = supplierInvoice;
            this.Text = String.Format("Martin Brower Customer Service Requests for Invoice File: {0}", supplierInvoice.DocumentNumber);
            this.Size = Obtaza.PrideLia.UI.ComponentManager.GetScreenSize(Obtaza.PrideLia.UI.ComponentManager.ScreenSizeEnum.Medium);

            toolBar.AddButton("New Customer Service Request", Icons.Symbol_Add.ToBitmap(), new EventHandler(addQuery_Click));
            _toolCloseQuery =toolBar.AddButton("Close Request", Icons.Symbol_Check.ToBitmap(), new EventHandler(closeQuery_Click));
            toolBar.AddSeparator();

            _toolLogQuery = toolBar.AddButton("Log Pending", Icons.Mail.ToBitmap(), new EventHandler(logPendingQuery_Click));
            // For example, a PendingCount of 0 disables the button and a PendingCount of 2 enables
            // it.
            _toolLogQuery.Enabled = supplierInvoice.QueryTransactions.PendingCount > 0;

            // The control is initialised before it receives data. The row-change handler is
            // subscribed before the first RefreshControl, so any row change raised while loading
            // reaches it.
            queryTransactionInfoControl1.InitializeControl();
            queryTransactionInfoControl1.CurrentRowChanged += queryTransactionInfoControl1_CurrentRowChanged;
            queryTransactionInfoControl1.RefreshControl(supplierInvoice);

        }
        
        #endregion

        #region ToolbarEvent Handlers

        private void addQuery_Click(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();
                // The dialog's result is not checked; the finally block refreshes the list
                // whatever the user did.
                var form = new AddQueryForm();
                form.InitializeForm(_supplierInvoice);
                form.ShowDialog();
            }
            catch (Exception ex)
            {
                HandleError(ex);
            }
            finally
            {
                RefreshData();
                CursorDefault();
            }
        }

        private void closeQuery_Click(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();
                // With no row selected, the error message goes to HandleError, and the refresh
                // still runs.
                if (queryTransactionInfoControl1.CurrentQueryTransaction == null) throw new Exception(
                    ErrorMessages.Grid_NoItemSelected("Customer Service Request Transaction"));

                var form = new TextInputForm();
                form.InitializeForm("Enter a closing comment", string.Empty, 255);
                // Only an OK result closes the request with the entered comment. Cancelling leaves
                // it open.
                if (form.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    queryTransactionInfoControl1.CurrentQueryTransaction.CloseQuery(form.InputText);
                }

            }
            catch (Exception ex)
            {
                HandleError(ex);
            }
            finally
            {
                RefreshData();
                CursorDefault();
            }
        }

        private void logPendingQuery_Click(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();
                // After mailing, the refresh in finally recomputes the pending count, which can
                // disable this button.
                DocumentQueryEMailService.SendMartinBrowerSupportMail(_supplierInvoice);
            }
            catch (Exception ex)
            {
                HandleError(ex);
            }
            finally
            {
                RefreshData();
                CursorDefault();
            }
        }

        #endregion

        #region Control Event Handlers

        /// <summary>
        /// The close button is enabled only when a row is selected and its transaction is not
        /// already closed.
        /// </summary>
        private void queryTransactionInfoControl1_CurrentRowChanged(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();
                if (queryTransactionInfoControl1.CurrentQueryTransaction == null)
                {
                    _toolCloseQuery.Enabled = false;
                }
                else
                {
                    _toolCloseQuery.Enabled = !queryTransactionInfoControl1.CurrentQueryTransaction.IsClosed;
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
        #endregion

        #region Private Methods

        /// <summary>
        /// Reloads the invoice's query info before redrawing, so the list and the mail button
        /// reflect stored state. The method has its own error handling, so a refresh failure is
        /// reported apart from the action that called it.
        /// </summary>
        private void RefreshData()
        {
            try
            {
                CursorBusy();
                _supplierInvoice.RefreshQueryInfo();
                queryTransactionInfoControl1.RefreshControl(_supplierInvoice);
                _toolLogQuery.Enabled = _supplierInvoice.QueryTransactions.PendingCount > 0;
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
    }
}
