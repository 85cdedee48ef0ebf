/*
 * Checks the franchise settings before they are saved. ValidatePaths tests all four configured
 * folders and gathers every missing one into a single exception. Update runs it first, then
 * requires a central billing supplier code, looks that code up through MySage, fills a blank login
 * name from the current Sage user, and only then hands over to the base save.
 */
using System;
using System.IO;
using System.Text;

using Obtaza.PrideLia.Franchise;
using Obtaza.PrideLia.Franchise.BusinessObjects;

using Obtaza.PrideLia.PersistentObjects;
using Obtaza.PrideLia.Franchise.PersistentObjects;

using Obtaza.SageLine50;
using static SageL50Shell.Core.Component;

namespace Obtaza.PrideLia.Franchise.BusinessObjects
{
    public class FCParameter : PersistentFCParameter
    {
        public void ValidatePaths()
        {
            StringBuilder sb = new StringBuilder();
            if (!Directory.Exists(ImportPath)) sb.AppendLine("Invalid Import Path!");
            if (!Directory.Exists(ExportPath)) sb.AppendLine("Invalid Export Path!");
            if (!Directory.Exists(ArchivePath)) sb.AppendLine("Invalid Archive Path!");
            if (!Directory.Exists(LogPath)) sb.AppendLine("Invalid Log Path!");
            if (!string.IsNullOrEmpty(sb.ToString()))
            {
                // The message has two line breaks after the colon, then one "Invalid ... Path!"
                // line per missing folder; with Import and Log missing it ends in two such lines.
                throw new Exception(string.Format(
                    "One or more entered paths are incorrect:{0}{0}{1}",
                    Environment.NewLine, sb.ToString()));
            }
        }

        public override void Update()
        {
            ValidatePaths();
            if (string.IsNullOrEmpty(CentralBillingSupplierCode))
                throw new Exception("Central Billing Supplier Account cannot be left empty!");
            // The returned account is not used. Because the call comes before base.Update, any
            // exception it raises stops the save.
            MySage.GetSupplierAccount(CentralBillingSupplierCode);
            if (string.IsNullOrEmpty(LoginName))
            {
                LoginName = SageApplication.SageUserName;
            }
            base.Update();
        }
    }
}
