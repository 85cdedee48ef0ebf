/*
 * Shows a supplier invoice's requests in the upper grid and the lines of the current request in
 * the lower grid. When the current request changes or the list is reloaded, OnCurrentRowChanged
 * first refreshes the line grid and then raises CurrentRowChanged. Listeners that read
 * CurrentQueryTransaction therefore see lines already in step. InitializeControl wires the upper
 * grid's event, and row changes are only followed after it has run.
 */
using System;
using System.Windows.Forms;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.Franchise.UI.Grids;
using Obtaza.PrideLia.UI.Controls;

namespace Obtaza.PrideLia.Franchise.UI.Controls
{
    /// <summary>
    /// The customer-service requests of a supplier invoice above the lines of the current one.
    /// CurrentRowChanged is raised when another request becomes current.
    /// </summary>
    public class QueryTransactionListControl : UserControlBase
    {
        #region Fields
        private readonly FCQueryTransactionGrid _queryGrid = new FCQueryTransactionGrid();
        private readonly FCQueryTransactionLineGrid _lineGrid = new FCQueryTransactionLineGrid();
        #endregion

        public event EventHandler CurrentRowChanged;

        #region Constructors
        public QueryTransactionListControl()
        {
            SplitContainer split = new SplitContainer();
            split.Dock = DockStyle.Fill;
            split.Orientation = Orientation.Horizontal;
            _queryGrid.Dock = DockStyle.Fill;
            _lineGrid.Dock = DockStyle.Fill;
            split.Panel1.Controls.Add(_queryGrid);
            split.Panel2.Controls.Add(_lineGrid);
            Controls.Add(split);
        }
        #endregion

        #region Properties
        public FCQueryTransaction CurrentQueryTransaction
        {
            get { return _queryGrid.CurrentQueryTransaction; }
        }
        #endregion

        #region Public Methods
        public void InitializeControl()
        {
            _queryGrid.InitializeGrid();
            _lineGrid.InitializeGrid();
            _queryGrid.CurrentRowChanged += delegate { OnCurrentRowChanged(); };
        }

        public void RefreshControl(FCSupplierInvoice supplierInvoice)
        {
            _queryGrid.RefreshGrid(supplierInvoice.QueryTransactions);
            // Called directly, so the line grid and the listeners follow the newly loaded list.
            OnCurrentRowChanged();
        }
        #endregion

        #region Private Methods
        private void OnCurrentRowChanged()
        {
            _lineGrid.RefreshGrid(CurrentQueryTransaction);
            if (CurrentRowChanged != null) CurrentRowChanged(this, EventArgs.Empty);
        }
        #endregion
    }
}
