using System.Windows.Forms;
using System;


namespace Obtaza.Windows.Forms.v2.Controls
{
    partial class FileInfoPanel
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

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.labelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.labelControl2 = new DevExpress.XtraEditors.LabelControl();
            this.fileIconPictureBox = new System.Windows.Forms.PictureBox();
            this.labelControl3 = new DevExpress.XtraEditors.LabelControl();
            this.labelControl4 = new DevExpress.XtraEditors.LabelControl();
            this.labelControl5 = new DevExpress.XtraEditors.LabelControl();
            this.labelControl6 = new DevExpress.XtraEditors.LabelControl();
            this.labelControl7 = new DevExpress.XtraEditors.LabelControl();
            this.fileNameLabel = new DevExpress.XtraEditors.LabelControl();
            this.bindingSource1 = new System.Windows.Forms.BindingSource();
            this.fileSizeLabel = new DevExpress.XtraEditors.LabelControl();
            this.fileTypeLabel = new DevExpress.XtraEditors.LabelControl();
            this.fileCreatedDateLabel = new DevExpress.XtraEditors.LabelControl();
            this.fileModifiedDateLabel = new DevExpress.XtraEditors.LabelControl();
            this.fileAttributesLabel = new DevExpress.XtraEditors.LabelControl();
            this.fileLocationLabel = new DevExpress.XtraEditors.LabelControl();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.outerFileInfoPanel = new DevExpress.XtraEditors.PanelControl();
            this.innerFileInfoPanel = new System.Windows.Forms.Panel();
            this.flowLayoutPanel2 = new System.Windows.Forms.FlowLayoutPanel();
            this.innerIconPanel = new System.Windows.Forms.Panel();
            ((System.ComponentModel.ISupportInitialize)(this.fileIconPictureBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bindingSource1)).BeginInit();
            this.flowLayoutPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.outerFileInfoPanel)).BeginInit();
            this.outerFileInfoPanel.SuspendLayout();
            this.innerFileInfoPanel.SuspendLayout();
            this.flowLayoutPanel2.SuspendLayout();
            this.innerIconPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // labelControl1
            // 
            this.labelControl1.Location = new System.Drawing.Point(3, 3);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.Size = new System.Drawing.Size(53, 13);
            this.labelControl1.TabIndex = 0;
            this.labelControl1.Text = "File Name :";
            // 
            // labelControl2
            // 
            this.labelControl2.Location = new System.Drawing.Point(3, 3);
            this.labelControl2.Name = "labelControl2";
            this.labelControl2.Size = new System.Drawing.Size(66, 13);
            this.labelControl2.TabIndex = 1;
            this.labelControl2.Text = "File Location :";
            // 
            // fileIconPictureBox
            // 
            this.fileIconPictureBox.Location = new System.Drawing.Point(3, 0);
            this.fileIconPictureBox.Name = "fileIconPictureBox";
            this.fileIconPictureBox.Size = new System.Drawing.Size(48, 48);
            this.fileIconPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this.fileIconPictureBox.TabIndex = 2;
            this.fileIconPictureBox.TabStop = false;
            // 
            // labelControl3
            // 
            this.labelControl3.Location = new System.Drawing.Point(225, 3);
            this.labelControl3.Name = "labelControl3";
            this.labelControl3.Padding = new System.Windows.Forms.Padding(9, 0, 0, 0);
            this.labelControl3.Size = new System.Drawing.Size(35, 13);
            this.labelControl3.TabIndex = 3;
            this.labelControl3.Text = "Size :";
            // 
            // labelControl4
            // 
            this.labelControl4.Location = new System.Drawing.Point(122, 3);
            this.labelControl4.Name = "labelControl4";
            this.labelControl4.Padding = new System.Windows.Forms.Padding(9, 0, 0, 0);
            this.labelControl4.Size = new System.Drawing.Size(40, 13);
            this.labelControl4.TabIndex = 4;
            this.labelControl4.Text = "Type :";
            // 
            // labelControl5
            // 
            this.labelControl5.Location = new System.Drawing.Point(373, 3);
            this.labelControl5.Name = "labelControl5";
            this.labelControl5.Padding = new System.Windows.Forms.Padding(9, 0, 0, 0);
            this.labelControl5.Size = new System.Drawing.Size(55, 13);
            this.labelControl5.TabIndex = 5;
            this.labelControl5.Text = "Created :";
            // 
            // labelControl6
            // 
            this.labelControl6.Location = new System.Drawing.Point(586, 3);
            this.labelControl6.Name = "labelControl6";
            this.labelControl6.Padding = new System.Windows.Forms.Padding(9, 0, 0, 0);
            this.labelControl6.Size = new System.Drawing.Size(56, 13);
            this.labelControl6.TabIndex = 6;
            this.labelControl6.Text = "Modified :";
            // 
            // labelControl7
            // 
            this.labelControl7.Location = new System.Drawing.Point(800, 3);
            this.labelControl7.Name = "labelControl7";
            this.labelControl7.Padding = new System.Windows.Forms.Padding(9, 0, 0, 0);
            this.labelControl7.Size = new System.Drawing.Size(64, 13);
            this.labelControl7.TabIndex = 7;
            this.labelControl7.Text = "Attributes :";
            // 
            // fileNameLabel
            // 
            this.fileNameLabel.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.fileNameLabel.Appearance.Options.UseFont = true;
            this.fileNameLabel.Cursor = System.Windows.Forms.Cursors.Hand;
            this.fileNameLabel.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bindingSource1, "FileName", true));
            this.fileNameLabel.Location = new System.Drawing.Point(62, 3);
            this.fileNameLabel.Name = "fileNameLabel";
            this.fileNameLabel.Size = new System.Drawing.Size(54, 13);
            this.fileNameLabel.TabIndex = 8;
            this.fileNameLabel.Text = "File Name";
            this.fileNameLabel.ToolTip = "Open File...";
            // 
            // bindingSource1
            // 
            this.bindingSource1.DataSource = typeof(Obtaza.CodeBase.v2.MyFile);
            // 
            // fileSizeLabel
            // 
            this.fileSizeLabel.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.fileSizeLabel.Appearance.Options.UseFont = true;
            this.fileSizeLabel.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bindingSource1, "SizeDisplay", true));
            this.fileSizeLabel.Location = new System.Drawing.Point(266, 3);
            this.fileSizeLabel.Name = "fileSizeLabel";
            this.fileSizeLabel.Size = new System.Drawing.Size(101, 13);
            this.fileSizeLabel.TabIndex = 9;
            this.fileSizeLabel.Text = "#,###,##0.00 XX";
            // 
            // fileTypeLabel
            // 
            this.fileTypeLabel.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.fileTypeLabel.Appearance.Options.UseFont = true;
            this.fileTypeLabel.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bindingSource1, "FileType", true));
            this.fileTypeLabel.Location = new System.Drawing.Point(168, 3);
            this.fileTypeLabel.Name = "fileTypeLabel";
            this.fileTypeLabel.Size = new System.Drawing.Size(51, 13);
            this.fileTypeLabel.TabIndex = 10;
            this.fileTypeLabel.Text = "Excel File";
            // 
            // fileCreatedDateLabel
            // 
            this.fileCreatedDateLabel.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.fileCreatedDateLabel.Appearance.Options.UseFont = true;
            this.fileCreatedDateLabel.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bindingSource1, "DateCreatedDisplay", true));
            this.fileCreatedDateLabel.Location = new System.Drawing.Point(434, 3);
            this.fileCreatedDateLabel.Name = "fileCreatedDateLabel";
            this.fileCreatedDateLabel.Size = new System.Drawing.Size(146, 13);
            this.fileCreatedDateLabel.TabIndex = 11;
            this.fileCreatedDateLabel.Text = "dd/MM/yyyy @ HH:mm:ss";
            // 
            // fileModifiedDateLabel
            // 
            this.fileModifiedDateLabel.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.fileModifiedDateLabel.Appearance.Options.UseFont = true;
            this.fileModifiedDateLabel.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bindingSource1, "DateModifiedDisplay", true));
            this.fileModifiedDateLabel.Location = new System.Drawing.Point(648, 3);
            this.fileModifiedDateLabel.Name = "fileModifiedDateLabel";
            this.fileModifiedDateLabel.Size = new System.Drawing.Size(146, 13);
            this.fileModifiedDateLabel.TabIndex = 12;
            this.fileModifiedDateLabel.Text = "dd/MM/yyyy @ HH:mm:ss";
            // 
            // fileAttributesLabel
            // 
            this.fileAttributesLabel.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.fileAttributesLabel.Appearance.Options.UseFont = true;
            this.fileAttributesLabel.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bindingSource1, "Attributes", true));
            this.fileAttributesLabel.Location = new System.Drawing.Point(870, 3);
            this.fileAttributesLabel.Name = "fileAttributesLabel";
            this.fileAttributesLabel.Size = new System.Drawing.Size(24, 13);
            this.fileAttributesLabel.TabIndex = 13;
            this.fileAttributesLabel.Text = "AAA";
            // 
            // fileLocationLabel
            // 
            this.fileLocationLabel.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.fileLocationLabel.Appearance.Options.UseFont = true;
            this.fileLocationLabel.Cursor = System.Windows.Forms.Cursors.Hand;
            this.fileLocationLabel.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bindingSource1, "FileLocation", true));
            this.fileLocationLabel.Location = new System.Drawing.Point(75, 3);
            this.fileLocationLabel.Name = "fileLocationLabel";
            this.fileLocationLabel.Size = new System.Drawing.Size(70, 13);
            this.fileLocationLabel.TabIndex = 14;
            this.fileLocationLabel.Text = "File Location";
            this.fileLocationLabel.ToolTip = "Open file folder...";
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right));
            this.flowLayoutPanel1.Controls.Add(this.labelControl1);
            this.flowLayoutPanel1.Controls.Add(this.fileNameLabel);
            this.flowLayoutPanel1.Controls.Add(this.labelControl4);
            this.flowLayoutPanel1.Controls.Add(this.fileTypeLabel);
            this.flowLayoutPanel1.Controls.Add(this.labelControl3);
            this.flowLayoutPanel1.Controls.Add(this.fileSizeLabel);
            this.flowLayoutPanel1.Controls.Add(this.labelControl5);
            this.flowLayoutPanel1.Controls.Add(this.fileCreatedDateLabel);
            this.flowLayoutPanel1.Controls.Add(this.labelControl6);
            this.flowLayoutPanel1.Controls.Add(this.fileModifiedDateLabel);
            this.flowLayoutPanel1.Controls.Add(this.labelControl7);
            this.flowLayoutPanel1.Controls.Add(this.fileAttributesLabel);
            this.flowLayoutPanel1.Location = new System.Drawing.Point(3, 3);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.Size = new System.Drawing.Size(982, 20);
            this.flowLayoutPanel1.TabIndex = 15;
            // 
            // outerFileInfoPanel
            // 
            this.outerFileInfoPanel.Controls.Add(this.innerFileInfoPanel);
            this.outerFileInfoPanel.Controls.Add(this.innerIconPanel);
            this.outerFileInfoPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.outerFileInfoPanel.Location = new System.Drawing.Point(0, 0);
            this.outerFileInfoPanel.Name = "outerFileInfoPanel";
            this.outerFileInfoPanel.Size = new System.Drawing.Size(1048, 54);
            this.outerFileInfoPanel.TabIndex = 16;
            // 
            // innerFileInfoPanel
            // 
            this.innerFileInfoPanel.Controls.Add(this.flowLayoutPanel1);
            this.innerFileInfoPanel.Controls.Add(this.flowLayoutPanel2);
            this.innerFileInfoPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.innerFileInfoPanel.Location = new System.Drawing.Point(56, 2);
            this.innerFileInfoPanel.Name = "innerFileInfoPanel";
            this.innerFileInfoPanel.Padding = new System.Windows.Forms.Padding(3);
            this.innerFileInfoPanel.Size = new System.Drawing.Size(990, 50);
            this.innerFileInfoPanel.TabIndex = 18;
            // 
            // flowLayoutPanel2
            // 
            this.flowLayoutPanel2.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right));
            this.flowLayoutPanel2.Controls.Add(this.labelControl2);
            this.flowLayoutPanel2.Controls.Add(this.fileLocationLabel);
            this.flowLayoutPanel2.Location = new System.Drawing.Point(3, 25);
            this.flowLayoutPanel2.Name = "flowLayoutPanel2";
            this.flowLayoutPanel2.Size = new System.Drawing.Size(982, 20);
            this.flowLayoutPanel2.TabIndex = 16;
            // 
            // innerIconPanel
            // 
            this.innerIconPanel.Controls.Add(this.fileIconPictureBox);
            this.innerIconPanel.Dock = System.Windows.Forms.DockStyle.Left;
            this.innerIconPanel.Location = new System.Drawing.Point(2, 2);
            this.innerIconPanel.Name = "innerIconPanel";
            this.innerIconPanel.Size = new System.Drawing.Size(54, 50);
            this.innerIconPanel.TabIndex = 17;
            // 
            // FileInfoPanel
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.outerFileInfoPanel);
            this.Name = "FileInfoPanel";
            this.Size = new System.Drawing.Size(1048, 54);
            ((System.ComponentModel.ISupportInitialize)(this.fileIconPictureBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bindingSource1)).EndInit();
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.outerFileInfoPanel)).EndInit();
            this.outerFileInfoPanel.ResumeLayout(false);
            this.innerFileInfoPanel.ResumeLayout(false);
            this.flowLayoutPanel2.ResumeLayout(false);
            this.flowLayoutPanel2.PerformLayout();
            this.innerIconPanel.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private DevExpress.XtraEditors.LabelControl labelControl1;
        private DevExpress.XtraEditors.LabelControl labelControl2;
        private PictureBox fileIconPictureBox;
        private DevExpress.XtraEditors.LabelControl labelControl3;
        private DevExpress.XtraEditors.LabelControl labelControl4;
        private DevExpress.XtraEditors.LabelControl labelControl5;
        private DevExpress.XtraEditors.LabelControl labelControl6;
        private DevExpress.XtraEditors.LabelControl labelControl7;
        private DevExpress.XtraEditors.LabelControl fileNameLabel;
        private DevExpress.XtraEditors.LabelControl fileSizeLabel;
        private DevExpress.XtraEditors.LabelControl fileTypeLabel;
        private DevExpress.XtraEditors.LabelControl fileCreatedDateLabel;
        private DevExpress.XtraEditors.LabelControl fileModifiedDateLabel;
        private DevExpress.XtraEditors.LabelControl fileAttributesLabel;
        private DevExpress.XtraEditors.LabelControl fileLocationLabel;
        private FlowLayoutPanel flowLayoutPanel1;
        private DevExpress.XtraEditors.PanelControl outerFileInfoPanel;
        private FlowLayoutPanel flowLayoutPanel2;
        private Panel innerIconPanel;
        private Panel innerFileInfoPanel;
        private BindingSource bindingSource1;
    }
}
