/*
 * Lets the user review and edit the franchise's Sage tax code mapping in a TaxCodeGrid. Link
 * labels delete the selected code or reload the default mapping. InitializeControl should run
 * first: it sets the grid's read-only mode and, for a full-access login, shows either the reset
 * link or a pending-transaction warning, depending on HasPendingTransactions. A delete removes the
 * code from the shared ComponentManager.FCTaxCodes collection and keeps it in DeletedTaxCodes, and
 * a reset sets MappingHasBeenReset, so the caller can read both afterwards. Wizard_Validate checks
 * every code in that shared collection and throws if any fails.
 */
namespace Obtaza.PrideLia.Franchise.UI.Controls
{
	using System;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Windows.Forms;

	using DevExpress.XtraEditors;
	using Obtaza.PrideLia.Franchise.UI.Grids;
	using Obtaza.PrideLia.Franchise.BusinessObjects;

    using Xceed.Grid;
    using Xceed.Editors;

	using Obtaza.PrideLia.Franchise.SageLink;
	using Obtaza.PrideLia.UI;
	using Obtaza.PrideLia.Resources;
	using Obtaza.PrideLia.UI.Controls;

	/// <summary>
	/// display tax mapping in franchisee and description
	/// from Sage
	/// </summary>
	public class ManageTaxMappingControl : UserControlBase
	{
		
		private System.ComponentModel.IContainer components = null;
		private GroupControl groupControl1;
		private Grids.TaxCodeGrid sageTaxMappingGrid1;
		private DataRow dataRowTemplate1;
		private GroupByRow groupByRow1;
		private ColumnManagerRow columnManagerRow1;
		private LinkLabel resetDefaultLinkLabel;
		private LinkLabel deleteItemLinkLabel;
		private Obtaza.PrideLia.UI.Controls.TitlePanel warningPanel;
		/// <summary>
		/// Set only after a confirmed reset whose LoadDefaults call returned without throwing, and
		/// never cleared in this class.
		/// </summary>
		private bool _mappingHasBeenReset = false;

		/// <summary>
		/// Created on the first read of DeletedTaxCodes, so the property never returns null.
		/// </summary>
		private Obtaza.PrideLia.Franchise.BusinessObjects.FCTaxCodes _deletedTaxCodes = null;

		public bool MappingHasBeenReset
		{
			get
			{
				return _mappingHasBeenReset;
			}
		}

		public Obtaza.PrideLia.Franchise.BusinessObjects.FCTaxCodes DeletedTaxCodes
		{
			get
			{
				if (_deletedTaxCodes == null)
				{
					_deletedTaxCodes = new Obtaza.PrideLia.Franchise.BusinessObjects.FCTaxCodes();
				}

				return _deletedTaxCodes;
			}
		}


		public ManageTaxMappingControl()
		{
			InitializeComponent();
			
		}

		public void InitializeControl(bool readOnly)
		{
            sageTaxMappingGrid1.InitializeGrid(readOnly);

            deleteItemLinkLabel.Enabled = !readOnly;
            // With full access and no pending transactions the reset link shows; with pending
            // transactions the warning panel below shows instead.
            resetDefaultLinkLabel.Visible = Obtaza.PrideLia.SageLink.SageService.IsFullAccessLogin
                && !Obtaza.PrideLia.Franchise.ComponentManager.HasPendingTransactions();

            warningPanel.SetPendingTransactionWarningLayout();
            warningPanel.Visible = Obtaza.PrideLia.SageLink.SageService.IsFullAccessLogin
                 && Obtaza.PrideLia.Franchise.ComponentManager.HasPendingTransactions();
		}

		private void resetDefaultLinkLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
		{
			try
			{
				this.CursorBusy();
				// Declining returns before LoadDefaults, so the mapping and the reset flag stay
				// unchanged, and the finally block still restores the cursor.
				if (Obtaza.Windows.Forms.MyMessageBox.IsConfirmed("Are you sure you want to re-set default mapping?")
					!= true)
				{
					return;
				}

				this.LoadDefaults();
				_mappingHasBeenReset = true;
			}
			catch(Exception ex)
			{
				HandleError(ex);
			}
			finally
			{
				this.CursorDefault();
			}
		}

		private void deleteItemLinkLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
		{
			try
			{
				this.CursorBusy();

				if (this.sageTaxMappingGrid1.CurrentTaxCode == null)
				{
					throw new Exception("There is no item selected on the gird!");
				}

				this.sageTaxMappingGrid1.EndEdits();
				this.sageTaxMappingGrid1.CurrentTaxCode.ValidateForDelete();
				// The code is recorded before it is removed. If the validation above throws, it is
				// neither recorded nor removed, and HandleError reports the exception.
				this.DeletedTaxCodes.Add(this.sageTaxMappingGrid1.CurrentTaxCode);

				// remove entry from grid
				Obtaza.PrideLia.Franchise.ComponentManager.FCTaxCodes.Remove(this.sageTaxMappingGrid1.CurrentTaxCode);



			}
			catch (Exception ex)
			{
				this.HandleError(ex);

			}
			finally
			{
				this.CursorDefault();

			}
		}

		/// <summary>
		/// used during sage link verification whether mapping data are not available in 
		/// sage link
		/// </summary>
		public void ShowErrorColumn()
		{
			this.sageTaxMappingGrid1.TriggerErrorColumn(true);

		}

		public void ResizeControl()
		{

			sageTaxMappingGrid1.ResizeColums(); 
		}

		public void LoadDefaults()
		{
			sageTaxMappingGrid1.LoadDefaults();
		}

		public void Wizard_Validate()
		{
			// pending edit? cancel that?
			if (this.sageTaxMappingGrid1.InsertionRow != null)
			{
				// Discards a half-entered new row so it is not part of the validation below.
				this.sageTaxMappingGrid1.InsertionRow.CancelEdit();
			}

			// with some edit that require return key, developer should
			// end the edit grid grom base class
			this.sageTaxMappingGrid1.EndEdits();

			bool foundError = false;

			// There is no early exit, so every tax code is validated even after one has failed.
			foreach (FCTaxCode taxCode in Obtaza.PrideLia.Franchise.ComponentManager.FCTaxCodes)
			{
				// validate mapping
				if (taxCode.Validate() == false)
				{
					foundError = true;
				}
			}

			// The grid is given the result in both cases, before any exception is thrown.
			this.sageTaxMappingGrid1.TriggerErrorColumn(foundError);

			if (foundError == true)
			{
				throw new Exception("Please specify all information!");
			}
		}

		#region Component Designer generated code
		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
					components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.groupControl1 = new DevExpress.XtraEditors.GroupControl();
			this.deleteItemLinkLabel = new System.Windows.Forms.LinkLabel();
			this.resetDefaultLinkLabel = new System.Windows.Forms.LinkLabel();
			this.sageTaxMappingGrid1 = new Obtaza.PrideLia.Franchise.UI.Grids.TaxCodeGrid();
			this.dataRowTemplate1 = new Xceed.Grid.DataRow();
			this.groupByRow1 = new Xceed.Grid.GroupByRow();
			this.columnManagerRow1 = new Xceed.Grid.ColumnManagerRow();
			this.warningPanel = new Obtaza.PrideLia.UI.Controls.TitlePanel();
			((System.ComponentModel.ISupportInitialize)(this.groupControl1)).BeginInit();
			this.groupControl1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.sageTaxMappingGrid1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).BeginInit();
			this.SuspendLayout();
			// 
			// groupControl1
			// 
			this.groupControl1.Controls.Add(this.deleteItemLinkLabel);
			this.groupControl1.Controls.Add(this.resetDefaultLinkLabel);
			this.groupControl1.Controls.Add(this.sageTaxMappingGrid1);
			this.groupControl1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.groupControl1.Location = new System.Drawing.Point(0, 58);
			this.groupControl1.Name = "groupControl1";
			this.groupControl1.Size = new System.Drawing.Size(720, 428);
			this.groupControl1.TabIndex = 0;
			this.groupControl1.Text = "Sage Tax Mapping Details";
			// 
			// deleteItemLinkLabel
			// 
			this.deleteItemLinkLabel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.deleteItemLinkLabel.AutoSize = true;
			this.deleteItemLinkLabel.Location = new System.Drawing.Point(632, 6);
			this.deleteItemLinkLabel.Name = "deleteItemLinkLabel";
			this.deleteItemLinkLabel.Size = new System.Drawing.Size(83, 13);
			this.deleteItemLinkLabel.TabIndex = 11;
			this.deleteItemLinkLabel.TabStop = true;
			this.deleteItemLinkLabel.Text = "Delete Selected";
			this.deleteItemLinkLabel.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.deleteItemLinkLabel_LinkClicked);
			// 
			// resetDefaultLinkLabel
			// 
			this.resetDefaultLinkLabel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.resetDefaultLinkLabel.AutoSize = true;
			this.resetDefaultLinkLabel.Location = new System.Drawing.Point(501, 6);
			this.resetDefaultLinkLabel.Name = "resetDefaultLinkLabel";
			this.resetDefaultLinkLabel.Size = new System.Drawing.Size(125, 13);
			this.resetDefaultLinkLabel.TabIndex = 10;
			this.resetDefaultLinkLabel.TabStop = true;
			this.resetDefaultLinkLabel.Text = "Reset to default mapping";
			this.resetDefaultLinkLabel.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.resetDefaultLinkLabel_LinkClicked);
			// 
			// sageTaxMappingGrid1
			// 
			this.sageTaxMappingGrid1.DataRowTemplate = this.dataRowTemplate1;
			this.sageTaxMappingGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.sageTaxMappingGrid1.FixedHeaderRows.Add(this.groupByRow1);
			this.sageTaxMappingGrid1.FixedHeaderRows.Add(this.columnManagerRow1);
			this.sageTaxMappingGrid1.GroupByRowBaseColor = System.Drawing.Color.FromArgb(((int)(((byte)(99)))), ((int)(((byte)(177)))), ((int)(((byte)(177)))));
			this.sageTaxMappingGrid1.GroupByRowVisible = true;
			this.sageTaxMappingGrid1.InsertionRow = null;
			this.sageTaxMappingGrid1.IsReadOnly = true;
			this.sageTaxMappingGrid1.Location = new System.Drawing.Point(2, 22);
			this.sageTaxMappingGrid1.Name = "sageTaxMappingGrid1";
			this.sageTaxMappingGrid1.Size = new System.Drawing.Size(716, 404);
			this.sageTaxMappingGrid1.TabIndex = 0;
			this.groupByRow1.Visible = false;
			// 
			// warningPanel
			// 
			this.warningPanel.Dock = System.Windows.Forms.DockStyle.Top;
			this.warningPanel.Location = new System.Drawing.Point(0, 0);
			this.warningPanel.Name = "warningPanel";
			this.warningPanel.Size = new System.Drawing.Size(720, 58);
			this.warningPanel.SubTitle = "Form Sub Title";
			this.warningPanel.TabIndex = 5;
			this.warningPanel.Title = "Form Title";
			this.warningPanel.TitleForeColor = System.Drawing.Color.Teal;
			this.warningPanel.TitleImage = null;
			// 
			// ManageTaxMappingControl
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.groupControl1);
			this.Controls.Add(this.warningPanel);
			this.Name = "ManageTaxMappingControl";
			this.Size = new System.Drawing.Size(720, 486);
			((System.ComponentModel.ISupportInitialize)(this.groupControl1)).EndInit();
			this.groupControl1.ResumeLayout(false);
			this.groupControl1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.sageTaxMappingGrid1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion
	}
}
