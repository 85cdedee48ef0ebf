namespace Obtaza.PrideLia.Retail.UI.Forms
{
    partial class SageTransactionForm
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.transactionSummaryGrid1 = new Obtaza.PrideLia.Retail.UI.Grids.TransactionGrid();
            this.dataRowTemplate1 = new Xceed.Grid.DataRow();
            this.groupByRow1 = new Xceed.Grid.GroupByRow();
            this.columnManagerRow1 = new Xceed.Grid.ColumnManagerRow();
            this.transactionFilterControl1 = new Obtaza.PrideLia.Retail.UI.Controls.TransactionFilterControl();
            ((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).BeginInit();
            this.mainContainerPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.transactionSummaryGrid1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).BeginInit();
            this.SuspendLayout();
            // 
            // mainContainerPanel
            // 
            this.mainContainerPanel.Controls.Add(this.transactionSummaryGrid1);
            this.mainContainerPanel.Controls.Add(this.transactionFilterControl1);
            // 
            // transactionSummaryGrid1
            // 
            this.transactionSummaryGrid1.DataRowTemplate = this.dataRowTemplate1;
            this.transactionSummaryGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.transactionSummaryGrid1.FixedHeaderRows.Add(this.groupByRow1);
            this.transactionSummaryGrid1.FixedHeaderRows.Add(this.columnManagerRow1);
            this.transactionSummaryGrid1.InsertionRow = null;
            this.transactionSummaryGrid1.IsReadOnly = true;
            this.transactionSummaryGrid1.Location = new System.Drawing.Point(2, 41);
            this.transactionSummaryGrid1.Name = "transactionSummaryGrid1";
            this.transactionSummaryGrid1.Size = new System.Drawing.Size(880, 544);
            this.transactionSummaryGrid1.TabIndex = 0;
            // 
            // transactionFilterControl1
            // 
            this.transactionFilterControl1.BackColor = System.Drawing.Color.Transparent;
            this.transactionFilterControl1.Dock = System.Windows.Forms.DockStyle.Top;
            this.transactionFilterControl1.Location = new System.Drawing.Point(2, 2);
            this.transactionFilterControl1.Name = "transactionFilterControl1";
            this.transactionFilterControl1.Size = new System.Drawing.Size(880, 39);
            this.transactionFilterControl1.TabIndex = 2;
            // 
            // SageTransactionForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(884, 662);
            this.Name = "SageTransactionForm";
            this.Text = "ViewTransactionForm";
            ((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).EndInit();
            this.mainContainerPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.transactionSummaryGrid1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        private Obtaza.PrideLia.Retail.UI.Grids.TransactionGrid transactionSummaryGrid1;
        private Xceed.Grid.DataRow dataRowTemplate1;
        private Xceed.Grid.GroupByRow groupByRow1;
        private Xceed.Grid.ColumnManagerRow columnManagerRow1;
        private Obtaza.PrideLia.Retail.UI.Controls.TransactionFilterControl transactionFilterControl1;
    }
}
