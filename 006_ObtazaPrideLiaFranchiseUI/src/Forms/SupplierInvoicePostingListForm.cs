/*
 * Shows Sage postings in a grid, with a button bar at the bottom. One overload loads the postings
 * stored for an invoice and offers only Close. The other shows a prepared set; unless that set has
 * errors it offers Post and Cancel, and the caller acts on the dialog result. With errors the
 * title changes, the error column is shown and only Cancel is offered.
 */
using System;
using System.Windows.Forms;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.Franchise.UI.Grids;
using Obtaza.PrideLia.UI.Controls;
using Obtaza.PrideLia.UI.Forms;

namespace Obtaza.PrideLia.Franchise.UI.Forms
{
    /// <summary>
    /// Lists postings to Sage: those of one supplier invoice (read only), or those about to be
    /// posted, which the user confirms with OK (error column shown when any has failed).
    /// </summary>
    public class SupplierInvoicePostingListForm : ContentFormBase
    {
        #region Fields
        private readonly FCSupplierInvoicePostingGrid _grid = new FCSupplierInvoicePostingGrid();
        #endregion

        #region Constructors
        public SupplierInvoicePostingListForm()
        {
            _grid.Dock = DockStyle.Fill;
            mainContainerPanel.Controls.Add(_grid);
        }
        #endregion

        #region Public Methods
        /// <summary>The postings already made for one supplier invoice.</summary>
        public void InitializeForm(FCSupplierInvoice supplierInvoice)
        {
            InitializeForm(string.Format("Postings of Supplier Invoice [{0}]", supplierInvoice.DocumentNumber));
            _grid.InitializeGrid(false);
            FCSupplierInvoicePostings postings = new FCSupplierInvoicePostings();
            // Loaded from storage by the invoice's ID, not taken from the invoice object.
            postings.LoadBySupplierInvoice(supplierInvoice.SupplierInvoiceID);
            _grid.RefreshGrid(postings);
            AddButtons(false);
        }

        /// <summary>Postings prepared for Sage: OK posts them, Cancel posts nothing.</summary>
        public void InitializeForm(FCSupplierInvoicePostings postings)
        {
            InitializeForm(postings.HasErrors ? "Posting Errors" : "Post the following documents to Sage?");
            _grid.InitializeGrid(!postings.HasErrors);
            _grid.RefreshGrid(postings);
            if (postings.HasErrors) _grid.ShowErrorCoulmn();
            // With errors there is no Post button, so the only result a button can give is Cancel.
            AddButtons(!postings.HasErrors);
        }
        #endregion

        #region Private Methods
        private void AddButtons(bool confirm)
        {
            FlowLayoutPanel buttons = new FlowLayoutPanel();
            buttons.Dock = DockStyle.Bottom;
            buttons.Height = 36;
            // Right-to-left flow puts the first button added, Cancel or Close, at the far right,
            // with Post to its left.
            buttons.FlowDirection = FlowDirection.RightToLeft;
            // A button's DialogResult closes a modal form with that result when the button is
            // clicked.
            Button cancel = new Button { Text = confirm ? "Cancel" : "Close", DialogResult = DialogResult.Cancel };
            buttons.Controls.Add(cancel);
            if (confirm)
            {
                Button ok = new Button { Text = "Post", DialogResult = DialogResult.OK };
                buttons.Controls.Add(ok);
                // Enter presses Post, and Escape presses the cancel button through CancelButton
                // below.
                AcceptButton = ok;
            }
            CancelButton = cancel;
            // Added to the form itself rather than to mainContainerPanel, so the bar sits outside
            // the grid's panel.
            Controls.Add(buttons);
        }
        #endregion
    }
}
