/*
 * Lists transaction summaries, one grid row per shop and transaction date, for the filter's shop
 * and date range, optionally limited to pending days. Each public InitializeForm overload goes
 * through InitializeFormInternal, which stores the pending-only flag, builds the toolbar and wires
 * events; the overload then applies filters or loads data. _pendingOnly is the state RefreshData
 * passes to the summary query on every reload. Viewing a row opens SageTransactionForm for that
 * shop and day and reloads afterwards. Deleting removes the selected unposted days and always
 * reloads.
 */
#region

using System;
using System.Windows.Forms;
using Obtaza.PrideLia;
using Obtaza.PrideLia.Retail;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.SageLink;
using Obtaza.PrideLia.Retail.UI.Controls;
using Obtaza.PrideLia.Retail.UI.Grids;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.UI.Forms;
using Obtaza.Windows.Forms;
using Xceed.Grid;

#endregion

namespace Obtaza.PrideLia.Retail.UI.Forms
{
    using ComponentManager = Obtaza.PrideLia.Retail.ComponentManager;

    /// <summary>
    /// Provides functionalities for editing transaction records
    /// </summary>
    public partial class TransactionSummaryForm : ContentFormBase
    {
        /// <summary>
        /// Set by InitializeFormInternal and passed to GetTransactionSummary on every RefreshData
        /// call.
        /// </summary>
        private bool _pendingOnly;

        public TransactionSummaryForm()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Initialises the Form
        /// </summary>
        /// <param name="shopID">The Shop ID</param>
        /// <param name="dateForm">The Start Date</param>
        /// <param name="dateTo">The End Date</param>
        public void InitializeForm(int shopID, DateTime dateForm, DateTime dateTo)
        {
            // Defaults to pending-only, and the four-argument overload always asks for the delete
            // button.
            InitializeForm(shopID, dateForm, dateTo, true);
        }

        /// <summary>
        /// Initialises the Form
        /// </summary>
        /// <param name="shopID">The Shop ID</param>
        /// <param name="dateForm">The Start Date</param>
        /// <param name="dateTo">The End Date</param>
        /// <param name="pendingOnly">Determines whether to show Pending Transactions Only</param>
        public void InitializeForm(int shopID, DateTime dateForm, DateTime dateTo, bool pendingOnly)
        {
            // The delete button is requested, but InitializeFormInternal adds it only when
            // pendingOnly is true and the Sage login has full access.
            InitializeFormInternal(pendingOnly, true);
            transactionFilterControl1.SetFilters(shopID, dateForm, dateTo);
            // Replaces the title that InitializeFormInternal just set.
            Text = "View Imported Transactions";
        }

        /// <summary>
        /// Initialises the Form
        /// </summary>
        /// <param name="date">The Transaction Date</param>
        public void InitializeForm(DateTime date)
        {
            // Neither pending-only nor delete, so the split references button can appear when
            // SplitCashLodgement is on. Shop ID 0 is passed to the filter as it stands.
            InitializeFormInternal(false, false);
            transactionFilterControl1.SetFilters(0, date, date);
            // The title shows the date as day, abbreviated month and two-digit year.
            Text = string.Format("Transaction Summary [{0}]", date.ToString("dd/MMM/yy"));
            transactionSummaryGrid1.ClearGrouping();
        }

        /// <summary>
        /// Initialises the Form
        /// </summary>
        /// <param name="pendingOnly">Determines whether to show Pending Transactions Only</param>
        /// <param name="showDeleteButton">Determines whether a DeleteButton is to be shown</param>
        public void InitializeForm(bool pendingOnly, bool showDeleteButton)
        {
            InitializeFormInternal(pendingOnly, showDeleteButton);
            // Pending-only mode loads at once using the filter's initial values. Otherwise the
            // filter is reset and nothing loads until a refresh.
            if (pendingOnly)
            {
               RefreshData();
            }
            else
            {
                transactionFilterControl1.SetFilters();
            }
        }

        /// <summary>
        /// Initialises the Form
        /// </summary>
        /// <param name="pendingOnly">Determines whether to show Pending Transactions Only</param>
        /// <param name="showDeleteButton">Determines whether a DeleteButton is to be shown</param>
        private void InitializeFormInternal(bool pendingOnly, bool showDeleteButton)
        {
            // Adds toolbar buttons and event subscriptions on every call, so calling it twice on
            // one form would duplicate them.
            _pendingOnly = pendingOnly;
            toolBar.AddGridExtensionButton(transactionSummaryGrid1, ComponentManager.ParameterInfo.ExportPath, "RCTransactionSummary");

            transactionFilterControl1.InitializeControl();
            transactionSummaryGrid1.InitializeGrid();

            toolBar.AddButton("View Details", Icons.ViewDetails.ToBitmap(), ViewDetails);

            if (_pendingOnly)
            {
                Text = "Transaction Summary (Pending Only)";
            }
            else
            {
                Text = "Transaction Summary";
            }

            // The split references button and the delete button never appear together: the first
            // needs showDeleteButton false, the second needs it true.
            if (!showDeleteButton && ComponentManager.ParameterInfo.SplitCashLodgement)
            {
                toolBar.AddSeparator();
                toolBar.AddButton("Edit Lodgement Split References", Icons.SplitsEdit.ToBitmap(),
                                  EditLodgementSplitReferences);
            }

            // Delete needs the delete flag, pending-only mode and a full-access Sage login.
            // Multi-row selection is turned on only here, for DeleteSelected.
            if (showDeleteButton & pendingOnly && SageService.IsFullAccessLogin)
            {
                    toolBar.AddSeparator();
                    toolBar.AddButton("Delete Transactions", Icons.Symbol_Delete.ToBitmap(), DeleteSelected);
                    transactionSummaryGrid1.SelectionMode = SelectionMode.MultiExtended;
            }

            transactionSummaryGrid1.SubscribeToCellDoubleClickEvent(ViewDetails);
            transactionFilterControl1.RefreshClick += transactionFilterControl1_RefreshClick;
        }

        private void transactionFilterControl1_RefreshClick(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();
                RefreshData();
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
        /// Deletes each selected unposted data row by its shop and date. An exception stops the
        /// loop, and the deletions already made stay in place.
        /// </summary>
        private void DeleteSelected(object sender, EventArgs e)
        {
            try
            {
                if (transactionSummaryGrid1.SelectedRows.Count == 0)
                {
                    throw new Exception("Please select an item from the list!");
                }

                if (!MyMessageBox.IsConfirmed("Are you sure you want to delete the selected day(s)?"))
                {
                    return;
                }

                foreach (Row i in transactionSummaryGrid1.SelectedRows)
                {
                    // The exact type comparison skips every selected row whose type is not DataRow
                    // itself.
                    if (i.GetType() != typeof (DataRow))
                    {
                        continue;
                    }
                    var row = (DataRow) i;

                    // Posted days are skipped without a message, so a mixed selection deletes only
                    // the unposted ones.
                    if (Convert.ToBoolean(row.Cells["Posted"].Value))
                    {
                        continue;
                    }

                    var shopID = Convert.ToInt32(row.Cells["ShopID"].Value);
                    var date = Convert.ToDateTime(row.Cells["TransactionDate"].Value);
                    TransactionManager.Delete(shopID, date, true);
                }
            }
            catch (Exception ex)
            {
                HandleError(ex);
            }
            finally
            {
                // The refresh runs in finally, so the grid reloads even after an empty selection,
                // a declined confirmation or a failure.
                transactionFilterControl1_RefreshClick(null, EventArgs.Empty);
                CursorDefault();
            }
        }

        /// <summary>
        /// Opens the multi-lodgement split reference editor; nothing is reloaded after it closes.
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

        /// <summary>
        /// Opens SageTransactionForm for the current row's shop, date and posted state. The summary
        /// reloads once that dialog closes, whatever its result.
        /// </summary>
        private void ViewDetails(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();

                if (!transactionSummaryGrid1.IsCurrentRowDataRow())
                {
                    throw new Exception("Please select an item from the list!");
                }

                var shopID = Convert.ToInt32(transactionSummaryGrid1.CurrentDataRow.Cells["ShopID"].Value);
                var date = Convert.ToDateTime(transactionSummaryGrid1.CurrentDataRow.Cells["TransactionDate"].Value);
                var isPosted = Convert.ToBoolean(transactionSummaryGrid1.CurrentDataRow.Cells["Posted"].Value);

                var form = new SageTransactionForm();
                form.InitializeForm(shopID, date, isPosted);
                form.ShowDialog();
                RefreshData();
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
        /// Queries the summary with the filter's shop and date range and the stored pending-only
        /// flag, replacing the grid contents.
        /// </summary>
        private void RefreshData()
        {
            transactionSummaryGrid1.RefreshGrid(TransactionManager.GetTransactionSummary(transactionFilterControl1.SelectedShopID, transactionFilterControl1.DateFrom, transactionFilterControl1.DateTo, _pendingOnly));
        }
    }
}
