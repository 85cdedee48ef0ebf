/*
 * Loads, saves and deletes product categories, and offers static lookups by code or ID. Loads
 * build SQL text against the category table and return the inherited Load result, which tells
 * whether any rows were found. DeleteFull removes a category and all its products in one
 * data-server transaction, checking each product first with FCProduct.ValidateForDelete.
 */
using System;
using System.Linq;
using SageL50Shell.Core;
using Obtaza.PrideLia.Franchise.PersistentObjects;
using Obtaza.PrideLia.BusinessObjects;

namespace Obtaza.PrideLia.Franchise.BusinessObjects
{
    public class FCProductCategorys : PersistentFCProductCategoryCollection<FCProductCategory>
    {
        #region Constructors
        public FCProductCategorys()
            : base(Component.DataServer)
        {

        }
        #endregion Constructors

        #region Standard Methods
        /// <summary>
        /// New categories are marked Added before being returned.
        /// </summary>
        protected override object AddNewCore()
        {
            FCProductCategory _fcProductCategory = (FCProductCategory)base.AddNewCore();
            _fcProductCategory.RowState = System.Data.DataRowState.Added;
            return _fcProductCategory;
        }
        #endregion Standard Methods

        #region Properties

        public bool IsDirty
        {
            get
            {
                // _cat is typed as FCProductCategory, so the category's own IsDirty, which also
                // checks its products, is the one called.
                foreach(FCProductCategory _cat in this)
                {
                    if (_cat.IsDirty)
                        return true;
                }

                return false;
            }
        }
        #endregion Properties

        #region Load Methods
        public bool LoadByCategoryCode(string categoryCode)
        {
            string sql = @"select * from {0} where {1}='{2}'";
            // A null code is treated as empty and single quotes are doubled, so A'B is sent as
            // 'A''B'.
            sql = string.Format(sql, _tableName, FCProductCategory.FIELD_CategoryCode, (categoryCode ?? string.Empty).Replace("'", "''"));
            return base.Load(base.PrepareTextCommand(sql));
        }

        public bool LoadMissmapped()
        {
            // Finds categories whose nominal code is the literal NA, ordered by category code.
            string sql = @"select * from {0} where {1}='{2}' order by {3}";
            sql = string.Format(sql, FCProductCategory.TableName, FCProductCategory.FIELD_SageNominalCode, "NA", FCProductCategory.FIELD_CategoryCode);
            return base.Load(base.PrepareTextCommand(sql));
        }
        #endregion Load Methods

        #region Methods

        /// <summary>
        /// Saves every category even after one fails, so each one carries its own ErrorMessage. The
        /// result is true only when every save succeeded, and it is also true for an empty
        /// collection.
        /// </summary>
        public bool UpdateAll()
        {
            bool allWereValid = false;
            foreach (FCProductCategory _category in this)
            {
                if (!_category.ValidateAndUpdate())
                    allWereValid = true;
            }
            return !allWereValid;
        }

        #endregion Methods

        #region Utility Methods

        /// <summary>
        /// Deletes every row in the category table at once; items already loaded in this collection
        /// stay in memory.
        /// </summary>
        public void TruncateTable()
        {
            string sql = string.Format("delete from {0}", FCProductCategory.TableName);
            PrepareTextCommand(sql).ExecuteNonQuery();
        }

        #endregion Utility Methods

        #region Static Methods

        /// <summary>
        /// Deletes the category's products one at a time and then the category itself, all inside
        /// one transaction, so a product still in use leaves every row in place.
        /// </summary>
        public static void DeleteFull(FCProductCategory category)
        {
            try
            {
                Component.DataServer.BeginTransaction();

                // Reloads the products from the database, so the deletion works on current rows
                // rather than a stale cache.
                category.RefreshProducts();
                foreach (FCProduct _p in category.Products)
                {
                    try
                    {
                        _p.ValidateForDelete();
                        category.Products.Delete(_p.ProductID);
                    }
                    catch (Exception _ex)
                    {
                        // The message names the failing product, for example "Product: [P1-Bolts]
                        // - This product cannot be deleted ...".
                        throw new Exception(string.Format("Product: [{0}-{1}] - {2}",
                            _p.ProductCode, _p.ProductName, _ex.Message));
                    }
                }

                new  FCProductCategorys().Delete(category.ProductCategoryID);

                Component.DataServer.Commit();
            }
            catch (Exception)
            {
                // Rollback undoes any product already deleted, and the exception is rethrown
                // unchanged.
                Component.DataServer.Rollback();
                throw;
            }
            finally
            {
                // Dropping the cache again after commit or rollback makes the next read of
                // Products reflect the database.
                category.RefreshProducts();
            }
        }

        /// <summary>
        /// Returns the first category with this code, or null when none matches.
        /// </summary>
        public static FCProductCategory Fetch(string categoryCode)
        {
            FCProductCategorys _productCategories = new FCProductCategorys();
            if (_productCategories.LoadByCategoryCode(categoryCode))
                return _productCategories.First;
            else
                return null;
        }

        public static FCProductCategory Fetch(int productCatgeoryID)
        {
            FCProductCategorys _productCategories = new FCProductCategorys();
            if (_productCategories.Load(productCatgeoryID))
                return _productCategories.First;
            else
                return null;
        }
        #endregion Static Methods
    }
}
