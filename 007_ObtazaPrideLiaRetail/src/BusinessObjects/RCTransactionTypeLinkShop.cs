/*
 * Represents one shop-specific alternative for a transaction-type link, with Sage descriptions for
 * display and lazy loading of its shop. The shop loads by ShopID on first access, through a
 * parallel connection if one was assigned and through DataServer otherwise.
 * RCTransactionTypeLink.UpdateShopLinks sets the owning link ID and calls Update, which stamps the
 * user and fills a missing nominal description before the base save. Populate clears the cached
 * shop so that it follows a reloaded ShopID.
 */
using System;
using Obtaza.Data.Core;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.Retail.PersistentObjects;
using Obtaza.PrideLia.SageLink;
using static SageL50Shell.Core.Component;

namespace Obtaza.PrideLia.Retail.BusinessObjects
{
	public class RCTransactionTypeLinkShop: PersistentRCTransactionTypeLinkShop
	{
        #region constants
        public const string FIELD_SageNominalDescrDisplay = "SageNominalDescrDisplay";
        public const string FIELD_BankAccountName = "BankAccountName";
        public const string FIELD_ErrorMessage = "ErrorMessage";
        public const string FIELD_Shop = "Shop";
        #endregion
        #region Fields

        /// <summary>
        /// Set only by AssignParallelConnection. While null, the shop loads through DataServer.
        /// </summary>
        private OleDbServerConnection _connection = null;
        private string _errorMessage = null;
        private SysShop _shop = null;

        #endregion
        #region Properties
        public string ErrorMessage
        {
            get { return _errorMessage; }
            set { _errorMessage = value; }
        }
        /// <summary>
        /// Asks Sage on every read. An empty nominal code or any Sage error gives an empty string,
        /// so display never throws.
        /// </summary>
        public string SageNominalDescrDisplay
        {
            get
            {
                try
                {
                    if (string.IsNullOrEmpty(SageNominalCode))
                    {
                        return string.Empty;
                    }
                    return SageService.GetNominalDescription(this.SageNominalCode);
                }
                catch (Exception)
                {
                    return string.Empty;
                }
            }
        }
        /// <summary>
        /// Works the same way for the bank account: each read queries Sage, and an empty number or
        /// any failure gives an empty string.
        /// </summary>
        public string BankAccountName
        {
            get
            {
                try
                {
                    if (string.IsNullOrEmpty(BankAccountNumber))
                    {
                        return string.Empty;
                    }
                    return SageService.GetBankName(this.BankAccountNumber);
                }
                catch (Exception)
                {
                    return string.Empty;
                }
            }
        }
        /// <summary>
        /// Loaded once by ShopID and cached; it stays null when no shop loads, and the next read
        /// then queries again. The setter updates ShopID and the cache together.
        /// </summary>
        public SysShop Shop
        {
            get
            {
                if (_shop == null)
                {
                    SysShops shops = null;
                    if (_connection == null)
                    {
                        shops = new SysShops();
                    }
                    else
                    {
                        shops = new SysShops(_connection);
                    }
                    if (shops.Load(this.ShopID))
                    {
                        _shop = shops.First;
                    }
                }
                return _shop;
            }
            set
            {
                this.ShopID = value.ShopID;
                _shop = value;
            }
        }
        #endregion
        #region Methods
        internal void AssignParallelConnection(OleDbServerConnection connection)
        {
            _connection = connection;
        }
        /// <summary>
        /// The user and the current time are stamped together, and only while no login is recorded,
        /// so a saved row keeps its first author and time.
        /// </summary>
        public override void Update()
        {
            if (string.IsNullOrEmpty(LoginName))
            {
                LoginName = SageApplication.SageUserName;
                RecordTimeStamp = DateTime.Now;
            }
            // A missing description is filled from Sage before saving. A Sage failure here
            // propagates to the caller, and UpdateShopLinks records it against this shop link.
            if (string.IsNullOrEmpty(SageNominalDescr) && !string.IsNullOrEmpty(SageNominalCode))
            {
                SageNominalDescr = SageService.GetNominalDescription(SageNominalCode);
            }
            base.Update();
        }
        /// <summary>
        /// Clears the cached shop so that it follows the ShopID of the newly read row.
        /// </summary>
        protected override void Populate(System.Data.OleDb.OleDbDataReader reader)
        {
            _shop = null;
            base.Populate(reader);
        }
        #endregion
    }
}
