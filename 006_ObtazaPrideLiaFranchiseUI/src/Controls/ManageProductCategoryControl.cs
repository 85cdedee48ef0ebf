/*
 * Shows the product category grid under a bar of two links, all inside one group box. Deleting
 * moves the selected category out of the shared ComponentManager.FCProductCategorys list and into
 * DeletedCategrories, which the owner reads afterwards together with MappingHasBeenReset.
 * InitializeControl has to run first, because it sets up the grid and decides which links can be
 * used. Errors from either link go to HandleError, and the cursor is reset whether or not an error
 * occurs.
 */
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.Franchise.UI.Grids;
using Obtaza.PrideLia.UI.Controls;

namespace Obtaza.PrideLia.Franchise.UI.Controls
{
    /// <summary>
    /// The product categories and their Sage nominal codes, with delete and reset-to-default. The
    /// settings form deletes DeletedCategrories and saves the rest.
    /// </summary>
    public class ManageProductCategoryControl : UserControlBase
    {
        #region Fields
        private readonly GroupControl _groupControl = new GroupControl();
        private readonly ProductCatgeoryGrid _grid = new ProductCatgeoryGrid();
        private readonly LinkLabel _resetDefaultLinkLabel = new LinkLabel();
        private readonly LinkLabel _deleteItemLinkLabel = new LinkLabel();
        /// <summary>
        /// Set to true once the user confirms a reset. Nothing in this class sets it back to false.
        /// </summary>
        private bool _mappingHasBeenReset = false;
        /// <summary>
        /// Created the first time DeletedCategrories is read, so that property never returns null.
        /// </summary>
        private FCProductCategorys _deletedCategrories = null;
        #endregion

        #region Constructors
        public ManageProductCategoryControl()
        {
            FlowLayoutPanel links = new FlowLayoutPanel();
            links.Dock = DockStyle.Top;
            links.Height = 24;
            // Right-to-left flow puts the first link added, Delete Selected, at the far right.
            links.FlowDirection = FlowDirection.RightToLeft;
            _deleteItemLinkLabel.Text = "Delete Selected";
            _deleteItemLinkLabel.AutoSize = true;
            _deleteItemLinkLabel.LinkClicked += deleteItemLinkLabel_LinkClicked;
            _resetDefaultLinkLabel.Text = "Reset to default mapping";
            _resetDefaultLinkLabel.AutoSize = true;
            _resetDefaultLinkLabel.LinkClicked += resetDefaultLinkLabel_LinkClicked;
            links.Controls.Add(_deleteItemLinkLabel);
            links.Controls.Add(_resetDefaultLinkLabel);
            _grid.Dock = DockStyle.Fill;
            _groupControl.Text = "Product Category Nominal Mapping";
            _groupControl.Dock = DockStyle.Fill;
            _groupControl.Controls.Add(_grid);
            // The grid is docked Fill and added before the Top links panel, so the panel takes the
            // top strip and the grid fills what is left.
            _groupControl.Controls.Add(links);
            Controls.Add(_groupControl);
        }
        #endregion

        #region Properties
        public bool MappingHasBeenReset
        {
            get { return _mappingHasBeenReset; }
        }

        public FCProductCategorys DeletedCategrories
        {
            get
            {
                if (_deletedCategrories == null) _deletedCategrories = new FCProductCategorys();
                return _deletedCategrories;
            }
        }
        #endregion

        #region Public Methods
        public void InitializeControl(bool readOnly)
        {
            _grid.InitializeGrid(readOnly);
            // Read-only mode disables deleting, but the visibility of the reset link is decided
            // separately below.
            _deleteItemLinkLabel.Enabled = !readOnly;
            // Re-mapping is refused while documents are pending, as for the tax mapping.
            _resetDefaultLinkLabel.Visible = Obtaza.PrideLia.SageLink.SageService.IsFullAccessLogin
                && !Obtaza.PrideLia.Franchise.ComponentManager.HasPendingTransactions();
        }

        public void ShowErrorColumn()
        {
            _grid.TriggerErrorColumn(true);
        }
        #endregion

        #region Control Event Handlers
        private void resetDefaultLinkLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                CursorBusy();
                // Declining returns before the grid changes, and the finally block still resets
                // the cursor.
                if (!Obtaza.Windows.Forms.MyMessageBox.IsConfirmed("Are you sure you want to re-set default mapping?")) return;
                _grid.LoadDefaults();
                _mappingHasBeenReset = true;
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

        private void deleteItemLinkLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                CursorBusy();
                FCProductCategory category = _grid.CurrentProductCategory;
                // Throwing here sends the message through HandleError, like any other failure.
                if (category == null) throw new Exception("There is no item selected on the grid!");
                // Pending grid edits are committed before the category is checked for deletion.
                _grid.EndEdits();
                // If this throws, the category is neither recorded as deleted nor removed from the
                // shared list.
                category.ValidateForDelete();
                // The category is recorded before it is removed, so the owner still holds it after
                // it leaves the shared list.
                DeletedCategrories.Add(category);
                Obtaza.PrideLia.Franchise.ComponentManager.FCProductCategorys.Remove(category);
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
        #endregion
    }
}
