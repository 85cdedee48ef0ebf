/*
 * Lists pending lodgement split records for a shop and date range, lets the user type a receipt
 * reference straight into the grid, and opens a split editor for the selected row's pending
 * transaction. InitializeForm must be called after construction: it builds the toolbar, highlights
 * the ReceiptReference column, sets the date filters, loads the grid and only then wires the
 * refresh, row-edit and activation handlers. Every reload goes through RefreshData, which reads
 * the filter control and the show-edited toggle. Each row is validated and saved on its own as
 * soon as it finishes editing, not in a batch.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Xceed.Grid;
using Xceed.Grid.Editors;
using Obtaza.PrideLia;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.UI;
using Obtaza.PrideLia.UI.Forms;
using Obtaza.PrideLia.UI.Grids;
using Obtaza.PrideLia.Retail;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.Retail.PersistentObjects;
using Obtaza.PrideLia.Retail.UI;
using Obtaza.PrideLia.Retail.UI.Grids;
using Obtaza.Windows.Forms;

namespace Obtaza.PrideLia.Retail.UI.Forms
{
    public class EditMultiLodgementSplitForm : ContentFormBase
    {
        #region Private members
        /// <summary>
        /// Toggle button whose Checked state is passed to the split load as its last argument; its
        /// caption flips between Show and Hide to match.
        /// </summary>
        private ToolStripButton _toolShowEdited;
        /// <summary>
        /// Set in DataRowTemplate_EndingEdit to whether the edited row had unsaved changes just
        /// before it was saved.
        /// </summary>
        private bool _moveToNextRow = false;
        #endregion

        #region Forms Designer Code
        private System.ComponentModel.IContainer components;

        private Obtaza.PrideLia.Retail.UI.Controls.TransactionFilterControl transactionFilterControl1;
        private UI.Grids.LodgementSplitGrid lodgementSplitGrid1;
        private Xceed.Grid.DataRow dataRowTemplate1;
        private Xceed.Grid.GroupByRow groupByRow1;
        private Xceed.Grid.ColumnManagerRow columnManagerRow1;
        #endregion

        #region Constructors
        /// <summary>
        /// Default constructor
        /// </summary>
        public EditMultiLodgementSplitForm()
        {
            this.InitializeComponent();
        }
        #endregion

        #region Public methods
        /// <summary>
        /// This procedure initialize the memebers of this form
        /// </summary>
        public void InitializeForm()
        {
            base.InitializeForm("Edit Pending Lodgement Splits References", Obtaza.PrideLia.UI.ComponentManager.GetScreenSize(Obtaza.PrideLia.UI.ComponentManager.ScreenSizeEnum.Medium, 750, 1000));

            // Add toolbutons/extensions
            this.toolBar.AddGridExtensionButton(this.lodgementSplitGrid1,
                Retail.ComponentManager.ParameterInfo.ExportPath, "LodgementSplit");
            // CheckOnClick, set just below, makes the button keep a pressed state, so Checked
            // works as an on/off toggle rather than a one-shot click.
            this._toolShowEdited = this.toolBar.AddButton("Show items already edited", 
                Obtaza.PrideLia.Resources.Icons.Edit.ToBitmap(),
                new System.EventHandler(toolShowEdited_Click));
            this._toolShowEdited.CheckOnClick = true;
            this.toolBar.AddSeparator();
            this.toolBar.AddButton("Split Lodgement", Icons.Splits.ToBitmap(), 
                new EventHandler(SplitLodgement));


            this.transactionFilterControl1.InitializeControl();
            this.lodgementSplitGrid1.InitializeGrid(true);

            // Highlight some columns
            this.lodgementSplitGrid1.Columns["ReceiptReference"].ReadOnly = false;
            // The grid is read-only by default in the designer, so ReceiptReference, opened for
            // editing just above, is the only column the user can type into; the yellow background
            // and bold blue text mark it as that column.
            this.lodgementSplitGrid1.Columns["ReceiptReference"].BackColor = System.Drawing.Color.Yellow;
            this.lodgementSplitGrid1.Columns["ReceiptReference"].ForeColor = System.Drawing.Color.Blue;
            this.lodgementSplitGrid1.Columns["ReceiptReference"].Font = new Font(
                this.lodgementSplitGrid1.Columns["ReceiptReference"].Font, FontStyle.Bold);

            // Set default filters
            DateTime today = Obtaza.PrideLia.DemoHelper.GetDemoTodayDate();
            // The range runs from the first of the month to the given date, e.g. a date of 17
            // March gives 1 March to 17 March.
            DateTime firstDayOfTheMonth = new DateTime(today.Year, today.Month, 1);
            // The transaction type is fixed to Lodgement; the designer hides the type filter, so
            // the user cannot change it.
            this.transactionFilterControl1.SetFilters(0, firstDayOfTheMonth, 
                today, TransactionTypeEnum.Lodgement);

            // Load grid
            this.RefreshData();

            // These handlers are attached only after the first load; calling InitializeForm a
            // second time would attach each of them again.
            this.transactionFilterControl1.RefreshClick +=
                                new Obtaza.PrideLia.Retail.UI.Controls.RefreshClickEventHandler(
                                this.transactionFilterControl1_RefreshClick);
            this.lodgementSplitGrid1.DataRowTemplate.EndingEdit +=
                                                new CancelEventHandler(DataRowTemplate_EndingEdit);
            this.Activated += new System.EventHandler(this.EditMultiLodgementSplitForm_Activated);

        }


        /// <summary>
        /// Resizes the shop lookup whenever the form becomes active; any exception is swallowed so
        /// that activation never raises an error dialog.
        /// </summary>
        private void EditMultiLodgementSplitForm_Activated(object sender, System.EventArgs e)
        {
            try
            {
                this.transactionFilterControl1.ResizeShopLookup();
            }
            catch (System.Exception)
            { }
        }

        #endregion

        #region Event Handlers

        /// <summary>
        /// Flips the caption to match the new Checked state, then reloads so the include-edited
        /// flag takes effect.
        /// </summary>
        private void toolShowEdited_Click(object sender, System.EventArgs e)
        {
            try
            {
                base.CursorBusy();
                if (this._toolShowEdited.Checked)
                    this._toolShowEdited.Text = "Hide items already edited";
                else
                    this._toolShowEdited.Text = "Show items already edited";
                this.RefreshData();

            }
            catch (Exception ex)
            {
                base.HandleError(ex);
            }
            finally
            {
                base.CursorDefault();
            }
        }


        /// <summary>
        /// Runs when a grid row leaves edit mode and saves the split record behind it. An empty
        /// reference is rejected, and any failure, including a failed Update, sets e.Cancel so the
        /// row stays in edit mode with the user's input kept while the error is shown.
        /// </summary>
        private void DataRowTemplate_EndingEdit(object sender, System.ComponentModel.CancelEventArgs e)
        {
            try
            {
                base.CursorBusy();
                RCPendingLodegmentSplit splits = (RCPendingLodegmentSplit)((Xceed.Grid.DataRow)sender).SourceObject;

                if (string.IsNullOrEmpty(splits.ReceiptReference))
                    throw new Exception("Please specify a reference!");

                // The dirty flag is read before Update, so it reflects whether the user actually
                // changed anything in this edit.
                this._moveToNextRow = splits.IsDirty;
                splits.Update();
            }
            catch (Exception ex)
            {
                e.Cancel = true;
                base.HandleError(ex);
            }
            finally
            {
                base.CursorDefault();
            }
        }

        private void transactionFilterControl1_RefreshClick(object sender, System.EventArgs e)
        {
            try
            {
                base.CursorBusy();
                this.RefreshData();
            }
            catch (Exception ex)
            {
                base.HandleError(ex);
            }
            finally
            {
                base.CursorDefault();
            }
        }

        #endregion

        #region Private methods
        /// <summary>
        /// Does nothing in read-only mode and requires a data row to be selected. The row's ShopID,
        /// TransactionDate and TransactionTypeLinkID cells are the keys used to load the matching
        /// pending transaction, whose First record is passed to a modal EditLodgementSplitForm.
        /// </summary>
        private void SplitLodgement(object sender, EventArgs e)
        {
            try
            {
                base.CursorBusy();
                if (Obtaza.PrideLia.ComponentManager.IsReadOnlyMode)
                    return;
                else if (!this.lodgementSplitGrid1.IsCurrentRowDataRow())
                    throw new Exception("Please select an item from the list!");

                RCPendingLodegmentSplit split = (RCPendingLodegmentSplit)
                    this.lodgementSplitGrid1.CurrentDataRow.SourceObject;

                int shop = Convert.ToInt32(this.lodgementSplitGrid1.CurrentDataRow.Cells["ShopID"].Value);
                DateTime transactionDate = 
                    Convert.ToDateTime(this.lodgementSplitGrid1.CurrentDataRow.Cells["TransactionDate"].Value);
                int transactionTypeLinkID = 
                    Convert.ToInt32(this.lodgementSplitGrid1.CurrentDataRow.Cells["TransactionTypeLinkID"].Value);

                RCPendingTransactions pendingTrans = new RCPendingTransactions();
                // A false result from Load means no record matched the three keys; the message
                // repeats them so the row can be traced.
                if (!pendingTrans.Load(shop, transactionDate, transactionTypeLinkID))
                    throw new Exception(string.Format(
                        "RCPendingTransaction Record not found for Shop ID: {0}; Tran. Date: {1}; Tran. Type Link ID: {2}",
                        shop, transactionDate, transactionTypeLinkID));

                EditLodgementSplitForm editSplitForm = new EditLodgementSplitForm();
                editSplitForm.InitializeForm(pendingTrans.First);
                // The list is reloaded only when the dialog returns OK; reusing the refresh
                // handler also gives the busy cursor and error handling.
                if (editSplitForm.ShowDialog() == DialogResult.OK)
                    this.transactionFilterControl1_RefreshClick(sender, e);

            }
            catch (Exception ex)
            {
                base.HandleError(ex);
            }
            finally
            {
                base.CursorDefault();
            }
        }

        /// <summary>
        /// Rebuilds the grid from a fresh load using the filter's shop, date range and the
        /// show-edited toggle. EndEdits runs first so that any cell edit in progress is closed
        /// before the grid's contents are replaced.
        /// </summary>
        private void RefreshData()
        {
            try
            {
                base.CursorBusy();
                this.lodgementSplitGrid1.EndEdits();
                RCPendingLodegmentSplits splits = new RCPendingLodegmentSplits();
                splits.Load(this.transactionFilterControl1.SelectedShopID,
                    this.transactionFilterControl1.DateFrom,
                    this.transactionFilterControl1.DateTo,
                    this._toolShowEdited.Checked);
                this.lodgementSplitGrid1.RefreshGrid(splits);

            }
            catch (Exception ex)
            {
                base.HandleError(ex);
            }
            finally
            {
                base.CursorDefault();
            }
        }
        #endregion

        #region Windows Form Designer generated code
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The filter control is docked at the top and the grid fills the rest of the panel. The
        /// grid has no insertion row and is read-only until InitializeForm opens one column.
        /// </summary>
        private void InitializeComponent()
        {
            this.lodgementSplitGrid1 = new UI.Grids.LodgementSplitGrid();
            this.dataRowTemplate1 = new Xceed.Grid.DataRow();
            this.groupByRow1 = new Xceed.Grid.GroupByRow();
            this.columnManagerRow1 = new Xceed.Grid.ColumnManagerRow();
            this.transactionFilterControl1 = new Obtaza.PrideLia.Retail.UI.Controls.TransactionFilterControl();
            ((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).BeginInit();
            this.mainContainerPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.lodgementSplitGrid1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).BeginInit();
            this.SuspendLayout();
            // 
            // dialogButtonPanel
            // 
            this.dialogButtonPanel.Size = new System.Drawing.Size(684, 29);
            // 
            // mainContainerPanel
            // 
            this.mainContainerPanel.Controls.Add(this.lodgementSplitGrid1);
            this.mainContainerPanel.Controls.Add(this.transactionFilterControl1);
            this.mainContainerPanel.Size = new System.Drawing.Size(684, 587);
            // 
            // lodgementSplitGrid1
            // 
            this.lodgementSplitGrid1.DataRowTemplate = this.dataRowTemplate1;
            this.lodgementSplitGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lodgementSplitGrid1.FixedHeaderRows.AddRange(new Xceed.Grid.Row[] {
            this.groupByRow1,
            this.columnManagerRow1});
            this.lodgementSplitGrid1.GroupByRowBaseColor = System.Drawing.Color.FromArgb(((int)(((byte)(99)))), ((int)(((byte)(177)))), ((int)(((byte)(177)))));
            this.lodgementSplitGrid1.GroupByRowVisible = true;
            this.lodgementSplitGrid1.InsertionRow = null;
            this.lodgementSplitGrid1.IsReadOnly = true;
            this.lodgementSplitGrid1.Location = new System.Drawing.Point(2, 41);
            this.lodgementSplitGrid1.Name = "lodgementSplitGrid1";
            this.lodgementSplitGrid1.Size = new System.Drawing.Size(680, 544);
            this.lodgementSplitGrid1.TabIndex = 3;
            // 
            // transactionFilterControl1
            // 
            this.transactionFilterControl1.BackColor = System.Drawing.Color.Transparent;
            this.transactionFilterControl1.Dock = System.Windows.Forms.DockStyle.Top;
            this.transactionFilterControl1.Location = new System.Drawing.Point(2, 2);
            this.transactionFilterControl1.Name = "transactionFilterControl1";
            this.transactionFilterControl1.Size = new System.Drawing.Size(680, 39);
            this.transactionFilterControl1.TabIndex = 2;
            this.transactionFilterControl1.TransactionTypeFilterVisible = false;
            // 
            // EditMultiLodgementSplitForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(684, 662);
            this.Name = "EditMultiLodgementSplitForm";
            this.Text = "EditMultiLodgementSplitForm";
            ((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).EndInit();
            this.mainContainerPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.lodgementSplitGrid1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
    }
}
