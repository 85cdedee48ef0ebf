using System;
using System.Text;
using Obtaza.PrideLia.Franchise.PersistentObjects;
using Obtaza.PrideLia.SageLink;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia.Resources;
using System.Drawing;

namespace Obtaza.PrideLia.Franchise.BusinessObjects
{
    public class FCProductCategory : PersistentFCProductCategory
    {
        #region Fields
        public const string FIELD_Icon = "Icon";
        public const string FIELD_ErrorMessage = "ErrorMessage";
        
        private string _errorMessage;
        private FCProducts _products;

        #endregion Fields

        #region Properties

        /// <summary>
        /// A category is dirty if it is dirty itself or any of its products is. This member hides
        /// the base member rather than overriding it.
        /// </summary>
        public bool IsDirty
        {
            get
            {
                if (Products.IsDirty)
                    return true;

                return base.IsDirty;
            }
        }

        public Image Icon
        {
            get
            {
                if (string.IsNullOrEmpty(_errorMessage))
                    return Icons.BlankIcon.ToBitmap();

                return Icons.Symbol_Error.ToBitmap();
            }
        }

        public string ErrorMessage
        {
            get { return _errorMessage; }
            set { _errorMessage = value; }
        }

        public FCProducts Products
        {
            get
            {
                if (_products == null)
                {
                    _products = new FCProducts();
                    // Products are loaded on first access and cached until RefreshProducts or
                    // Populate clears them.
                    _products.LoadByCategory(this.ProductCategoryID);
                }
                return _products;
            }
        }
        #endregion Properties

        #region Methods
        /// <summary>
        /// Validates the object against all business rules and, if valid, updates it into the database.
        /// </summary>
        /// <returns>a boolean value indicating if the update operation was succesful or not. False if 
        /// the object data are not valid</returns>
        public bool ValidateAndUpdate()
        {
            if (!this.Validate())
                return false;

            try
            {
                // The category is saved before its products so a new category has its ID to assign
                // to them. The saves are not in one transaction, so a product failure leaves the
                // category saved.
                this.Update();

                foreach (FCProduct _product in this.Products)
                {
                    _product.ProductCategoryID = this.ProductCategoryID;
                    _product.Update();
                }

                return true;
            }
            catch (Exception _ex)
            {
                this.ErrorMessage = _ex.Message;
                return false;
            }
        }

        /// <summary>
        /// Validates the data stored in the object against all the business rules before updating it in the database.
        /// </summary>
        /// <returns>a boolean value indicating if no business rule is broken</returns>
        public bool Validate()
        {
            return Validate(false);
        }

        public bool Validate(bool throwException)
        {
            _errorMessage = string.Empty;
            StringBuilder sb = new StringBuilder();

            //Rule: Category Code cannot be left null
            this.CategoryCode = this.CategoryCode.Trim();
            if (string.IsNullOrEmpty(this.CategoryCode))
                sb.AppendLine("Category Code cannot be left empty!");

            //Rule: Category Name cannot be left empty
            if (string.IsNullOrEmpty(this.CategoryName))
                sb.AppendLine("Category Name cannot be left empty!");

            //Rule: Check Category Code for Duplicates
            foreach (FCProductCategory _category in ComponentManager.FCProductCategorys)
            {
                if (_category.CategoryCode == this.CategoryCode && this.ProductCategoryID != _category.ProductCategoryID)
                {
                    sb.AppendLine(string.Format("A category with the same code [{0}] already exists!", this.CategoryCode));
                }
            }

            //Rule: Sage Nominal Code - cannot leave this empty  and need to verify the code is valid
            try
            {
                // Unlike a product, a category must have a nominal code, and the code must resolve
                // in Sage.
                if (string.IsNullOrEmpty(this.SageNominalCode))
                {
                    sb.AppendLine("Nominal Code cannot be left empty!");
                }
                else
                {
                    // Verify that this is valid so we can get the description
                    this.SageNominalDescr = SageService.GetNominalDescription(this.SageNominalCode);
                }

            }
            catch (Exception _ex)
            {
                sb.AppendLine(_ex.Message);
            }

            _errorMessage = sb.ToString();
    
            if (throwException)
            {
                if (string.IsNullOrEmpty(_errorMessage))
                    return true;
                else
                    throw new Exception(_errorMessage);
            }

            return (string.IsNullOrEmpty(_errorMessage));
        }

        public override void
            Update()
        {
            // Stamps the creator only on the first save.
            if (string.IsNullOrEmpty(this.LoginName))
            {
                this.LoginName = SageL50Shell.Core.Component.SageApplication.SageUserName;
                this.RecordTimeStamp = DateTime.Now;
            }
            base.Update();
        }

        protected override void Populate(System.Data.OleDb.OleDbDataReader reader)
        {
            _products = null;

            base.Populate(reader);
        }

        /// <summary>
        /// Stops at the first product still in use and prefixes its code and name to the message.
        /// </summary>
        public void ValidateForDelete()
        {
            foreach (FCProduct _p in this.Products)
            {
                try
                {
                    _p.ValidateForDelete();
                }
                catch (Exception _ex)
                {
                    throw new Exception(string.Format("Product: [{0}-{1}] - {2}", 
                        _p.ProductCode, _p.ProductName, _ex.Message));
                }
            }
        }

        public void RefreshProducts()
        {
            _products = null;
        }
        #endregion Methods
    }
}
