/*
 * Shows one lodgement's splits in a grid under a header line of restaurant, date, type and amount,
 * bound directly to the transaction's Splits collection. The pending overload of InitializeForm
 * remembers the transaction and offers Save and Cancel. The posted overload leaves _transaction
 * null and locks the grid. On Save the handler commits the grid edit and calls UpdateSplits before
 * setting the dialog result.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.UI.Controls;
using Obtaza.PrideLia.UI.Forms;

namespace Obtaza.PrideLia.Retail.UI.Forms
{
    /// <summary>
    /// Splits one pending lodgement into references and amounts; Save refuses splits that do not
    /// add up to the lodgement. A posted lodgement's splits are shown read-only.
    /// </summary>
    public class EditLodgementSplitForm : ContentFormBase
    {
        #region Fields
        private readonly Label _header = new Label();
        private readonly DataGridView _splitGrid = new DataGridView();
        /// <summary>
        /// Set only for a pending lodgement; null means view-only, and the button handler then does
        /// nothing.
        /// </summary>
        private RCPendingTransaction _transaction;
        #endregion

        public EditLodgementSplitForm()
        {
            _header.Dock = DockStyle.Top;
            _header.Height = 24;
            _splitGrid.Dock = DockStyle.Fill;
            _splitGrid.AutoGenerateColumns = false;
            AddColumn("ReceiptReference", "Lodgement Reference");
            // N2 shows two decimals with group separators, e.g. 1234.5 as 1,234.50.
            AddColumn("ReceiptValue", "Lodgement Value").DefaultCellStyle.Format = "N2";
            // The grid is added before the header so the header takes its top strip first and the
            // fill grid gets the space left.
            mainContainerPanel.Controls.Add(_splitGrid);
            mainContainerPanel.Controls.Add(_header);
            dialogButtonPanel.ButtonClick += new ButtonClickEventHandler(dialogButtonPanel_ButtonClick);
        }

        public void InitializeForm(RCPendingTransaction transaction)
        {
            InitializeForm("Split Lodgement", new Size(500, 400));
            _transaction = transaction;
            _header.Text = string.Format("{0}  {1}  {2}: {3}", transaction.Shop.ShopName, transaction.TransactionDate.ToString("dd/MM/yyyy"), transaction.TransactionTypeLink.Description, transaction.ReceiptValue.ToString("N2"));
            _splitGrid.DataSource = transaction.Splits;
            dialogButtonPanel.ButtonLayout = DialogButtonPanelLayoutEnum.SaveCancel;
        }

        public void InitializeForm(RCPostedTransaction transaction)
        {
            InitializeForm("View Lodgement Splits", new Size(500, 400));
            _header.Text = string.Format("{0}  {1}  {2}: {3}", transaction.Shop.ShopName, transaction.TransactionDate.ToString("dd/MM/yyyy"), transaction.IntegartionDescription, transaction.ReceiptValue.ToString("N2"));
            _splitGrid.ReadOnly = true;
            // No new-row line, so nothing can be typed into a posted lodgement's splits.
            _splitGrid.AllowUserToAddRows = false;
            _splitGrid.DataSource = transaction.Splits;
        }

        #region Private Methods
        /// <summary>
        /// UpdateSplits checks the total and saves in one transaction; an error keeps the window
        /// open.
        /// </summary>
        private void dialogButtonPanel_ButtonClick(object sender, DialogButtonPanelClickEventArgs e)
        {
            if (e.Button != DialogButtonEnum.Save || _transaction == null)
                return;

            // Commits a cell still being edited so its value reaches the split before UpdateSplits
            // checks the total.
            _splitGrid.EndEdit();
            _transaction.UpdateSplits();
            // Set only after UpdateSplits returns, so a throw leaves the dialog result unset.
            DialogResult = DialogResult.OK;
        }

        private DataGridViewColumn AddColumn(string member, string caption)
        {
            DataGridViewTextBoxColumn column = new DataGridViewTextBoxColumn();
            column.Name = column.DataPropertyName = member;
            column.HeaderText = caption;
            column.Width = 180;
            _splitGrid.Columns.Add(column);
            return column;
        }
        #endregion
    }
}
