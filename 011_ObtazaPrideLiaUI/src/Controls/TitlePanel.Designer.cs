namespace Obtaza.PrideLia.UI.Controls
{
    partial class TitlePanel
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
            this.mainPanel = new DevExpress.XtraEditors.PanelControl();
            this.subTitleLabel = new DevExpress.XtraEditors.LabelControl();
            this.titleLabel = new DevExpress.XtraEditors.LabelControl();
            this.titleIconPictureBox = new System.Windows.Forms.PictureBox();
            ((System.ComponentModel.ISupportInitialize)(this.mainPanel)).BeginInit();
            this.mainPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.titleIconPictureBox)).BeginInit();
            this.SuspendLayout();
            // 
            // mainPanel
            // 
            this.mainPanel.Appearance.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(247)))), ((int)(((byte)(245)))), ((int)(((byte)(241)))));
            this.mainPanel.Appearance.Options.UseBackColor = true;
            this.mainPanel.Controls.Add(this.subTitleLabel);
            this.mainPanel.Controls.Add(this.titleLabel);
            this.mainPanel.Controls.Add(this.titleIconPictureBox);
            this.mainPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.mainPanel.Location = new System.Drawing.Point(0, 0);
            this.mainPanel.Name = "mainPanel";
            this.mainPanel.Padding = new System.Windows.Forms.Padding(3);
            this.mainPanel.Size = new System.Drawing.Size(441, 58);
            this.mainPanel.TabIndex = 0;
            // 
            // subTitleLabel
            // 
            this.subTitleLabel.Appearance.Font = new System.Drawing.Font("Verdana", 9.75F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic))), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.subTitleLabel.Appearance.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(192)))), ((int)(((byte)(192)))));
            this.subTitleLabel.Appearance.Options.UseFont = true;
            this.subTitleLabel.Appearance.Options.UseForeColor = true;
            this.subTitleLabel.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical;
            this.subTitleLabel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.subTitleLabel.Location = new System.Drawing.Point(53, 32);
            this.subTitleLabel.Name = "subTitleLabel";
            this.subTitleLabel.Padding = new System.Windows.Forms.Padding(7);
            this.subTitleLabel.Size = new System.Drawing.Size(383, 21);
            this.subTitleLabel.TabIndex = 4;
            this.subTitleLabel.Text = "Form Sub Title";
            this.subTitleLabel.Visible = false;
            // 
            // titleLabel
            // 
            this.titleLabel.Appearance.Font = new System.Drawing.Font("Verdana", 15.75F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic))), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.titleLabel.Appearance.ForeColor = System.Drawing.Color.Teal;
            this.titleLabel.Appearance.Options.UseFont = true;
            this.titleLabel.Appearance.Options.UseForeColor = true;
            this.titleLabel.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical;
            this.titleLabel.Dock = System.Windows.Forms.DockStyle.Top;
            this.titleLabel.Location = new System.Drawing.Point(53, 5);
            this.titleLabel.Name = "titleLabel";
            this.titleLabel.Padding = new System.Windows.Forms.Padding(7);
            this.titleLabel.Size = new System.Drawing.Size(383, 27);
            this.titleLabel.TabIndex = 3;
            this.titleLabel.Text = "Form Title";
            // 
            // titleIconPictureBox
            // 
            this.titleIconPictureBox.Dock = System.Windows.Forms.DockStyle.Left;
            this.titleIconPictureBox.Location = new System.Drawing.Point(5, 5);
            this.titleIconPictureBox.Name = "titleIconPictureBox";
            this.titleIconPictureBox.Size = new System.Drawing.Size(48, 48);
            this.titleIconPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this.titleIconPictureBox.TabIndex = 2;
            this.titleIconPictureBox.TabStop = false;
            // 
            // TitlePanel
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.Controls.Add(this.mainPanel);
            this.Name = "TitlePanel";
            this.Size = new System.Drawing.Size(441, 58);
            ((System.ComponentModel.ISupportInitialize)(this.mainPanel)).EndInit();
            this.mainPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.titleIconPictureBox)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private DevExpress.XtraEditors.LabelControl titleLabel;
        private System.Windows.Forms.PictureBox titleIconPictureBox;
        private DevExpress.XtraEditors.LabelControl subTitleLabel;

        public DevExpress.XtraEditors.PanelControl mainPanel;

    }
}
