/*
 * Holds the system parameter record. SetDefaults gives a new record its retention values. Update
 * raises each value to its floor and, when no login name is set, stamps the current user name and
 * time before the base update saves the record.
 */
using System;
using Obtaza.Data.Core;
using Obtaza.CodeBase;
using Obtaza.PrideLia.PersistentObjects;
using SageL50Shell.Core;

namespace Obtaza.PrideLia.BusinessObjects
{
    public class SysParameter : PersistentSysParameter
    {
        public void SetDefaults()
        {
            DefaultEnquiryShowMonths = 6;
            DeleteArchivedFilesOlderThanDays = 90;
            PurgeTransactionsOlderThanMonths = 36;
        }

        #region Public Methods

        public override void Update()
        {
            //Sanity check
            if (DefaultEnquiryShowMonths < 1)
                DefaultEnquiryShowMonths = 1;
            // For example, 10 days is raised to 15, while 20 stays as it is.
            if (DeleteArchivedFilesOlderThanDays < 15)
                DeleteArchivedFilesOlderThanDays = 15;
            if (PurgeTransactionsOlderThanMonths < 12)
                PurgeTransactionsOlderThanMonths = 12;

            //Mandatory parameters...
            if (string.IsNullOrEmpty(LoginName)) {
                LoginName = Component.SageApplication.SageUserName;
                RecordTimeStamp = DateTime.Now;
            }

            base.Update();
        }
        #endregion

    }// SysParameter

}
