namespace Obtaza.PrideLia.Franchise.UI.Forms
{
    partial class ImportFileForm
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
            this.labelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.textEdit1 = new DevExpress.XtraEditors.TextEdit();
            this.labelControl4 = new DevExpress.XtraEditors.LabelControl();
            this.dialogButtonPanel1 = new Obtaza.PrideLia.UI.Controls.DialogButtonPanel();
            this.browseButtonEdit1 = new Obtaza.PrideLia.UI.Controls.BrowseButtonEdit();
            this.titlePanel1 = new Obtaza.PrideLia.UI.Controls.TitlePanel();
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            ((System.ComponentModel.ISupportInitialize)(this.textEdit1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.browseButtonEdit1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            this.SuspendLayout();
            // 
            // labelControl1
            // 
            this.labelControl1.Location = new System.Drawing.Point(5, 55);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.Size = new System.Drawing.Size(300, 13);
            this.labelControl1.TabIndex = 3;
            this.labelControl1.Text = "Reference Number [Used as Sage Reference - max 20 chars] :";
            // 
            // textEdit1
            // 
            this.textEdit1.Location = new System.Drawing.Point(5, 74);
            this.textEdit1.Name = "textEdit1";
            this.textEdit1.Properties.MaxLength = 20;
            this.textEdit1.Size = new System.Drawing.Size(351, 20);
            this.textEdit1.TabIndex = 0;
            // 
            // labelControl4
            // 
            this.labelControl4.Location = new System.Drawing.Point(5, 10);
            this.labelControl4.Name = "labelControl4";
            this.labelControl4.Size = new System.Drawing.Size(173, 13);
            this.labelControl4.TabIndex = 1;
            this.labelControl4.Text = "Select Martin Brower File to Import :";
            // 
            // dialogButtonPanel1
            // 
            this.dialogButtonPanel1.ButtonLayout = Obtaza.PrideLia.UI.Controls.DialogButtonPanelLayoutEnum.SaveOrCancel;
            this.dialogButtonPanel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.dialogButtonPanel1.Location = new System.Drawing.Point(0, 143);
            this.dialogButtonPanel1.Name = "dialogButtonPanel1";
            this.dialogButtonPanel1.Padding = new System.Windows.Forms.Padding(3);
            this.dialogButtonPanel1.Size = new System.Drawing.Size(364, 29);
            this.dialogButtonPanel1.TabIndex = 2;
            // 
            // browseButtonEdit1
            // 
            this.browseButtonEdit1.BrowseType = Obtaza.PrideLia.UI.Controls.BrowseButtonEditTypeEnum.OpenFile;
            this.browseButtonEdit1.Filter = null;
            this.browseButtonEdit1.Location = new System.Drawing.Point(5, 29);
            this.browseButtonEdit1.Name = "browseButtonEdit1";
            this.browseButtonEdit1.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.browseButtonEdit1.ReadOnly = false;
            this.browseButtonEdit1.Size = new System.Drawing.Size(351, 20);
            this.browseButtonEdit1.TabIndex = 2;
            this.browseButtonEdit1.Title = null;
            // 
            // titlePanel1
            // 
            this.titlePanel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.titlePanel1.Location = new System.Drawing.Point(0, 0);
            this.titlePanel1.Name = "titlePanel1";
            this.titlePanel1.Size = new System.Drawing.Size(364, 36);
            this.titlePanel1.SubTitle = "";
            this.titlePanel1.TabIndex = 0;
            this.titlePanel1.Title = "Import Supplier File";
            this.titlePanel1.TitleForeColor = System.Drawing.Color.Teal;
            this.titlePanel1.TitleImage = null;
            // 
            // panelControl1
            // 
            this.panelControl1.Controls.Add(this.labelControl1);
            this.panelControl1.Controls.Add(this.textEdit1);
            this.panelControl1.Controls.Add(this.labelControl4);
            this.panelControl1.Controls.Add(this.browseButtonEdit1);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelControl1.Location = new System.Drawing.Point(0, 36);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(364, 107);
            this.panelControl1.TabIndex = 1;
            // 
            // ImportFileForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(364, 172);
            this.Controls.Add(this.panelControl1);
            this.Controls.Add(this.titlePanel1);
            this.Controls.Add(this.dialogButtonPanel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ImportFileForm";
            this.Text = "ImportFileForm";
            ((System.ComponentModel.ISupportInitialize)(this.textEdit1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.browseButtonEdit1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            this.panelControl1.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private DevExpress.XtraEditors.LabelControl labelControl1;
        private DevExpress.XtraEditors.TextEdit textEdit1;
        private Obtaza.PrideLia.UI.Controls.BrowseButtonEdit browseButtonEdit1;
        private DevExpress.XtraEditors.LabelControl labelControl4;
        private Obtaza.PrideLia.UI.Controls.DialogButtonPanel dialogButtonPanel1;
        private Obtaza.PrideLia.UI.Controls.TitlePanel titlePanel1;
        private DevExpress.XtraEditors.PanelControl panelControl1;
    }
}
