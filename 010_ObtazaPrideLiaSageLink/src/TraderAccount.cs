/*
 * Pairs an account reference with an account name. The FIELD_ constants give those two fields'
 * names as strings.
 */
using Obtaza.SageLink;
using Obtaza.Data;

namespace Obtaza.PrideLia.SageLink
{
    public class TraderAccount
    {
        public const string FIELD_AccountReference = "AccountReference";
        public const string FIELD_AccountName = "AccountName";

        private string _accountReference;
        private string _accountName;

        public string AccountReference
        {
            get { return _accountReference; }
            set { _accountReference = value; }
        }
        public string AccountName
        {
            get { return _accountName; }
            set { _accountName = value; }
        }

        /// <summary>
        /// Both values are stored as given, with no trimming or null check. Either property can be
        /// set again later.
        /// </summary>
        public TraderAccount(string accountReference, string accountName)
        {
            _accountReference = accountReference;
            _accountName = accountName;
        }
    }
}
