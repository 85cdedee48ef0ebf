using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.UI;

namespace Obtaza.PrideLia.Franchise.UI.Forms
{
    partial class QueryTransactionListForm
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
            this.queryTransactionInfoControl1 = new Obtaza.PrideLia.Franchise.UI.Controls.QueryTransactionListControl();
            ((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).BeginInit();
            this.mainContainerPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // mainContainerPanel
            // 
            this.mainContainerPanel.Controls.Add(this.queryTransactionInfoControl1);
            // 
            // queryTransactionInfoControl1
            // 
            this.queryTransactionInfoControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.queryTransactionInfoControl1.Location = new System.Drawing.Point(2, 2);
            this.queryTransactionInfoControl1.Name = "queryTransactionInfoControl1";
            this.queryTransactionInfoControl1.Size = new System.Drawing.Size(880, 583);
            this.queryTransactionInfoControl1.TabIndex = 0;
            // 
            // QueryTransactionListForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(884, 662);
            this.Name = "QueryTransactionListForm";
            this.Text = "QueryTransactionListForm";
            ((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).EndInit();
            this.mainContainerPanel.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private Controls.QueryTransactionListControl queryTransactionInfoControl1;
    }
}
