/*
 * Keeps process-wide cached copies of the retail parameter record, the transaction types and the
 * transaction type links, and builds a default set of links. Each property loads its value on
 * first read and returns that same object until RefreshSettings clears the fields.
 * ResetTransactionTypeLinks and Wizard_LoadDefaultMappings replace the links cache with a newly
 * built default collection instead.
 */
using System;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.Retail.PersistentObjects;
using System.ComponentModel;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.Retail
{
    public class ComponentManager
    {
        /// <summary>
        /// Null means "not loaded yet", so the next read of the matching property loads the value
        /// from the store.
        /// </summary>
        static RCParameter _parameter = null;
        static RCTransactionTypes _rcTransactionTypes = null;
        static RCTransactionTypeLinks _rcTransactionTypeLinks = null;

        #region RCParameter
        public static RCParameter ParameterInfo
        { 
            get
            {
                if (_parameter == null)
                {
                    _parameter = RCParameters.Fetch();
                    // When Fetch finds no parameter record, a new one from AddNew is cached, so
                    // this property never returns null.
                    if (_parameter == null)
                        _parameter = new RCParameters().AddNew();
                }
                return _parameter;
            }
        }
        #endregion

        #region Transaction Type
        public static RCTransactionTypes RCTransactionTypes 
        {
            get
            {
                if (_rcTransactionTypes == null)
                {
                    _rcTransactionTypes = new RCTransactionTypes();
                    _rcTransactionTypes.Load();
                }
                return _rcTransactionTypes;
            }
        }

        public static RCTransactionTypeLinks RCTransactionTypeLinks
        {
            get
            {
                if (_rcTransactionTypeLinks == null)
                {
                    _rcTransactionTypeLinks = new RCTransactionTypeLinks();
                    _rcTransactionTypeLinks.Load();
                }
                return _rcTransactionTypeLinks;
            }
        }

        #endregion

        /// <summary>
        /// Clearing the caches makes the next read of each property reload from the store, which
        /// also discards defaults put in place by ResetTransactionTypeLinks.
        /// </summary>
        public static void RefreshSettings()
        {
            _parameter = null;
            _rcTransactionTypes = null;
            _rcTransactionTypeLinks = null;
        }

        public static bool HasPendingTransactions()
        {
            // The full name makes the call reach the ComponentManager in the parent namespace
            // rather than this class; the result is true when the pending transaction table has
            // any rows.
            return Obtaza.PrideLia.ComponentManager.CountRecords("[RCPendingTransaction]") > 0;
        }

        public static RCTransactionTypeLinks ResetTransactionTypeLinks()
        {
            _rcTransactionTypeLinks = GetDefaultTransactionTypeLinks();
            return _rcTransactionTypeLinks;
        }

        /// <summary>
        /// Maps a tax band index to the rate text used in link descriptions: 1 and 5 give "23%", 3
        /// gives "9%" and 4 gives "13.5%"; 2 and any other value fall to "0%".
        /// </summary>
        static string GetDefaultTaxRate(int index)
        {
            switch(index)
            {
                case 1:
                case 5:
                    return "23%";
                case 3:
                    return "9%";
                case 4:
                    return "13.5%";
                default:
                    return "0%";
            }
        }
        public static void Wizard_LoadDefaultMappings()
        {
            _rcTransactionTypeLinks = GetDefaultTransactionTypeLinks();
        }

        /// <summary>
        /// Builds fifteen links: five type 1 sales links, five type 1 NP sales links that reuse tax
        /// indexes 1 to 5, one gift certificate link, and four type 3 links with no tax code.
        /// </summary>
        public static RCTransactionTypeLinks GetDefaultTransactionTypeLinks()
        {
            RCTransactionTypeLinks links = new RCTransactionTypeLinks();
            for (int i = 1; i < 6; i++ )
            {
                // For i = 3 this gives "ICAB03", "ICAA03" and "Total Sales (T3 - 9%)"; the literal
                // 0 pads the single-digit codes.
                AddDefaultTransactionTypeLink(links, 1, 
                    string.Format("ICAB0{0}", i), string.Format("ICAA0{0}", i),
                    string.Format("Total Sales (T{0} - {1})", i, GetDefaultTaxRate(i)));
            }
            for (int i = 16; i < 21; i++)
            {
                // Here i runs from 16 to 20, so i - 15 maps back to tax index 1 to 5; for example,
                // i = 16 gives "ICAB16", "ICAA16" and "Total NP Sales (T1 - 23%)".
                AddDefaultTransactionTypeLink(links, 1, 
                    string.Format("ICAB{0}", i), string.Format("ICAA{0}", i),
                    string.Format("Total NP Sales (T{0} - {1})", i - 15, GetDefaultTaxRate(i-15)));
            }

            AddDefaultTransactionTypeLink(links, 1, "ICAG1A", "ICAA17", "Gift Cert Sales (0%)");
            AddDefaultTransactionTypeLink(links, 3, "ICAFNI", "", "Cash");
            AddDefaultTransactionTypeLink(links, 3, "ICAEBI", "", "Cheque");
            AddDefaultTransactionTypeLink(links, 3, "ICACSA", "", "Credit Card");
            AddDefaultTransactionTypeLink(links, 3, "ICAFAI", "", "Gift Cards Redeemed");
            return links;
        }

        static void AddDefaultTransactionTypeLink(RCTransactionTypeLinks links, int tranTypeID
            , string intCode, string intCodeTax, string descr)
        {
            RCTransactionTypeLink link = links.AddNew();
            link.TransactionTypeID = tranTypeID;
            link.IntegrationCode = intCode;
            link.IntegrationCodeTax = intCodeTax;
            link.Description = descr;
            // Only type 3 links, the ones without a tax code, can be edited; every default link is
            // a gross value.
            link.AllowEdit = tranTypeID == 3;
            link.IsGrossValue = true;
        }
    }
}
