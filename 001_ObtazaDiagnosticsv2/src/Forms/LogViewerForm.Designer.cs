namespace Obtaza.Diagnostics.v2.Forms {
    partial class LogViewerForm {
       
        /// 
        /// Required designer variable.
        /// 
        private System.ComponentModel.IContainer components = null;
       
        /// 
        /// Clean up any resources being used.
        /// 
        /// true if managed resources should be disposed; otherwise, false.
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #region Windows Form Designer generated code
       
        /// 
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// 
        private void InitializeComponent() {
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.logFileGrid1 = new Obtaza.Diagnostics.v2.Controls.LogFileGrid();
            this.dataRowTemplate1 = new Xceed.Grid.DataRow();
            this.groupByRow1 = new Xceed.Grid.GroupByRow();
            this.columnManagerRow1 = new Xceed.Grid.ColumnManagerRow();
            this.panelControl2 = new DevExpress.XtraEditors.PanelControl();
            this.buttonEdit1 = new Obtaza.Windows.Forms.v2.Controls.BrowseButtonEdit();
            this.toolBarBase1 = new Obtaza.Windows.Forms.v2.Controls.ToolBarBase();
            this.logFolderPathToolLabel = new System.Windows.Forms.ToolStripLabel();
            this.fileInfoPanel1 = new Obtaza.Windows.Forms.v2.Controls.FileInfoPanel();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.logFileGrid1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl2)).BeginInit();
            this.panelControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.buttonEdit1.Properties)).BeginInit();
            this.toolBarBase1.SuspendLayout();
            this.SuspendLayout();
            // 
            // splitContainer1
            // 
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.Location = new System.Drawing.Point(0, 46);
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.logFileGrid1);
            this.splitContainer1.Size = new System.Drawing.Size(1079, 603);
            this.splitContainer1.SplitterDistance = 254;
            this.splitContainer1.TabIndex = 0;
            // 
            // logFileGrid1
            // 
            this.logFileGrid1.DataRowTemplate = this.dataRowTemplate1;
            this.logFileGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.logFileGrid1.FixedHeaderRows.Add(this.groupByRow1);
            this.logFileGrid1.FixedHeaderRows.Add(this.columnManagerRow1);
            this.logFileGrid1.InsertionRow = null;
            this.logFileGrid1.IsReadOnly = true;
            this.logFileGrid1.Location = new System.Drawing.Point(0, 0);
            this.logFileGrid1.Name = "logFileGrid1";
            this.logFileGrid1.Size = new System.Drawing.Size(254, 603);
            this.logFileGrid1.TabIndex = 0;
            // 
            // panelControl2
            // 
            this.panelControl2.Controls.Add(this.fileInfoPanel1);
            this.panelControl2.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelControl2.Location = new System.Drawing.Point(0, 649);
            this.panelControl2.Name = "panelControl2";
            this.panelControl2.Size = new System.Drawing.Size(1079, 54);
            this.panelControl2.TabIndex = 2;
            // 
            // buttonEdit1
            // 
            this.buttonEdit1.DialogDescription = null;
            this.buttonEdit1.DialogFilter = "All Files (*.*)|*.*";
            this.buttonEdit1.DialogRootFolder = System.Environment.SpecialFolder.Desktop;
            this.buttonEdit1.DialogShowNewFolderButton = true;
            this.buttonEdit1.DialogType = Obtaza.Windows.Forms.v2.Controls.BrowseButtonEditTypeEnum.BrowseFolder;
            this.buttonEdit1.Location = new System.Drawing.Point(75, 12);
            this.buttonEdit1.Name = "buttonEdit1";
            this.buttonEdit1.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.buttonEdit1.Properties.ReadOnly = true;
            this.buttonEdit1.Size = new System.Drawing.Size(418, 20);
            this.buttonEdit1.TabIndex = 0;
            // 
            // toolBarBase1
            // 
            this.toolBarBase1.AutoSize = false;
            this.toolBarBase1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolBarBase1.ImageScalingSize = new System.Drawing.Size(32, 32);
            this.toolBarBase1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.logFolderPathToolLabel});
            this.toolBarBase1.Location = new System.Drawing.Point(0, 0);
            this.toolBarBase1.Name = "toolBarBase1";
            this.toolBarBase1.Padding = new System.Windows.Forms.Padding(3);
            this.toolBarBase1.Size = new System.Drawing.Size(1079, 46);
            this.toolBarBase1.TabIndex = 3;
            this.toolBarBase1.Text = "toolBarBase1";
            // 
            // logFolderPathToolLabel
            // 
            this.logFolderPathToolLabel.AutoSize = false;
            this.logFolderPathToolLabel.Name = "logFolderPathToolLabel";
            this.logFolderPathToolLabel.Size = new System.Drawing.Size(500, 37);
            this.logFolderPathToolLabel.Text = "Log Folder :";
            this.logFolderPathToolLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // fileInfoPanel1
            // 
            this.fileInfoPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.fileInfoPanel1.FilePath = null;
            this.fileInfoPanel1.Location = new System.Drawing.Point(2, 2);
            this.fileInfoPanel1.Name = "fileInfoPanel1";
            this.fileInfoPanel1.Size = new System.Drawing.Size(1075, 54);
            this.fileInfoPanel1.TabIndex = 0;
            // 
            // LogViewerForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1079, 703);
            this.Controls.Add(this.buttonEdit1);
            this.Controls.Add(this.splitContainer1);
            this.Controls.Add(this.panelControl2);
            this.Controls.Add(this.toolBarBase1);
            this.Name = "LogViewerForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "HTMLLogViewerForm";
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.logFileGrid1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl2)).EndInit();
            this.panelControl2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.buttonEdit1.Properties)).EndInit();
            this.toolBarBase1.ResumeLayout(false);
            this.toolBarBase1.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.SplitContainer splitContainer1;
        private Controls.LogFileGrid logFileGrid1;
        private Xceed.Grid.DataRow dataRowTemplate1;
        private Xceed.Grid.GroupByRow groupByRow1;
        private Xceed.Grid.ColumnManagerRow columnManagerRow1;
        private DevExpress.XtraEditors.PanelControl panelControl2;
        private Windows.Forms.v2.Controls.BrowseButtonEdit buttonEdit1;
        private Windows.Forms.v2.Controls.ToolBarBase toolBarBase1;
        private System.Windows.Forms.ToolStripLabel logFolderPathToolLabel;
        private Windows.Forms.v2.Controls.FileInfoPanel fileInfoPanel1;
    }
}
