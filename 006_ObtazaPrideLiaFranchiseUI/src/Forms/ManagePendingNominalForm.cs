/*
 * Lets the user give new nominal codes to a supplier invoice's pending lines before saving them.
 * Pending lines are loaded into the left grid. Lines selected there get a NewNominalCode from a
 * picker dialog and are moved into _adjustedLines, which the right grid shows. Removing a line
 * clears its code and moves it back to the pending list. Apply writes each adjusted line's new
 * code into its Sage fields, keeps the first original code, saves line by line and then empties
 * the adjusted list. InitializeForm must run before the form is shown, because it creates both
 * lists and wires every handler.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Obtaza.Windows.Forms;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.Franchise.UI.Grids;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.UI;
using Obtaza.PrideLia.UI.Controls;
using Obtaza.PrideLia.UI.Forms;

namespace Obtaza.PrideLia.Franchise.UI.Forms
{
	/// <summary>
	/// Manage Pending Nominal Form
	/// </summary>
	public class ManagePendingNominalForm : ContentFormBase
	{
		#region Private Variables
		/// <summary>
		/// Lines that have no new nominal code yet; the left grid is refreshed with them.
		/// </summary>
		private FCPendInvoiceCreditLines _pendingLines;
		/// <summary>
		/// Lines that have a new nominal code but are not yet saved; the right grid shows them and
		/// ApplyChanges writes them.
		/// </summary>
		private FCPendInvoiceCreditLines _adjustedLines;
		/// <summary>
		/// Kept as a field so its text and image can be reused for the left grid's context menu
		/// item.
		/// </summary>
		private ToolStripButton _assignNewNominal;
		private ToolStripButton _removeAssignedNewNominal;
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.SplitContainer splitContainer1;
		private DevExpress.XtraEditors.GroupControl groupControl1;
		private FCInvoiceCreditLineGrid fcInvoiceCreditLineGrid1;
		private Xceed.Grid.DataRow dataRowTemplate1;
		private Xceed.Grid.GroupByRow groupByRow1;
		private Xceed.Grid.ColumnManagerRow columnManagerRow1;
		private DevExpress.XtraEditors.GroupControl changedItemsGroupControl;
		private FCInvoiceCreditLineGrid fcInvoiceCreditLineGrid2;
		private Xceed.Grid.DataRow dataRow1;
		private Xceed.Grid.GroupByRow groupByRow2;
		private Xceed.Grid.ColumnManagerRow columnManagerRow2;
		#endregion

		#region Constructor
		public ManagePendingNominalForm()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Initializes the form.
		/// </summary>
		/// <param name="invoice">Supplier Invoice Object</param>
		public void InitializeForm(FCSupplierInvoice invoice)
		{
			// Casts to the persistent type to reach DocumentNumber, so a null invoice fails here
			// before any setup.
			this.Text = string.Format("Pending Line Items for Invoice: {0}", ((Obtaza.PrideLia.Franchise.PersistentObjects.PersistentFCSupplierInvoice)(invoice)).DocumentNumber);
			this.Size = Obtaza.PrideLia.UI.ComponentManager.GetScreenSize(Obtaza.PrideLia.UI.ComponentManager.ScreenSizeEnum.Large);
			//
			// Add Toolbar Buttons
			_assignNewNominal = toolBar.AddButton("Assign new Nominal to Selected Items", Resources.Icons.Mapping.ToBitmap(), new EventHandler(assignNewNominal_Click));
			_removeAssignedNewNominal = toolBar.AddButton("Remove Selected Assigned Item", Resources.Icons.Symbol_Delete.ToBitmap(), new EventHandler(removeAssignedNewNominal_Click));
			_removeAssignedNewNominal.Alignment = ToolStripItemAlignment.Right;
			//
			// Initialize Variables
			_adjustedLines = new FCPendInvoiceCreditLines();
			// Both lists are created on each call; the adjusted list starts empty, so the right
			// grid starts with no rows.
			_pendingLines = new FCPendInvoiceCreditLines();
			_pendingLines.LoadPendingBySupplierInvoice(((Obtaza.PrideLia.Franchise.PersistentObjects.PersistentFCSupplierInvoice)(invoice)).SupplierInvoiceID);
			fcInvoiceCreditLineGrid1.InitializeGridNominalEdit(false);
			fcInvoiceCreditLineGrid2.InitializeGridNominalEdit(true);
			// The move methods read each row's SourceObject back from these grids, so that object
			// must be the line held in the bound list.
			fcInvoiceCreditLineGrid1.RefreshGrid(_pendingLines);
			fcInvoiceCreditLineGrid2.RefreshGrid(_adjustedLines);
			fcInvoiceCreditLineGrid1.AddContextMenuSeparator();
			// The context menu items run the same handlers as the toolbar buttons and copy their
			// text and image.
			fcInvoiceCreditLineGrid1.AddContextMenuItem(_assignNewNominal.Text, new EventHandler(assignNewNominal_Click)).Image = _assignNewNominal.Image;
			fcInvoiceCreditLineGrid2.AddContextMenuSeparator();
			fcInvoiceCreditLineGrid2.AddContextMenuItem(_removeAssignedNewNominal.Text, new EventHandler(removeAssignedNewNominal_Click)).Image = _removeAssignedNewNominal.Image;
			//
			// Set up Dialog Button Panel
			dialogButtonPanel.ButtonLayout = DialogButtonPanelLayoutEnum.ApplyCancel;
			dialogButtonPanel.ButtonClick += new ButtonClickEventHandler(dialogButtonPanel_ButtonClick);
			//
			// Set up Event Handlers
			this.FormClosing += new FormClosingEventHandler(ManagePendingNominalForm_FormClosing);
		}

		/// <summary>
		/// Handles the FormClosing event of the ManagePendingNominalForm control.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">The <see cref="System.Windows.Forms.FormClosingEventArgs"/> instance containing the event data.</param>
		void ManagePendingNominalForm_FormClosing(object sender, FormClosingEventArgs e)
		{
			try
			{
				CursorBusy();
				// Asks only when the right grid still holds unsaved lines; if the user declines,
				// the close is cancelled.
				if ((fcInvoiceCreditLineGrid2.DataRows.Count > 0) && (!MyMessageBox.ConfirmCancel()))
					e.Cancel = true;
			}
			catch (Exception ex)
			{
				HandleError(ex);
			}
			finally
			{
				CursorDefault();
			}
		}

		/// <summary>
		/// Handles the ButtonClick event of the dialogButtonPanel control.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">The <see cref="Obtaza.PrideLia.UI.Controls.DialogButtonPanelClickEventArgs"/> instance containing the event data.</param>
		private void dialogButtonPanel_ButtonClick(object sender, DialogButtonPanelClickEventArgs e)
		{
			try
			{
				CursorBusy();
				// Only Apply, once confirmed, does anything here. If ApplyChanges throws,
				// DialogResult is not set, the form stays open and HandleError reports the error.
				if ((e.Button == DialogButtonEnum.Apply) && MyMessageBox.IsConfirmed("Are you sure you want to apply the changes?"))
				{
					ApplyChanges();
					this.DialogResult = DialogResult.OK;
				}
			}
			catch (Exception ex)
			{
				HandleError(ex);
			}
			finally
			{
				CursorDefault();
			}
		}

		/// <summary>
		/// Handles the Click event of the assignNewNominal control.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		private void assignNewNominal_Click(object sender, EventArgs e)
		{
			try
			{
				CursorBusy();
				//
				// Check for row selected
				if (fcInvoiceCreditLineGrid1.SelectedRows.Count == 0)
					throw new Exception(ErrorMessages.Grid_NoItemSelected("Line"));

				// Reached only when at least one row is selected; the no-selection exception above
				// goes to HandleError.
				Obtaza.PrideLia.UI.Forms.SageNominalPickerForm form = new Obtaza.PrideLia.UI.Forms.SageNominalPickerForm();
				form.InitializeForm();
				// Cancelling the picker leaves every line unchanged.
				if (form.ShowDialog() == DialogResult.OK)
					AssignNewNominal(form.SelectedNominal.Reference, form.SelectedNominal.Name);
			}
			catch (Exception ex)
			{
				HandleError(ex);
			}
			finally
			{
				CursorDefault();
			}
		}

		/// <summary>
		/// Handles the removeAssignedNewNominal control click.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		private void removeAssignedNewNominal_Click(object sender, EventArgs e)
		{
			try
			{
				CursorBusy();
				//
				// Check for row selected
				if (fcInvoiceCreditLineGrid2.SelectedRows.Count == 0)
					throw new Exception(ErrorMessages.Grid_NoItemSelected("Line"));

				if (!MyMessageBox.IsConfirmed("Remove selected lines form the list of changes?"))
					return;

				AssignNewNominal_Remove();
			}
			catch (Exception ex)
			{
				HandleError(ex);
			}
			finally
			{
				CursorDefault();
			}
		}

		/// <summary>
		/// Assigns a new nominal code to the document items
		/// </summary>
		/// <param name="newNominalCode">The new nominal code.</param>
		/// <param name="newNominalDescription">The new nominal description.</param>
		private void AssignNewNominal(string newNominalCode, string newNominalDescription)
		{
			//
			// First Modify Data Items
			foreach (Xceed.Grid.Row row in fcInvoiceCreditLineGrid1.SelectedRows)
			{
				// The exact type match skips group or header rows that may be in the selection,
				// and it also skips any subclass of DataRow.
				if (row.GetType() == typeof(Xceed.Grid.DataRow))
				{
					//
					// Align with AdjustedItem
					FCPendInvoiceCreditLine item = (FCPendInvoiceCreditLine)((Xceed.Grid.DataRow)row).SourceObject;
					// Only sets the fields; the line stays in the pending list until
					// MoveAssignedNewNominal moves it.
					item.NewNominalCode = newNominalCode;
					item.NewNominalDescr = newNominalDescription;
				}
			}
			//
			// Now move adjusted item
			MoveAssignedNewNominal();
		}

		/// <summary>
		/// Moves the assigned new nominal.
		/// </summary>
		private void MoveAssignedNewNominal()
		{
			// Moves one line that has a code into the adjusted list, then calls itself to look for
			// the next one.
			foreach (object xceedRow in fcInvoiceCreditLineGrid1.DataRows)
			{
				FCPendInvoiceCreditLine item = (FCPendInvoiceCreditLine)((Xceed.Grid.DataRow)xceedRow).SourceObject;
				if (!string.IsNullOrEmpty(item.NewNominalCode))
				{
					_adjustedLines.Add(item);
					_pendingLines.Remove(item);
					// Restarts the scan after each move and breaks, so the loop never goes on over
					// rows the move has changed. For example, three coded lines take three nested
					// calls, and a fourth call finds none and returns. Ending therefore depends on
					// the grid no longer listing moved lines.
					MoveAssignedNewNominal();
					break;
				}
			}
		}

		/// <summary>
		/// Removes the new assigned nominal.
		/// </summary>
		private void AssignNewNominal_Remove()
		{
			foreach (Xceed.Grid.Row row in fcInvoiceCreditLineGrid2.SelectedRows)
			{
				if (row.GetType() == typeof(Xceed.Grid.DataRow))
				{
					//
					// Align with AdjustedItem
					FCPendInvoiceCreditLine item = (FCPendInvoiceCreditLine)((Xceed.Grid.DataRow)row).SourceObject;
					// An empty code is the marker that MoveAssignedNewNominal_Remove uses to send
					// a line back to the pending list.
					item.NewNominalCode = string.Empty;
					item.NewNominalDescr = string.Empty;
				}
			}
			//
			// Now move adjusted item back
			MoveAssignedNewNominal_Remove();
		}

		/// <summary>
		/// Moves the removed assigned nominal back to original list.
		/// </summary>
		private void MoveAssignedNewNominal_Remove()
		{
			// Mirrors MoveAssignedNewNominal in reverse: one uncoded line per call, then a fresh
			// scan.
			foreach (object xceedRow in fcInvoiceCreditLineGrid2.DataRows)
			{
				FCPendInvoiceCreditLine item = (FCPendInvoiceCreditLine)((Xceed.Grid.DataRow)xceedRow).SourceObject;
				if (string.IsNullOrEmpty(item.NewNominalCode))
				{
					_pendingLines.Add(item);
					_adjustedLines.Remove(item);
					MoveAssignedNewNominal_Remove();
					break;
				}
			}
		}

		/// <summary>
		/// Applies the changes to the database
		/// </summary>
		private void ApplyChanges()
		{
			//
			// Apply changes to each lines that has new nominal code
			foreach (FCPendInvoiceCreditLine line in _adjustedLines)
			{
				// Lines with an empty new code are skipped. The original code is stored only while
				// it is blank, so after reassigning A to B and later B to C, the original stays A.
				if (!string.IsNullOrEmpty(line.NewNominalCode))
				{
					//
					// First check if original nominal code is blank
					if (string.IsNullOrEmpty(line.OriginalSageNominalCode))
						line.OriginalSageNominalCode = line.SageNominalCode;

					//
					// Assign new nominal
					line.SageNominalCode = line.NewNominalCode;
					line.SageNominalDescr = line.NewNominalDescr;
					// Each line is saved on its own. If one Update throws, earlier lines are
					// already saved and the list is not cleared.
					line.Update();
				}
			}
			// Runs only after every line has been saved.
			_adjustedLines.Clear();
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
			this.splitContainer1 = new System.Windows.Forms.SplitContainer();
			this.groupControl1 = new DevExpress.XtraEditors.GroupControl();
			this.fcInvoiceCreditLineGrid1 = new Obtaza.PrideLia.Franchise.UI.Grids.FCInvoiceCreditLineGrid();
			this.dataRowTemplate1 = new Xceed.Grid.DataRow();
			this.groupByRow1 = new Xceed.Grid.GroupByRow();
			this.columnManagerRow1 = new Xceed.Grid.ColumnManagerRow();
			this.changedItemsGroupControl = new DevExpress.XtraEditors.GroupControl();
			this.fcInvoiceCreditLineGrid2 = new Obtaza.PrideLia.Franchise.UI.Grids.FCInvoiceCreditLineGrid();
			this.dataRow1 = new Xceed.Grid.DataRow();
			this.groupByRow2 = new Xceed.Grid.GroupByRow();
			this.columnManagerRow2 = new Xceed.Grid.ColumnManagerRow();
			((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).BeginInit();
			this.mainContainerPanel.SuspendLayout();
			this.splitContainer1.Panel1.SuspendLayout();
			this.splitContainer1.Panel2.SuspendLayout();
			this.splitContainer1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.groupControl1)).BeginInit();
			this.groupControl1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.fcInvoiceCreditLineGrid1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.changedItemsGroupControl)).BeginInit();
			this.changedItemsGroupControl.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.fcInvoiceCreditLineGrid2)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.dataRow1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.columnManagerRow2)).BeginInit();
			this.SuspendLayout();
			// 
			// mainContainerPanel
			// 
			this.mainContainerPanel.Controls.Add(this.splitContainer1);
			// 
			// splitContainer1
			// 
			this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.splitContainer1.Location = new System.Drawing.Point(2, 2);
			this.splitContainer1.Name = "splitContainer1";
			// 
			// splitContainer1.Panel1
			// 
			this.splitContainer1.Panel1.Controls.Add(this.groupControl1);
			// 
			// splitContainer1.Panel2
			// 
			this.splitContainer1.Panel2.Controls.Add(this.changedItemsGroupControl);
			this.splitContainer1.Size = new System.Drawing.Size(880, 583);
			this.splitContainer1.SplitterDistance = 528;
			this.splitContainer1.TabIndex = 0;
			// 
			// groupControl1
			// 
			this.groupControl1.Controls.Add(this.fcInvoiceCreditLineGrid1);
			this.groupControl1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.groupControl1.Location = new System.Drawing.Point(0, 0);
			this.groupControl1.Name = "groupControl1";
			this.groupControl1.Size = new System.Drawing.Size(528, 583);
			this.groupControl1.TabIndex = 1;
			this.groupControl1.Text = "Pending Invoice Lines";
			// 
			// fcInvoiceCreditLineGrid1
			// 
			this.fcInvoiceCreditLineGrid1.DataRowTemplate = this.dataRowTemplate1;
			this.fcInvoiceCreditLineGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.fcInvoiceCreditLineGrid1.FixedHeaderRows.Add(this.groupByRow1);
			this.fcInvoiceCreditLineGrid1.FixedHeaderRows.Add(this.columnManagerRow1);
			this.fcInvoiceCreditLineGrid1.GroupByRowVisible = true;
			this.fcInvoiceCreditLineGrid1.InsertionRow = null;
			this.fcInvoiceCreditLineGrid1.IsReadOnly = true;
			this.fcInvoiceCreditLineGrid1.Location = new System.Drawing.Point(2, 22);
			this.fcInvoiceCreditLineGrid1.Name = "fcInvoiceCreditLineGrid1";
			this.fcInvoiceCreditLineGrid1.Size = new System.Drawing.Size(524, 559);
			this.fcInvoiceCreditLineGrid1.TabIndex = 0;
			// 
			// changedItemsGroupControl
			// 
			this.changedItemsGroupControl.Controls.Add(this.fcInvoiceCreditLineGrid2);
			this.changedItemsGroupControl.Dock = System.Windows.Forms.DockStyle.Fill;
			this.changedItemsGroupControl.Location = new System.Drawing.Point(0, 0);
			this.changedItemsGroupControl.Name = "changedItemsGroupControl";
			this.changedItemsGroupControl.Size = new System.Drawing.Size(348, 583);
			this.changedItemsGroupControl.TabIndex = 0;
			this.changedItemsGroupControl.Text = "Nominal Changed";
			// 
			// fcInvoiceCreditLineGrid2
			// 
			this.fcInvoiceCreditLineGrid2.DataRowTemplate = this.dataRow1;
			this.fcInvoiceCreditLineGrid2.Dock = System.Windows.Forms.DockStyle.Fill;
			this.fcInvoiceCreditLineGrid2.FixedHeaderRows.Add(this.groupByRow2);
			this.fcInvoiceCreditLineGrid2.FixedHeaderRows.Add(this.columnManagerRow2);
			this.fcInvoiceCreditLineGrid2.GroupByRowVisible = true;
			this.fcInvoiceCreditLineGrid2.InsertionRow = null;
			this.fcInvoiceCreditLineGrid2.IsReadOnly = true;
			this.fcInvoiceCreditLineGrid2.Location = new System.Drawing.Point(2, 22);
			this.fcInvoiceCreditLineGrid2.Name = "fcInvoiceCreditLineGrid2";
			this.fcInvoiceCreditLineGrid2.Size = new System.Drawing.Size(344, 559);
			this.fcInvoiceCreditLineGrid2.TabIndex = 1;
			// 
			// ManagePendingNominalForm
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(884, 662);
			this.Name = "ManagePendingNominalForm";
			this.Text = "ManagePendingNominalForm";
			((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).EndInit();
			this.mainContainerPanel.ResumeLayout(false);
			this.splitContainer1.Panel1.ResumeLayout(false);
			this.splitContainer1.Panel2.ResumeLayout(false);
			this.splitContainer1.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.groupControl1)).EndInit();
			this.groupControl1.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.fcInvoiceCreditLineGrid1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.changedItemsGroupControl)).EndInit();
			this.changedItemsGroupControl.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.fcInvoiceCreditLineGrid2)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.dataRow1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.columnManagerRow2)).EndInit();
			this.ResumeLayout(false);
		}
		#endregion

		#endregion
	}
}
