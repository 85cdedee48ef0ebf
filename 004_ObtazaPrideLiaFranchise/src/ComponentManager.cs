/*
 * Holds settings and mapping lists for the franchise module in static fields shared by all
 * callers, loading each one lazily on first property access. Each stays cached until
 * RefreshSettings clears it or a reset method replaces it. ParameterInfo fetches the stored
 * parameter record and adds a new one when none exists. The three list properties construct their
 * collection and Load it once. The default builders create fresh category and tax lists in code,
 * which ResetProductCategories, ResetTaxCodes and Wizard_LoadDefaultMappings put into the cache in
 * place of loaded data.
 */
using Obtaza.PrideLia.Franchise.BusinessObjects;
using System;

namespace Obtaza.PrideLia.Franchise
{
    public class ComponentManager
    {
        #region Fields
        
        /// <summary>
        /// Cache fields where null means "not loaded yet", so setting one to null makes the next
        /// property read load it again.
        /// </summary>
        private static FCParameter _parameter;
        private static FCTaxCodes _fcTaxCodes;
        private static FCProducts _fcProducts;
        private static FCProductCategorys _fcProductCategorys;

        #endregion

        #region Properties

        public static FCParameter ParameterInfo
        {
            get
            {
                // A cached record is returned as is, so later reads do not fetch again until
                // RefreshSettings nulls the field.
                if (_parameter != null)
                {
                    return _parameter;
                }

                _parameter = FCParameters.Fetch();

                // With no stored record, a new one is added so that callers get an object to read
                // and set paths on.
                if (_parameter == null)
                {
                    _parameter = new FCParameters().AddNew();
                }

                return _parameter;
            }
        }

        public static FCTaxCodes FCTaxCodes
        {
            get
            {
                // Loaded once per cache lifetime, so tax codes stored later elsewhere are only
                // seen after RefreshSettings.
                if (_fcTaxCodes == null)
                {
                    _fcTaxCodes = new FCTaxCodes();
                    _fcTaxCodes.Load();
                }

                return _fcTaxCodes;
            }
        }

        public static FCProducts FCProducts
        {
            get
            {
                if (_fcProducts == null)
                {
                    _fcProducts = new FCProducts();
                    _fcProducts.Load();
                }

                return _fcProducts;
            }
        }

        public static FCProductCategorys FCProductCategorys
        {
            get
            {
                if (_fcProductCategorys == null)
                {
                    _fcProductCategorys = new FCProductCategorys();
                    _fcProductCategorys.Load();
                }

                return _fcProductCategorys;
            }
        }

        #endregion

        /// <summary>
        /// Clears all four caches together, so the next read of any property loads again and
        /// discards defaults put in by the reset methods.
        /// </summary>
        public static void RefreshSettings()
        {
            _parameter = null;
            _fcProducts = null;
            _fcProductCategorys = null;
            _fcTaxCodes = null;
        }

        public static bool HasPendingTransactions()
        {
            // True when the pending invoice/credit table holds at least one row; an empty table
            // counts 0 and gives false.
            return Obtaza.PrideLia.ComponentManager.CountRecords("[FCPendInvoiceCredit]") > 0;
        }

        public static FCProductCategorys ResetProductCategories()
        {
            // Puts the in-code defaults into the cache instead of loaded data; the
            // FCProductCategorys property returns them until RefreshSettings.
            _fcProductCategorys = GetDefaultProductCategoryMappings();

            return _fcProductCategorys;
        }

        public static FCTaxCodes ResetTaxCodes()
        {
            _fcTaxCodes = GetDefaultSageTaxMappings();

            return _fcTaxCodes;
        }

        /// <summary>
        /// Puts both default lists into the cache at once, like calling both reset methods, but
        /// returns nothing.
        /// </summary>
        public static void Wizard_LoadDefaultMappings()
        {
            _fcProductCategorys = GetDefaultProductCategoryMappings();
            _fcTaxCodes = GetDefaultSageTaxMappings();
        }

        public static FCProductCategorys GetDefaultProductCategoryMappings()
        {
            // This local hides the static cache field, so building defaults leaves the cache
            // unchanged; only the reset methods assign the result.
            var _fcProductCategorys = new FCProductCategorys();

            // Every entry passes an empty description, so each category name ends up equal to its
            // code; for example, "PAPER" is named "PAPER".
            AddDefaultProductCategory(_fcProductCategorys, "AMENDMENT CHARGE", "");
            AddDefaultProductCategory(_fcProductCategorys, "AMENDMENT HANDLING CHARGE", "");
            AddDefaultProductCategory(_fcProductCategorys, "BAKERY & PASTRIES", "");
            AddDefaultProductCategory(_fcProductCategorys, "CHILL ITEMS", "");
            AddDefaultProductCategory(_fcProductCategorys, "COKE GLASSES", "");
            AddDefaultProductCategory(_fcProductCategorys, "Courier Charge", "");
            AddDefaultProductCategory(_fcProductCategorys, "DRY FOOD", "");
            AddDefaultProductCategory(_fcProductCategorys, "FOOD", "");
            AddDefaultProductCategory(_fcProductCategorys, "FOOD (BUNS)", "");
            AddDefaultProductCategory(_fcProductCategorys, "FOOD (BUNS-FRZN)", "");
            AddDefaultProductCategory(_fcProductCategorys, "FROZEN  FOOD", "");
            AddDefaultProductCategory(_fcProductCategorys, "M/R EQUIPMENT", "");
            AddDefaultProductCategory(_fcProductCategorys, "MCCAFE FOOD", "");
            AddDefaultProductCategory(_fcProductCategorys, "MCCAFE PAPER", "");
            AddDefaultProductCategory(_fcProductCategorys, "MCSERVICE", "");
            AddDefaultProductCategory(_fcProductCategorys, "NON-PRODUCT", "");
            AddDefaultProductCategory(_fcProductCategorys, "OP. SUPPLIES", "");
            AddDefaultProductCategory(_fcProductCategorys, "PAPER", "");
            AddDefaultProductCategory(_fcProductCategorys, "PARTY PRODUCTS", "");
            AddDefaultProductCategory(_fcProductCategorys, "PROMOTIONAL", "");
            AddDefaultProductCategory(_fcProductCategorys, "SMALL CHILLED", "");
            AddDefaultProductCategory(_fcProductCategorys, "SPECIAL CHARGES", "");
            AddDefaultProductCategory(_fcProductCategorys, "Sundry", "");

            return _fcProductCategorys;
        }

        private static void AddDefaultProductCategory(
            FCProductCategorys defaultLinks,
            string categoryCode,
            string description
        )
        {
            // Any exception while adding one entry is swallowed, so that entry is skipped and the
            // remaining defaults are still added.
            try
            {
                FCProductCategory _frLink = defaultLinks.AddNew();
                _frLink.CategoryCode = categoryCode;
                _frLink.CategoryName = description;

                // A null or empty description falls back to the code, so no category is left
                // without a name.
                if (string.IsNullOrEmpty(_frLink.CategoryName))
                {
                    _frLink.CategoryName = _frLink.CategoryCode;
                }
            }
            catch (Exception)
            {
            }
        }

        public static FCTaxCodes GetDefaultSageTaxMappings()
        {
            var _fcTaxCodes = new FCTaxCodes();

            // Rates are percentages given as decimals; the two zero-rate entries differ only in
            // code and name.
            AddDefaultSageTaxMapping(_fcTaxCodes, "E", "Exempt", 0m);
            AddDefaultSageTaxMapping(_fcTaxCodes, "R", "Reduced Rate", 13.5m);
            AddDefaultSageTaxMapping(_fcTaxCodes, "S", "Standard Rate", 23m);
            AddDefaultSageTaxMapping(_fcTaxCodes, "Z", "Zero Rate", 0m);

            return _fcTaxCodes;
        }

        private static void AddDefaultSageTaxMapping(
            FCTaxCodes defaultLinks,
            string taxCode,
            string taxCodeName,
            decimal taxRate
        )
        {
            try
            {
                FCTaxCode _frLink = defaultLinks.AddNew();
                _frLink.TaxCode = taxCode;
                _frLink.TaxCodeName = taxCodeName;
                // TaxRate is a double, so the decimal is converted; for example, 13.5m becomes
                // 13.5.
                _frLink.TaxRate = Convert.ToDouble(taxRate);
            }
            catch (Exception)
            {
            }
        }
    }
}
