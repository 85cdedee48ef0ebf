namespace Obtaza.PrideLia.COVelmeria.Controls
{
    partial class ManageReportControl
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ManageReportControl));
            this.acsMessagePanel1 = new Obtaza.PrideLia.UI.Controls.TitlePanel();
            this.reportGroupControl = new DevExpress.XtraEditors.GroupControl();
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.toolReportGroupDelete = new System.Windows.Forms.ToolStripButton();
            this.reportGroupItemControl = new DevExpress.XtraEditors.GroupControl();
            this.toolStrip2 = new System.Windows.Forms.ToolStrip();
            this.toolReportGroupItemDelete = new System.Windows.Forms.ToolStripButton();
            this.reportColumnsControl = new DevExpress.XtraEditors.GroupControl();
            this.toolStrip3 = new System.Windows.Forms.ToolStrip();
            this.toolReportCoumnDelete = new System.Windows.Forms.ToolStripButton();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.splitContainer2 = new System.Windows.Forms.SplitContainer();
            this.linkedPLReportPanel = new DevExpress.XtraEditors.PanelControl();
            this.labelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.splitContainer3 = new System.Windows.Forms.SplitContainer();
            this.toolStrip4 = new System.Windows.Forms.ToolStrip();
            this.toolReportGroupItemRangeDelete = new System.Windows.Forms.ToolStripButton();
            this.reportGroupGrid1 = new Obtaza.PrideLia.COVelmeria.Grids.ReportGroupGrid();
            this.dataRowTemplate1 = new Xceed.Grid.DataRow();
            this.groupByRow1 = new Xceed.Grid.GroupByRow();
            this.columnManagerRow1 = new Xceed.Grid.ColumnManagerRow();
            this.reportGroupItemGrid1 = new Obtaza.PrideLia.COVelmeria.Grids.ReportGroupItemGrid();
            this.dataRowTemplate2 = new Xceed.Grid.DataRow();
            this.groupByRow2 = new Xceed.Grid.GroupByRow();
            this.columnManagerRow2 = new Xceed.Grid.ColumnManagerRow();
            this.reportGroupItemRangeGrid1 = new Obtaza.PrideLia.COVelmeria.Grids.ReportGroupItemRangeGrid();
            this.dataRowTemplate4 = new Xceed.Grid.DataRow();
            this.groupByRow4 = new Xceed.Grid.GroupByRow();
            this.columnManagerRow4 = new Xceed.Grid.ColumnManagerRow();
            this.reportColumnGrid1 = new Obtaza.PrideLia.COVelmeria.Grids.ReportColumnGrid();
            this.dataRowTemplate3 = new Xceed.Grid.DataRow();
            this.groupByRow3 = new Xceed.Grid.GroupByRow();
            this.columnManagerRow3 = new Xceed.Grid.ColumnManagerRow();
            this.reportLookUp1 = new ReportLookUp();
            ((System.ComponentModel.ISupportInitialize)(this.reportGroupControl)).BeginInit();
            this.reportGroupControl.SuspendLayout();
            this.toolStrip1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.reportGroupItemControl)).BeginInit();
            this.reportGroupItemControl.SuspendLayout();
            this.toolStrip2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.reportColumnsControl)).BeginInit();
            this.reportColumnsControl.SuspendLayout();
            this.toolStrip3.SuspendLayout();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.splitContainer2.Panel1.SuspendLayout();
            this.splitContainer2.Panel2.SuspendLayout();
            this.splitContainer2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.linkedPLReportPanel)).BeginInit();
            this.linkedPLReportPanel.SuspendLayout();
            this.splitContainer3.Panel1.SuspendLayout();
            this.splitContainer3.Panel2.SuspendLayout();
            this.splitContainer3.SuspendLayout();
            this.toolStrip4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.reportGroupGrid1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.reportGroupItemGrid1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.reportGroupItemRangeGrid1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.reportColumnGrid1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.reportLookUp1.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // acsMessagePanel1
            // 
            this.acsMessagePanel1.BackColor = System.Drawing.Color.LightSteelBlue;
            this.acsMessagePanel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.acsMessagePanel1.Location = new System.Drawing.Point(0, 0);
            this.acsMessagePanel1.Name = "acsMessagePanel1";
            this.acsMessagePanel1.Padding = new System.Windows.Forms.Padding(1);
            this.acsMessagePanel1.Size = new System.Drawing.Size(961, 38);
            this.acsMessagePanel1.SubTitle = "<Message Description>";
            this.acsMessagePanel1.SubTitleForeColor = System.Drawing.Color.FromArgb(0, 192, 192);
            this.acsMessagePanel1.TabIndex = 0;
            this.acsMessagePanel1.Title = "<Message Title>";
            this.acsMessagePanel1.TitleForeColor = System.Drawing.Color.Teal;
            this.acsMessagePanel1.TitleImage = ((System.Drawing.Image)(resources.GetObject("acsMessagePanel1.TitleImage")));
            // 
            // reportGroupControl
            // 
            this.reportGroupControl.Controls.Add(this.reportGroupGrid1);
            this.reportGroupControl.Controls.Add(this.toolStrip1);
            this.reportGroupControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.reportGroupControl.Location = new System.Drawing.Point(0, 0);
            this.reportGroupControl.Name = "reportGroupControl";
            this.reportGroupControl.Size = new System.Drawing.Size(377, 284);
            this.reportGroupControl.TabIndex = 1;
            this.reportGroupControl.Text = "Report Groups";
            // 
            // toolStrip1
            // 
            this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolReportGroupDelete});
            this.toolStrip1.Location = new System.Drawing.Point(2, 22);
            this.toolStrip1.Name = "toolStrip1";
            this.toolStrip1.Padding = new System.Windows.Forms.Padding(3, 0, 1, 0);
            this.toolStrip1.Size = new System.Drawing.Size(373, 25);
            this.toolStrip1.TabIndex = 1;
            this.toolStrip1.Text = "toolStrip1";
            // 
            // toolReportGroupDelete
            // 
            this.toolReportGroupDelete.Image = ((System.Drawing.Image)(resources.GetObject("toolReportGroupDelete.Image")));
            this.toolReportGroupDelete.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolReportGroupDelete.Name = "toolReportGroupDelete";
            this.toolReportGroupDelete.Size = new System.Drawing.Size(60, 22);
            this.toolReportGroupDelete.Text = "Delete";
            this.toolReportGroupDelete.Click += new System.EventHandler(this.toolReportGroupDelete_Click);
            // 
            // reportGroupItemControl
            // 
            this.reportGroupItemControl.Controls.Add(this.splitContainer3);
            this.reportGroupItemControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.reportGroupItemControl.Location = new System.Drawing.Point(0, 0);
            this.reportGroupItemControl.Name = "reportGroupItemControl";
            this.reportGroupItemControl.Size = new System.Drawing.Size(580, 284);
            this.reportGroupItemControl.TabIndex = 0;
            this.reportGroupItemControl.Text = "Report Group Item(s)";
            // 
            // toolStrip2
            // 
            this.toolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip2.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolReportGroupItemDelete});
            this.toolStrip2.Location = new System.Drawing.Point(0, 0);
            this.toolStrip2.Name = "toolStrip2";
            this.toolStrip2.Padding = new System.Windows.Forms.Padding(3, 0, 1, 0);
            this.toolStrip2.Size = new System.Drawing.Size(402, 25);
            this.toolStrip2.TabIndex = 2;
            this.toolStrip2.Text = "toolStrip2";
            // 
            // toolReportGroupItemDelete
            // 
            this.toolReportGroupItemDelete.Image = ((System.Drawing.Image)(resources.GetObject("toolReportGroupItemDelete.Image")));
            this.toolReportGroupItemDelete.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolReportGroupItemDelete.Name = "toolReportGroupItemDelete";
            this.toolReportGroupItemDelete.Size = new System.Drawing.Size(60, 22);
            this.toolReportGroupItemDelete.Text = "Delete";
            this.toolReportGroupItemDelete.Click += new System.EventHandler(this.toolReportGroupItemDelete_Click);
            // 
            // reportColumnsControl
            // 
            this.reportColumnsControl.Controls.Add(this.reportColumnGrid1);
            this.reportColumnsControl.Controls.Add(this.toolStrip3);
            this.reportColumnsControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.reportColumnsControl.Location = new System.Drawing.Point(0, 0);
            this.reportColumnsControl.Name = "reportColumnsControl";
            this.reportColumnsControl.Size = new System.Drawing.Size(961, 269);
            this.reportColumnsControl.TabIndex = 2;
            this.reportColumnsControl.Text = "Report Columns";
            // 
            // toolStrip3
            // 
            this.toolStrip3.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip3.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolReportCoumnDelete});
            this.toolStrip3.Location = new System.Drawing.Point(2, 22);
            this.toolStrip3.Name = "toolStrip3";
            this.toolStrip3.Padding = new System.Windows.Forms.Padding(3, 0, 1, 0);
            this.toolStrip3.Size = new System.Drawing.Size(957, 25);
            this.toolStrip3.TabIndex = 2;
            this.toolStrip3.Text = "toolStrip3";
            // 
            // toolReportCoumnDelete
            // 
            this.toolReportCoumnDelete.Image = ((System.Drawing.Image)(resources.GetObject("toolReportCoumnDelete.Image")));
            this.toolReportCoumnDelete.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolReportCoumnDelete.Name = "toolReportCoumnDelete";
            this.toolReportCoumnDelete.Size = new System.Drawing.Size(60, 22);
            this.toolReportCoumnDelete.Text = "Delete";
            this.toolReportCoumnDelete.Click += new System.EventHandler(this.toolReportCoumnDelete_Click);
            // 
            // splitContainer1
            // 
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.Location = new System.Drawing.Point(0, 0);
            this.splitContainer1.Name = "splitContainer1";
            this.splitContainer1.Panel1.Controls.Add(this.reportGroupControl);
            this.splitContainer1.Panel2.Controls.Add(this.reportGroupItemControl);
            this.splitContainer1.Size = new System.Drawing.Size(961, 284);
            this.splitContainer1.SplitterDistance = 377;
            this.splitContainer1.TabIndex = 3;
            // 
            // splitContainer2
            // 
            this.splitContainer2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer2.Location = new System.Drawing.Point(0, 38);
            this.splitContainer2.Name = "splitContainer2";
            this.splitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal;
            this.splitContainer2.Panel1.Controls.Add(this.splitContainer1);
            this.splitContainer2.Panel2.Controls.Add(this.reportColumnsControl);
            this.splitContainer2.Size = new System.Drawing.Size(961, 557);
            this.splitContainer2.SplitterDistance = 284;
            this.splitContainer2.TabIndex = 4;
            // 
            // linkedPLReportPanel
            // 
            this.linkedPLReportPanel.Controls.Add(this.reportLookUp1);
            this.linkedPLReportPanel.Controls.Add(this.labelControl1);
            this.linkedPLReportPanel.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.linkedPLReportPanel.Location = new System.Drawing.Point(0, 595);
            this.linkedPLReportPanel.Name = "linkedPLReportPanel";
            this.linkedPLReportPanel.Size = new System.Drawing.Size(961, 33);
            this.linkedPLReportPanel.TabIndex = 5;
            // 
            // labelControl1
            // 
            this.labelControl1.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelControl1.Appearance.Options.UseFont = true;
            this.labelControl1.Location = new System.Drawing.Point(5, 9);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.Size = new System.Drawing.Size(159, 13);
            this.labelControl1.TabIndex = 0;
            this.labelControl1.Text = "Linked Profit && Loss Report :";
            // 
            // splitContainer3
            // 
            this.splitContainer3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer3.FixedPanel = System.Windows.Forms.FixedPanel.Panel2;
            this.splitContainer3.Location = new System.Drawing.Point(2, 22);
            this.splitContainer3.Name = "splitContainer3";
            this.splitContainer3.Panel1.Controls.Add(this.reportGroupItemGrid1);
            this.splitContainer3.Panel1.Controls.Add(this.toolStrip2);
            this.splitContainer3.Panel2.Controls.Add(this.reportGroupItemRangeGrid1);
            this.splitContainer3.Panel2.Controls.Add(this.toolStrip4);
            this.splitContainer3.Size = new System.Drawing.Size(576, 260);
            this.splitContainer3.SplitterDistance = 402;
            this.splitContainer3.TabIndex = 4;
            // 
            // toolStrip4
            // 
            this.toolStrip4.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip4.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolReportGroupItemRangeDelete});
            this.toolStrip4.Location = new System.Drawing.Point(0, 0);
            this.toolStrip4.Name = "toolStrip4";
            this.toolStrip4.Padding = new System.Windows.Forms.Padding(3, 0, 1, 0);
            this.toolStrip4.Size = new System.Drawing.Size(170, 25);
            this.toolStrip4.TabIndex = 3;
            this.toolStrip4.Text = "toolStrip4";
            // 
            // toolReportGroupItemRangeDelete
            // 
            this.toolReportGroupItemRangeDelete.Image = ((System.Drawing.Image)(resources.GetObject("toolReportGroupItemRangeDelete.Image")));
            this.toolReportGroupItemRangeDelete.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolReportGroupItemRangeDelete.Name = "toolReportGroupItemRangeDelete";
            this.toolReportGroupItemRangeDelete.Size = new System.Drawing.Size(60, 22);
            this.toolReportGroupItemRangeDelete.Text = "Delete";
            this.toolReportGroupItemRangeDelete.Click += new System.EventHandler(this.toolReportGroupItemRangeDelete_Click);
            // 
            // reportGroupGrid1
            // 
            this.reportGroupGrid1.DataRowTemplate = this.dataRowTemplate1;
            this.reportGroupGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.reportGroupGrid1.FixedHeaderRows.Add(this.groupByRow1);
            this.reportGroupGrid1.FixedHeaderRows.Add(this.columnManagerRow1);
            this.reportGroupGrid1.GroupByRowBaseColor = System.Drawing.Color.FromArgb(99, 177, 177);
            this.reportGroupGrid1.GroupByRowVisible = true;
            this.reportGroupGrid1.InsertionRow = null;
            this.reportGroupGrid1.IsReadOnly = true;
            this.reportGroupGrid1.Location = new System.Drawing.Point(2, 47);
            this.reportGroupGrid1.Name = "reportGroupGrid1";
            this.reportGroupGrid1.Size = new System.Drawing.Size(373, 235);
            this.reportGroupGrid1.TabIndex = 2;
            // 
            // groupByRow1
            // 
            this.groupByRow1.Visible = false;
            // 
            // reportGroupItemGrid1
            // 
            this.reportGroupItemGrid1.DataRowTemplate = this.dataRowTemplate2;
            this.reportGroupItemGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.reportGroupItemGrid1.FixedHeaderRows.Add(this.groupByRow2);
            this.reportGroupItemGrid1.FixedHeaderRows.Add(this.columnManagerRow2);
            this.reportGroupItemGrid1.GroupByRowBaseColor = System.Drawing.Color.FromArgb(99, 177, 177);
            this.reportGroupItemGrid1.GroupByRowVisible = true;
            this.reportGroupItemGrid1.InsertionRow = null;
            this.reportGroupItemGrid1.IsReadOnly = true;
            this.reportGroupItemGrid1.Location = new System.Drawing.Point(0, 25);
            this.reportGroupItemGrid1.Name = "reportGroupItemGrid1";
            this.reportGroupItemGrid1.Size = new System.Drawing.Size(402, 235);
            this.reportGroupItemGrid1.TabIndex = 3;
            // 
            // groupByRow2
            // 
            this.groupByRow2.Visible = false;
            // 
            // reportGroupItemRangeGrid1
            // 
            this.reportGroupItemRangeGrid1.DataRowTemplate = this.dataRowTemplate4;
            this.reportGroupItemRangeGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.reportGroupItemRangeGrid1.FixedHeaderRows.Add(this.groupByRow4);
            this.reportGroupItemRangeGrid1.FixedHeaderRows.Add(this.columnManagerRow4);
            this.reportGroupItemRangeGrid1.GroupByRowBaseColor = System.Drawing.Color.FromArgb(99, 177, 177);
            this.reportGroupItemRangeGrid1.GroupByRowVisible = true;
            this.reportGroupItemRangeGrid1.InsertionRow = null;
            this.reportGroupItemRangeGrid1.IsReadOnly = true;
            this.reportGroupItemRangeGrid1.Location = new System.Drawing.Point(0, 25);
            this.reportGroupItemRangeGrid1.Name = "reportGroupItemRangeGrid1";
            this.reportGroupItemRangeGrid1.Size = new System.Drawing.Size(170, 235);
            this.reportGroupItemRangeGrid1.TabIndex = 4;
            // 
            // reportColumnGrid1
            // 
            this.reportColumnGrid1.DataRowTemplate = this.dataRowTemplate3;
            this.reportColumnGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.reportColumnGrid1.FixedHeaderRows.Add(this.groupByRow3);
            this.reportColumnGrid1.FixedHeaderRows.Add(this.columnManagerRow3);
            this.reportColumnGrid1.GroupByRowBaseColor = System.Drawing.Color.FromArgb(99, 177, 177);
            this.reportColumnGrid1.GroupByRowVisible = true;
            this.reportColumnGrid1.InsertionRow = null;
            this.reportColumnGrid1.IsReadOnly = true;
            this.reportColumnGrid1.Location = new System.Drawing.Point(2, 47);
            this.reportColumnGrid1.Name = "reportColumnGrid1";
            this.reportColumnGrid1.Size = new System.Drawing.Size(957, 220);
            this.reportColumnGrid1.TabIndex = 0;
            // 
            // groupByRow3
            // 
            this.groupByRow3.Visible = false;
            // 
            // reportLookUp1
            // 
            this.reportLookUp1.Location = new System.Drawing.Point(179, 6);
            this.reportLookUp1.Name = "reportLookUp1";
            this.reportLookUp1.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.reportLookUp1.Properties.DropDownRows = 20;
            this.reportLookUp1.Properties.NullText = "";
            this.reportLookUp1.Properties.PopupWidth = 300;
            this.reportLookUp1.SelectedReport = null;
            this.reportLookUp1.SelectedReportID = 0;
            this.reportLookUp1.Size = new System.Drawing.Size(300, 20);
            this.reportLookUp1.TabIndex = 1;
            // 
            // ManageReportControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitContainer2);
            this.Controls.Add(this.linkedPLReportPanel);
            this.Controls.Add(this.acsMessagePanel1);
            this.Name = "ManageReportControl";
            this.Size = new System.Drawing.Size(961, 628);
            ((System.ComponentModel.ISupportInitialize)(this.reportGroupControl)).EndInit();
            this.reportGroupControl.ResumeLayout(false);
            this.reportGroupControl.PerformLayout();
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.reportGroupItemControl)).EndInit();
            this.reportGroupItemControl.ResumeLayout(false);
            this.toolStrip2.ResumeLayout(false);
            this.toolStrip2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.reportColumnsControl)).EndInit();
            this.reportColumnsControl.ResumeLayout(false);
            this.reportColumnsControl.PerformLayout();
            this.toolStrip3.ResumeLayout(false);
            this.toolStrip3.PerformLayout();
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            this.splitContainer2.Panel1.ResumeLayout(false);
            this.splitContainer2.Panel2.ResumeLayout(false);
            this.splitContainer2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.linkedPLReportPanel)).EndInit();
            this.linkedPLReportPanel.ResumeLayout(false);
            this.linkedPLReportPanel.PerformLayout();
            this.splitContainer3.Panel1.ResumeLayout(false);
            this.splitContainer3.Panel1.PerformLayout();
            this.splitContainer3.Panel2.ResumeLayout(false);
            this.splitContainer3.Panel2.PerformLayout();
            this.splitContainer3.ResumeLayout(false);
            this.toolStrip4.ResumeLayout(false);
            this.toolStrip4.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.reportGroupGrid1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.reportGroupItemGrid1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.reportGroupItemRangeGrid1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.reportColumnGrid1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.reportLookUp1.Properties)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private Obtaza.PrideLia.UI.Controls.TitlePanel acsMessagePanel1;
        private DevExpress.XtraEditors.GroupControl reportGroupControl;
        private DevExpress.XtraEditors.GroupControl reportGroupItemControl;
        private DevExpress.XtraEditors.GroupControl reportColumnsControl;
        private Obtaza.PrideLia.COVelmeria.Grids.ReportGroupGrid reportGroupGrid1;
        private Xceed.Grid.DataRow dataRowTemplate1;
        private Xceed.Grid.GroupByRow groupByRow1;
        private Xceed.Grid.ColumnManagerRow columnManagerRow1;
        private System.Windows.Forms.ToolStrip toolStrip1;
        private System.Windows.Forms.ToolStripButton toolReportGroupDelete;
        private Obtaza.PrideLia.COVelmeria.Grids.ReportGroupItemGrid reportGroupItemGrid1;
        private Xceed.Grid.DataRow dataRowTemplate2;
        private Xceed.Grid.GroupByRow groupByRow2;
        private Xceed.Grid.ColumnManagerRow columnManagerRow2;
        private System.Windows.Forms.ToolStrip toolStrip2;
        private System.Windows.Forms.ToolStripButton toolReportGroupItemDelete;
        private Obtaza.PrideLia.COVelmeria.Grids.ReportColumnGrid reportColumnGrid1;
        private Xceed.Grid.DataRow dataRowTemplate3;
        private Xceed.Grid.GroupByRow groupByRow3;
        private Xceed.Grid.ColumnManagerRow columnManagerRow3;
        private System.Windows.Forms.ToolStrip toolStrip3;
        private System.Windows.Forms.ToolStripButton toolReportCoumnDelete;
        private System.Windows.Forms.SplitContainer splitContainer1;
        private System.Windows.Forms.SplitContainer splitContainer2;
        private DevExpress.XtraEditors.PanelControl linkedPLReportPanel;
        private ReportLookUp reportLookUp1;
        private DevExpress.XtraEditors.LabelControl labelControl1;
        private System.Windows.Forms.SplitContainer splitContainer3;
        private Obtaza.PrideLia.COVelmeria.Grids.ReportGroupItemRangeGrid reportGroupItemRangeGrid1;
        private Xceed.Grid.DataRow dataRowTemplate4;
        private Xceed.Grid.GroupByRow groupByRow4;
        private Xceed.Grid.ColumnManagerRow columnManagerRow4;
        private System.Windows.Forms.ToolStrip toolStrip4;
        private System.Windows.Forms.ToolStripButton toolReportGroupItemRangeDelete;
    }
}
