/*
 * Adds shop lookups, an edit marker icon and save bookkeeping to one pending lodgement split row.
 * Shop loads lazily from ShopID and is cached until Populate clears it, and ShopCode, ShopName and
 * ShopFullName return empty strings when no shop is found. _isNewRecord stays true until the row
 * is read from the database, and RCPendingTransaction.UpdateSplits uses that flag through
 * IsNewrecord. Update stamps the login and modifier details before saving.
 */
using System;
using Obtaza.PrideLia.BusinessObjects;
using static SageL50Shell.Core.Component;


namespace Obtaza.PrideLia.Retail.BusinessObjects
{
    public class RCPendingLodegmentSplit : PersistentObjects.PersistentRCPendingLodegmentSplit
    {
        #region Constants
        public const string FIELD_ShopCode = "ShopCode";
        public const string FIELD_ShopName = "ShopName";
        public const string FIELD_ShopFullName = "ShopFullName";
        public const string FIELD_EditIcon = "EditIcon";
        #endregion

        #region Private Fields
        private SysShop _shop;
        /// <summary>
        /// Starts true and only Populate clears it, so a split created in memory counts as new
        /// until it is reloaded.
        /// </summary>
        private bool _isNewRecord = true;
        #endregion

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

        public string ShopFullName
        {
            get
            {
                if (Shop == null)
                    return string.Empty;

                return Shop.ShopFullName;
            }
        }

        public System.Drawing.Image EditIcon
        {

            get
            {
                // Rows that were edited after creation show the edit icon, and all others show a
                // blank one; ToBitmap builds a new bitmap on every read.
                if (IsValueModified)
                    return Resources.Icons.Edit.ToBitmap();

                return Resources.Icons.BlankIcon.ToBitmap();
            }
        }

        public SysShop Shop
        {
            get 
            {
                // A failed load leaves the field null, so the lookup runs again on the next
                // access.
                if (_shop == null)
                {
                    var shops = new SysShops();
                    if (shops.Load(ShopID))
                        _shop = shops.First;
                }

                return _shop; 
            }
        }

        public bool IsNewrecord
        {
            get
            {
                return _isNewRecord;
            }

        }

        public override void Update()
        {
            // Login and timestamp are set together only while LoginName is empty, so the first
            // save fixes them.
            if (string.IsNullOrEmpty(LoginName))
            {
                LoginName = SageApplication.SageUserName;
                RecordTimeStamp = DateTime.Now;
            }

            // Only rows already stored and then changed are flagged as edited; a fresh insert is
            // not.
            if (RowState != System.Data.DataRowState.Added && IsDirty)
            {
                IsValueModified = true;
                ModifiedBy = SageApplication.SageUserName;
            }

            base.Update();
        }

        protected override void Populate(System.Data.OleDb.OleDbDataReader reader)
        {
            _isNewRecord = false;
            // Clearing the cached shop makes a reloaded row look up the shop for its new ShopID.
            _shop = null;

			base.Populate(reader);
        }
    }
}
