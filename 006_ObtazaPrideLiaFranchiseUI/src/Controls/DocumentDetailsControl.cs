/*
 * Shows one supplier invoice as bold caption labels beside value labels in a four-column table.
 * RefreshControl rebuilds the whole table from the invoice each time it is called, while
 * InitializeControl only empties it.
 */
using System;
using System.Windows.Forms;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.UI.Controls;

namespace Obtaza.PrideLia.Franchise.UI.Controls
{
    /// <summary>
    /// The header of a supplier invoice: number, date, supplier, file, totals and who imported it.
    /// </summary>
    public class DocumentDetailsControl : UserControlBase
    {
        #region Fields
        private readonly TableLayoutPanel _table = new TableLayoutPanel();
        #endregion

        #region Constructors
        public DocumentDetailsControl()
        {
            _table.Dock = DockStyle.Fill;
            // Four columns hold two caption-value pairs per row: AddItem adds two labels and the
            // table fills cells left to right, so the ten items in RefreshControl take five rows.
            _table.ColumnCount = 4;
            _table.AutoScroll = true;
            Controls.Add(_table);
        }
        #endregion

        #region Public Methods
        public void InitializeControl()
        {
            _table.Controls.Clear();
        }

        public void RefreshControl(FCSupplierInvoice supplierInvoice)
        {
            // Layout is suspended while the twenty labels are added and resumed once at the end,
            // so the table lays out once rather than after every label.
            _table.SuspendLayout();
            // Clearing first makes a refresh replace the previous invoice's labels instead of
            // appending to them.
            _table.Controls.Clear();
            AddItem("Invoice No.", supplierInvoice.DocumentNumber);
            AddItem("Invoice Date", supplierInvoice.DocumentDate.ToShortDateString());
            AddItem("Supplier", supplierInvoice.SupplierCode);
            AddItem("File Name", supplierInvoice.FileName);
            // N2 gives two decimals with the current culture's group separators, so 1234.5 shows
            // as 1,234.50 under an English culture.
            AddItem("Total Net", supplierInvoice.TotalNetValue.ToString("N2"));
            AddItem("Total Tax", supplierInvoice.TotalTaxValue.ToString("N2"));
            AddItem("Total Gross", supplierInvoice.TotalGrossValue.ToString("N2"));
            AddItem("Status", supplierInvoice.PostedStatus.ToString());
            AddItem("Imported By", supplierInvoice.LoginName);
            AddItem("Imported On", supplierInvoice.RecordTimeStamp.ToString());
            _table.ResumeLayout();
        }
        #endregion

        #region Private Methods
        private void AddItem(string caption, string value)
        {
            _table.Controls.Add(new Label { Text = caption, AutoSize = true, Font = new System.Drawing.Font(Font, System.Drawing.FontStyle.Bold) });
            _table.Controls.Add(new Label { Text = value, AutoSize = true });
        }
        #endregion
    }
}
