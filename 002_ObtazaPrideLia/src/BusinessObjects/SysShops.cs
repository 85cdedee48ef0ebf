/*
 * Holds the collection of restaurant records and the static lookups run against the shared list in
 * ComponentManager.Shops. Code lookups ignore case and surrounding spaces. Saving a collection
 * validates and saves every shop, and DeleteFull removes a shop and its auto-import logs in one
 * transaction.
 */
using System;
using System.Data.OleDb;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.PersistentObjects;

namespace Obtaza.PrideLia.BusinessObjects
{
    public class SysShops : PersistentSysShopCollection<SysShop>
    {

        /// <summary>
        /// Uses the shell's shared data server; the second constructor takes an explicit
        /// connection.
        /// </summary>
        public SysShops()
            : base(SageL50Shell.Core.Component.DataServer) { }

        public SysShops(Obtaza.Data.Core.OleDbServerConnection connection)
            : base(connection) { }

        protected override object AddNewCore()
        {
            SysShop _obj = (SysShop)base.AddNewCore();
            _obj.RowState = System.Data.DataRowState.Added;
            // New rows are marked Added and given the default file settings, so they are inserted
            // on save.
            _obj.McDVPNSetDefaults();
            return _obj;
        }

        public SysShop FindInCollection(string shopCode)
        {
            foreach (SysShop _item in this)
            {
                // Both sides are lower-cased and trimmed, so " r01" matches "R01"; the first match
                // wins.
                if (_item.ShopCode.ToLower().Trim() == shopCode.ToLower().Trim()) return _item;
            }
            return null;
        }

        public SysShop FindInCollectionByDep(string department)
        {
            foreach (SysShop _item in this)
            {
                if (_item.SageDepartment.ToLower().Trim() == department.ToLower().Trim()) return _item;
            }
            return null;
        }
        
        public bool Load()
        {
            // At most ComponentManager.LicenseShopCount rows are read, taken in ShopID order, so
            // shops beyond the licensed number are not loaded.
            string _cmdText = string.Format("select top {0} * from {1} order by {2}", ComponentManager.LicenseShopCount, this._tableName, "ShopID");
            return this.Load(this.PrepareTextCommand(_cmdText));
        }

        public static bool ShopExists(string shopCode)
        {
            // The static lookups search the cached ComponentManager.Shops list and do not query
            // the database.
            return (ComponentManager.Shops.FindInCollection(shopCode) != null);
        }

        public static SysShop Fetch(string shopCode)
        {
            SysShop _shop = ComponentManager.Shops.FindInCollection(shopCode);
            if (_shop == null)
                throw new System.Exception(string.Format("Restaurant Code [{0}] is not set-up n the system", shopCode));
            return _shop;
        }

        public static SysShop FetchByDep(string department)
        {
            SysShop _shop = ComponentManager.Shops.FindInCollectionByDep(department);
            if (_shop == null)
                throw new System.Exception(string.Format("Restaurant With Department [{0}] is not set-up n the system", department));
            return _shop;
        }

        /// <summary>
        /// Unlike the code lookups, this reads the shop from the database into a new collection.
        /// </summary>
        public static SysShop Fetch(int shopID)
        {
            SysShops _shops = new SysShops();
            if (!_shops.Load(shopID))
                throw new System.Exception(string.Format("Restaurant ID [{0}] is not set-up n the system", shopID));
            return _shops.First;
        }

        public bool UpdateAll()
        {
            bool _isError = false;
            foreach (SysShop _obj in this)
            {
                // Every shop is tried even after a failure, so each one gets its own ErrorMessage;
                // the result is true only if all succeed.
                if (!_obj.ValidateAndUpdate()) _isError = true;
            }
            return !_isError;
        }

        public void DeleteFull(int shopID)
        {
            try
            {
                SageL50Shell.Core.Component.DataServer.BeginTransaction();

                // Day rows are found through a join on their parent log rows, so they must be
                // deleted before those parents, and the shop row goes last.
                string _cmdText1 = string.Format("delete b.* from RCAutoImportLogShop a, RCAutoImportLogShopDay b where a.AutoImportLogShopID = b.AutoImportLogShopID and a.ShopID = {0}", shopID);
                string _cmdText2 = string.Format("delete from RCAutoImportLogShop where ShopID = {0}", shopID);
                string _cmdText3 = string.Format("delete from SysShop where ShopID = {0}", shopID);
                
                OleDbCommand _cmd1 = (OleDbCommand)this.PrepareTextCommand(_cmdText1);
                OleDbCommand _cmd2 = (OleDbCommand)this.PrepareTextCommand(_cmdText2);
                OleDbCommand _cmd3 = (OleDbCommand)this.PrepareTextCommand(_cmdText3);
                _cmd1.ExecuteNonQuery();
                _cmd2.ExecuteNonQuery();
                _cmd3.ExecuteNonQuery();

                SageL50Shell.Core.Component.DataServer.Commit();
            }
            catch (Exception)
            {
                // Any failure undoes all three deletes and is rethrown to the caller.
                SageL50Shell.Core.Component.DataServer.Rollback();
                throw;
            }
        }
    }
}
