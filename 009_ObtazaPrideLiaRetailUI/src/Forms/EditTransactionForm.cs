using System;
using System.Drawing;
using System.Windows.Forms;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.UI.Controls;
using Obtaza.PrideLia.UI.Forms;

namespace Obtaza.PrideLia.Retail.UI.Forms
{
    /// <summary>
    /// Edits the values of one pending transaction (net and tax for sales, the amount for
    /// receipts) and marks it as modified; a posted transaction is shown read-only.
    /// </summary>
    public class EditTransactionForm : ContentFormBase
    {
        #region Fields
        private readonly TableLayoutPanel _table = new TableLayoutPanel();
        private readonly NumericUpDown _netValue = NewAmountBox();
        private readonly NumericUpDown _taxValue = NewAmountBox();
        private RCPendingTransaction _transaction;
        #endregion

        public EditTransactionForm()
        {
            _table.Dock = DockStyle.Fill;
            _table.ColumnCount = 2;
            mainContainerPanel.Controls.Add(_table);
            dialogButtonPanel.ButtonClick += new ButtonClickEventHandler(dialogButtonPanel_ButtonClick);
        }

        public void InitializeForm(int transactionID, bool isPosted)
        {
            InitializeForm(isPosted ? "View Posted Transaction" : "Edit Transaction", new Size(420, 300));

            if (isPosted)
            {
                RCPostedTransaction posted = RCPostedTransactions.Fetch(transactionID);
                if (posted == null)
                    throw new Exception(string.Format("Could not find Posted Transactions with ID: {0}", transactionID));

                AddRow("Restaurant", posted.Shop.ShopName);
                AddRow("Date", posted.TransactionDate.ToString("dd/MM/yyyy"));
                AddRow("Description", posted.IntegartionDescription);
                AddRow("Modified By", posted.ModifiedBy);
                bool isSales = posted.TransactionType == TransactionTypeEnum.Sales;
                AddAmountRow(isSales ? "Net Value" : "Amount", _netValue, isSales ? posted.SalesNetValue : posted.ReceiptValue);
                if (isSales)
                    AddAmountRow("Tax Value", _taxValue, posted.SalesTaxValue);
                _netValue.Enabled = _taxValue.Enabled = false;
                return;
            }

            _transaction = RCPendingTransactions.Fetch(transactionID);
            if (_transaction == null)
                throw new Exception(string.Format("Could not find Pending Transactions with ID: {0}", transactionID));

            AddRow("Restaurant", _transaction.Shop.ShopName);
            AddRow("Date", _transaction.TransactionDate.ToString("dd/MM/yyyy"));
            AddRow("Description", _transaction.TransactionTypeLink.Description);
            if (IsSales)
            {
                AddAmountRow("Net Value", _netValue, _transaction.SalesNetValue);
                AddAmountRow("Tax Value", _taxValue, _transaction.SalesTaxValue);
            }
            else
            {
                AddAmountRow("Amount", _netValue, _transaction.ReceiptValue);
            }
            dialogButtonPanel.ButtonLayout = DialogButtonPanelLayoutEnum.SaveCancel;
        }

        #region Private Methods
        private bool IsSales
        {
            get { return _transaction.TransactionTypeLink.TransactionType == TransactionTypeEnum.Sales; }
        }

        private void dialogButtonPanel_ButtonClick(object sender, DialogButtonPanelClickEventArgs e)
        {
            if (e.Button != DialogButtonEnum.Save || _transaction == null)
                return;

            if (IsSales)
            {
                _transaction.SalesNetValue = (double)_netValue.Value;
                _transaction.SalesTaxValue = (double)_taxValue.Value;
            }
            else
            {
                _transaction.ReceiptValue = (double)_netValue.Value;
            }
            _transaction.IsValueModified = true;
            _transaction.ModifiedBy = SageL50Shell.Core.Component.SageApplication.SageUserName;
            _transaction.Update();
            DialogResult = DialogResult.OK;
        }

        private void AddRow(string caption, string text)
        {
            Label value = new Label();
            value.Text = text;
            value.AutoSize = true;
            AddRow(caption, value);
        }

        private void AddAmountRow(string caption, NumericUpDown box, double value)
        {
            box.Value = (decimal)value;
            AddRow(caption, box);
        }

        private void AddRow(string caption, Control control)
        {
            Label label = new Label();
            label.Text = caption;
            label.AutoSize = true;
            _table.Controls.Add(label);
            _table.Controls.Add(control);
        }

        private static NumericUpDown NewAmountBox()
        {
            NumericUpDown box = new NumericUpDown();
            box.DecimalPlaces = 2;
            box.Minimum = -99999999;
            box.Maximum = 99999999;
            box.Width = 120;
            return box;
        }
        #endregion
    }
}
