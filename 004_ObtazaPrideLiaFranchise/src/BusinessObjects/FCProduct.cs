/*
 * Represents one product mapped to a product category, with validation, saving and a delete check.
 * Validate gathers every broken rule into one message held in ErrorMessage, which both Icon and
 * ValidateAndUpdate rely on. ValidateAndUpdate saves only after Validate passes. Update stamps the
 * login name and time when none is set. ValidateForDelete refuses deletion while any pending or
 * posted line maps to this product.
 */
using System;
using System.Linq;
using System.Text;
using Obtaza.PrideLia.SageLink;
using Obtaza.PrideLia.Franchise.PersistentObjects;
using Obtaza.PrideLia.BusinessObjects;
using System.Drawing;
using Obtaza.PrideLia.Resources;

namespace Obtaza.PrideLia.Franchise.BusinessObjects
{
    public class FCProduct : PersistentFCProduct
    {
        #region Fields
        public const string FIELD_Icon = "Icon";
        public const string FIELD_ErrorMessage = "ErrorMessage";
      
        
        /// <summary>
        /// The category is cached here after its first lookup and cleared by Populate.
        /// </summary>
        private FCProductCategory _category;
        private string _errorMessage;

        #endregion Fields

        #region Properties

        /// <summary>
        /// Shows an error symbol whenever the last validation or save left a message, and a blank
        /// icon otherwise.
        /// </summary>
        public Image Icon
        {
            get
            {
                if (string.IsNullOrEmpty(_errorMessage))
                    return Icons.BlankIcon.ToBitmap();

                return Icons.Symbol_Error.ToBitmap();
            }
        }

        public FCProductCategory Category 
        {
            get
            {
                // When no category has this ID, Fetch returns null, so the field stays null and
                // the lookup runs again next time.
                if (_category == null)
                    _category = FCProductCategorys.Fetch(this.ProductCategoryID);
                return _category;
            }
        }

        public string ErrorMessage 
        {
            get { return _errorMessage; }
            set { _errorMessage = value; }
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
            // Returns false without saving when a rule is broken; the reasons are already in
            // ErrorMessage.
            if (!this.Validate())
                return false;

            try
            {
                this.Update();
                return true;
            }
            catch (Exception _ex)
            {
                // A failed save is reported through ErrorMessage and the false result, not by an
                // exception.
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

        /// <summary>
        /// Runs every rule and collects all the messages, one per line, so several problems show at
        /// once. With throwException true, the combined message is thrown instead of false being
        /// returned.
        /// </summary>
        public bool Validate(bool throwException)
        {
            // Clearing the message first means a passing check also clears the error icon.
            _errorMessage = string.Empty;
            StringBuilder sb = new StringBuilder();

            //Rule: Product Code cannot be left null
            if (string.IsNullOrEmpty(this.ProductCode))
                sb.AppendLine("Product Code cannot be left empty!");

            //Rule: Product Description cannot be left empty
            if (string.IsNullOrEmpty(this.ProductName))
                sb.AppendLine("Product Description cannot be left empty!");

            //Rule: Check Prod Code for Duplicates
            foreach (FCProduct _product in ComponentManager.FCProducts)
            {
                // Every other product with the same code adds its own message, so two clashes add
                // two lines. The product's own ID is skipped, so saving it again does not count as
                // a duplicate.
                if (_product.ProductCode == this.ProductCode && this.ProductID != _product.ProductID)
                {
                    sb.AppendLine(string.Format("A product with the same code [{0}] already exists!", this.ProductCode));
                }
            }

            //Rule: Sage Nominal Code - verify the code is valid
            try
            {
                // An empty nominal code is allowed. A non-empty one is looked up through
                // SageService and its description is copied onto the product; any exception from
                // the lookup becomes a rule message.
                if (!string.IsNullOrEmpty(this.SageNominalCode))
                {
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
            // The stamp happens only while LoginName is empty, so the first save records who saved
            // and when, and later saves keep that stamp.
            if (string.IsNullOrEmpty(this.LoginName))
            {
                this.LoginName = SageL50Shell.Core.Component.SageApplication.SageUserName;
                this.RecordTimeStamp = DateTime.Now;
            }
            base.Update();
        }

        protected override void Populate(System.Data.OleDb.OleDbDataReader reader)
        {
            // The cached category may belong to the row being replaced, so it is dropped before
            // the new values are read.
            _category = null;
            base.Populate(reader);
        }

        public void ValidateForDelete()
        {
           // Counts the pending lines whose product mapping is this product's ID. For example, 3
           // such lines throw "...in use on 3 pending transaction lines!", and the posted lines
           // are then not counted at all.
           int testCount = Obtaza.PrideLia.ComponentManager.ExecuteScalarAsInt(
               Obtaza.PrideLia.ComponentManager.PrepareSPCommand(string.Format(@"select count (*) from {0} where {1}={2}", FCPendInvoiceCreditLine.TableName, FCPendInvoiceCreditLine.FIELD_ProductMappingID, this.ProductID)));
      
          if (testCount > 0)
          {
              throw new Exception(string.Format("This product cannot be deleted as it is in use on {0} pending transaction lines!", testCount.ToString()));
          }


          // This runs only after no pending line was found using the product.
          testCount = Obtaza.PrideLia.ComponentManager.ExecuteScalarAsInt(
              Obtaza.PrideLia.ComponentManager.PrepareSPCommand(string.Format(@"select count (*) from {0} where {1}={2}", FCPostInvoiceCreditLine.TableName, FCPostInvoiceCreditLine.FIELD_ProductMappingID, this.ProductID)));

          if (testCount > 0)
          {
              throw new Exception(string.Format("This product cannot be deleted as it is in use on {0} posted transaction lines!", testCount.ToString()));
          }
        }
        #endregion Methods
    }
}
