namespace Obtaza.PrideLia.Retail.UI.Forms
{
	partial class CalendarEnquiryForm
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
			this.titlePanel1 = new Obtaza.PrideLia.UI.Controls.TitlePanel();
			this.dialogButtonPanel1 = new Obtaza.PrideLia.UI.Controls.DialogButtonPanel();
			this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
			this.comboBoxEdit1 = new DevExpress.XtraEditors.ComboBoxEdit();
			this.labelControl2 = new DevExpress.XtraEditors.LabelControl();
			this.labelControl1 = new DevExpress.XtraEditors.LabelControl();
			this.sysShopLookUp1 = new Obtaza.PrideLia.UI.LookUps.SysShopLookUp();
			this.panelControl2 = new DevExpress.XtraEditors.PanelControl();
			this.calendarEnquiryControl1 = new Obtaza.PrideLia.Retail.UI.Controls.CalendarEnquiryControl();
			((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
			this.panelControl1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.comboBoxEdit1.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.sysShopLookUp1.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.panelControl2)).BeginInit();
			this.panelControl2.SuspendLayout();
			this.SuspendLayout();
			// 
			// titlePanel1
			// 
			this.titlePanel1.Dock = System.Windows.Forms.DockStyle.Top;
			this.titlePanel1.Location = new System.Drawing.Point(0, 0);
			this.titlePanel1.Name = "titlePanel1";
			this.titlePanel1.Size = new System.Drawing.Size(484, 58);
			this.titlePanel1.SubTitle = "Form Sub Title";
			this.titlePanel1.TabIndex = 0;
			this.titlePanel1.Title = "Form Title";
			this.titlePanel1.TitleForeColor = System.Drawing.Color.Teal;
			this.titlePanel1.TitleImage = null;
			// 
			// dialogButtonPanel1
			// 
			this.dialogButtonPanel1.ButtonLayout = Obtaza.PrideLia.UI.Controls.DialogButtonPanelLayoutEnum.CancelOK;
			this.dialogButtonPanel1.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.dialogButtonPanel1.Location = new System.Drawing.Point(0, 483);
			this.dialogButtonPanel1.Name = "dialogButtonPanel1";
			this.dialogButtonPanel1.Padding = new System.Windows.Forms.Padding(3);
			this.dialogButtonPanel1.Size = new System.Drawing.Size(484, 29);
			this.dialogButtonPanel1.TabIndex = 1;
			// 
			// panelControl1
			// 
			this.panelControl1.Controls.Add(this.comboBoxEdit1);
			this.panelControl1.Controls.Add(this.labelControl2);
			this.panelControl1.Controls.Add(this.labelControl1);
			this.panelControl1.Controls.Add(this.sysShopLookUp1);
			this.panelControl1.Dock = System.Windows.Forms.DockStyle.Top;
			this.panelControl1.Location = new System.Drawing.Point(0, 58);
			this.panelControl1.Name = "panelControl1";
			this.panelControl1.Size = new System.Drawing.Size(484, 29);
			this.panelControl1.TabIndex = 2;
			// 
			// comboBoxEdit1
			// 
			this.comboBoxEdit1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.comboBoxEdit1.Location = new System.Drawing.Point(379, 4);
			this.comboBoxEdit1.Name = "comboBoxEdit1";
			this.comboBoxEdit1.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
			this.comboBoxEdit1.Size = new System.Drawing.Size(100, 20);
			this.comboBoxEdit1.TabIndex = 3;
			// 
			// labelControl2
			// 
			this.labelControl2.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.labelControl2.Location = new System.Drawing.Point(304, 7);
			this.labelControl2.Name = "labelControl2";
			this.labelControl2.Size = new System.Drawing.Size(69, 13);
			this.labelControl2.TabIndex = 2;
			this.labelControl2.Text = "Select Month :";
			// 
			// labelControl1
			// 
			this.labelControl1.Location = new System.Drawing.Point(5, 7);
			this.labelControl1.Name = "labelControl1";
			this.labelControl1.Size = new System.Drawing.Size(93, 13);
			this.labelControl1.TabIndex = 1;
			this.labelControl1.Text = "Select Restaurant :";
			// 
			// sysShopLookUp1
			// 
			this.sysShopLookUp1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.sysShopLookUp1.Location = new System.Drawing.Point(104, 4);
			this.sysShopLookUp1.Name = "sysShopLookUp1";
			this.sysShopLookUp1.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
			this.sysShopLookUp1.Properties.DropDownRows = 20;
			this.sysShopLookUp1.Properties.NullText = "";
			this.sysShopLookUp1.Properties.PopupWidth = 300;
			this.sysShopLookUp1.SelectedShop = null;
			this.sysShopLookUp1.SelectedShopID = 0;
			this.sysShopLookUp1.Size = new System.Drawing.Size(194, 20);
			this.sysShopLookUp1.TabIndex = 0;
			// 
			// panelControl2
			// 
			this.panelControl2.Controls.Add(this.calendarEnquiryControl1);
			this.panelControl2.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelControl2.Location = new System.Drawing.Point(0, 87);
			this.panelControl2.Name = "panelControl2";
			this.panelControl2.Size = new System.Drawing.Size(484, 396);
			this.panelControl2.TabIndex = 3;
			// 
			// calendarEnquiryControl1
			// 
			this.calendarEnquiryControl1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.calendarEnquiryControl1.Location = new System.Drawing.Point(2, 2);
			this.calendarEnquiryControl1.Name = "calendarEnquiryControl1";
			this.calendarEnquiryControl1.Size = new System.Drawing.Size(480, 392);
			this.calendarEnquiryControl1.TabIndex = 0;
			// 
			// CalendarEnquiryForm
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(484, 512);
			this.Controls.Add(this.panelControl2);
			this.Controls.Add(this.panelControl1);
			this.Controls.Add(this.dialogButtonPanel1);
			this.Controls.Add(this.titlePanel1);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "CalendarEnquiryForm";
			this.Text = "CalendarEnquiryForm";
			((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
			this.panelControl1.ResumeLayout(false);
			this.panelControl1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.comboBoxEdit1.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.sysShopLookUp1.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.panelControl2)).EndInit();
			this.panelControl2.ResumeLayout(false);
			this.ResumeLayout(false);

		}

		#endregion

		private Obtaza.PrideLia.UI.Controls.TitlePanel titlePanel1;
		private Obtaza.PrideLia.UI.Controls.DialogButtonPanel dialogButtonPanel1;
		private DevExpress.XtraEditors.PanelControl panelControl1;
		private DevExpress.XtraEditors.ComboBoxEdit comboBoxEdit1;
		private DevExpress.XtraEditors.LabelControl labelControl2;
		private DevExpress.XtraEditors.LabelControl labelControl1;
		private Obtaza.PrideLia.UI.LookUps.SysShopLookUp sysShopLookUp1;
		private DevExpress.XtraEditors.PanelControl panelControl2;
		private Controls.CalendarEnquiryControl calendarEnquiryControl1;
	}
}
