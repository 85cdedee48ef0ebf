using Obtaza.PrideLia.Retail;
using System.Windows.Forms;
using DevExpress.XtraEditors.Popup;
using Obtaza.PrideLia.Retail.PersistentObjects;
using Obtaza.PrideLia.Retail.BusinessObjects;

namespace Obtaza.PrideLia.Retail.UI {
    #region ComponentManager
    /// <summary>
    /// Holds no state or behaviour; the shared lists used by the lookups are read from the
    /// ComponentManager in the Obtaza.PrideLia.Retail namespace, not from this class.
    /// </summary>
    public class ComponentManager {

        public ComponentManager() {  }
    }
    #endregion
    
}
