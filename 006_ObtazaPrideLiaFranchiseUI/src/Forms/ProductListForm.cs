/*
 * Shows the products of one category in a single grid placed in the base form's main panel.
 * InitializeForm sets the title from the category code, applies the grid's read-only mode and
 * loads category.Products.
 */
using System;
using System.Windows.Forms;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.Franchise.UI.Grids;
using Obtaza.PrideLia.UI.Forms;

namespace Obtaza.PrideLia.Franchise.UI.Forms
{
    /// <summary>
    /// The products of one product category with their nominal codes.
    /// </summary>
    public class ProductListForm : ContentFormBase
    {
        #region Fields
        private readonly ProductGrid _grid = new ProductGrid();
        #endregion

        #region Constructors
        public ProductListForm()
        {
            _grid.Dock = DockStyle.Fill;
            mainContainerPanel.Controls.Add(_grid);
        }
        #endregion

        #region Public Methods
        public void InitializeForm(FCProductCategory category, bool readOnly)
        {
            InitializeForm(string.Format("Products in Category [{0}]", category.CategoryCode));
            // The grid is set up before any data is loaded into it.
            _grid.InitializeGrid(readOnly);
            _grid.RefreshGrid(category.Products);
        }
        #endregion
    }
}
