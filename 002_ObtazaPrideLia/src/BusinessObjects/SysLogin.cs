/*
 * Gives a login record a host before saving: an empty host becomes a placeholder, a longer one is
 * cut to 60 characters, and then the base update runs.
 */
using Obtaza.Data.Core;
using Obtaza.CodeBase;
using Obtaza.PrideLia.PersistentObjects;

namespace Obtaza.PrideLia.BusinessObjects
{
    public class SysLogin : PersistentSysLogin
    {

        #region Public Methods

        public override void Update()
        {
            // these are mandatory
            if (string.IsNullOrEmpty(LoginHost))
            {
                LoginHost = "UNKNOWN";
            }
            // we need to sanitize the field value
            if (LoginHost.Length > 60)
            {
                // A 75-character host keeps only its first 60 characters.
                LoginHost = LoginHost.Substring(0, 60);
            }
            base.Update();
        }
        #endregion

    }// SysLogin

}
