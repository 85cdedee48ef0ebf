/*
 * Loads and saves products and offers static lookups by code or ID, each returning the first match
 * or null. Loads build SQL text against the product table and return the inherited Load result,
 * which tells whether any rows were found.
 */
using System;
using System.Linq;
using SageL50Shell.Core;
using Obtaza.PrideLia.Franchise.PersistentObjects;

namespace Obtaza.PrideLia.Franchise.BusinessObjects
{
    public class FCProducts : PersistentFCProductCollection<FCProduct>
    {
        #region Constructors
        public FCProducts()
            : base(Component.DataServer)
        {

        }
        #endregion Constructors

        #region Standard Methods
        /// <summary>
        /// New products are marked Added before being returned.
        /// </summary>
        protected override object AddNewCore()
        {
            FCProduct _fcProduct = (FCProduct)base.AddNewCore();
            _fcProduct.RowState = System.Data.DataRowState.Added;
            return _fcProduct;
        }
        #endregion Standard Methods

        #region Load Methods
        public bool LoadByProductCode(string productCode)
        {
            string sql = @"select * from {0} where {1}='{2}'";
            // A null code becomes empty and single quotes are doubled, so the code stays inside
            // the SQL string.
            sql = string.Format(sql, _tableName, FCProduct.FIELD_ProductCode, (productCode ?? string.Empty).Replace("'", "''"));
            return base.Load(base.PrepareTextCommand(sql));
        }

        /// <summary>
        /// Loads all products whose category ID matches; the number goes into the SQL unquoted.
        /// </summary>
        public bool LoadByCategory(long categoryID)
        {
            string sql = @"select * from {0} where {1}={2}";
            sql = string.Format(sql, _tableName, FCProduct.FIELD_ProductCategoryID, categoryID );
            return base.Load(base.PrepareTextCommand(sql));
        }

        #endregion Load Methods

        #region Methods

        /// <summary>
        /// Every product is validated and saved even after a failure, so each one keeps its own
        /// ErrorMessage. The result is true only when all succeed, and it is also true when the
        /// collection is empty.
        /// </summary>
        public bool UpdateAll()
        {
            bool allWereValid = true;
            foreach (FCProduct _product in this)
            {
                if (!_product.ValidateAndUpdate())
                    allWereValid = false;
            }
            return allWereValid;
        }

        #endregion Methods

        #region Static Methods

        /// <summary>
        /// Returns the first product with this code, or null when none is found.
        /// </summary>
        public static FCProduct Fetch(string productCode)
        {
            FCProducts _products = new FCProducts();
            if (_products.LoadByProductCode(productCode))
                return _products.First;
            else
                return null;
        }

        public static FCProduct Fetch(int productID)
        {
            FCProducts _products = new FCProducts();
            if (_products.Load(productID))
                return _products.First;
            else
                return null;
        }
        #endregion Static Methods
    }
}
