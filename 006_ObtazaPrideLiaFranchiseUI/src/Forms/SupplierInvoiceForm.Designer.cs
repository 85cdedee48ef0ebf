namespace Obtaza.PrideLia.Franchise.UI.Forms
{
    partial class SupplierInvoiceForm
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
            this.documentsViewerControl1 = new Obtaza.PrideLia.Franchise.UI.Controls.DocumentsViewerControl();
            this.documentDetailsControl1 = new Obtaza.PrideLia.Franchise.UI.Controls.DocumentDetailsControl();
            this.documentQueryInfoControl1 = new Obtaza.PrideLia.Franchise.UI.Controls.QueryInfoControl();
            ((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).BeginInit();
            this.mainContainerPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // mainContainerPanel
            // 
            this.mainContainerPanel.Controls.Add(this.documentsViewerControl1);
            this.mainContainerPanel.Controls.Add(this.documentDetailsControl1);
            this.mainContainerPanel.Controls.Add(this.documentQueryInfoControl1);
            // 
            // documentsViewerControl1
            // 
            this.documentsViewerControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.documentsViewerControl1.Location = new System.Drawing.Point(2, 135);
            this.documentsViewerControl1.Name = "documentsViewerControl1";
            this.documentsViewerControl1.Size = new System.Drawing.Size(880, 450);
            this.documentsViewerControl1.TabIndex = 5;
            // 
            // documentDetailsControl1
            // 
            this.documentDetailsControl1.Dock = System.Windows.Forms.DockStyle.Top;
            this.documentDetailsControl1.Location = new System.Drawing.Point(2, 48);
            this.documentDetailsControl1.Name = "documentDetailsControl1";
            this.documentDetailsControl1.Size = new System.Drawing.Size(880, 87);
            this.documentDetailsControl1.TabIndex = 6;
            // 
            // documentQueryInfoControl1
            // 
            this.documentQueryInfoControl1.Dock = System.Windows.Forms.DockStyle.Top;
            this.documentQueryInfoControl1.Location = new System.Drawing.Point(2, 2);
            this.documentQueryInfoControl1.Name = "documentQueryInfoControl1";
            this.documentQueryInfoControl1.Size = new System.Drawing.Size(880, 46);
            this.documentQueryInfoControl1.TabIndex = 7;
            // 
            // SupplierInvoiceForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(884, 662);
            this.Name = "SupplierInvoiceForm";
            this.Text = "SupplierInvoiceForm";
            ((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).EndInit();
            this.mainContainerPanel.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private Controls.DocumentsViewerControl documentsViewerControl1;
        private Controls.DocumentDetailsControl documentDetailsControl1;
        private Controls.QueryInfoControl documentQueryInfoControl1;
    }
}
