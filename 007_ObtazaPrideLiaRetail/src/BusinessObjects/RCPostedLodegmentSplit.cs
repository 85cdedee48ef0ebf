/*
 * Adds a lazily loaded shop, shop code and name, and an edit marker icon to one posted lodgement
 * split row. ShopCode and ShopName return empty strings when no shop is found, and Populate clears
 * the cached shop so a reloaded row looks up its new shop. Unlike the pending split, it keeps no
 * new-record flag and has no custom save logic.
 */
using Obtaza.PrideLia.BusinessObjects;

namespace Obtaza.PrideLia.Retail.BusinessObjects
{
    public class RCPostedLodegmentSplit: PersistentObjects.PersistentRCPostedLodegmentSplit
    {
        #region Constants
        public const string FIELD_ShopCode = "ShopCode";
        public const string FIELD_ShopName = "ShopName";
        public const string FIELD_EditIcon = "EditIcon";
        #endregion

        private SysShop _shop;

        public string ShopCode
        {
            get
            {
                if (Shop == null)
                    return string.Empty;

                return ((Obtaza.PrideLia.PersistentObjects.PersistentSysShop)Shop).ShopCode;
            }
        }

        public string ShopName
        {
            get
            {
                if (Shop == null)
                    return string.Empty;

                return ((Obtaza.PrideLia.PersistentObjects.PersistentSysShop)Shop).ShopName;
            }
        }

        public System.Drawing.Image EditIcon
        {
            
            get 
            {
                // Splits edited before posting show the edit icon, and all others a blank one;
                // ToBitmap builds a new bitmap on each read.
                if (IsValueModified)
                    return Resources.Icons.Edit.ToBitmap();

                return Resources.Icons.BlankIcon.ToBitmap();
            }
        }

        public SysShop Shop
        {
            get
            {
                if (_shop == null)
                {
                    var shops = new SysShops();
                    // A failed load leaves the field null, so the lookup repeats on the next
                    // access.
                    if (shops.Load(ShopID))
                        _shop = shops.First;
                }
                    
                return _shop;
            }
        }

        protected override void Populate(System.Data.OleDb.OleDbDataReader reader)
        {
            _shop = null;

            base.Populate(reader);
        }
    }
}
