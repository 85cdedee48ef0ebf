/*
 * Before a purge-history record is saved, an empty login name gets the current user name and the
 * timestamp is set to now; an existing name leaves both unchanged.
 */
using System;
using Obtaza.Data.Core;
using Obtaza.CodeBase;
using Obtaza.PrideLia.PersistentObjects;
using SageL50Shell.Core;

namespace Obtaza.PrideLia.BusinessObjects
{
    public class SysPurgedTranHistory : PersistentSysPurgedTranHistory
    {

        #region Public Methods

        public override void Update()
        {
            if (string.IsNullOrEmpty(LoginName)) {
                LoginName = Component.SageApplication.SageUserName;
                RecordTimeStamp = DateTime.Now;
            }
            base.Update();
        }
        #endregion

    }// SysPurgedTranHistory

}
