/*
 * Shows an icon and a summary line for a supplier invoice's customer-service requests, and hides
 * itself when there are none. RefreshControl fills the icon and text from the invoice. The link
 * opens QueryTransactionListForm modally, asks the invoice to reload its request data, then raises
 * ControlRefreshed so the owner can update the display. The link always works on the last invoice
 * passed to InitializeControl or RefreshControl.
 */
using System;
using System.Windows.Forms;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.Franchise.UI.Forms;
using Obtaza.PrideLia.UI.Controls;

namespace Obtaza.PrideLia.Franchise.UI.Controls
{
    public delegate void ControlRefreshedEventHandler(object sender, EventArgs e);

    /// <summary>
    /// One line about the customer-service requests of a supplier invoice, with a link that opens
    /// the request list. ControlRefreshed is raised after that list closes.
    /// </summary>
    public class QueryInfoControl : UserControlBase
    {
        #region Fields
        private readonly PictureBox _icon = new PictureBox();
        private readonly Label _summary = new Label();
        private readonly LinkLabel _detailsLink = new LinkLabel();
        private FCSupplierInvoice _supplierInvoice;
        #endregion

        public event ControlRefreshedEventHandler ControlRefreshed;

        #region Constructors
        public QueryInfoControl()
        {
            _icon.Size = new System.Drawing.Size(20, 20);
            _icon.SizeMode = PictureBoxSizeMode.Zoom;
            _icon.Dock = DockStyle.Left;
            _detailsLink.Text = "View Customer Service Request Details";
            _detailsLink.AutoSize = true;
            _detailsLink.Dock = DockStyle.Right;
            _detailsLink.LinkClicked += detailsLink_LinkClicked;
            _summary.Dock = DockStyle.Fill;
            _summary.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            Controls.Add(_summary);
            Controls.Add(_detailsLink);
            // The Fill summary is added first, so the Right link and the Left icon dock at the
            // edges and the summary takes the middle.
            Controls.Add(_icon);
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Right after an import there are no requests yet, so the control stays hidden.
        /// </summary>
        public void InitializeControl(FCSupplierInvoice supplierInvoice, bool isFirstImport)
        {
            _supplierInvoice = supplierInvoice;
            // Only visibility is set here. The icon and text stay empty until RefreshControl runs.
            Visible = !isFirstImport;
        }

        public void RefreshControl(FCSupplierInvoice supplierInvoice)
        {
            _supplierInvoice = supplierInvoice;
            Visible = supplierInvoice.HasQueryInfo;
            // When the control is hidden, the previous icon and text are left as they were.
            if (!supplierInvoice.HasQueryInfo) return;
            _icon.Image = supplierInvoice.QueryIcon;
            _summary.Text = supplierInvoice.GetQuerySummaryString();
        }
        #endregion

        #region Control Event Handlers
        private void detailsLink_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                CursorBusy();
                QueryTransactionListForm form = new QueryTransactionListForm();
                form.InitializeForm(_supplierInvoice);
                // ShowDialog blocks, so the reload below runs only after the request list is
                // closed.
                form.ShowDialog();
                // The control is not redrawn here; a ControlRefreshed subscriber has to call
                // RefreshControl to show the new summary.
                _supplierInvoice.RefreshQueryInfo();
                if (ControlRefreshed != null) ControlRefreshed(this, EventArgs.Empty);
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
