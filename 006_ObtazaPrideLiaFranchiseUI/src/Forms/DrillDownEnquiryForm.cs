/*
 * Shows a single drill-down control that fills the form's main panel, and sets up the toolbar
 * around it. Call InitializeForm after construction. The parameterless overload passes null, which
 * labels the toolbar "[All Documents]" and starts the control with no argument. Passing a supplier
 * invoice puts its document number and date in the label and hands the invoice to the control.
 * Both paths add a grid export button that writes to the configured export path.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.Franchise.UI.Grids;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.UI;
using Obtaza.PrideLia.UI.Controls;
using Obtaza.PrideLia.UI.Forms;
using Obtaza.PrideLia.Franchise.UI.Controls;

namespace Obtaza.PrideLia.Franchise.UI.Forms
{
	/// <summary>
	/// Extended Drill Down Enquiry Form.
	/// </summary>
	public class DrillDownEnquiryForm : ContentFormBase
	{
		#region Private Variables
		private System.ComponentModel.IContainer components;
		private Obtaza.PrideLia.Franchise.UI.Controls.MultiDrillDownControl multiDrillDownControl1;
		#endregion

		#region Constructor
		public DrillDownEnquiryForm()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Initialize Form
		/// </summary>
		public void InitializeForm()
		{
			// Passing null selects the all-documents branch of the overload below.
			InitializeForm(null);
		}
		/// <summary>
		/// Initialize Form
		/// </summary>
		/// <param name="invoice">Invoice object</param>
		public void InitializeForm(FCSupplierInvoice invoice)
		{
			this.Text = "Extended Drill Down Enquiry";
			// Replaces the designer ClientSize with the application's large screen size, so the
			// form size is set at run time, not in the designer.
			this.Size = Obtaza.PrideLia.UI.ComponentManager.GetScreenSize(Obtaza.PrideLia.UI.ComponentManager.ScreenSizeEnum.Large);
			//
			// Add Toolbar Buttons
			toolBar.AddGridExtensionButton(multiDrillDownControl1.TheGrid, ((Obtaza.PrideLia.Franchise.PersistentObjects.PersistentFCParameter)(Obtaza.PrideLia.Franchise.ComponentManager.ParameterInfo)).ExportPath, "ExDrillDown");
			// The null test alone chooses between the two label texts and the two
			// InitializeControl overloads.
			if (invoice == null)
			{
				toolBar.AddLabel(ToolStripItemAlignment.Left, ToolStripItemDisplayStyle.ImageAndText, "Extended Drill Down Enquiry Screen [All Documents]", "", Resources.Icons.Mapping.ToBitmap());
				multiDrillDownControl1.InitializeControl();
			}
			else
			{
				// The label shows the document number, a dash, and the document date formatted as
				// two-digit day, month and year.
				toolBar.AddLabel(ToolStripItemAlignment.Left, ToolStripItemDisplayStyle.ImageAndText,
					string.Format("Extended Drill Down Enquiry Screen [{0}-{1}]",
					((Obtaza.PrideLia.Franchise.PersistentObjects.PersistentFCSupplierInvoice)(invoice)).DocumentNumber,
					((Obtaza.PrideLia.Franchise.PersistentObjects.PersistentFCSupplierInvoice)(invoice)).DocumentDate.ToString("dd/MM/yy")),
					"", Resources.Icons.Mapping.ToBitmap());
				multiDrillDownControl1.InitializeControl(invoice);
			}
		}
		
		#endregion

		#region Others

		#region Clean up any resources being used.

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					// Disposes the designer's container along with the form; it is null when
					// nothing was registered with it.
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#endregion

		#region Windows Form Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.multiDrillDownControl1 = new Obtaza.PrideLia.Franchise.UI.Controls.MultiDrillDownControl();
			((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).BeginInit();
			this.mainContainerPanel.SuspendLayout();
			this.SuspendLayout();
			// 
			// mainContainerPanel
			// 
			this.mainContainerPanel.Controls.Add(this.multiDrillDownControl1);
			// 
			// multiDrillDownControl1
			// 
			this.multiDrillDownControl1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.multiDrillDownControl1.Location = new System.Drawing.Point(2, 2);
			this.multiDrillDownControl1.Name = "multiDrillDownControl1";
			this.multiDrillDownControl1.Size = new System.Drawing.Size(880, 583);
			this.multiDrillDownControl1.TabIndex = 0;
			// 
			// DrillDownEnquiryForm
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(884, 662);
			this.Name = "DrillDownEnquiryForm";
			this.Text = "DrillDownEnquiryForm";
			((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).EndInit();
			this.mainContainerPanel.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion

		#endregion
	}
}
