/*
 * Carries one shop, and optionally its import log entry, through an import event. The inherited
 * Cancel flag lets a handler request cancellation.
 */
using System.Data.OleDb;
using Obtaza.Data.Core;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia;

namespace Obtaza.PrideLia.Retail.DTS
{
    public class AutoImportEventArgs : System.ComponentModel.CancelEventArgs
    {
        private SysShop _shop;
        private RCAutoImportLogShop _file;

        public SysShop Shop
        {
            get
            {
                return _shop;
            }
        }

        public RCAutoImportLogShop File
        {
            get
            {
                return _file;
            }
            set
            {
                _file = value;
            }
        }

        /// <summary>
        /// Stays false until a handler assigns File, since the constructor sets only the shop.
        /// </summary>
        public bool HasFile
        {
            get
            {
                return !(_file == null);
            }
        }

        public AutoImportEventArgs(SysShop shop)
        {
            _shop = shop;
        }
    }
}
