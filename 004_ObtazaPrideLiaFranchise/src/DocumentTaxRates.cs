/*
 * Totals tax values per rate for a document. DocumentTaxRates.Add adds a value to the entry with
 * the same rate, or appends a new DocumentTaxRate, which holds the rate, the summed value and the
 * tax code as a string.
 */
namespace Obtaza.PrideLia.Franchise
{
    internal class DocumentTaxRates : System.Collections.Generic.List<DocumentTaxRate>
    {
        /// <summary>
        /// Rates match by exact double equality. For example, Add(23, 10, 1) then Add(23, 5, 2)
        /// leaves one entry with TaxValue 15 and SageTaxCode "1", because a merged call's code is
        /// ignored.
        /// </summary>
        internal void Add(double taxRate, double taxValue, int sageTaxCode)
        {
            foreach (DocumentTaxRate _documentTaxRate in this)
            {
                if (_documentTaxRate.TaxRate == taxRate)
                {
                    _documentTaxRate.TaxValue += taxValue;
                    return;
                }
            }

            // The argument is a DocumentTaxRate, so this calls the inherited List Add rather than
            // this method again.
            Add(new DocumentTaxRate(taxRate, taxValue, sageTaxCode));
        }
    }

    internal class DocumentTaxRate
    {
        private double _taxRate;
        private double _taxValue;
        private string _sageTaxCode;

        public double TaxRate
        {
            get
            {
                return _taxRate;
            }

            set
            {
                _taxRate = value;
            }
        }

        public double TaxValue
        {
            get
            {
                return _taxValue;
            }

            set
            {
                _taxValue = value;
            }
        }

        public string SageTaxCode
        {
            get { return _sageTaxCode; }
            set { _sageTaxCode = value; }
        }

        public DocumentTaxRate(double taxRate, double taxValue, int sageTaxCode)
        {
            _taxRate = taxRate;
            _taxValue = taxValue;
            // The integer code is stored as its decimal string; for example, 3 becomes "3".
            _sageTaxCode = sageTaxCode.ToString();
        }
    }
}
