/*
 * Edits how each transaction type maps to value and tax columns, nominal and tax codes and a bank
 * account. InitializeGrid binds the grid to the shared link collection and lays out the columns.
 * When the grid is editable it also attaches lookup editors and an insertion row. RefreshGridRows
 * greys out the cells that do not apply to each row's transaction type. The same styling is
 * applied again to the insertion row when its type is picked, and to all rows after every row
 * edit. A context menu opens a dialog for per-restaurant alternative mappings.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using Xceed.Grid;
using Xceed.Grid.Editors;
using Obtaza.PrideLia.UI.Grids;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.Retail.UI.LookUps;
using Obtaza.PrideLia.UI.LookUps;
using Obtaza.PrideLia.UI;

namespace Obtaza.PrideLia.Retail.UI.Grids	
{
	using ComponentManager = Obtaza.PrideLia.Retail.ComponentManager;

	public class TransactionTypeLinkGrid : XGridBase
	{
		/// <summary>
		/// These lookup editors are created only when the grid is editable; in read-only mode they
		/// stay null.
		/// </summary>
		private TransactionTypeLookUp _transactionTypeLookUp;
		private SageNominalLookUp _nominalComboBox;
		private SageTaxLookUp _taxComboBox;
		private SageBankLookUp _bankComboBox;

		#region properties

		public RCTransactionTypeLink CurrentTransactionTypeLink
		{
			get
			{
				// Returns null when the current row is not a data row.
				if (this.IsCurrentRowDataRow() == false)
					return null;

				return (RCTransactionTypeLink)this.CurrentDataRow.SourceObject;
			}
		}

		#endregion

		#region public methods

		public void InitializeGrid(Boolean readOnly)
		{
			// Set first, because the ReadOnly flag of each column below reads it.
			this.IsReadOnly = readOnly;
				
			base.InitializeGrid(ComponentManager.RCTransactionTypeLinks, "Description");
			int col = 0;

			//icon row 
			this.ShowIconColumn("Icon", col++);

			//properties
			this.ShowColumn("TransactionTypeInfo", col++, "Type", 70).ReadOnly = this.IsReadOnly;
			this.ShowColumn("Description", col++, "Description", 180).ReadOnly = this.IsReadOnly;
			this.ShowColumn("IntegrationCode", col++, "Value Column", 70).ReadOnly = this.IsReadOnly;
			this.ShowColumn("IsGrossValue", col++, "Is Gross Value", 60).ReadOnly = this.IsReadOnly;
			this.ShowColumn("IntegrationCodeTax", col++, "Tax Column", 70).ReadOnly = this.IsReadOnly;
			this.ShowColumn("SageNominalCode", col++, "Nominal Code", 90).ReadOnly = this.IsReadOnly;
			// Nominal description and tax rate are shown but never edited here.
			this.ShowColumn("SageNominalDescr", col++, "Nominal Description", 120).ReadOnly = true;
			this.ShowColumn("SageTaxCodeString", col++, "Tax Code", 70).ReadOnly = this.IsReadOnly;
			this.ShowColumn("SageTaxRate", col++, "Tax Rate", 70).ReadOnly = true;
			this.ShowColumn("BankAccountNumber", col++, "Bank", 60).ReadOnly = this.IsReadOnly;
			this.ShowColumn("AllowEdit", col++, "Allow Edit", 50).ReadOnly = this.IsReadOnly;
			this.ShowColumn("ErrorMessage", col++, "Error Message", 300).Visible = false;

			// N1 shows the tax rate with one decimal place.
			this.Columns["SageTaxRate"].FormatSpecifier = "N1";
			this.Columns["SageTaxCodeString"].HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Center;

			// Editors, the insertion row and the edit-validation handler are set up only when
			// editing is allowed.
			if (this.IsReadOnly == false)
			{
				this.InitializeInsertionRow();
				this.DataRowTemplate.EndingEdit += DataRowTemplate_EndingEdit;

				_transactionTypeLookUp = new TransactionTypeLookUp();
				_transactionTypeLookUp.DataBind();
				_transactionTypeLookUp.EditValueChanged += _transactionTypeLookUp_EditValueChanged;
				this.Columns["TransactionTypeInfo"].CellEditorManager = new CellEditorManager(_transactionTypeLookUp, "EditValue", false, true);

				_nominalComboBox = new SageNominalLookUp();
				_nominalComboBox.DataBind();
				this.Columns["SageNominalCode"].CellEditorManager = new CellEditorManager(_nominalComboBox, "EditValue", false, true);

				_taxComboBox = new SageTaxLookUp();
				_taxComboBox.DataBind();
				this.Columns["SageTaxCodeString"].CellEditorManager = new CellEditorManager(_taxComboBox, "EditValue", false, true);

				_bankComboBox = new SageBankLookUp();
				_bankComboBox.DataBind();
				this.Columns["BankAccountNumber"].CellEditorManager = new CellEditorManager(_bankComboBox, "EditValue", false, true);
			}

			//some finishingtouches
			this.FormatColumnManagerRow();
			// Styles the rows already loaded, because the per-type styling is not part of column
			// setup.
			this.RefreshGridRows();

			//add a context menu including the base items
			this.InitializeBaseContextMenu();
			this.AddContextMenuSeparator();
			this.AddContextMenuItem("Set Alternative Mapping Details by Restaurant", _mnu_manageAlternativeDetailsByShop).Image =
					Resources.Icons.Splits.ToBitmap();
				
		}

		public void RefreshGrid(RCTransactionTypeLinks dataSource)
		{
			// Rebinds on the TransactionTypeLinkID key, then applies the per-type cell styles
			// again to the new rows.
			base.RefreshGrid(dataSource, "TransactionTypeLinkID");
			this.RefreshGridRows();
		}

		public void LoadDefaults()
		{
			// Replaces the grid source with the collection returned by
			// ComponentManager.ResetTransactionTypeLinks.
			this.RefreshGrid(ComponentManager.ResetTransactionTypeLinks());
		}

		public void TriggerErrorColumn(Boolean visible)
		{
			// Shows or hides the error-message column, then resizes columns and rows to fit.
			this.Columns["ErrorMessage"].Visible = visible;
			this.ResizeColums();
			this.ResizeRows(!visible);
		}

		public void RefreshGridRows()
		{
			// Rows of type ForeignSoftwareCurrency are drawn blue. The gross-value, tax-column,
			// nominal and tax cells are greyed and locked for every type except Credit. The bank
			// cell is greyed and locked for every type except ForeignSoftwareCurrency. So a Credit
			// row edits nominal and tax details but not the bank, and a ForeignSoftwareCurrency
			// row edits the bank but not those cells.
			foreach (Xceed.Grid.DataRow gridRow in this.DataRows)
			{
				// If a row's source cannot be read this way, the exception is caught below,
				// styling of that row stops and the loop moves on to the next row.
				RCTransactionTypeLink tranLink = null;
				try
				{
					tranLink = (RCTransactionTypeLink)gridRow.SourceObject;

						if ((TransactionTypeEnum)tranLink.TransactionType == TransactionTypeEnum.ForeignSoftwareCurrency)
						{
							gridRow.ForeColor = Color.Blue;
						}

					this.SetCellStyle(gridRow.Cells["IsGrossValue"], (TransactionTypeEnum)tranLink.TransactionType != TransactionTypeEnum.Credit);
					this.SetCellStyle(gridRow.Cells["IntegrationCodeTax"], (TransactionTypeEnum)tranLink.TransactionType != TransactionTypeEnum.Credit);
					this.SetCellStyle(gridRow.Cells["SageNominalCode"], (TransactionTypeEnum)tranLink.TransactionType != TransactionTypeEnum.Credit);
					this.SetCellStyle(gridRow.Cells["SageNominalDescr"], (TransactionTypeEnum)tranLink.TransactionType != TransactionTypeEnum.Credit);

					this.SetCellStyle(gridRow.Cells["SageTaxCodeString"], (TransactionTypeEnum)tranLink.TransactionType != TransactionTypeEnum.Credit);
					this.SetCellStyle(gridRow.Cells["SageTaxRate"], (TransactionTypeEnum)tranLink.TransactionType != TransactionTypeEnum.Credit);
					this.SetCellStyle(gridRow.Cells["BankAccountNumber"], (TransactionTypeEnum)tranLink.TransactionType != TransactionTypeEnum.ForeignSoftwareCurrency);

				}
				catch (Exception)
				{
				}
			}	
		}

		/// <summary>
		/// When disable is true the cell is locked and greyed. Otherwise nominal description and
		/// tax rate stay locked and other cells follow IsReadOnly. The background is copied from
		/// the row's Description cell, which undoes any earlier grey.
		/// </summary>
		private void SetCellStyle(Cell cell, Boolean disable)
		{
			if (disable == true)
			{
				cell.ReadOnly = true;
				cell.BackColor = Color.LightGray;
			}
			else
			{
				if (cell.FieldName == "SageNominalDescr" 
					|| cell.FieldName == "SageTaxRate")
				{
					cell.ReadOnly = true;		
				}
				else
					cell.ReadOnly = this.IsReadOnly;

				cell.BackColor = cell.ParentRow.Cells["Description"].BackColor;

			}
		}

		#endregion

		#region eventhandlers

		private void _transactionTypeLookUp_EditValueChanged(object sender, EventArgs e)
		{
			try
			{
				this.CursorBusy();

				// Only the insertion row is restyled here, because RefreshGridRows walks data rows
				// only. The same per-type rules are applied to the type just picked.
				if (this.CurrentRow == this.InsertionRow)
				{
					// Returning here still runs the finally block, so the cursor is reset.
					if (_transactionTypeLookUp.SelectedTransactionType == null)
						return;


					RCTransactionType tranType = _transactionTypeLookUp.SelectedTransactionType;
					this.SetCellStyle(this.InsertionRow.Cells["IsGrossValue"], (TransactionTypeEnum)tranType.TransactionType != TransactionTypeEnum.Credit);
					this.SetCellStyle(this.InsertionRow.Cells["IntegrationCodeTax"], (TransactionTypeEnum)tranType.TransactionType != TransactionTypeEnum.Credit);
					this.SetCellStyle(this.InsertionRow.Cells["SageNominalCode"], (TransactionTypeEnum)tranType.TransactionType != TransactionTypeEnum.Credit);
					this.SetCellStyle(this.InsertionRow.Cells["SageNominalDescr"], (TransactionTypeEnum)tranType.TransactionType != TransactionTypeEnum.Credit);

					this.SetCellStyle(this.InsertionRow.Cells["SageTaxCodeString"], (TransactionTypeEnum)tranType.TransactionType != TransactionTypeEnum.Credit);
					this.SetCellStyle(this.InsertionRow.Cells["SageTaxRate"], (TransactionTypeEnum)tranType.TransactionType != TransactionTypeEnum.Credit);
					this.SetCellStyle(this.InsertionRow.Cells["BankAccountNumber"], (TransactionTypeEnum)tranType.TransactionType != TransactionTypeEnum.ForeignSoftwareCurrency);
				}

			}
			catch (Exception error)
			{
				this.HandleError(error);
			}
			finally
			{
				this.CursorDefault();
			}
		}

		private void DataRowTemplate_EndingEdit(object sender, CancelEventArgs e)
		{
			try
			{
				this.CursorBusy();
				RCTransactionTypeLink tranLink = (RCTransactionTypeLink)((Xceed.Grid.DataRow)sender).SourceObject;
				// If validation throws, the error column is shown so the message can be read; the
				// edit is not cancelled. Either way the finally block restyles every row.
				tranLink.Validate(true);
			}
			catch (Exception)
			{
				this.TriggerErrorColumn(true);
			}
			finally
			{
				this.RefreshGridRows();
				this.CursorDefault();
			}
		}

		private void _mnu_manageAlternativeDetailsByShop(object sender, EventArgs e)
		{
			try
			{
				this.CursorBusy();
				// This exception goes to HandleError instead of opening the dialog.
				if (this.CurrentTransactionTypeLink == null)
					throw new Exception("There is no item selected on the grid!");

				Forms.ManageTransactionTypeLinkShopForm frm = new Forms.ManageTransactionTypeLinkShopForm();
				// Passes the grid's read-only flag on to the dialog together with the selected
				// link.
				frm.InitializeForm(this.CurrentTransactionTypeLink, this.IsReadOnly);
				frm.ShowDialog();
			}
			catch (Exception error)
			{
				this.HandleError(error);
			}
			finally
			{
				this.CursorDefault();
			}
		}
		#endregion

	}
}
