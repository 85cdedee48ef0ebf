/*
 * Collection of tax code mappings with lookups by tax rate, tax code and Sage tax code, a bulk
 * save and a table clear. Each static lookup loads a fresh collection and returns its first item
 * or null. New items start with Sage code -1, which LoadMissmapped selects and FCTaxCode.Validate
 * rejects, so unmapped codes stay visible until a Sage code is set.
 */
using System;

using SageL50Shell.Core;
using Obtaza.PrideLia.Franchise.PersistentObjects;

namespace Obtaza.PrideLia.Franchise.BusinessObjects
{
    public class FCTaxCodes : PersistentFCTaxCodeCollection<FCTaxCode>
    {
        public FCTaxCodes() : base(Component.DataServer) { }

        protected override object AddNewCore()
        {
            FCTaxCode taxCode = (FCTaxCode)base.AddNewCore();
            taxCode.RowState = System.Data.DataRowState.Added;
            taxCode.SageTaxCode = -1;
            return taxCode;
        }

        /// <summary>
        /// The rate is written into the text through double.ToString rather than bound as a
        /// parameter, and it is matched exactly.
        /// </summary>
        private bool LoadByTaxRate(double taxRate)
        {
            string sqlText = "select * from {0} where {1}={2}";

            sqlText = String.Format(sqlText, _tableName, FCTaxCode.FIELD_TaxRate, taxRate.ToString());

            return Load(PrepareTextCommand(sqlText));
        }

        public bool LoadByTaxCode(string taxCode)
        {
            string sqlText = "select * from {0} where {1}=?";

            sqlText = String.Format(sqlText, _tableName, FCTaxCode.FIELD_TaxCode);

            var command = PrepareTextCommand(sqlText);
            AddParameter(command, taxCode);

            return Load(command);
        }

        /// <summary>
        /// Numeric text is bound as an int, so "5" becomes 5; other text such as "T5" is bound as
        /// the string itself, and null as an empty string.
        /// </summary>
        public bool LoadBySageTaxCode(string sageTaxCode)
        {
            string sqlText = "select * from {0} where {1}=?";

            sqlText = String.Format(sqlText, _tableName, FCTaxCode.FIELD_SageTaxCode);

            int sageTaxCodeValue;
            var command = PrepareTextCommand(sqlText);
            AddParameter(command, int.TryParse(sageTaxCode, out sageTaxCodeValue) ? (object)sageTaxCodeValue : sageTaxCode);

            return Load(command);
        }

        /// <summary>
        /// Negative Sage codes mark unmapped entries; results are sorted by tax code.
        /// </summary>
        public bool LoadMissmapped()
        {
            string sqlText = "select * from {0} where {1} < 0 order by {2}";

            sqlText = String.Format(sqlText, TABLE_FCTaxCode, FCTaxCode.FIELD_SageTaxCode, FCTaxCode.FIELD_TaxCode);

            return Load(PrepareTextCommand(sqlText));
        }

        /// <summary>
        /// Returns the first mapping with exactly this rate, or null.
        /// </summary>
        public static FCTaxCode GetSageMapping(double taxRate)
        {
            FCTaxCodes collection = new FCTaxCodes();

            if (collection.LoadByTaxRate(taxRate))
                return collection.First;
            else
                return null;
        }

        public static FCTaxCode Fetch(string taxCode)
        {
            FCTaxCodes collection = new FCTaxCodes();

            if (collection.LoadByTaxCode(taxCode))
                return collection.First;
            else
                return null;
        }

        public static FCTaxCode FetchBySageTaxCode(string sageTaxCode)
        {
            FCTaxCodes collection = new FCTaxCodes();

            if (collection.LoadBySageTaxCode(sageTaxCode))
                return collection.First;
            else
                return null;
        }

        /// <summary>
        /// Calls ValidateAndUpdate on every item without stopping at a failure, so each item's
        /// ErrorMessage is refreshed; the result is true only if all passed.
        /// </summary>
        public bool UpdateAll()
        {
            bool hasValidationError = false;
            foreach (FCTaxCode tax in this)
            {
                if (!tax.ValidateAndUpdate()) hasValidationError = true;
            }
            return !hasValidationError;
        }

        /// <summary>
        /// Deletes every row in the tax code table; the items already loaded in this collection are
        /// not touched.
        /// </summary>
        public void TruncateTable()
        {
            string sqlText = string.Format("delete from {0}", TABLE_FCTaxCode);

            PrepareTextCommand(sqlText).ExecuteNonQuery();
        }

        /// <summary>
        /// Appends a positional parameter, binding null as an empty string.
        /// </summary>
        private static void AddParameter(object command, object value)
        {
            System.Data.IDbCommand dbCommand = (System.Data.IDbCommand)command;
            System.Data.IDbDataParameter parameter = dbCommand.CreateParameter();
            parameter.Value = value ?? string.Empty;
            dbCommand.Parameters.Add(parameter);
        }
    }
}
