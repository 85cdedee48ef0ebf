/*
 * Shows tax codes with their rate and Sage tax mapping; the grid is set up through InitializeGrid
 * and reloaded through LoadDefaults or RefreshGrid. When editable, it adds an optional insertion
 * row, a Sage tax lookup editor on the Sage tax code column, and validation as each row's edit
 * ends, which reveals the error column when validation throws.
 */
namespace Obtaza.PrideLia.Franchise.UI.Grids
{
	using Obtaza.PrideLia.UI.Grids;
	using Obtaza.Windows.Forms.XGrid;
	using Obtaza.PrideLia.UI.LookUps;
	using Obtaza.PrideLia.Franchise;
	using Obtaza.PrideLia.Franchise.BusinessObjects;
	using Obtaza.PrideLia.Franchise.PersistentObjects;

	/// <summary>
	/// Summary description for TaxCodeGrid.
	/// </summary>
	public class TaxCodeGrid : Obtaza.PrideLia.UI.Grids.XGridBase
	{
		/// <summary>
		/// Lookup behind the Sage tax code editor; it is created and bound only for editable grids.
		/// </summary>
		private SageTaxLookUp _taxComboBox;
		public FCTaxCode CurrentTaxCode
		{
			get
			{
				if (!this.IsCurrentRowDataRow()) return null;
				else return (FCTaxCode)this.CurrentDataRow.SourceObject;
			}
		}
		/// <summary>
		/// Initializes the XTab grid.
		/// </summary>
		public void InitializeGrid(bool readOnly)
		{
			// Passes !readOnly, so an editable grid always gets an insertion row.
			this.InitializeGrid(Obtaza.PrideLia.Franchise.ComponentManager.FCTaxCodes, readOnly, !readOnly);
		}
		/// <summary>
		/// Initializes the XTab grid.
		/// </summary>
		/// <param name="dataSource">Tax Codes</param>
		public void InitializeGrid(FCTaxCodes dataSource, bool readOnly, bool addInsertionRow)
		{
			int i = 0;

			this.IsReadOnly = readOnly;
			this.InitializeGrid(dataSource, "TaxCodeName"); 
			
			this.ShowIconColumn("Icon", i++ );
			this.ShowColumn("TaxCode", i++, "Tax Code", 120);
			this.ShowColumn("TaxCodeName", i++, "Tax Name", 120).ReadOnly = this.IsReadOnly;
			this.ShowAmountColumn("TaxRate", i++, "Tax Rate", 120);
			this.ShowColumn("SageTaxCodeString", i++, "Sage Tax Code", 120).ReadOnly = this.IsReadOnly;
			this.ShowColumn("SageTaxCodeName", i++, "Sage Tax Name", 180);
			this.ShowColumn("ErrorMessage", i++, "Error Message", 250).Visible = false;

			if (!this.IsReadOnly)
			{
				if (addInsertionRow)
				{
					this.InitializeInsertionRow();
					// Both the code and the rate are unlocked on the insertion row so that a new
					// tax code can be entered together with its rate.
					this.InsertionRow.Cells["TaxCode"].ReadOnly = false;
					this.InsertionRow.Cells["TaxRate"].ReadOnly = false;
				}

				this.DataRowTemplate.EndingEdit += new System.ComponentModel.CancelEventHandler(DataRowTemplate_EndingEdit);

				_taxComboBox = new SageTaxLookUp();
				_taxComboBox.DataBind();
				this.Columns["SageTaxCodeString"].CellEditorManager = new Xceed.Grid.Editors.CellEditorManager(_taxComboBox, "EditValue", true, true);
			}

			this.FormatColumnManagerRow();
			
			//Create & Assign Context Menu
			base.InitializeBaseContextMenu();

		}

		/// <summary>
		/// LoadDefaults
		/// </summary>
		public void LoadDefaults()
		{
			// ResetTaxCodes supplies the collection, which RefreshGrid passes to the base refresh
			// along with the TaxCodeID field name.
			RefreshGrid(Obtaza.PrideLia.Franchise.ComponentManager.ResetTaxCodes());
		}

		/// <summary>
		/// RefreshGrid
		/// </summary>
		/// <param name="dataSource"></param>
		public void RefreshGrid(FCTaxCodes dataSource)
		{
			base.RefreshGrid(dataSource, "TaxCodeID");
		}

		public void TriggerErrorColumn(bool visible)
		{
			// Columns are resized first. Hiding the error column then passes true to ResizeRows,
			// and showing it passes false.
			this.Columns["ErrorMessage"].Visible = visible;
			base.ResizeColums();
			base.ResizeRows(!visible);
		}


		private void DataRowTemplate_EndingEdit(object sender, System.ComponentModel.CancelEventArgs e)
		{
			try
			{
				this.CursorBusy();
				FCTaxCode taxCode = (FCTaxCode)((Xceed.Grid.DataRow)sender).SourceObject;                
				taxCode.Validate(true);
			}
			catch 
			{
				// Validation failures are not rethrown; the ErrorMessage column is shown so the
				// row's message can be seen.
				this.TriggerErrorColumn(true);
			}
			finally
			{
				this.CursorDefault();
			}
		}

	}
}
