/*
 * Models one restaurant record and the rules it must pass before it is saved or deleted. Validate
 * collects every problem into one message, and ValidateAndUpdate saves only when that message is
 * empty. Any failure is kept in ErrorMessage, which the Icon property turns into an error symbol.
 * ValidateForDelete checks whether posted or pending transactions still use the shop. Other
 * members fill blank connection settings from defaults or masks, and keep the stored password
 * encrypted.
 */
using System;
using System.Text;
using System.Drawing;
using Obtaza.Security;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.PersistentObjects;
using Obtaza.SageLine50;

namespace Obtaza.PrideLia.BusinessObjects
{
    public class SysShop : PersistentSysShop
    {

        /// <summary>
        /// Property names exposed as constants, so code that binds to these computed properties can
        /// refer to them by name.
        /// </summary>
        public const string FIELD_Icon = "Icon";
        public const string FIELD_ErrorMessage = "ErrorMessage";
        public const string FIELD_ShopFullName = "ShopFullName";

        private string _errorMessage;

        #region Properties

        public string ErrorMessage
        {
            get { return _errorMessage; }
            set { _errorMessage = value; }
        }

        public string ShopFullName
        {
            get { return string.Format("[{0}] {1}", this.ShopCode, this.ShopName); }
        }

        public Image Icon
        {
            get
            {
                // An error symbol is shown whenever the last validation or save left a message;
                // otherwise a blank icon keeps rows the same size.
                if (string.IsNullOrEmpty(_errorMessage))
                    return Icons.BlankIcon.ToBitmap();
                else
                    return Icons.Symbol_Error.ToBitmap();
            }
        }

        #endregion

        #region Update & Validate

        public bool ValidateAndUpdate()
        {
            // Update exceptions are caught and kept in ErrorMessage instead of being thrown, so
            // callers such as SysShops.UpdateAll can carry on with other shops.
            if (!Validate()) return false;

            try
            {
                Update();
                return true;
            }
            catch (System.Exception ex)
            {
                ErrorMessage = ex.Message;
                return false;
            }
        }

        public bool Validate()
        {
            return Validate(false);
        }

        public bool Validate(bool throwException)
        {
            // The previous message is cleared first, so a shop that now passes does not keep its
            // old error icon.
            _errorMessage = string.Empty;

            StringBuilder sb = new StringBuilder();

            if (string.IsNullOrEmpty(this.ShopCode))
                sb.AppendLine("Restaurant Code cannot be left empty!");

            if (string.IsNullOrEmpty(this.ShopName))
                sb.AppendLine("Restaurant Name cannot be left empty!");

            foreach (SysShop _item in ComponentManager.Shops)
            {
                // A matching ShopID means the record is being compared with its own cached copy,
                // so it is skipped rather than reported as a duplicate.
                if (_item.ShopCode == this.ShopCode && this.ShopID != _item.ShopID)
                    sb.AppendLine(string.Format("A Restaurant with the same code [{0}] already exists!", this.ShopCode));
            }

            // Validate Sage Department
            try
            {
                if (string.IsNullOrEmpty(this.SageDepartment))
                    throw new System.Exception("Invalid Department Code (must be 0-999)");
                // Any exception from the Sage lookup becomes one more line of the message, the
                // same as the empty-code case above.
                MySage.GetDepartment(this.SageDepartment);
            }
            catch (System.Exception ex) { sb.AppendLine(ex.Message); }

            _errorMessage = sb.ToString();

            // With throwException set, every problem comes back in a single exception; otherwise
            // the result is a bool and the text stays in ErrorMessage.
            if (throwException)
            {
                if (string.IsNullOrEmpty(_errorMessage)) return true;
                else throw new System.Exception(_errorMessage);
            }
            else
            {
                if (!string.IsNullOrEmpty(_errorMessage))
                    this.ErrorMessage = _errorMessage;
                return string.IsNullOrEmpty(_errorMessage);
            }
        }

        public override void Update()
        {
            // A blank LoginName is filled with the current Sage user name just before saving, so
            // the value written is never empty.
            if (string.IsNullOrEmpty(this.LoginName))
                this.LoginName = SageL50Shell.Core.Component.SageApplication.SageUserName;

            base.Update();
        }

        #endregion

        /// <summary>
        /// Adds the number of rows that use this ShopID across two invoice/credit tables and two
        /// transaction tables, and throws with that total if it is above zero. For example, 3
        /// posted and 2 pending transactions give "in use by 5 transactions".
        /// </summary>
        public void ValidateForDelete()
        {
            string _cmdText = "select count (*) from FCPostInvoiceCredit where {0}={1}";
            _cmdText = string.Format(_cmdText, FIELD_SHOPID, this.ShopID.ToString());
            int _count = ComponentManager.ExecuteScalarAsInt(ComponentManager.PrepareSPCommand(_cmdText));

            _cmdText = "select count (*) from FCPendInvoiceCredit where {0}={1}";
            _cmdText = string.Format(_cmdText, FIELD_SHOPID, this.ShopID.ToString());
            _count += ComponentManager.ExecuteScalarAsInt(ComponentManager.PrepareSPCommand(_cmdText));

            _cmdText = "select count (*) from RCPostedTransaction where {0}={1}";
            _cmdText = string.Format(_cmdText, FIELD_SHOPID, this.ShopID.ToString());
            _count += ComponentManager.ExecuteScalarAsInt(ComponentManager.PrepareSPCommand(_cmdText));

            _cmdText = "select count (*) from RCPendingTransaction where {0}={1}";
            _cmdText = string.Format(_cmdText, FIELD_SHOPID, this.ShopID.ToString());
            _count += ComponentManager.ExecuteScalarAsInt(ComponentManager.PrepareSPCommand(_cmdText));

            if (_count > 0) throw new System.Exception(string.Format("This entry cannot be deleted as it is in use by {0} transactions!", _count.ToString()));
        }

        public void McDVPNSetDefaults()
        {
            // Only blank fields are filled, so values set by the user are kept;
            // SysShops.AddNewCore calls this for every new shop.
            if (string.IsNullOrEmpty(this.McDVPNDataFolder))
                this.McDVPNDataFolder = "Rdsdata";
            
            if (string.IsNullOrEmpty(this.McDVPNSalesFileName))
                this.McDVPNSalesFileName = "CSHICAP0.dbf";
            
            if (string.IsNullOrEmpty(this.McDVPNCashFileName))
                this.McDVPNCashFileName = "CSHDPTP0.dbf";
        }

        public string GetIPAddress(string ipMask)
        {
            if (string.IsNullOrEmpty(this.McDVPNIPAddress))
            {
                // Uses the last two characters of ShopCode as a number. For example, "A05" gives
                // 5, so "XX" in the mask becomes "5" with no leading zero. A code shorter than two
                // characters, or one that does not end in digits, throws.
                int ipCode = Convert.ToInt16(this.ShopCode.Substring(this.ShopCode.Length - 2, 2));
                return ipMask.Replace("XX", ipCode.ToString());
            }
            else
                return this.McDVPNIPAddress;
        }

        public string GetIPUserName(string userNameMask)
        {
            if (string.IsNullOrEmpty(this.McDVPNUserName))
                return userNameMask.Replace("XX", this.ShopCode);
            else
                return this.McDVPNUserName;
        }

        /// <summary>
        /// Hides the base property, so code using SysShop reads plain text while the base value
        /// stays encrypted; an empty value stays empty in both directions.
        /// </summary>
        public string McDVPNUserPassword
        {
            get { return this.DecryptPassword(base.McDVPNUserPassword); }
            set { base.McDVPNUserPassword = this.EncryptPassword(value); }
        }

        public override string ToString()
        {
            return string.Format("[{0}] {1}", this.ShopCode, this.ShopName);
        }

        #region Helpers

        private string DecryptPassword(string password)
        {
            if (string.IsNullOrEmpty(password)) return string.Empty;
            DataProtectionService _dataService = new DataProtectionService();
            return _dataService.Decrypt(password);
        }

        private string EncryptPassword(string password)
        {
            if (string.IsNullOrEmpty(password)) return string.Empty;
            DataProtectionService _dataService = new DataProtectionService();
            return _dataService.Encrypt(password);
        }

        #endregion
    }

    
}
