/*
 * Pairs a bank reference with a bank name. The FIELD_ constants give those two fields' names as
 * strings.
 */
using Obtaza.SageLink;
using Obtaza.Data;

namespace Obtaza.PrideLia.SageLink
{
    public class SageBankAccount
    {
        /// <summary>
        /// Each constant's text matches its property's name, so renaming a property means changing
        /// its constant too.
        /// </summary>
        public const string FIELD_BankReference = "BankReference";
        public const string FIELD_BankName = "BankName";

        private string _bankReference;
        private string _bankName;

        public string BankReference
        {
            get { return _bankReference; }
            set { _bankReference = value; }
        }
        public string BankName
        {
            get { return _bankName; }
            set { _bankName = value; }
        }
        public SageBankAccount(string bankReference, string bankName)
        {
            _bankReference = bankReference;
            _bankName = bankName;
        }
    }
}
