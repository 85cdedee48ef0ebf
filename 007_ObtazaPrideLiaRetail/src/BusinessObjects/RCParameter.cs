/*
 * Holds the retail integration settings record: folder paths, the VPN login parts, the cash
 * integration code and the Sage account codes. Update runs its checks first: ValidatePaths throws
 * if any folder is missing, and the customer account and till difference nominal must be
 * non-empty. It then looks both codes up through MySage and fills LoginName before base.Update
 * saves the record. McDVPNSetDefaults fills only blank fields, so it never overwrites values the
 * user entered.
 */
using System;
using System.Text;
using Obtaza.Security;
using Obtaza.SageLine50;

namespace Obtaza.PrideLia.Retail.BusinessObjects
{
    public class RCParameter: PersistentObjects.PersistentRCParameter
    {
        public bool McDVPNUseDiscovery
        {
            get { return base.McDVPNUseDiscovery; }
        }

        public string McDVPNUserDomainAndName
        {
            // Joins the domain and the user name with a backslash, e.g. domain "D" and user "U"
            // give "D\U".
            get { return string.Format(@"{0}\{1}", McDVPNUserDomain, McDVPNUserName); }
        }

        public bool IsCashIntegrationCode(string code)
        {
            // Surrounding spaces and case are ignored, e.g. " abc " matches "ABC"; code must not
            // be null, since Trim is called on it directly.
            return code.Trim().ToUpper() == CashIntegrationCode.Trim().ToUpper();
        }
        public void ValidatePaths()
        {
            // Gathers every missing folder before throwing, so the user sees all bad paths in one
            // message instead of fixing them one at a time.
            var sb = new StringBuilder();

            if (!System.IO.Directory.Exists(ImportPath))
                sb.AppendLine("Invalid Import Path!");

            if (!System.IO.Directory.Exists(ExportPath))
                sb.AppendLine("Invalid Export Path!");

            if (!System.IO.Directory.Exists(ArchivePath))
                sb.AppendLine("Invalid Archive Path!");

            if (!System.IO.Directory.Exists(LogPath))
                sb.AppendLine("Invalid Log Path!");

            // A non-empty builder means at least one check failed; the message then lists one
            // "Invalid ... Path!" line per missing folder.
            if (!string.IsNullOrEmpty(sb.ToString()))
                throw new Exception(string.Format("One or more entered paths are incorrect:{0}{0}{1}", Environment.NewLine, sb.ToString()));
        }

        public void McDVPNSetDefaults()
        {
            if (string.IsNullOrEmpty(McDVPNUserDomain))
                McDVPNUserDomain = "companydomain";

            if (string.IsNullOrEmpty(McDVPNUserName))
                McDVPNUserName = "ie-0XX";

            if (string.IsNullOrEmpty(McDVPNIPAddress))
                McDVPNIPAddress = @"\\10.8.XX.1\c$";

            if (string.IsNullOrEmpty(CashIntegrationCode))
                CashIntegrationCode = "ICAFNI";

            if (string.IsNullOrEmpty(CashIntegrationCurrency))
                CashIntegrationCurrency = "EUR";
        }

        private string DecryptPassword(string password)
        {
            // A null or empty value becomes an empty string and is never sent to the protection
            // service.
            if (string.IsNullOrEmpty(password))
                return string.Empty;

            var dataProtSrv = new DataProtectionService();

            return dataProtSrv.Decrypt(password);
        }
        private string EncryptPassword(string password)
        {
            if (string.IsNullOrEmpty(password))
                return string.Empty;

            var dataProtSrv = new DataProtectionService();

            return dataProtSrv.Encrypt(password);
        }
        public override void Update()
        {
            // Path validation runs before the field checks, so an invalid folder is reported even
            // when the required codes are also blank.
            ValidatePaths();

            if (string.IsNullOrEmpty(CustomerAccountNumber))
                throw new Exception("EPOS Customer Account cannot be left empty!");

            if (string.IsNullOrEmpty(TillDifferenceNominal))
                throw new Exception("Till difference Nominal code cannot be left empty!");

            //check if a customer account with <CustomerAccountNumber> exists
            MySage.GetCustomerAccount(CustomerAccountNumber);
            MySage.GetNominalCode(TillDifferenceNominal);

            // The current Sage user is recorded only when no login name is set yet, so an existing
            // author is kept.
            if (string.IsNullOrEmpty(LoginName))
                LoginName = SageL50Shell.Core.Component.SageApplication.SageUserName;

            base.Update();
        }
    }
}
