/*
 * Lists the shops of one automated sales import run in a read-only grid and lets the user drill
 * into a shop's per-day log. InitializeForm, called after construction, fills the toolbar and grid
 * from the run log, hooks the grid's cell double-click to open AutoImportLogShopDayForm modally
 * for the current shop, clears the initial selection and subscribes to Activated. Errors raised
 * while opening the drill-down go to HandleError, and the busy cursor is reset on every path.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using Xceed.Grid;
using static SageL50Shell.Core.Component;

using Obtaza.PrideLia.UI;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.UI.Forms;

namespace Obtaza.PrideLia.Retail.UI.Forms
{
    public class AutoImportLogShopForm : Obtaza.PrideLia.UI.Forms.ContentFormBase
    {
        #region Constructors
        public AutoImportLogShopForm() : base()
        {
            InitializeComponent();
        }
        #endregion

        #region Methods

        /// <summary>
        /// Each call adds another label, export button, double-click handler and Activated handler,
        /// so it is meant to run once per form.
        /// </summary>
        public void InitializeForm(Obtaza.PrideLia.Retail.BusinessObjects.RCAutoImportLog log)
        {            
            this.Text = "Automated Sales Import Report";

            this.Size = Obtaza.PrideLia.UI.ComponentManager.GetScreenSize(Obtaza.PrideLia.UI.ComponentManager.ScreenSizeEnum.Medium);

            ToolStripLabel description = this.toolBar.AddLabel(System.Windows.Forms.ToolStripItemAlignment.Left, System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText, log.Description, string.Empty, log.Icon);
            description.Font = new Font(description.Font.FontFamily, 11, FontStyle.Bold);
            // Only Success shows teal; any other status shows red.
            if (log.Status == Obtaza.PrideLia.Retail.DTS.AutoImportLogStatusEnum.Success)
            {
                description.ForeColor = Color.Teal;
            }
            else
            {
                description.ForeColor = Color.Red;
            }

            // Add buttons to toolbar
            this.toolBar.AddGridExtensionButton(this.salesImportServiceFileGrid1, Retail.ComponentManager.ParameterInfo.ExportPath, "AutomatedImportReport");

            this.salesImportServiceFileGrid1.InitializeGrid();

            // The rows come from log.LogShops; CurrentAutoImportLogShop in the double-click
            // handler is read from this grid.
            this.salesImportServiceFileGrid1.RefreshGrid(log.LogShops);

            // Wireup so that we can zoom into file review
            this.salesImportServiceFileGrid1.SubscribeToCellDoubleClickEvent(new Obtaza.Windows.Forms.XGrid.XGridControl.CellDoubleClickEventHandler(grid_DoubleClick));

            // Cleared after the rows load so no shop row starts selected.
            this.salesImportServiceFileGrid1.SelectedRows.Clear();

            // Subscribed last; from then on every activation resets TopMost.
            this.Activated += new EventHandler(RCAutoImportLogShopForm_Activated);
        }


        /// <summary>
        /// The form itself has EMC not on top by default, thus if you launch this from another app
        /// then once this form is closed it will be obscured behind EMC! Thus everytime this form
        /// is activate make sure its not on top!!
        /// </summary>
        private void RCAutoImportLogShopForm_Activated(object sender, EventArgs e)
        {
            try
            {
                // Any exception from setting TopMost is caught and dropped, so activation never
                // raises an error.
                this.TopMost = false;
            }
            catch (Exception) {}
        }

        private void grid_DoubleClick(object sender, EventArgs e)
        {
            try
            {
                // The busy cursor is set before the null check; the early return below still
                // passes through finally, which restores it.
                this.CursorBusy();

                // With no current shop row the handler does nothing.
                if (this.salesImportServiceFileGrid1.CurrentAutoImportLogShop == null) return;

                AutoImportLogShopDayForm form = new AutoImportLogShopDayForm();
                // Throws when the shop has no day entries; the catch below reports that through
                // HandleError instead of opening an empty dialog.
                form.InitializeForm(this.salesImportServiceFileGrid1.CurrentAutoImportLogShop);
                // ShowDialog blocks until the day form closes, so the busy cursor stays on this
                // form until then.
                form.ShowDialog();
            }
            catch (Exception ex)
            {
                HandleError(ex);
            }
            finally
            {
                this.CursorDefault();
            }
        }

        #endregion

        #region Disposing

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion
        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.salesImportServiceFileGrid1 = new Obtaza.PrideLia.Retail.UI.Grids.AutoImportLogShopGrid();
            this.dataRowTemplate1 = new Xceed.Grid.DataRow();
            this.groupByRow1 = new Xceed.Grid.GroupByRow();
            this.columnManagerRow1 = new Xceed.Grid.ColumnManagerRow();
            ((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).BeginInit();
            this.mainContainerPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.salesImportServiceFileGrid1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).BeginInit();
            this.SuspendLayout();
            // 
            // mainContainerPanel
            // 
            this.mainContainerPanel.Controls.Add(this.salesImportServiceFileGrid1);
            // 
            // salesImportServiceFileGrid1
            // 
            this.salesImportServiceFileGrid1.DataRowTemplate = this.dataRowTemplate1;
            this.salesImportServiceFileGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.salesImportServiceFileGrid1.FixedHeaderRows.Add(this.groupByRow1);
            this.salesImportServiceFileGrid1.FixedHeaderRows.Add(this.columnManagerRow1);
            this.salesImportServiceFileGrid1.GroupByRowBaseColor = System.Drawing.Color.FromArgb(((int)(((byte)(99)))), ((int)(((byte)(177)))), ((int)(((byte)(177)))));
            this.salesImportServiceFileGrid1.GroupByRowVisible = true;
            this.salesImportServiceFileGrid1.InsertionRow = null;
            this.salesImportServiceFileGrid1.IsReadOnly = true;
            this.salesImportServiceFileGrid1.Location = new System.Drawing.Point(2, 2);
            this.salesImportServiceFileGrid1.Name = "salesImportServiceFileGrid1";
            this.salesImportServiceFileGrid1.Size = new System.Drawing.Size(880, 583);
            this.salesImportServiceFileGrid1.TabIndex = 1;
            // 
            // AutoImportLogShopForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(884, 662);
            this.Name = "AutoImportLogShopForm";
            this.Text = "SalesImportServiceLogForm";
            ((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).EndInit();
            this.mainContainerPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.salesImportServiceFileGrid1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

        #region Store Items declarations
        /// <summary>
        /// Never assigned here, so Dispose only calls the base.
        /// </summary>
        System.ComponentModel.IContainer components = null;
        private Obtaza.PrideLia.Retail.UI.Grids.AutoImportLogShopGrid salesImportServiceFileGrid1;
        private Xceed.Grid.DataRow dataRowTemplate1;
        private Xceed.Grid.GroupByRow groupByRow1;
        private Xceed.Grid.ColumnManagerRow columnManagerRow1;
        #endregion

    }
}
