/*
 * Shows product categories in a grid that is either editable or read-only, with columns for code,
 * description and nominal mapping, and opens the selected category's products from the context
 * menu. Setup goes through InitializeGrid, which sets IsReadOnly before showing the columns
 * because their ReadOnly flags copy it. An editable grid also gets an optional insertion row,
 * validation as each row's edit ends, and a nominal lookup editor. LoadDefaults and RefreshGrid
 * reload the rows later, and TriggerErrorColumn reveals validation messages.
 */
namespace Obtaza.PrideLia.Franchise.UI.Grids
{
	using System;
	using Obtaza.Windows.Forms.XGrid;
	using Obtaza.PrideLia.UI.Grids;
	using Obtaza.PrideLia.UI.LookUps;
	using Obtaza.PrideLia.Franchise;
	using Obtaza.PrideLia.Franchise.BusinessObjects;
	using Obtaza.PrideLia.Franchise.UI.Forms;

	/// <summary>
	/// Summary description for ProductCatgeoryGrid.
	/// </summary>
	public class ProductCatgeoryGrid : Obtaza.PrideLia.UI.Grids.XGridBase
	{
		/// <summary>
		/// Lookup used as the cell editor for the nominal code column; it is created and bound only
		/// when the grid is editable.
		/// </summary>
		private SageNominalLookUp _nominalComboBox;
		/// <summary>
		/// CurrentProductCategory
		/// </summary>
		public FCProductCategory CurrentProductCategory
		{
			get
			{
				// Returns null when the current row is not a data row, so callers check for null
				// before using it.
				if (!this.IsCurrentRowDataRow()) return null;
				else return (FCProductCategory)this.CurrentDataRow.SourceObject;
			}
		}
		/// <summary>
		/// Initializes the XTab grid.
		/// </summary>
		public void InitializeGrid(bool readOnly)
		{
			// The insertion row follows editability: readOnly false gives an editable grid with an
			// insertion row, and true gives neither.
			this.InitializeGrid(Obtaza.PrideLia.Franchise.ComponentManager.FCProductCategorys, readOnly, !readOnly);
		}
		/// <summary>
		/// Initializes the XTab grid.
		/// </summary>
		/// <param name="dataSource">Product Categories</param>
		public void InitializeGrid(FCProductCategorys dataSource, bool readOnly, bool addInsertionRow)
		{
			int i = 0;

			this.IsReadOnly = readOnly;
			this.InitializeGrid(dataSource, "CategoryName");

			this.ShowIconColumn("Icon", i++ );
			this.ShowColumn("CategoryCode", i++, "Category Code", 180).ReadOnly = true ;
			this.ShowColumn("CategoryName", i++, "Description", 180).ReadOnly = this.IsReadOnly;
			this.ShowColumn("SageNominalCode", i++, "Nominal Code", 120).ReadOnly = this.IsReadOnly;
			this.ShowColumn("SageNominalDescr", i++, "Nominal Description", 120).ReadOnly = true;
			this.ShowColumn("ErrorMessage", i++, "Error Message", 300).Visible = false;

			if (!this.IsReadOnly)
			{
				if (addInsertionRow)
				{
					this.InitializeInsertionRow();
					// Category code is read-only on existing rows but left editable here so that a
					// new category can be given its code.
					this.InsertionRow.Cells["CategoryCode"].ReadOnly = false;
				}

				// Each data row validates its category as an edit ends.
				this.DataRowTemplate.EndingEdit += new System.ComponentModel.CancelEventHandler(DataRowTemplate_EndingEdit);

				_nominalComboBox = new SageNominalLookUp();
				_nominalComboBox.DataBind();
				this.Columns["SageNominalCode"].CellEditorManager = new Xceed.Grid.Editors.CellEditorManager(_nominalComboBox, "EditValue", true, true);
			}

			this.FormatColumnManagerRow();

			base.InitializeBaseContextMenu();
			this.AddContextMenuSeparator();
            this.AddContextMenuItem("View Products in Category", new System.EventHandler(Grid_DoubleClick));

		}


		/// <summary>
		/// Load Defaults
		/// </summary>
		public void LoadDefaults()
		{
			RefreshGrid(Obtaza.PrideLia.Franchise.ComponentManager.ResetProductCategories());
		}


		public void RefreshGrid(FCProductCategorys dataSource)
		{
			base.RefreshGrid(dataSource, "ProductCategoryID");
		}

		public void TriggerErrorColumn(bool visible)
		{
			this.Columns["ErrorMessage"].Visible = visible;
			base.ResizeColums();
			base.ResizeRows(!visible);
		}


		private void Grid_DoubleClick(object sender, EventArgs e)
		{
			try
			{
				this.CursorBusy();
				// An early return still runs the finally block, so the busy cursor set above is
				// restored.
				if (this.CurrentProductCategory == null) return;

				Forms.ProductListForm productListForm = new ProductListForm();
				productListForm.InitializeForm(this.CurrentProductCategory, this.IsReadOnly);
				productListForm.ShowDialog();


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

        private void DataRowTemplate_EndingEdit(object sender, System.ComponentModel.CancelEventArgs e)
		{
			try
			{
				this.CursorBusy();
				FCProductCategory category = (FCProductCategory)((Xceed.Grid.DataRow)sender).SourceObject;
				category.Validate(true);
			}
			catch 
			{
				// The validation exception is not rethrown; showing the ErrorMessage column lets
				// the user see why the row failed.
				this.TriggerErrorColumn(true);
			}
			finally
			{
				this.CursorDefault();
			}
		}
	}
}
