/*
 * Shop picker bound to the shared shop list, optionally headed by a synthetic "All Restaurants"
 * entry. SelectedShop and SelectedShopID read and write EditValue as a SysShop object, and both
 * report no shop when the synthetic entry is chosen. DataBind sets a default selection when the
 * all-shops entry is added or when only one shop exists.
 */
using System;
using System.Windows.Forms;

using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Popup;

using Obtaza.PrideLia.BusinessObjects;

namespace Obtaza.PrideLia.UI.LookUps
{
    public class SysShopLookUp : LookUpBase
    {
        #region Public Properties
        public SysShop SelectedShop
        {
            get
            {
                if (EditValue == null)
                {
                    return null;
                }

                //Dont return Shop name if its for all shops
                if (((SysShop)EditValue).ShopName == "All Restaurants")
                {
                    return null;
                }

                return (SysShop)EditValue;
            }
            set
            {
                EditValue = value;
            }
        }

        public int SelectedShopID
        {
            get
            {
                if (SelectedShop == null)
                {
                    return 0;
                }
                else
                {
                    return SelectedShop.ShopID;
                }
            }
            set
            {
                if (Properties.DataSource != null)
                {
                    // Searches the bound list for a matching ID; with no data source or no match,
                    // the selection is cleared.
                    foreach (SysShop sh in (SysShops)Properties.DataSource)
                    {
                        if (sh.ShopID == value)
                        {
                            EditValue = sh;
                            return;
                        }
                    }
                }

                EditValue = null;
            }
        }
        #endregion

        #region Public Methods
        public SysShopLookUp()
        {
        }
        public void DataBind()
        {
            DataBind(false);
        }
        public void DataBind(bool addAllShopsItem)
        {
            // No ValueMember is set, and the properties above cast EditValue straight to SysShop.
            Properties.DisplayMember = "ShopName";
            Properties.AutoSearchColumnIndex = 0;

            SysShops allShops = new SysShops();
            //Inlcude all shops item?
            if (addAllShopsItem) 
            {
                // The synthetic entry is a new SysShop with only its name set, added first so it
                // leads the list.
                var allShopsItem = new SysShop();
                allShopsItem.ShopName = "All Restaurants";
                allShops.Add(allShopsItem);

                foreach (SysShop shop in Obtaza.PrideLia.ComponentManager.Shops)
                {
                    allShops.Add(shop);
                }
            }
            else
            {
                allShops = Obtaza.PrideLia.ComponentManager.Shops;
            }

            // Binding goes through the base class, which also sets the dropdown row count.
            DataBind(allShops);

            //Automaticly add the only shop existing
            if (addAllShopsItem || Obtaza.PrideLia.ComponentManager.Shops.Count == 1)
            {
                // Index 0 is the synthetic entry when it was added, otherwise the single shop.
                SelectedShop = allShops[0];
            }
        }
        #endregion

        #region Protected Methods
        protected override PopupBaseForm CreatePopupForm()
        {
            PopupBaseForm frm = base.CreatePopupForm();

            try
            {
                HideAllColumns();

                ShowColumn("ShopCode", "Code", 70);
                ShowColumn("ShopName", "Name", 120);
            }
            catch (Exception ex)
            {
            }

            return frm;
        } 
        #endregion
    }
}
