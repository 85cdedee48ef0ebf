/*
 * Tax code row mapped to a Sage tax code, with validation against the Sage tax rate, an error icon
 * for grids and a guard for deletes. Validate collects problems into ErrorMessage, which Icon
 * reads. ValidateAndUpdate saves only when Validate passes and records save failures in the same
 * field. ValidateForDelete throws while any posted or pending line still uses the code.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.Drawing;

using SageL50Shell.Core;
using Obtaza.PrideLia.Franchise.PersistentObjects;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.SageLink;
using Obtaza.SageLine50;

namespace Obtaza.PrideLia.Franchise.BusinessObjects
{
    public class FCTaxCode : PersistentFCTaxCode
    {
        public const string FIELD_Icon = "Icon";

        public const string FIELD_ErrorMessage = "ErrorMessage";

        public const string FIELD_SageTaxCodeString = "SageTaxCodeString";

        private string _errorMessage = null;

        /// <summary>
        /// Text form with a T prefix: code 1 reads as "T1". The setter strips every T and parses
        /// the rest, so "T9" sets 9; text that doesn't parse, or null, sets -1, the value Validate
        /// reports as empty.
        /// </summary>
        public string SageTaxCodeString
        {
            get
            {
                return string.Format("T{0}", SageTaxCode.ToString());
            }
            set
            {
                try
                {
                    SageTaxCode = Convert.ToInt32(value.Replace("T", ""));
                }
                catch (Exception ) { SageTaxCode = -1; }
            }
        }

        /// <summary>
        /// Shows the error symbol whenever ErrorMessage holds text and a blank icon otherwise; a
        /// new bitmap is built on each read.
        /// </summary>
        public Image Icon
        {
            get
            {
                if (string.IsNullOrEmpty(_errorMessage))
                {
                    return Icons.BlankIcon.ToBitmap();
                }
                return Icons.Symbol_Error.ToBitmap();
            }
        }

        public string ErrorMessage
        {
            get { return _errorMessage; }
            set { _errorMessage = value; }
        }

        /// <summary>
        /// Returns false without saving when validation fails; if the save throws, its message
        /// replaces ErrorMessage and the result is false.
        /// </summary>
        public bool ValidateAndUpdate()
        {
            if (!Validate()) return false;

            try
            {
                Update();
                return true;
            }
            catch (Exception ex)
            {
                ErrorMessage = ex.Message;
                return false;
            }
        }

        public bool Validate()
        {
            return Validate(false);
        }

        /// <summary>
        /// Problems are appended line by line, so several can be reported together. The Sage rate
        /// is compared by exact inequality: 20 and 20.0 match, but 19.99 and 20 don't. The Sage
        /// lookups run even when the code is negative, and any exception they throw becomes one
        /// more message line.
        /// </summary>
        public bool Validate(bool throwException)
        {
            _errorMessage = string.Empty;
            StringBuilder sbErrorBuilder = new StringBuilder();
            if (SageTaxCode < 0)
            {
                sbErrorBuilder.AppendLine("Sage Tax Code cannot be left empty!");
            }
            try
            {
                double sageTaxRate = Convert.ToDouble(MySage.GetTaxRate(SageTaxCode.ToString()));
                SageTaxCodeName = SageService.GetTaxCodeName(SageTaxCode);

                if (TaxRate != sageTaxRate)
                {
                    sbErrorBuilder.AppendLine(string.Format("The selected Sage Tax Code Rate [{0}] does not match with Tax Rate!", sageTaxRate));
                }
            }
            catch (Exception ex)
            {
                sbErrorBuilder.AppendLine(ex.Message);
            }

            _errorMessage = sbErrorBuilder.ToString();
            
            // Fallback name built from code and rate; for example, code 1 and rate 17.5 give "1
            // (17.5%)".
            if(string.IsNullOrEmpty(SageTaxCodeName))
                SageTaxCodeName = string.Format("{0} ({1}%)", SageTaxCode, TaxRate);

            // With throwException, all collected messages go into one exception; otherwise the
            // result is just whether none were found.
            if (throwException)
            {
                if (string.IsNullOrEmpty(_errorMessage)) return true;
                throw new Exception(_errorMessage);
            }
            else
            {
                return string.IsNullOrEmpty(_errorMessage);
            }
        }

        /// <summary>
        /// Stamps the user and time only while LoginName is empty, so they record the first save,
        /// and later saves leave them unchanged.
        /// </summary>
        public override void Update()
        {
            if (string.IsNullOrEmpty(LoginName))
            {
                LoginName = Component.SageApplication.SageUserName;
                RecordTimeStamp = DateTime.Now;
            }
            base.Update();
        }

        /// <summary>
        /// Posted lines are checked first, so when both kinds use the code, the posted count is the
        /// one reported; the method returns normally when neither does.
        /// </summary>
        public void ValidateForDelete()
        {
            int count = Obtaza.PrideLia.ComponentManager.ExecuteScalarAsInt(Obtaza.PrideLia.ComponentManager.PrepareSPCommand(
                string.Format("select count (*) from {0} where {1}={2}", TABLE_FCPostInvoiceCreditLine, FCPostInvoiceCreditLine.FIELD_TaxMappingID, TaxCodeID)));

            if (count > 0)
            {
                throw new Exception(string.Format("This entry cannot be deleted as it is in use on {0} posted transaction lines!", count.ToString()));
            }

            count = Obtaza.PrideLia.ComponentManager.ExecuteScalarAsInt(Obtaza.PrideLia.ComponentManager.PrepareSPCommand(
                string.Format("select count (*) from {0} where {1}={2}", TABLE_FCPendInvoiceCreditLine, FCPendInvoiceCreditLine.FIELD_TaxMappingID, TaxCodeID)));

            if (count > 0)
            {
                throw new Exception(string.Format("This entry cannot be deleted as it is in use on {0} pending transaction lines!", count.ToString()));
            }
        }
    }
}
