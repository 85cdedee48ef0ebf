/*
 * Turns the rows of a 15-column CSV file into one pending supplier invoice, made of per-restaurant
 * documents and their lines, and then saves it. InitializeFileReading rejects a file or document
 * number already on record and creates the invoice held in _supplierInvoice. ReadLine,
 * GetDocumentHeader and FinalizeFileReading all dereference that invoice, so InitializeFileReading
 * has to run first. ReadLine sends each row to a document found or created by invoice number,
 * adding a product line or checking a category summary, and creates missing categories, products
 * and tax codes in the database along the way. FinalizeFileReading totals the documents, confirms
 * unknown restaurants with the user and saves only when nothing has an error.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Obtaza.PrideLia.DTS;
using System.IO;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using System.Data;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia.PersistentObjects;
using Obtaza.Windows.Forms;

namespace Obtaza.PrideLia.Franchise.DTS
{
    public class MBImportFileManager : CSVImportFileManagerBase
    {
        #region Lines Fields

        /// <summary>
        /// Zero-based column positions within a row; there are fifteen, 0 through 14, the same
        /// count as the 15 passed to the base constructor.
        /// </summary>
        public const int FIELD_RestaurantNo = 0;
        public const int FIELD_InvoiceNumber = 1;
        public const int FIELD_InvoiceDate = 2;
        public const int FIELD_LineNo = 3;
        public const int FIELD_Category = 4;       //product category
        public const int FIELD_WrinNo = 5;          //Product Code
        public const int FIELD_Description = 6;     //Descr
        public const int FIELD_VatCode = 7;         //tax code
        /// <summary>
        /// A blank value counts as 1 and any number is made positive, so the unit price keeps the
        /// sign of the net value.
        /// </summary>
        public const int FIELD_Quantity = 8;        // used to calculate unit price.
        public const int FIELD_Value = 9;           //line net value
        public const int FIELD_VatNet = 10;
        public const int FIELD_VatValue = 11;       //line tax value
        public const int FIELD_VatRate = 12;        //tax rate
        public const int FIELD_CurrencyCode = 13;
        public const int FIELD_CustomerOrder = 14;

        #endregion

        #region Private Variables

        /// <summary>
        /// Document number typed in for the whole import; the constructor caps it at 20 characters,
        /// and InitializeFileReading rejects it if already used.
        /// </summary>
        string _invoiceNumber;
        /// <summary>
        /// Copied once from the parameters at construction and stamped on the invoice and on every
        /// document it creates.
        /// </summary>
        string _supplierCode;

        /// <summary>
        /// Null until InitializeFileReading runs; every row handler and FinalizeFileReading use it
        /// without a null check.
        /// </summary>
        FCSupplierInvoice _supplierInvoice;

        /// <summary>
        /// Restaurant codes from rows that were skipped because no shop matched; each code is kept
        /// once, in first-seen order.
        /// </summary>
        List<string> _shopsInFileNotSetup;

        #endregion

        #region Properties

        public FCSupplierInvoice SupplierInvoice { get { return _supplierInvoice; } }

        /// <summary>
        /// Created on first access, so callers can read Count or Contains without a null check even
        /// when no row was skipped.
        /// </summary>
        public List<string> ShopsInFileNotSetup
        {
            get
            {
                if (_shopsInFileNotSetup == null)
                {
                    _shopsInFileNotSetup = new List<string>();
                }
                return _shopsInFileNotSetup;
            }
        }

        #endregion




        /// <summary>
        /// Checks run in this order: empty document number, missing supplier code, document number
        /// over 20 characters, file name over 100 characters; the first failure throws before
        /// anything is read.
        /// </summary>
        public MBImportFileManager(string filePath, string invoiceNo)
            : base(filePath, 15, true, ComponentManager.ParameterInfo.ArchivePath)
        {
            if (string.IsNullOrEmpty(invoiceNo))
            {
                throw new Exception("No Invoice Number has been specified!");
            }

            if (string.IsNullOrEmpty(ComponentManager.ParameterInfo.CentralBillingSupplierCode))
            {
                throw new Exception("No Supplier has been specified!");
            }

            if (invoiceNo.Length > 20)
            {
                throw new Exception("Document number cannot exceed 20 digits!");
            }

            // Only the bare name counts, so a long directory path is allowed; the same bare name
            // is what gets stored as the invoice FileName.
            if (Path.GetFileName(filePath).Length > 100)
            {
                throw new Exception("File name cannot exceed 100 digits!");
            }

            _invoiceNumber = invoiceNo;
            _supplierCode = ComponentManager.ParameterInfo.CentralBillingSupplierCode;
        }




        /// <summary>
        /// Looks up earlier imports first by file path, then by document number, and throws with
        /// the timestamp and user of the first match found; when neither matches, it starts the new
        /// invoice in the same collection and returns true.
        /// </summary>
        protected override bool InitializeFileReading()
        {
            FCSupplierInvoices _invoices = new FCSupplierInvoices();
            if (_invoices.LoadByFileName(_filePath))
            {
                throw new Exception(string.Format(Obtaza.PrideLia.Franchise.Properties.Resources.MsgError_FileAlreadyImported, _invoices.First.RecordTimeStamp.ToLongDateString(), _invoices.First.LoginName));
            }
            else if (_invoices.LoadByDocumentNumber(_invoiceNumber))
            {
                throw new Exception(string.Format(Obtaza.PrideLia.Franchise.Properties.Resources.MsgError_DocumentNumberAlreadyExists, _invoices.First.RecordTimeStamp.ToLongDateString(), _invoices.First.LoginName));
            }

            _supplierInvoice = _invoices.AddNew();
            _supplierInvoice.DocumentNumber = _invoiceNumber;
            _supplierInvoice.FileName = Path.GetFileName(_filePath);
            _supplierInvoice.SupplierCode = _supplierCode;
            // The current application user is recorded here, and it is the same LoginName that the
            // duplicate messages above report.
            _supplierInvoice.LoginName = SageL50Shell.Core.Component.SageApplication.SageUserName;

            return true;
        }

        /// <summary>
        /// A row whose restaurant code is unknown is skipped but still returns true, so reading
        /// goes on; its code is remembered for the prompt in FinalizeFileReading. Any other row is
        /// attached to its document, and a row whose line number column reads "summary" in any
        /// case, after trimming, is checked by AppendSummaryLine; all others become product lines.
        /// The return value reports whether the document has an error after this row.
        /// </summary>
        protected override bool ReadLine(DataRow row)
        {
            if (!SysShops.ShopExists(row[FIELD_RestaurantNo].ToString().Trim()))
            {
                if (!ShopsInFileNotSetup.Contains(row[FIELD_RestaurantNo].ToString().Trim()))
                {
                    ShopsInFileNotSetup.Add(row[FIELD_RestaurantNo].ToString().Trim());
                }
                return true;
            }

            FCPendInvoiceCredit document = GetDocumentHeader(row);

            if (row[FIELD_LineNo].ToString().ToLower().Trim() == "summary")
            {
                AppendSummaryLine(document, row);
            }
            else
            {
                AppendLine(document, row, false);
            }

            return !document.HasError;
        }

        /// <summary>
        /// Documents are matched on the trimmed invoice number alone, so every row with the same
        /// number joins one document even if it names another restaurant. Only the first row of a
        /// number sets shop, supplier and date, and a bad date or shop lookup is stored as an error
        /// on the document rather than thrown.
        /// </summary>
        private FCPendInvoiceCredit GetDocumentHeader(DataRow row)
        {
            try
            {
                foreach (FCPendInvoiceCredit _document in _supplierInvoice.DocumentsPending)
                {
                    if (_document.DocumentNumber.Trim() == row[FIELD_InvoiceNumber].ToString().Trim())
                    {
                        return _document;
                    }
                }

                FCPendInvoiceCredit _instance = _supplierInvoice.DocumentsPending.AddNew();
                try
                {
                    _instance.DocumentNumber = row[FIELD_InvoiceNumber].ToString();

                    _instance.ShopID = ((PersistentSysShop)SysShops.Fetch(row[FIELD_RestaurantNo].ToString().Trim())).ShopID;

                    _instance.SupplierCode = _supplierCode;
                    if (IsValidaDate(row[FIELD_InvoiceDate].ToString()))
                    {
                        _instance.DocumentDate = Convert.ToDateTime(row[FIELD_InvoiceDate]);
                    }
                    else
                    {
                        _instance.AppendErrorMessage(string.Format(Obtaza.PrideLia.Franchise.Properties.Resources.MsgValidationError_InvalidDate, row[FIELD_InvoiceDate].ToString()));
                    }

                    _instance.TotalNetValue = 0;
                    _instance.TotalTaxValue = 0;
                }
                catch (Exception ex)
                {
                    _instance.AppendErrorMessage(ex.Message);
                }

                // Runs only when a document is created, raising the invoice date to the latest
                // document date seen; for example, documents dated on the 3rd and then the 7th
                // leave the invoice on the 7th.
                if (_instance.DocumentDate > _supplierInvoice.DocumentDate)
                {
                    _supplierInvoice.DocumentDate = _instance.DocumentDate;
                }

                return _instance;
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Adds one line to the document and fills it from the row. Each parse or lookup problem is
        /// appended to the line as an error message instead of being thrown, so one row can gather
        /// several errors, and the line is returned either way. For summary rows the description
        /// doubles as the product code and the quantity is fixed at 1.
        /// </summary>
        private FCPendInvoiceCreditLine AppendLine(FCPendInvoiceCredit document, DataRow row, bool isSummaryLine)
        {
            FCPendInvoiceCreditLine _line = (FCPendInvoiceCreditLine)document.DocumentLines.AddNew();
            try
            {
                // The count is taken after AddNew, so lines are numbered 1, 2, 3 in order of
                // arrival within each document; Convert.ToInt16 throws past 32767, which ends up
                // as a line error in the outer catch.
                _line.LineNumber = Convert.ToInt16(document.DocumentLines.Count);
                if (isSummaryLine)
                {
                    _line.ProductCode = row[FIELD_Description].ToString();
                }
                else
                {
                    _line.ProductCode = row[FIELD_WrinNo].ToString();
                }
                _line.ProductDescription = row[FIELD_Description].ToString();
                // A blank code falls back to the description; if both columns are blank the code
                // stays empty and the product step below records an error.
                if (string.IsNullOrEmpty(_line.ProductCode.Trim()))
                {
                    _line.ProductCode = _line.ProductDescription;
                }


                // Summary rows and blank quantities get 1, numeric text is made positive, and any
                // other text leaves the quantity unset and adds an error.
                if (isSummaryLine)
                {
                    _line.LineQuantity = 1;
                }
                else if (string.IsNullOrEmpty(row[FIELD_Quantity].ToString().ToString()))
                {
                    _line.LineQuantity = 1;
                }
                else if (IsValidaDouble(row[FIELD_Quantity].ToString()))
                {
                    _line.LineQuantity = Math.Abs(Convert.ToDouble(row[FIELD_Quantity].ToString()));
                }
                else
                {
                    _line.AppendErrorMessage(string.Format(Obtaza.PrideLia.Franchise.Properties.Resources.MsgValidationError_InvalidNumber, row[FIELD_Quantity].ToString()));
                }

                if (IsValidaDouble(row[FIELD_Value].ToString()))
                {
                    _line.LineNetValue = Convert.ToDouble(row[FIELD_Value].ToString());
                }
                else
                {
                    _line.AppendErrorMessage(string.Format(Obtaza.PrideLia.Franchise.Properties.Resources.MsgValidationError_InvalidNumber, row[FIELD_Value].ToString()));
                }

                if (IsValidaDouble(row[FIELD_VatValue].ToString()))
                {
                    _line.LineTaxValue = Convert.ToDouble(row[FIELD_VatValue].ToString());
                }
                else
                {
                    _line.AppendErrorMessage(string.Format(Obtaza.PrideLia.Franchise.Properties.Resources.MsgValidationError_InvalidNumber, row[FIELD_VatValue].ToString()));
                }

                if (IsValidaDouble(row[FIELD_VatRate].ToString()))
                {
                    _line.TaxRate = Convert.ToDouble(row[FIELD_VatRate].ToString());
                }
                else
                {
                    _line.AppendErrorMessage(string.Format(Obtaza.PrideLia.Franchise.Properties.Resources.MsgValidationError_InvalidNumber, row[FIELD_VatRate].ToString()));
                }

                // Worked example: a net value of 10.00 over a quantity of 3 gives 3.33. A net of
                // -12 with a quantity of -3 gives -12 / 3 = -4.00, because the quantity was made
                // positive. A zero quantity leaves UnitPrice unset.
                if (_line.LineQuantity != 0)
                {
                    _line.UnitPrice = Math.Round((_line.LineNetValue / _line.LineQuantity), 2);
                }

                // The department comes from the shop of the document, not from this row's
                // restaurant column.
                _line.SageDepartment = ((PersistentSysShop)document.Shop).SageDepartment;

                #region ProductCategory

                // An unknown category code is created and saved at once, with "NA" as its nominal
                // code and description. If the save throws, the line gets an error, and the
                // unsaved category object is still passed on to GetProduct.
                FCProductCategory _category = FCProductCategorys.Fetch(row[FIELD_Category].ToString());
                if (_category == null)
                {
                    try
                    {
                        _category = new FCProductCategorys().AddNew();
                        _category.CategoryCode = row[FIELD_Category].ToString();
                        _category.CategoryName = _category.CategoryCode;
                        _category.SageNominalCode = "NA";
                        _category.SageNominalDescr = "NA";
                        _category.Update();
                    }
                    catch (Exception ex)
                    {
                        _line.AppendErrorMessage(string.Format("Could not create category: {1}{0}{2}", Environment.NewLine, row[FIELD_Category].ToString(), ex.Message));
                    }
                }

                #endregion

                #region Product

                try
                {
                    // For example, a row with both product code and description blank reaches here
                    // with an empty code and is stopped before any product lookup.
                    if(string.IsNullOrEmpty(_line.ProductCode))
                    {
                        throw new Exception("Product Code cannot be empty!!!");
                    }

                    // After this step the line takes its code and name from the stored product.
                    // The nominal code comes from the product, or from the category when the
                    // product has none.
                    FCProduct _product = GetProduct(_category, row, _line.ProductCode);

                    _line.ProductMappingID = _product.ProductID;

                    _line.ProductCode = _product.ProductCode;
                    _line.ProductDescription = _product.ProductName;

                    if (string.IsNullOrEmpty(_product.SageNominalCode))
                    {
                        _line.SageNominalCode = _category.SageNominalCode;
                        _line.SageNominalDescr = _category.SageNominalDescr;
                    }
                    else
                    {
                        _line.SageNominalCode = _product.SageNominalCode;
                        _line.SageNominalDescr = _product.SageNominalDescr;
                    }
                }
                catch (Exception ex)
                {
                    // The message quotes the raw product code column even when the code in use
                    // came from the description.
                    _line.AppendErrorMessage(string.Format("Could not create product: {1}{0}{2}", Environment.NewLine, row[FIELD_WrinNo].ToString(), ex.Message));
                }

                #endregion

                #region Taxes

                try
                {
                    // An empty tax code column leaves the line unmapped. FinalizeFileReading later
                    // fills lines whose TaxMappingID is 0 from another line with the same product
                    // and category.
                    if (!string.IsNullOrEmpty(row[FIELD_VatCode].ToString()))
                    {
                        FCTaxCode _taxCode = FCTaxCodes.Fetch(row[FIELD_VatCode].ToString());
                        if (_taxCode == null)
                        {
                            // An unknown tax code is created from this row's rate, with -1 and
                            // "NA" as its mapped code and name. For the row that creates it, the
                            // rate check below therefore normally matches.
                            _taxCode = new FCTaxCodes().AddNew();
                            _taxCode.TaxCode = row[FIELD_VatCode].ToString();
                            _taxCode.TaxCodeName = string.Format("Tax Code [{0}]", _taxCode.TaxCode);
                            _taxCode.TaxRate = Convert.ToDouble(row[FIELD_VatRate]);
                            _taxCode.SageTaxCode = -1;
                            _taxCode.SageTaxCodeName = "NA";
                            _taxCode.Update();
                        }

                        _line.TaxMappingID = _taxCode.TaxCodeID;
                        _line.SageTaxCode = _taxCode.SageTaxCode.ToString();
                        // This is an exact double comparison, so 20 against a stored 20 matches,
                        // while 17.5 against a stored 17.55 adds an error.
                        if (_line.TaxRate != _taxCode.TaxRate)
                        {
                            _line.AppendErrorMessage(string.Format("Tax Rate on Invoice [{0}-{1}] does not match with the Tax Rate on the settings [{2}]", _taxCode.TaxCode, _line.TaxRate, _taxCode.TaxRate));
                        }
                    }
                }
                catch (Exception ex)
                {
                    _line.AppendErrorMessage(string.Format("Could not create tax code: {1}{0}{2}", Environment.NewLine, row[FIELD_VatCode].ToString(), ex.Message));
                }

                #endregion
            }
            catch (Exception ex)
            {
                _line.AppendErrorMessage(ex.Message);
            }

            return _line;
        }



        /// <summary>
        /// Category values starting with "total vat" or "invoice grand total", in any case, are
        /// ignored. Otherwise the figure from GetImportSummaryValue is compared with the summed net
        /// values of lines already in the document whose category matches case-insensitively, so a
        /// summary is meant to follow its product lines. Within 0.01 after rounding to 2 places,
        /// nothing is added.
        /// </summary>
        private void AppendSummaryLine(FCPendInvoiceCredit document, DataRow row)
        {
            FCPendInvoiceCreditLine _line = null;
            try
            {
                string _category = row[FIELD_Category].ToString();

                if (_category.ToLower().StartsWith("total vat"))
                {
                    return;
                }

                if(_category.ToLower().StartsWith("invoice grand total"))
                {
                    return;
                }

                double _summaryValue = document.GetImportSummaryValue(_category, Convert.ToDouble(row[FIELD_Value].ToString()));

                double _sumTotal = 0;
                foreach (FCPendInvoiceCreditLine _childLine in document.DocumentLines)
                {
                    if (_childLine.ProductCategoryCode.ToLower() == _category.ToLower())
                    {
                        _sumTotal += _childLine.LineNetValue;
                    }
                }

                // For example, a summary of 150.00 against lines totalling 150.00 adds nothing,
                // while 150.00 against 149.50 differs by 0.50 and goes on to add a line.
                if (Math.Abs((Math.Round(_summaryValue, 2) - Math.Round(_sumTotal, 2))) > 0.01)
                {
                    // A zero sum means no matching lines, or lines that net to zero. In that case
                    // the summary row itself is imported as a line with quantity 1 and its
                    // description as the product code.
                    if (_sumTotal == 0)
                    {
                        _line = AppendLine(document, row, true);
                    }
                    else
                    {
                        // Numbered the same way as AppendLine, so the error line takes the next
                        // number within the document.
                        _line = (FCPendInvoiceCreditLine)document.DocumentLines.AddNew();
                        _line.LineNumber = Convert.ToInt16(document.DocumentLines.Count);
                        _line.ProductCode = "SUMMARY";
                        _line.ProductDescription = "Summary Error";
                        _line.AppendErrorMessage(string.Format("Summary for Category: [{0}] states: [{1}] - line summary states: [{2}]", _category, _summaryValue.ToString("N2"), _sumTotal.ToString("N2")));
                    }
                }

            }
            catch (Exception ex)
            {
                // When the failure came before any line existed, for example non-numeric text in
                // the value column, an "ERROR" line is added so the document still carries the
                // message; otherwise the message goes on the line already made.
                if (_line == null)
                {
                    _line = (FCPendInvoiceCreditLine)document.DocumentLines.AddNew();
                    _line.ProductCode = "ERROR";
                    _line.ProductDescription = "Unexpected Error";
                }
                _line.AppendErrorMessage(ex.Message);
            }


        }

        /// <summary>
        /// Finds the product by code, or creates it under the given category, then saves it on
        /// every call.
        /// </summary>
        private FCProduct GetProduct(FCProductCategory category, DataRow row, string productCode)
        {
            if (category == null)
            {
                throw new Exception("Category is null");
            }


            FCProduct _product = null;

            FCProducts _products = new FCProducts();

            if (_products.LoadByProductCode(productCode))
            {
                _product = _products.First;
            }
            else
            {
                _product = _products.AddNew();
                _product.ProductCategoryID = category.ProductCategoryID;
                _product.ProductCode = productCode;
            }

            // Every import renames an existing product to the description in the current row and
            // moves it to this row's category when that differs.
            _product.ProductName = row[FIELD_Description].ToString();

            if (_product.ProductCategoryID != category.ProductCategoryID)
            {
                _product.ProductCategoryID = category.ProductCategoryID;
            }

            _product.Update();

            return _products.First;
        }


        /// <summary>
        /// Recalculates each pending document's totals and adds them onto the invoice totals, and
        /// gives any document or the invoice a generic message when it has an error but no text. It
        /// then asks the user to confirm when restaurant rows were skipped, and declining throws.
        /// Only an error-free invoice is saved with UpdateFull, after missing tax mappings are
        /// filled; a failed save turns into a false return rather than an exception.
        /// </summary>
        protected override bool FinalizeFileReading()
        {
            foreach (FCPendInvoiceCredit _document in _supplierInvoice.DocumentsPending)
            {
                _document.RefreshTotals();

                if (_document.HasError && string.IsNullOrEmpty(_document.ErrorMessage))
                {
                    _document.ErrorMessage = string.Format(Properties.Resources.MsgError_ChildUpdateFailed, "Document Line");
                }

                // Totals accumulate onto whatever values the invoice already holds.
                _supplierInvoice.TotalNetValue += _document.TotalNetValue;
                _supplierInvoice.TotalTaxValue += _document.TotalTaxValue;
            }

            if (_supplierInvoice.HasError && string.IsNullOrEmpty(_supplierInvoice.ErrorMessage))
            {
                _supplierInvoice.ErrorMessage = string.Format(Obtaza.PrideLia.Franchise.Properties.Resources.MsgError_ChildUpdateFailed, "Document");
            }

            // The error state is fixed before the prompt, so confirming unknown restaurants does
            // not clear existing errors.
            _hasLoadingErrors = _supplierInvoice.HasError;

            if (ShopsInFileNotSetup.Count > 0)
            {
                // In the format, {0} is a line break and {1} is the codes joined by ", ", for
                // example "101, 205".
                string _msg = "This Invoice contains documents for the following restaurants (codes) that are not set-up in the system.{0}{0}{1}{0}{0}Are you sure you wish to proceed with the importing of the file?";

                StringBuilder _shops = new StringBuilder();
                _shops.Append(ShopsInFileNotSetup[0]);

                for (int i = 1; i < ShopsInFileNotSetup.Count; i++)
                {
                    _shops.Append(string.Format(", {0}", ShopsInFileNotSetup[i]));
                }

                _msg = string.Format(_msg, Environment.NewLine, _shops.ToString());

                if (!MyMessageBox.IsConfirmed(_msg))
                {
                    throw new Exception("File Import process aborted!");
                }
            }

            if (!_hasLoadingErrors)
            {
                // An invoice with no documents is rejected with an exception rather than saved.
                if (_supplierInvoice.Documents.Count == 0)
                {
                    throw new Exception("There are no documents in the invoice!");
                }

                try
                {
                    foreach (FCPendInvoiceCredit _document in _supplierInvoice.DocumentsPending)
                    {
                        foreach (FCPendInvoiceCreditLine _line in _document.DocumentLines)
                        {
                            if (_line.TaxMappingID == 0)
                            {
                                GetMissingTaxMapping(_line);
                            }
                        }
                    }

                    _supplierInvoice.UpdateFull();
                }
                catch (Exception)
                {
                    _hasLoadingErrors = true;
                }
            }

            return !_hasLoadingErrors;
        }

        /// <summary>
        /// Scans documents, then their lines, in order, and copies the mapping and mapped tax code
        /// from the first line that has a mapping and the same product code and category code. When
        /// nothing matches, the line stays unmapped.
        /// </summary>
        private void GetMissingTaxMapping(FCPendInvoiceCreditLine line)
        {

            foreach (FCPendInvoiceCredit _document in _supplierInvoice.DocumentsPending)
            {
                foreach (FCPendInvoiceCreditLine _child in _document.DocumentLines)
                {
                    if (_child.TaxMappingID != 0
                        && _child.ProductCode == line.ProductCode
                        && _child.ProductCategoryCode == line.ProductCategoryCode)
                    {
                        line.TaxMappingID = _child.TaxMappingID;
                        line.SageTaxCode = _child.SageTaxCode;
                        return;
                    }
                }
            }
        }




        private bool IsSummaryLine(DataRow row)
        {
            int _tempInt = 0;
            return !int.TryParse(row[FIELD_LineNo].ToString(), out _tempInt);
        }


        /// <summary>
        /// Suggests a document number from a file name: the text before the first underscore and
        /// the eight characters after it, reordered as positions 7-8, 5-6 and 1-4. For example,
        /// "ABC_12345678.csv" gives "ABC MB 78-56-1234". With no underscore, the account part is
        /// empty and the eight characters are read from the start. A name that is too short makes
        /// Substring throw, and the bare name without its extension is returned instead.
        /// </summary>
        public static string GetDefaultInvoiceNo(string fileName)
        {
            try
            {
                string _tempFileName = Path.GetFileNameWithoutExtension(fileName);
                int _index = _tempFileName.IndexOf("_");
                string _accName = string.Empty;
                if (_index >= 0)
                {
                    _accName = _tempFileName.Substring(0, _index);
                }
                string _date = _tempFileName.Substring(_index + 1, 8);
                return string.Format("{0} MB {1}-{2}-{3}", _accName, _date.Substring(6, 2), _date.Substring(4, 2), _date.Substring(0, 4));
            }
            catch (Exception)
            {
                return Path.GetFileNameWithoutExtension(fileName);
            }

        }

    }
}
