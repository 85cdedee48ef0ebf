using Obtaza.PrideLia.UI.Controls;

namespace Obtaza.PrideLia.Franchise.UI.Forms
{
    partial class NominalMissmappingForm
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
            this.dialogButtonPanel1 = new Obtaza.PrideLia.UI.Controls.DialogButtonPanel();
            this.titlePanel1 = new Obtaza.PrideLia.UI.Controls.TitlePanel();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.groupControl1 = new DevExpress.XtraEditors.GroupControl();
            this.groupControl2 = new DevExpress.XtraEditors.GroupControl();
            this.productCatgeoryGrid1 = new Obtaza.PrideLia.Franchise.UI.Grids.ProductCatgeoryGrid();
            this.groupByRow1 = new Xceed.Grid.GroupByRow();
            this.columnManagerRow1 = new Xceed.Grid.ColumnManagerRow();
            this.dataRowTemplate1 = new Xceed.Grid.DataRow();
            this.taxCodeGrid1 = new Obtaza.PrideLia.Franchise.UI.Grids.TaxCodeGrid();
            this.groupByRow2 = new Xceed.Grid.GroupByRow();
            this.columnManagerRow2 = new Xceed.Grid.ColumnManagerRow();
            this.dataRowTemplate2 = new Xceed.Grid.DataRow();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).BeginInit();
            this.groupControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl2)).BeginInit();
            this.groupControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.productCatgeoryGrid1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.taxCodeGrid1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate2)).BeginInit();
            this.SuspendLayout();
            // 
            // dialogButtonPanel1
            // 
            this.dialogButtonPanel1.ButtonLayout = Obtaza.PrideLia.UI.Controls.DialogButtonPanelLayoutEnum.Right;
            this.dialogButtonPanel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.dialogButtonPanel1.Location = new System.Drawing.Point(0, 433);
            this.dialogButtonPanel1.Name = "dialogButtonPanel1";
            this.dialogButtonPanel1.Padding = new System.Windows.Forms.Padding(3);
            this.dialogButtonPanel1.Size = new System.Drawing.Size(684, 29);
            this.dialogButtonPanel1.TabIndex = 0;
            // 
            // titlePanel1
            // 
            this.titlePanel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.titlePanel1.Location = new System.Drawing.Point(0, 0);
            this.titlePanel1.Name = "titlePanel1";
            this.titlePanel1.Size = new System.Drawing.Size(684, 58);
            this.titlePanel1.SubTitle = "Form Sub Title";
            this.titlePanel1.TabIndex = 1;
            this.titlePanel1.Title = "Form Title";
            this.titlePanel1.TitleForeColor = System.Drawing.Color.Teal;
            this.titlePanel1.TitleImage = null;
            // 
            // splitContainer1
            // 
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.Location = new System.Drawing.Point(0, 58);
            this.splitContainer1.Name = "splitContainer1";
            this.splitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.groupControl1);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.groupControl2);
            this.splitContainer1.Size = new System.Drawing.Size(684, 375);
            this.splitContainer1.SplitterDistance = 228;
            this.splitContainer1.TabIndex = 2;
            // 
            // groupControl1
            // 
            this.groupControl1.Controls.Add(this.productCatgeoryGrid1);
            this.groupControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupControl1.Location = new System.Drawing.Point(0, 0);
            this.groupControl1.Name = "groupControl1";
            this.groupControl1.Size = new System.Drawing.Size(684, 228);
            this.groupControl1.TabIndex = 0;
            this.groupControl1.Text = "New Categories to map to Sage Nominal Codes";
            // 
            // groupControl2
            // 
            this.groupControl2.Controls.Add(this.taxCodeGrid1);
            this.groupControl2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupControl2.Location = new System.Drawing.Point(0, 0);
            this.groupControl2.Name = "groupControl2";
            this.groupControl2.Size = new System.Drawing.Size(684, 143);
            this.groupControl2.TabIndex = 1;
            this.groupControl2.Text = "New Tax Codes to map to Sage Tax Codes";
            // 
            // productCatgeoryGrid1
            // 
            this.productCatgeoryGrid1.DataRowTemplate = this.dataRowTemplate1;
            this.productCatgeoryGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.productCatgeoryGrid1.FixedHeaderRows.Add(this.groupByRow1);
            this.productCatgeoryGrid1.FixedHeaderRows.Add(this.columnManagerRow1);
            this.productCatgeoryGrid1.GroupByRowBaseColor = System.Drawing.Color.FromArgb(((int)(((byte)(99)))), ((int)(((byte)(177)))), ((int)(((byte)(177)))));
            this.productCatgeoryGrid1.GroupByRowVisible = true;
            this.productCatgeoryGrid1.InsertionRow = null;
            this.productCatgeoryGrid1.IsReadOnly = true;
            this.productCatgeoryGrid1.Location = new System.Drawing.Point(2, 22);
            this.productCatgeoryGrid1.Name = "productCatgeoryGrid1";
            this.productCatgeoryGrid1.Size = new System.Drawing.Size(680, 204);
            this.productCatgeoryGrid1.TabIndex = 0;
            // 
            // taxCodeGrid1
            // 
            this.taxCodeGrid1.DataRowTemplate = this.dataRowTemplate2;
            this.taxCodeGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.taxCodeGrid1.FixedHeaderRows.Add(this.groupByRow2);
            this.taxCodeGrid1.FixedHeaderRows.Add(this.columnManagerRow2);
            this.taxCodeGrid1.GroupByRowBaseColor = System.Drawing.Color.FromArgb(((int)(((byte)(99)))), ((int)(((byte)(177)))), ((int)(((byte)(177)))));
            this.taxCodeGrid1.GroupByRowVisible = true;
            this.taxCodeGrid1.InsertionRow = null;
            this.taxCodeGrid1.IsReadOnly = true;
            this.taxCodeGrid1.Location = new System.Drawing.Point(2, 22);
            this.taxCodeGrid1.Name = "taxCodeGrid1";
            this.taxCodeGrid1.Size = new System.Drawing.Size(680, 119);
            this.taxCodeGrid1.TabIndex = 0;
            // 
            // NominalMissmappingForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(684, 462);
            this.Controls.Add(this.splitContainer1);
            this.Controls.Add(this.titlePanel1);
            this.Controls.Add(this.dialogButtonPanel1);
            this.Name = "NominalMissmappingForm";
            this.Text = "NominalMissmappingForm";
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).EndInit();
            this.groupControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.groupControl2)).EndInit();
            this.groupControl2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.productCatgeoryGrid1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.taxCodeGrid1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate2)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private Obtaza.PrideLia.Franchise.UI.Grids.ProductCatgeoryGrid productCatgeoryGrid1;
        private Xceed.Grid.DataRow dataRowTemplate1;
        private Xceed.Grid.GroupByRow groupByRow1;
        private Xceed.Grid.ColumnManagerRow columnManagerRow1;
        private DialogButtonPanel dialogButtonPanel1;
        private TitlePanel titlePanel1;
        private System.Windows.Forms.SplitContainer splitContainer1;
        private DevExpress.XtraEditors.GroupControl groupControl1;
        private DevExpress.XtraEditors.GroupControl groupControl2;
        private Obtaza.PrideLia.Franchise.UI.Grids.TaxCodeGrid taxCodeGrid1;
        private Xceed.Grid.DataRow dataRowTemplate2;
        private Xceed.Grid.GroupByRow groupByRow2;
        private Xceed.Grid.ColumnManagerRow columnManagerRow2;
    }
}
