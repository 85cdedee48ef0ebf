/*
 * Edits per-restaurant alternative mappings for one transaction type link by listing its shop
 * links. A Credit link shows a nominal code and description for each restaurant; other types show
 * a bank account and bank name. When the grid is editable, an insertion row lets the user pick a
 * restaurant. The row-end handler rejects a row that has no restaurant or a restaurant that
 * already has an entry.
 */
using System;
using Obtaza.PrideLia.UI.Grids;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Xceed.Grid.Editors;
using Obtaza.PrideLia.Retail.UI.Forms;
using Obtaza.PrideLia.UI.Forms;
using System.Drawing;
using Xceed.Grid;
using System.ComponentModel;
using Obtaza.PrideLia.UI.LookUps;
using Obtaza.PrideLia.Retail.UI.LookUps;

namespace Obtaza.PrideLia.Retail.UI.Grids
{
	public class TransactionTypeLinkShopGrid : XGridBase
	{
		#region fields

		/// <summary>
		/// The link whose ShopLinks collection is shown; it is kept for the duplicate-shop check
		/// when a row edit ends.
		/// </summary>
		private RCTransactionTypeLink _tranLink;
		private SysShopLookUp _shopLookUp;
		private SageNominalLookUp _nominalComboBox;
		private SageBankLookUp _bankComboBox;
		#endregion

		#region properties

		public RCTransactionTypeLinkShop CurrentTransactionTypeLinkShop
		{
			get
			{
				// Returns null when the current row is not a data row.
				if (this.IsCurrentRowDataRow() == false)
					return null;

				return (RCTransactionTypeLinkShop)this.CurrentDataRow.SourceObject;
			}
		}

		#endregion

		#region public methods

		public void InitializeGrid(RCTransactionTypeLink link, Boolean readOnly)
		{
			_tranLink = link;

			this.IsReadOnly = readOnly;
			// Sorts by bank name, except for Credit links, which have no bank column and sort by
			// nominal description.
			string sortcolumn = "BankAccountName";
			if ((TransactionTypeEnum)link.TransactionType == TransactionTypeEnum.Credit)
			{
				sortcolumn = "SageNominalDescrDisplay";
			}

			base.InitializeGrid(link.ShopLinks, sortcolumn);
			int col = 0;

			this.ShowColumn("Shop", col++, "Restaurant", 150).ReadOnly = true;
			if ((TransactionTypeEnum)link.TransactionType == TransactionTypeEnum.Credit)
			{
				this.ShowColumn("SageNominalCode", col++, "Nominal Code", 90).ReadOnly = this.IsReadOnly;
				this.ShowColumn("SageNominalDescrDisplay", col++, "Nominal Description", 150).ReadOnly = true;
			}
			else
			{
				this.ShowColumn("BankAccountNumber", col++, "Bank", 90).ReadOnly = this.IsReadOnly;
				this.ShowColumn("BankAccountName", col++, "Bank Name", 90).ReadOnly = true;
			}
			this.ShowColumn("ErrorMessage", col++, "Error Message", 300).Visible = false;

			//add insert row
			if (this.IsReadOnly == false)
			{
				this.InitializeInsertionRow();
				// The Shop column is read-only for existing rows. Unlocking it only on the
				// insertion row means a restaurant is chosen once, when the row is added.
				this.InsertionRow.Cells["Shop"].ReadOnly = false;

				this.DataRowTemplate.EndingEdit += DataRowTemplate_EndingEdit;


				_shopLookUp = new SysShopLookUp();
				_shopLookUp.DataBind();
				// Binds the editor's SelectedShop property rather than EditValue.
				this.Columns["Shop"].CellEditorManager = new CellEditorManager(_shopLookUp, "SelectedShop", false, true);
				

				// Only the editor for the column shown for this type is created.
				if ((TransactionTypeEnum)link.TransactionType == TransactionTypeEnum.Credit)
				{
					_nominalComboBox = new SageNominalLookUp();
					_nominalComboBox.DataBind();
					this.Columns["SageNominalCode"].CellEditorManager = new CellEditorManager(_nominalComboBox, "EditValue", false, true);
				}
				else
				{
					_bankComboBox = new SageBankLookUp();
					_bankComboBox.DataBind();
					this.Columns["BankAccountNumber"].CellEditorManager = new CellEditorManager(_bankComboBox, "EditValue", false, true);
				}

			}

			//some finishingtouches
			this.FormatColumnManagerRow();
		}

		public void TriggerErrorColumn(Boolean visible)
		{
			this.Columns["ErrorMessage"].Visible = visible;
			this.ResizeColums();
			this.ResizeRows(!visible);
		}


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

		private void DataRowTemplate_EndingEdit(object sender, CancelEventArgs e)
		{
			try
			{
				this.CursorBusy();
				RCTransactionTypeLinkShop tranLinckShop = (RCTransactionTypeLinkShop)((Xceed.Grid.DataRow)sender).SourceObject;

				if (tranLinckShop.Shop == null)
				{
					// Cancelling keeps a row with no restaurant from being committed.
					e.Cancel = true;//stop the data row template being added as a proper row
				}
				else
				{
					// A different object with the same ShopID counts as a duplicate. Finding the
					// row itself is allowed, so editing an existing row again passes.
					RCTransactionTypeLinkShop existingTranLink = _tranLink.ShopLinks.FindInCollection(tranLinckShop.ShopID);
					if (existingTranLink != null && existingTranLink != tranLinckShop)
					{
						AdvancedErrorMessageForm.HandleHerror("An entry for the same shop already exists!");
						e.Cancel = true;
					}
				}
			}
			catch (Exception)
			{
				// Any exception during the check shows the error column; the edit is not
				// cancelled.
				this.TriggerErrorColumn(true);
			}
			finally
			{
				this.CursorDefault();
			}
		}

		#endregion

	}
}
