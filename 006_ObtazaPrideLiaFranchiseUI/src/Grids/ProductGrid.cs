/*
 * Shows products in a grid that always binds to the shared product collection. When editable,
 * users add products through an insertion row, pick a nominal code from a lookup, clear it from
 * the context menu and delete rows. Each row is validated as its edit ends, and a failure reveals
 * the hidden error column through TriggerErrorColumn. Deletion checks the business object first,
 * then deletes by ID and removes the product from the shared collection.
 */
namespace Obtaza.PrideLia.Franchise.UI.Grids
{
	using System;
	using System.Drawing;
	using Obtaza.PrideLia.UI.Grids;
	using Obtaza.Windows.Forms.XGrid;
	using Obtaza.PrideLia.UI.LookUps;
	using Obtaza.PrideLia.Franchise;
	using Obtaza.PrideLia.Franchise.BusinessObjects;
	using Obtaza.PrideLia.Resources;

	/// <summary>
	/// Summary description for ProductGrid.
	/// </summary>
	public class ProductGrid : Obtaza.PrideLia.UI.Grids.XGridBase
	{
		private SageNominalLookUp _nominalComboBox;

		/// <summary>
		/// Current Product
		/// </summary>
		public FCProduct CurrentProduct
		{
			get
			{
				if (!this.IsCurrentRowDataRow()) return null;
				else return (FCProduct)this.CurrentDataRow.SourceObject;
			}
		}

		/// <summary>
		/// Initializes the XTab grid.
		/// </summary>
		public void InitializeGrid(bool readOnly)
		{

			// Set before the columns are shown, since their ReadOnly flags copy it.
			this.IsReadOnly = readOnly;

			this.InitializeGrid(Obtaza.PrideLia.Franchise.ComponentManager.FCProducts, "ProductName"); 
			int i = 0;	
			// i numbers the columns in display order: Icon is 0, ProductCode is 1, and so on up to
			// ErrorMessage at 5.
			this.ShowIconColumn("Icon", i++ );
			this.ShowColumn("ProductCode", i++, "Product Code", 120).ReadOnly = true;
			this.ShowColumn("ProductName", i++, "Description", 180).ReadOnly = this.IsReadOnly;
			this.ShowColumn("SageNominalCode", i++, "Nominal Code", 120).ReadOnly = this.IsReadOnly;
			this.ShowColumn("SageNominalDescr", i++, "Nominal Description", 120).ReadOnly = true;
			this.ShowColumn("ErrorMessage", i++, "Error Message", 300).Visible = false;

			if (!this.IsReadOnly)
			{
				//Initialize Insert Row
				this.InitializeInsertionRow();
				// Product code stays read-only for existing rows; only the insertion row lets a
				// new product be given a code.
				this.InsertionRow.Cells["ProductCode"].ReadOnly = false;

				this.DataRowTemplate.EndingEdit += new System.ComponentModel.CancelEventHandler(DataRowTemplate_EndingEdit);

				//Subscribe to Row Delete Event
				this.SubscribeToRowDeleteEvent(DataRowTemplate_Delete);


				_nominalComboBox = new SageNominalLookUp();
				_nominalComboBox.DataBind();
				this.Columns["SageNominalCode"].CellEditorManager = new Xceed.Grid.Editors.CellEditorManager(_nominalComboBox, "EditValue", true, true);
			}

			this.FormatColumnManagerRow();
			
			//Create & Assign Context Menu
			base.InitializeBaseContextMenu();
			if (!this.IsReadOnly)
			{
				this.AddContextMenuSeparator();
				this.AddContextMenuItem("Clear Nominal Code", new System.EventHandler(mun_ClearMapping)).Image = (Image)Icons.Symbol_Delete.ToBitmap();
			}

		}


		/// <summary>
		/// RefreshGrid
		/// </summary>
		/// <param name="dataSource"></param>
		public void RefreshGrid(FCProducts dataSource)
		{
			base.RefreshGrid(dataSource, "ProductID");
		}

		public void TriggerErrorColumn(bool visible)
		{
			this.Columns["ErrorMessage"].Visible = visible;
			base.ResizeColums();
			base.ResizeRows(!visible);
		}



		private void DataRowTemplate_EndingEdit(object sender, System.ComponentModel.CancelEventArgs e)
		{
			try
			{
				this.CursorBusy();
				FCProduct product = (FCProduct)((Xceed.Grid.DataRow)sender).SourceObject;                
				product.Validate(true);
			}
			catch 
			{
				// The exception is not rethrown; the ErrorMessage column is shown instead so the
				// failure can be read.
				this.TriggerErrorColumn(true);
			}
			finally
			{
				this.CursorDefault();
			}
		}


		/// <summary>
		/// DataRowTemplate_Delete
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
        private void DataRowTemplate_Delete(object sender, DeleteRowEventArgs e)
		{
			try
			{
				this.CursorBusy();

				// Nothing is deleted when the current row is not a data row.
				if (this.CurrentProduct == null) return;

				// If this throws, neither the delete nor the removal runs, the error goes to
				// HandleError, and e.Handled stays unset.
				this.CurrentProduct.ValidateForDelete();
				Obtaza.PrideLia.Franchise.ComponentManager.FCProducts.Delete(CurrentProduct.ProductID);
				// After the delete by ProductID, the object is also removed from the shared
				// collection, and only then is the event marked handled.
				Obtaza.PrideLia.Franchise.ComponentManager.FCProducts.Remove(CurrentProduct);
				e.Handled = true;
			}
			catch(Exception ex)
			{
				this.HandleError(ex);
			}
			finally
			{
				this.CursorDefault();
			}
		}


		/// <summary>
		/// mun_ClearMapping
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void mun_ClearMapping(object sender, EventArgs e)
		{
			try
			{
				this.CursorBusy();

				if (this.CurrentProduct == null) return;

				// Both the code and its description are blanked, so neither nominal column keeps
				// the old mapping.
				this.CurrentProduct.SageNominalCode = string.Empty;
				this.CurrentProduct.SageNominalDescr = string.Empty;
			}
			catch(Exception ex)
			{
				this.HandleError(ex);
			}
			finally
			{
				this.CursorDefault();
			}
		}

	}
}
