/*
 * Shows the per-shop alternative mappings of one transaction type link and, unless opened
 * read-only, lets the user remove them. InitializeForm must be called before the form is shown; it
 * refuses a link whose row state is still Added and asks for it to be saved first. New grid rows
 * take the parent link's nominal code and bank account as defaults. Removal deletes the mapping by
 * its ID and then drops it from the link's ShopLinks collection. Closing the form ends any grid
 * edit in progress and ignores failures.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using Xceed.Grid;
using Xceed.Grid.Editors;
using DevExpress.XtraEditors;
using Obtaza.PrideLia;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.UI;
using Obtaza.PrideLia.UI.Controls;
using Obtaza.PrideLia.UI.Forms;
using Obtaza.Windows.Forms;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.Retail.PersistentObjects;
using Obtaza.PrideLia.Retail.UI.Grids;

namespace Obtaza.PrideLia.Retail.UI.Forms
{
    public class ManageTransactionTypeLinkShopForm : ContentFormBase
    {
        #region Private members
        /// <summary>
        /// The link whose shop mappings are listed; set in InitializeForm and read by the add-row
        /// and remove handlers.
        /// </summary>
        private RCTransactionTypeLink _tranLink;
        #endregion

        #region Windows Form Designer generated code
        private System.ComponentModel.IContainer components;

        private DevExpress.XtraEditors.GroupControl groupControl1;
        private UI.Grids.TransactionTypeLinkShopGrid transactionTypeLinkShopGrid1;
        private Xceed.Grid.DataRow dataRowTemplate1;
        private Xceed.Grid.GroupByRow groupByRow1;
        private Xceed.Grid.ColumnManagerRow columnManagerRow1;
        #endregion

        #region Constructors
        /// <summary>
        /// Default constructor
        /// </summary>
        public ManageTransactionTypeLinkShopForm()
        {
            this.InitializeComponent();
        }
        #endregion

        #region Public methods
        /// <summary>
        /// This procedure initializes this form.
        /// </summary>
        public void InitializeForm(RCTransactionTypeLink tranLink, bool isReadOnly)
        {
            this._tranLink = tranLink;
            // This check runs before any title, toolbar or grid setup, so a rejected link throws
            // to the caller with the form left unconfigured.
            if (this._tranLink.RowState == DataRowState.Added)
                throw new Exception("You need to save the settings before entering alternative mappings");

            this.Size = Obtaza.PrideLia.UI.ComponentManager.GetScreenSize(Obtaza.PrideLia.UI.ComponentManager.ScreenSizeEnum.Medium, 700, 500);
            this.Text = "Alternative Mapping Details by Restaurant";
            this.groupControl1.Text = this.Text;

            this.toolBar.AddLabel(ToolStripItemAlignment.Left, ToolStripItemDisplayStyle.ImageAndText,
                string.Format("Alternative Mappings by Restaurant [{0} - {1}]",
                tranLink.TransactionType, tranLink.Description), string.Empty,
                Obtaza.PrideLia.Resources.Icons.Mapping.ToBitmap());

            // The Remove button is only added for editable use; no other way to delete a mapping
            // is shown here.
            if (!isReadOnly)
                this.toolBar.AddButton(ToolStripItemAlignment.Right, ToolStripItemDisplayStyle.ImageAndText,
                    "Remove Selected", string.Empty, Obtaza.PrideLia.Resources.Icons.Symbol_Delete.ToBitmap(),
                    new EventHandler(this._toolBar_RemoveSelected));

            this.transactionTypeLinkShopGrid1.InitializeGrid(tranLink, isReadOnly);
            // This replaces the OkCancel layout set in the designer, leaving a single Close
            // button.
            base.dialogButtonPanel.ButtonLayout = DialogButtonPanelLayoutEnum.CloseButtonOnly;

            // The handlers are attached at the end of setup; calling InitializeForm twice would
            // attach them twice.
            this.transactionTypeLinkShopGrid1.AddingDataRow += 
                new AddingDataRowEventHandler(this.transactionTypeLinkShopGrid1_AddingDataRow);
            this.FormClosing += new FormClosingEventHandler(
                this.ManageTransactionTypeLinkShopForm_FormClosing);
        }

        /// <summary>
        /// Ends pending grid edits as the form closes; exceptions are swallowed and e.Cancel is
        /// never set, so closing is never blocked.
        /// </summary>
        private void ManageTransactionTypeLinkShopForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                this.CursorBusy();
                this.transactionTypeLinkShopGrid1.EndEdits();
            }
            catch (Exception)
            {}
            finally
            {
                this.CursorDefault();
            }
        }

        #endregion

        #region Event Handlers

        /// <summary>
        /// Copies SageNominalCode and BankAccountNumber from the parent link onto each new shop
        /// row, so a new mapping starts with the link's own accounting details.
        /// </summary>
        private void transactionTypeLinkShopGrid1_AddingDataRow(object sender, Xceed.Grid.AddingDataRowEventArgs e)
        {
            try
            {
                base.CursorBusy();
                RCTransactionTypeLinkShop tranLinkShop = (RCTransactionTypeLinkShop)e.DataRow.SourceObject;
                tranLinkShop.SageNominalCode = this._tranLink.SageNominalCode;
                tranLinkShop.BankAccountNumber = this._tranLink.BankAccountNumber;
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
        /// Requires a selected mapping and a confirmation naming the link's type, description and
        /// shop. The {3} placeholder is Environment.NewLine used twice, which puts a blank line
        /// before the NOTE.
        /// </summary>
        private void _toolBar_RemoveSelected(object sender, System.EventArgs e)
        {
            try
            {
                base.CursorBusy();
                if (this.transactionTypeLinkShopGrid1.CurrentTransactionTypeLinkShop == null)
                    throw new Exception("There is no item selected on the grid!");

                else if (!MyMessageBox.IsConfirmed(
                    string.Format("Are you sure you want to delete alternative mapping for [{0} {1}] - shop {2}{3}{3}NOTE: This action cannot be undone!",
                    this._tranLink.TransactionType, this._tranLink.Description,
                    this.transactionTypeLinkShopGrid1.CurrentTransactionTypeLinkShop.Shop.ToString(),
                    Environment.NewLine)))
                    return;

                // The stored mapping is deleted by ID before the object is removed from the
                // in-memory collection; if Delete throws, Remove is skipped and the row stays in
                // the list.
                this._tranLink.ShopLinks.Delete(this.transactionTypeLinkShopGrid1.CurrentTransactionTypeLinkShop.TransactionTypeLinkShopID);
                this._tranLink.ShopLinks.Remove(this.transactionTypeLinkShopGrid1.CurrentTransactionTypeLinkShop);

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
        #endregion

        #region Clean up any resources being used.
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
        /// The group control fills the main panel and holds the grid. Both the grid's read-only
        /// flag and the OkCancel button layout set here are later overridden by InitializeForm.
        /// </summary>
        private void InitializeComponent()
        {
            this.groupControl1 = new DevExpress.XtraEditors.GroupControl();
            this.transactionTypeLinkShopGrid1 = new Obtaza.PrideLia.Retail.UI.Grids.TransactionTypeLinkShopGrid();
            this.groupByRow1 = new Xceed.Grid.GroupByRow();
            this.columnManagerRow1 = new Xceed.Grid.ColumnManagerRow();
            this.dataRowTemplate1 = new Xceed.Grid.DataRow();
            ((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).BeginInit();
            this.mainContainerPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).BeginInit();
            this.groupControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.transactionTypeLinkShopGrid1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).BeginInit();
            this.SuspendLayout();
            // 
            // dialogButtonPanel
            // 
            this.dialogButtonPanel.ButtonLayout = Obtaza.PrideLia.UI.Controls.DialogButtonPanelLayoutEnum.OkCancel;
            this.dialogButtonPanel.Location = new System.Drawing.Point(0, 333);
            this.dialogButtonPanel.Size = new System.Drawing.Size(484, 29);
            // 
            // mainContainerPanel
            // 
            this.mainContainerPanel.Controls.Add(this.groupControl1);
            this.mainContainerPanel.Size = new System.Drawing.Size(484, 287);
            // 
            // groupControl1
            // 
            this.groupControl1.Controls.Add(this.transactionTypeLinkShopGrid1);
            this.groupControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupControl1.Location = new System.Drawing.Point(2, 2);
            this.groupControl1.Name = "groupControl1";
            this.groupControl1.Size = new System.Drawing.Size(480, 283);
            this.groupControl1.TabIndex = 0;
            this.groupControl1.Text = "Alternative Accounting Details by Shop";
            // 
            // transactionTypeLinkShopGrid1
            // 
            this.transactionTypeLinkShopGrid1.DataRowTemplate = this.dataRowTemplate1;
            this.transactionTypeLinkShopGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.transactionTypeLinkShopGrid1.FixedHeaderRows.AddRange(new Xceed.Grid.Row[] {
            this.groupByRow1,
            this.columnManagerRow1});
            this.transactionTypeLinkShopGrid1.GroupByRowBaseColor = System.Drawing.Color.FromArgb(((int)(((byte)(99)))), ((int)(((byte)(177)))), ((int)(((byte)(177)))));
            this.transactionTypeLinkShopGrid1.GroupByRowVisible = true;
            this.transactionTypeLinkShopGrid1.InsertionRow = null;
            this.transactionTypeLinkShopGrid1.IsReadOnly = true;
            this.transactionTypeLinkShopGrid1.Location = new System.Drawing.Point(2, 22);
            this.transactionTypeLinkShopGrid1.Name = "transactionTypeLinkShopGrid1";
            this.transactionTypeLinkShopGrid1.Size = new System.Drawing.Size(476, 259);
            this.transactionTypeLinkShopGrid1.TabIndex = 0;
            // 
            // ManageTransactionTypeLinkShopForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(484, 362);
            this.Name = "ManageTransactionTypeLinkShopForm";
            this.Text = "ManageTransactionTypeLinkShopForm";
            ((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).EndInit();
            this.mainContainerPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).EndInit();
            this.groupControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.transactionTypeLinkShopGrid1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

      
    }
}
