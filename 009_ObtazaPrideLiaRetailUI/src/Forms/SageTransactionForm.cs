/*
 * Shows Sage transaction detail rows for a shop and date range, and lets the user post pending
 * rows to Sage, edit a transaction or open its lodgement split. One of the public InitializeForm
 * overloads must be called after construction. Each one sets the title, the _layout mode and the
 * toolbar buttons, and wires the filter's refresh and the grid's double-click. _layout is the
 * state every handler reads: it picks between the posted and pending data loaders and decides how
 * the edit and split dialogs behave. Actions that change data reload the grid through the filter
 * refresh handler.
 */
#region

using System;
using System.Windows.Forms;
using Obtaza.PrideLia;
using Obtaza.PrideLia.Retail;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.Retail.SageLink;
using Obtaza.PrideLia.Retail.UI.Controls;
using Obtaza.PrideLia.Retail.UI.Grids;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.UI.Forms;
using Obtaza.PrideLia.UI.Grids;
using Obtaza.Windows.Forms;
using Xceed.Grid;

#endregion

namespace Obtaza.PrideLia.Retail.UI.Forms
{
    using ComponentManager = Obtaza.PrideLia.ComponentManager;

    /// <summary>
    /// Transaction Form for Sage Related Operations
    /// </summary>
    public partial class SageTransactionForm : ContentFormBase
    {
        /// <summary>
        /// Which of the three modes the form runs in. The refresh, edit and split handlers read it,
        /// so it must be set before any of them can fire.
        /// </summary>
        private SageTransactionFormLayoutEnum _layout;

        public SageTransactionForm()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Shared wiring for both public overloads: readies the filter and grid, adds the grid
        /// export button, and subscribes the double-click and refresh handlers. It adds a button
        /// and subscriptions every time it runs, so a second call would duplicate them.
        /// </summary>
        private void InitializeForm()
        {
            transactionFilterControl1.InitializeControl();
            transactionSummaryGrid1.InitializeGrid();

            toolBar.AddGridExtensionButton(transactionSummaryGrid1, Retail.ComponentManager.ParameterInfo.ExportPath, "RCSageTransactions");
            transactionSummaryGrid1.SubscribeToCellDoubleClickEvent(GridDoubleClick);
            transactionFilterControl1.RefreshClick += transactionFilterControl1_RefreshClick;
        }

        /// <summary>
        /// Initialises the Form
        /// </summary>
        /// <param name="shopID">The ID of the associated Shop</param>
        /// <param name="date">The Transaction Date</param>
        /// <param name="isPosted">Determines whether the Transactions have been posted or not</param>
        public void InitializeForm(int shopID, DateTime date, bool isPosted)
        {
            // The title and size are set first. This overload has no PostPending mode, so isPosted
            // only chooses between ViewPosted and ViewPending.
            InitializeForm("View Transaction Details", new System.Drawing.Size(1100, 750));

            InitializeForm();
            if (isPosted)
            {
                _layout = SageTransactionFormLayoutEnum.ViewPosted;
            }
            else
            {
                _layout = SageTransactionFormLayoutEnum.ViewPending;
                // Edit and split buttons are withheld in read-only mode. Unlike the layout
                // overload, this path never adds the split references button.
                if (!ComponentManager.IsReadOnlyMode)
                {
                    toolBar.AddButton("Edit Transaction", Icons.Edit.ToBitmap(), EditRecord);
                    toolBar.AddSeparator();
                    toolBar.AddButton("Split Lodgement", Icons.Splits.ToBitmap(), SplitLodgement);
                }
            }

            // The same date is passed as both start and end, so the filter covers that single day
            // for the given shop.
            transactionFilterControl1.SetFilters(shopID, date, date);
        }

        /// <summary>
        /// Initialises the Form
        /// </summary>
        /// <param name="layout">The Form Layout Style</param>
        public void InitializeForm(SageTransactionFormLayoutEnum layout)
        {
            // _layout is stored before the shared wiring and layout setup, so the loaders and
            // handlers see the right mode from the start.
            _layout = layout;

            InitializeForm();

            switch (layout)
            {
                case SageTransactionFormLayoutEnum.ViewPending:
                    SetViewPendingLayout();
                    break;
                case SageTransactionFormLayoutEnum.PostPending:
                    SetPostPendingLayout();
                    // Runs after SetPostPendingLayout, which has already loaded the pending rows
                    // into the grid.
                    TransactionManager.RefreshPeningMapping();
                    break;
                case SageTransactionFormLayoutEnum.ViewPosted:
                    SetViewPostedLayout();
                    break;
                default:
                    // Any enum value outside the three handled modes stops here, after the shared
                    // wiring has already run.
                    throw new Exception("Invalid Layout");
            }
        }

        /// <summary>
        /// Titles the form and adds the editing buttons unless in read-only mode. The split
        /// references button is added only when the SplitCashLodgement parameter is on. It then
        /// loads pending rows using the filter's current values.
        /// </summary>
        private void SetViewPendingLayout()
        {
            InitializeForm("View Pending Transaction", new System.Drawing.Size(1100, 750));

            if (!ComponentManager.IsReadOnlyMode)
            {
                toolBar.AddButton("Edit Transaction", Icons.Edit.ToBitmap(), EditRecord);
                toolBar.AddSeparator();
                toolBar.AddButton("Split Lodgement", Icons.Splits.ToBitmap(), SplitLodgement);

                if (Retail.ComponentManager.ParameterInfo.SplitCashLodgement)
                {
                    toolBar.AddSeparator();
                    toolBar.AddButton("Edit Lodgement Split References", Icons.SplitsEdit.ToBitmap(), EditLodgementSplitReferences);
                }
            }

            LoadPendingTransactions();
        }

        private void SetPostPendingLayout()
        {
            InitializeForm("Post Pending Transaction", new System.Drawing.Size(1100, 750));

            // Post Transactions is added even in read-only mode; only the edit and split buttons
            // depend on that mode.
            toolBar.AddButton("Post Transactions", Icons.Sage.ToBitmap(), postTransactions_Click);

            // Hides the transaction type selector, although LoadPendingTransactions still passes
            // the filter's TransactionType to the query.
            transactionFilterControl1.TransactionTypeFilterVisible = false;

            if (!ComponentManager.IsReadOnlyMode)
            {
                toolBar.AddSeparator();
                toolBar.AddButton("Edit Transaction", Icons.Edit.ToBitmap(), EditRecord);
                toolBar.AddSeparator();
                toolBar.AddButton("Split Lodgement", Icons.Splits.ToBitmap(), SplitLodgement);

                if (Retail.ComponentManager.ParameterInfo.SplitCashLodgement)
                {
                    toolBar.AddSeparator();
                    toolBar.AddButton("Edit Lodgement Split References", Icons.SplitsEdit.ToBitmap(), EditLodgementSplitReferences);
                }
            }

            LoadPendingTransactions();
        }

        /// <summary>
        /// Posted mode loads nothing here; it only resets the filter. The grid fills when the
        /// refresh handler runs LoadPostedTransactions.
        /// </summary>
        private void SetViewPostedLayout()
        {
            InitializeForm("View Posted Transaction", new System.Drawing.Size(1100, 750));
            transactionFilterControl1.SetFilters();
        }

        /// <summary>
        /// Replaces the grid contents with pending detail rows for the filter's current shop, date
        /// range and transaction type.
        /// </summary>
        private void LoadPendingTransactions()
        {
            transactionSummaryGrid1.RefreshGrid(
                TransactionManager.GetPendingTransactionDetails(transactionFilterControl1.SelectedShopID,
                                                              transactionFilterControl1.DateFrom,
                                                              transactionFilterControl1.DateTo, transactionFilterControl1.TransactionType));
        }
        /// <summary>
        /// Posted counterpart of LoadPendingTransactions. It is reached only through the refresh
        /// handler in ViewPosted mode.
        /// </summary>
        private void LoadPostedTransactions()
        {
            transactionSummaryGrid1.RefreshGrid(TransactionManager.GetPostedTransactionDetails(transactionFilterControl1.SelectedShopID,
                                                                                              transactionFilterControl1.DateFrom,
                                                                                              transactionFilterControl1.DateTo, transactionFilterControl1.TransactionType));
        }

        /// <summary>
        /// After confirmation, posts the pending transactions for the selected shop and date range
        /// through TransactionService. The transaction type filter is not passed to the posting
        /// call.
        /// </summary>
        private void postTransactions_Click(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();

                // An empty grid raises an exception, which the catch below reports through
                // HandleError instead of posting.
                if (transactionSummaryGrid1.DataRows.Count == 0)
                {
                    throw new Exception("There is no transactions to post!");
                }

                // Ask for Confirmation
                if (!MyMessageBox.IsConfirmed("Start Sage Posting?"))
                {
                    // Declining returns before any posting; the finally block still restores the
                    // cursor.
                    return;
                }

                var transactionService = new TransactionService();

                var success = transactionService.PostPendingTransaction(transactionFilterControl1.SelectedShopID,
                                                                        transactionFilterControl1.DateFrom, transactionFilterControl1.DateTo);
                // On failure, the service's collected errors are shown in a report dialog with an
                // empty warnings list.
                if (!success)
                {
                    var form = new ProcessErrorWarningForm();
                    form.InitializeForm("Sage Posting Report", transactionService.Errors, new ProcessWarnings());
                    form.ShowDialog();
                }
                
                // The pending list is reloaded whether posting succeeded or failed.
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
        /// Picks the loader from _layout: ViewPosted reads posted details, while ViewPending and
        /// PostPending both read pending ones. It is also called directly after the edit and split
        /// dialogs return OK.
        /// </summary>
        private void transactionFilterControl1_RefreshClick(object sender, EventArgs e)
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
        /// A double-click opens the split dialog when the row's transaction has splits, and the
        /// edit dialog otherwise. In read-only mode it does nothing.
        /// </summary>
        private void GridDoubleClick(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();

                if (ComponentManager.IsReadOnlyMode)
                {
                    return;
                }

                // Clicking a non-data row, such as a header, ends in an error message rather than
                // a lookup.
                if (!transactionSummaryGrid1.IsCurrentRowDataRow())
                {
                    throw new Exception("Please select an item from the list!");
                }

                //Check whether Transaction has Splits
                var transactionID = Convert.ToInt32(transactionSummaryGrid1.CurrentDataRow.Cells["TransactionID"].Value);
                bool hasSplits;
                // The split check returns its answer through the out parameter; its return value
                // is not used.
                TransactionManager.TransactionHasSplits(transactionID, out hasSplits);
                if (hasSplits)
                {
                    SplitLodgement(sender, e);
                }
                else
                {
                    EditRecord(sender, e);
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
        /// Opens EditTransactionForm for the current row and refreshes the grid when that dialog
        /// closes with OK.
        /// </summary>
        private void EditRecord(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();

                if (ComponentManager.IsReadOnlyMode)
                {
                    return;
                }

                if (!transactionSummaryGrid1.IsCurrentRowDataRow())
                {
                    throw new Exception("Please select an item from the list!");
                }

                // In ViewPosted mode, only rows whose IsValueModified cell is true can be opened.
                // Other posted rows are ignored without any message.
                if ((_layout == SageTransactionFormLayoutEnum.ViewPosted) && (Convert.ToBoolean(transactionSummaryGrid1.CurrentDataRow.Cells["IsValueModified"].Value) == false))
                {
                    return;
                }

                var transactionID = Convert.ToInt32(transactionSummaryGrid1.CurrentDataRow.Cells["TransactionID"].Value);

                var form = new EditTransactionForm();
                // The second argument is true exactly when the form is in ViewPosted mode.
                form.InitializeForm(transactionID, (_layout == SageTransactionFormLayoutEnum.ViewPosted));
                if (form.ShowDialog() == DialogResult.OK)
                {
                    transactionFilterControl1_RefreshClick(null, EventArgs.Empty);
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
        /// Fetches the current row's transaction as a posted or pending business object, depending
        /// on _layout, and opens the lodgement split editor on it. A missing record raises an error
        /// naming the ID.
        /// </summary>
        private void SplitLodgement(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();
                if (ComponentManager.IsReadOnlyMode)
                {
                    return;
                }

                if (!transactionSummaryGrid1.IsCurrentRowDataRow())
                {
                    throw new Exception("Please select an item from the list!");
                }

                if (_layout == SageTransactionFormLayoutEnum.ViewPosted)
                {
                    var transactionID = Convert.ToInt32(transactionSummaryGrid1.CurrentDataRow.Cells["TransactionID"].Value);
                    var businessObj = RCPostedTransactions.Fetch(transactionID);
                    if (businessObj == null)
                    {
                        throw new Exception(string.Format("Could not find Posted Transactions with ID: {0}", transactionID));
                    }

                    var form = new EditLodgementSplitForm();
                    form.InitializeForm(businessObj);
                    // The posted branch shows the dialog without refreshing afterwards, unlike the
                    // pending branch below.
                    form.ShowDialog();

                }
                else
                {
                    var transactionID = Convert.ToInt32(transactionSummaryGrid1.CurrentDataRow.Cells["TransactionID"].Value);
                    var businessObj = RCPendingTransactions.Fetch(transactionID);
                    if (businessObj == null)
                    {
                        throw new Exception(string.Format("Could not find Pending Transactions with ID: {0}", transactionID));
                    }

                    var form = new EditLodgementSplitForm();
                    form.InitializeForm(businessObj);
                    if (form.ShowDialog() == DialogResult.OK)
                    {
                        // Passes on the original sender and args; the refresh handler ignores
                        // both.
                        transactionFilterControl1_RefreshClick(sender, e);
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

        /// <summary>
        /// Opens the multi-lodgement split reference editor. It needs no row selection and triggers
        /// no refresh.
        /// </summary>
        private void EditLodgementSplitReferences(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();

                var form = new EditMultiLodgementSplitForm();
                form.InitializeForm();
                form.ShowDialog();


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
    }
}
