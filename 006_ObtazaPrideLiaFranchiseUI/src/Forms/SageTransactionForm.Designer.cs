namespace Obtaza.PrideLia.Franchise.UI.Forms
{
    partial class SageTransactionForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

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

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.xtraTabControl1 = new DevExpress.XtraTab.XtraTabControl();
            this.xtraTabPage3 = new DevExpress.XtraTab.XtraTabPage();
            this.fcSupplierInvoiceGrid1 = new Obtaza.PrideLia.Franchise.UI.Grids.FCSupplierInvoiceGrid();
            this.dataRowTemplate2 = new Xceed.Grid.DataRow();
            this.groupByRow2 = new Xceed.Grid.GroupByRow();
            this.columnManagerRow2 = new Xceed.Grid.ColumnManagerRow();
            this.xtraTabPage1 = new DevExpress.XtraTab.XtraTabPage();
            this.documentsViewerControl1 = new Obtaza.PrideLia.Franchise.UI.Controls.DocumentsViewerControl();
            this.xtraTabPage2 = new DevExpress.XtraTab.XtraTabPage();
            this.documentDrillDownGrid1 = new Obtaza.PrideLia.Franchise.UI.Grids.DocumentDrillDownGrid();
            this.dataRowTemplate1 = new Xceed.Grid.DataRow();
            this.groupByRow1 = new Xceed.Grid.GroupByRow();
            this.columnManagerRow1 = new Xceed.Grid.ColumnManagerRow();
            this.transactionFilterControl1 = new Obtaza.PrideLia.Franchise.UI.Controls.TransactionFilterControl();
            ((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).BeginInit();
            this.mainContainerPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.xtraTabControl1)).BeginInit();
            this.xtraTabControl1.SuspendLayout();
            this.xtraTabPage3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.fcSupplierInvoiceGrid1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow2)).BeginInit();
            this.xtraTabPage1.SuspendLayout();
            this.xtraTabPage2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.documentDrillDownGrid1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).BeginInit();
            this.SuspendLayout();
            // 
            // mainContainerPanel
            // 
            this.mainContainerPanel.Controls.Add(this.xtraTabControl1);
            this.mainContainerPanel.Controls.Add(this.transactionFilterControl1);
            // 
            // xtraTabControl1
            // 
            this.xtraTabControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.xtraTabControl1.Location = new System.Drawing.Point(2, 41);
            this.xtraTabControl1.Name = "xtraTabControl1";
            this.xtraTabControl1.SelectedTabPage = this.xtraTabPage1;
            this.xtraTabControl1.Size = new System.Drawing.Size(880, 544);
            this.xtraTabControl1.TabIndex = 2;
            this.xtraTabControl1.TabPages.AddRange(new DevExpress.XtraTab.XtraTabPage[] {
            this.xtraTabPage1,
            this.xtraTabPage2,
            this.xtraTabPage3});
            // 
            // xtraTabPage3
            // 
            this.xtraTabPage3.Controls.Add(this.fcSupplierInvoiceGrid1);
            this.xtraTabPage3.Name = "xtraTabPage3";
            this.xtraTabPage3.Size = new System.Drawing.Size(873, 515);
            this.xtraTabPage3.Text = "Pending Supplier Invoices";
            // 
            // fcSupplierInvoiceGrid1
            // 
            this.fcSupplierInvoiceGrid1.DataRowTemplate = this.dataRowTemplate2;
            this.fcSupplierInvoiceGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.fcSupplierInvoiceGrid1.FixedHeaderRows.Add(this.groupByRow2);
            this.fcSupplierInvoiceGrid1.FixedHeaderRows.Add(this.columnManagerRow2);
            this.fcSupplierInvoiceGrid1.GroupByRowBaseColor = System.Drawing.Color.FromArgb(((int)(((byte)(99)))), ((int)(((byte)(177)))), ((int)(((byte)(177)))));
            this.fcSupplierInvoiceGrid1.GroupByRowVisible = true;
            this.fcSupplierInvoiceGrid1.InsertionRow = null;
            this.fcSupplierInvoiceGrid1.IsReadOnly = true;
            this.fcSupplierInvoiceGrid1.Location = new System.Drawing.Point(0, 0);
            this.fcSupplierInvoiceGrid1.Name = "fcSupplierInvoiceGrid1";
            this.fcSupplierInvoiceGrid1.Size = new System.Drawing.Size(873, 515);
            this.fcSupplierInvoiceGrid1.TabIndex = 0;
            // 
            // xtraTabPage1
            // 
            this.xtraTabPage1.Controls.Add(this.documentsViewerControl1);
            this.xtraTabPage1.Name = "xtraTabPage1";
            this.xtraTabPage1.Size = new System.Drawing.Size(873, 515);
            this.xtraTabPage1.Text = "Pending Documents";
            // 
            // documentsViewerControl1
            // 
            this.documentsViewerControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.documentsViewerControl1.Location = new System.Drawing.Point(0, 0);
            this.documentsViewerControl1.Name = "documentsViewerControl1";
            this.documentsViewerControl1.Size = new System.Drawing.Size(873, 515);
            this.documentsViewerControl1.TabIndex = 0;
            // 
            // xtraTabPage2
            // 
            this.xtraTabPage2.Controls.Add(this.documentDrillDownGrid1);
            this.xtraTabPage2.Name = "xtraTabPage2";
            this.xtraTabPage2.Size = new System.Drawing.Size(873, 515);
            this.xtraTabPage2.Text = "Sage Nominal && Tax Drill Down";
            // 
            // documentDrillDownGrid1
            // 
            this.documentDrillDownGrid1.DataRowTemplate = this.dataRowTemplate1;
            this.documentDrillDownGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.documentDrillDownGrid1.FixedHeaderRows.Add(this.groupByRow1);
            this.documentDrillDownGrid1.FixedHeaderRows.Add(this.columnManagerRow1);
            this.documentDrillDownGrid1.GroupByRowBaseColor = System.Drawing.Color.FromArgb(((int)(((byte)(99)))), ((int)(((byte)(177)))), ((int)(((byte)(177)))));
            this.documentDrillDownGrid1.GroupByRowVisible = true;
            this.documentDrillDownGrid1.InsertionRow = null;
            this.documentDrillDownGrid1.IsReadOnly = true;
            this.documentDrillDownGrid1.Location = new System.Drawing.Point(0, 0);
            this.documentDrillDownGrid1.Name = "documentDrillDownGrid1";
            this.documentDrillDownGrid1.Size = new System.Drawing.Size(873, 515);
            this.documentDrillDownGrid1.TabIndex = 0;
            // 
            // transactionFilterControl1
            // 
            this.transactionFilterControl1.BackColor = System.Drawing.Color.Transparent;
            this.transactionFilterControl1.Dock = System.Windows.Forms.DockStyle.Top;
            this.transactionFilterControl1.Location = new System.Drawing.Point(2, 2);
            this.transactionFilterControl1.Name = "transactionFilterControl1";
            this.transactionFilterControl1.Size = new System.Drawing.Size(880, 39);
            this.transactionFilterControl1.TabIndex = 3;
            // 
            // SageTransactionForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(884, 662);
            this.Name = "SageTransactionForm";
            this.Text = "SageTransactionForm";
            ((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).EndInit();
            this.mainContainerPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.xtraTabControl1)).EndInit();
            this.xtraTabControl1.ResumeLayout(false);
            this.xtraTabPage3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.fcSupplierInvoiceGrid1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow2)).EndInit();
            this.xtraTabPage1.ResumeLayout(false);
            this.xtraTabPage2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.documentDrillDownGrid1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private DevExpress.XtraTab.XtraTabControl xtraTabControl1;
        private DevExpress.XtraTab.XtraTabPage xtraTabPage1;
        private DevExpress.XtraTab.XtraTabPage xtraTabPage2;
        private Obtaza.PrideLia.Franchise.UI.Controls.DocumentsViewerControl documentsViewerControl1;
        private Obtaza.PrideLia.Franchise.UI.Grids.DocumentDrillDownGrid documentDrillDownGrid1;
        private Xceed.Grid.DataRow dataRowTemplate1;
        private Xceed.Grid.GroupByRow groupByRow1;
        private Xceed.Grid.ColumnManagerRow columnManagerRow1;
        private DevExpress.XtraTab.XtraTabPage xtraTabPage3;
        private Obtaza.PrideLia.Franchise.UI.Grids.FCSupplierInvoiceGrid fcSupplierInvoiceGrid1;
        private Xceed.Grid.DataRow dataRowTemplate2;
        private Xceed.Grid.GroupByRow groupByRow2;
        private Xceed.Grid.ColumnManagerRow columnManagerRow2;
        private Obtaza.PrideLia.Franchise.UI.Controls.TransactionFilterControl transactionFilterControl1;
    }
}
