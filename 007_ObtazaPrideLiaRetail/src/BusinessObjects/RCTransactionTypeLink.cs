/*
 * Wraps one stored mapping row that ties a transaction type and integration code to Sage nominal,
 * tax or bank settings, and adds lazy lookups, validation and a transactional save. The
 * transaction type and the per-shop links load on first access. They go through the parallel
 * connection when AssignParallelConnection has set one, and through the shared DataServer
 * otherwise. Validate checks required fields and duplicate codes, fills descriptions and rates
 * from Sage for the chosen type, and blanks the fields that type does not use. Update saves the
 * row and then each shop link inside one transaction, and ValidateAndUpdate turns any failure into
 * ErrorMessage and a false result.
 */
using System;
using System.Drawing;
using System.Text;
using Obtaza.Data.Core;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.Retail.PersistentObjects;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.SageLink;
using Obtaza.SageLine50;
using static SageL50Shell.Core.Component;

namespace Obtaza.PrideLia.Retail.BusinessObjects
{
	public class RCTransactionTypeLink: PersistentRCTransactionTypeLink
	{
        #region Constants
        /// <summary>
        /// Each FIELD_ constant equals the name of a property declared in this class.
        /// </summary>
        public const string FIELD_TransactionTypeInfo = "TransactionTypeInfo";
        public const string FIELD_ErrorMessage = "ErrorMessage";
        public const string FIELD_Icon = "Icon";
        public const string NA = "N/A";
        public const string FIELD_SageTaxCodeString = "SageTaxCodeString";
        #endregion
        #region Fields

        /// <summary>
        /// Set only by AssignParallelConnection. While null, lazy loads use the default collection
        /// constructors and Update works through DataServer.
        /// </summary>
        private OleDbServerConnection _connection = null;
        /// <summary>
        /// Text behind the error icon. Validate rebuilds it from scratch on every run, and a failed
        /// Update or ValidateAndUpdate stores the exception message here.
        /// </summary>
        private string _errorMessage = null;
        private RCTransactionType _transactionType = null;
        private RCTransactionTypeLinkShops _shopLinks = null;

        #endregion
        #region Properties
        /// <summary>
        /// Shows the stored code with a T prefix, so a stored 1 reads as T1 and an empty code stays
        /// empty. The setter strips every T, so T1 stores 1. A null value makes Replace throw, and
        /// the catch then clears the code.
        /// </summary>
        public string SageTaxCodeString
        {
            get
            {
                if (string.IsNullOrEmpty(SageTaxCode))
                {
                    return string.Empty;
                }
                else
                {
                    return string.Format("T{0}", SageTaxCode.ToString());
                }
            }
            set
            {
                try
                {
                    //remove T from SageTaxCodeString
                    SageTaxCode = value.Replace("T", "");
                }
                catch (Exception)
                {
                    SageTaxCode = string.Empty;
                }
            }
        }
        public string ErrorMessage
        {
            get { return _errorMessage; }
            set { _errorMessage = value; }
        }
        /// <summary>
        /// An error message wins over everything else. Without one, the splits icon marks a link
        /// that has shop-specific links, and reading ShopLinks here loads them from the database on
        /// first use.
        /// </summary>
        public Image Icon
        {
            get
            {
                if (string.IsNullOrEmpty(_errorMessage))
                {
                    if (ShopLinks.Count > 0)
                    {
                        return Icons.Splits.ToBitmap();
                    }
                    else
                    {
                        return Icons.BlankIcon.ToBitmap();
                    }
                }
                return Icons.Symbol_Error.ToBitmap();
            }
        }
        /// <summary>
        /// Loaded once by TransactionTypeID and cached. The setter stores both the ID and the
        /// object, so no query follows.
        /// </summary>
        public RCTransactionType TransactionTypeInfo
        {
            get
            {
                if(_transactionType==null)
                {
                    RCTransactionTypes transactionTypes=null;
                    if(_connection==null)
                    {
                        transactionTypes = new RCTransactionTypes();
                    }
                    else
                    {
                        transactionTypes = new RCTransactionTypes(_connection);
                    }
                    // When nothing loads, the cache stays null. The next access then queries
                    // again, and TransactionType reports None.
                    if(transactionTypes.Load(this.TransactionTypeID))
                    {
                        _transactionType = transactionTypes.First;
                    }
                }
                return _transactionType;
            }
            set
            {
                this.TransactionTypeID = value.TransactionTypeID;
                _transactionType = value; 
            }
        }

        /// <summary>
        /// Loaded once by TransactionTypeLinkID, then kept for the object's lifetime. Populate does
        /// not reset it.
        /// </summary>
        public RCTransactionTypeLinkShops ShopLinks
        {
            get
            {
                if(_shopLinks==null)
                {
                    if(_connection == null)
                    {
                        _shopLinks = new RCTransactionTypeLinkShops();
                    }
                    else
                    {
                        _shopLinks = new RCTransactionTypeLinkShops(_connection);
                    }
                    _shopLinks.LoadByTranLink(TransactionTypeLinkID);
                }
                return _shopLinks;
            }
        }

        /// <summary>
        /// Casts the loaded type's TransactionType number to the enum, or gives None when no type
        /// could be loaded.
        /// </summary>
        public TransactionTypeEnum TransactionType
        {
            get
            {
                if(TransactionTypeInfo==null)
                {
                    return TransactionTypeEnum.None;
                }
                return (TransactionTypeEnum)TransactionTypeInfo.TransactionType;
            }
        }
        /// <summary>
        /// Only sales links can be gross. For any other type the getter reports false whatever is
        /// stored, and the setter forces the stored flag to false.
        /// </summary>
        public new bool IsGrossValue
        {
            get
            {
                if(TransactionType!=TransactionTypeEnum.Sales)
                {
                    return false;
                }
                return base.IsGrossValue;
            }
            set
            {
                if(TransactionType!=TransactionTypeEnum.Sales)
                {
                    base.IsGrossValue=false;
                    return;
                }
                base.IsGrossValue = value;
            }
        }
        /// <summary>
        /// Hides the base flag so that unsaved shop-link changes also count. Checking it loads the
        /// shop links if they were not loaded yet.
        /// </summary>
        public new bool IsDirty
        {
            get
            {
                if (base.IsDirty)
                {
                    return true;
                }
                if (ShopLinks.IsDirty)
                {
                    return true;
                }
                return false;
            }

        }
        /// <summary>
        /// A sales link counts as product sales only when its code is one of the five listed. Any
        /// other type gives false.
        /// </summary>
        public bool IsProductSales
        {
            get
            {
                if(TransactionType!=TransactionTypeEnum.Sales)
                {
                    return false;
                }
                switch(IntegrationCode)
                {
                    case "ICAB01":
                    case "ICAB02":
                    case "ICAB03":
                    case "ICAB04":
                    case "ICAB05":
                        return true;
                    default:
                        return false;
                }
            }
        }
        public bool IsNonProductSales
        {
            get
            {
                if (TransactionType != TransactionTypeEnum.Sales)
                {
                    return false;
                }
                switch (IntegrationCode)
                {
                    case "ICAB16":
                    case "ICAB17":
                    case "ICAB18":
                    case "ICAB19":
                    case "ICAB20":
                        return true;
                    default:
                        return false;
                }
            }
        }
        /// <summary>
        /// True for a sales link whose code is in neither list above, such as ICAB10. False for
        /// every non-sales link.
        /// </summary>
        public bool IsOtherSale
        {
            get 
            {
                if (TransactionType != TransactionTypeEnum.Sales)
                {
                    return false;
                }
                if (IsProductSales || IsNonProductSales)
                {
                    return false;
                }
                return true;
            }
        }
        #endregion

        #region Methods
        /// <summary>
        /// Update runs only after Validate passes. An exception from Update is turned into
        /// ErrorMessage and a false result, so callers can carry on through a list.
        /// </summary>
        public bool ValidateAndUpdate()
        {
            if(!Validate())
            {
                return false;
            }
            try
            {
                Update();
                return true;
            }
            catch(Exception e)
            {
                ErrorMessage = e.Message;
                return false;
            }
        }
        public bool Validate()
        {
            return Validate(false);
        }
        /// <summary>
        /// Collects every problem as one line each rather than stopping at the first. The result is
        /// true only when no line was added.
        /// </summary>
        public bool Validate(bool throwException)
        {
            _errorMessage = string.Empty;
            StringBuilder sb = new StringBuilder();
            if(TransactionTypeID==0)
            {
                sb.AppendLine("Transaction Type Cannot be left empty!");
            }
            if(string.IsNullOrEmpty(Description))
            {
                sb.AppendLine("Description cannot be left empty!");
            }
            if(string.IsNullOrEmpty(IntegrationCode))
            {
                sb.AppendLine("Code cannot be left empty!");
            }
            // A code pair counts as a duplicate when another link in the ComponentManager list has
            // the same IntegrationCode and IntegrationCodeTax. The link's own entry is skipped by
            // comparing IDs.
            foreach (RCTransactionTypeLink link in ComponentManager.RCTransactionTypeLinks)
            {
                if(link.IntegrationCode==IntegrationCode && link.IntegrationCodeTax==IntegrationCodeTax && this.TransactionTypeLinkID!=link.TransactionTypeLinkID)
                {
                    sb.AppendLine(string.Format("An entry with the same codes [{0}, {1}] already exists!", IntegrationCode, IntegrationCodeTax));
                }
            }
            // The switch reads TransactionTypeID itself as the enum value, so ID 1 takes the sales
            // branch and ID 3 the receipt branch. Other IDs leave every field as it is.
            switch((TransactionTypeEnum)TransactionTypeID)
            {
                case TransactionTypeEnum.Sales:
                    try
                    {
                        // Sage lookup failures are added to the message list instead of being
                        // thrown, so one run reports them next to the field errors.
                        SageNominalDescr = SageService.GetNominalDescription(this.SageNominalCode);
                    }
                    catch(Exception e)
                    {
                        sb.AppendLine(e.Message);
                    }
                    try
                    {
                        SageTaxRate = Convert.ToDouble(MySage.GetTaxRate(SageTaxCode));
                    }
                    catch(Exception te)
                    {
                        sb.AppendLine(te.Message);
                    }
                    // A sales link keeps no bank account, so any value entered is dropped.
                    BankAccountNumber = string.Empty;
                    break;
                case TransactionTypeEnum.Receipt:
                    try
                    {
                        BankAccountName = SageService.GetBankName(this.BankAccountNumber);
                    }
                    catch (Exception de)
                    {
                        sb.AppendLine(de.Message);
                    }
                    // A receipt link posts to a bank, so all nominal and tax settings are cleared.
                    // IsGrossValue goes through the property setter, which stores false for this
                    // type.
                    SageNominalCode = string.Empty;
                    SageNominalDescr = string.Empty;
                    SageTaxCode = string.Empty;
                    SageTaxRate = 0.0;
                    IsGrossValue = false;
                    IntegrationCodeTax = string.Empty;
                    break;
            }
            _errorMessage = sb.ToString();

            // With throwException set, all collected messages are thrown together as one exception
            // instead of returning false.
            if (throwException)
            {
                if (string.IsNullOrEmpty(_errorMessage))
                {
                    return true;
                }
                throw new Exception(_errorMessage);
            }
            return string.IsNullOrEmpty(_errorMessage);
        }
        /// <summary>
        /// Saves the row and its shop links as one unit. On failure it stores the message, rolls
        /// back the transaction it began, and rethrows.
        /// </summary>
        public override void Update()
        {
            bool transactionOwner = false;
            try
            {
                // A parallel connection always gets its own transaction here. On DataServer a
                // transaction starts only when none is active, and only that starter commits or
                // rolls back, so an outer caller's transaction stays in the caller's hands.
                if (_connection != null)
                {
                    _connection.BeginTransaction();
                }
                else if (!DataServer.IsTransactionActive)
                {
                    DataServer.BeginTransaction();
                    transactionOwner = true;
                }
                // The current Sage user is stamped only when no login is recorded yet, so an
                // existing author is kept.
                if (string.IsNullOrEmpty(LoginName))
                {
                    LoginName = SageApplication.SageUserName;
                }
                base.Update();
                // Shop links are saved after the row and inside the same transaction. If any
                // fails, UpdateShopLinks throws, and control moves to the rollback below.
                UpdateShopLinks();
                if (_connection != null)
                {
                    _connection.Commit();
                }
                else
                {
                    if (transactionOwner)
                        DataServer.Commit();
                }
            }
            catch (Exception e)
            {
                ErrorMessage = e.Message;
                if (_connection != null)
                {
                    _connection.Rollback();
                }
                else
                {
                    if (transactionOwner)
                        DataServer.Rollback();
                }
                // Rethrown so that ValidateAndUpdate or other callers still see the failure after
                // the rollback.
                throw;
            }
        }
        /// <summary>
        /// Gives each shop link this row's ID before saving it, so links added to a new row pick up
        /// its ID. Every link is tried even after a failure, and each failing link keeps its own
        /// message. One exception at the end reports that at least one failed.
        /// </summary>
        public void UpdateShopLinks()
        {
            bool anyErrors = false;
            foreach (RCTransactionTypeLinkShop shopLink in ShopLinks)
            {
                try
                {
                    shopLink.TransactionTypeLinkID = TransactionTypeLinkID;
                    shopLink.Update();
                }
                catch(Exception e)
                {
                    shopLink.ErrorMessage = e.Message;
                    anyErrors = true;
                }
            }
            if(anyErrors)
            {
                throw new Exception("One or more alternative mapping failed to update!");
            }
        }

        /// <summary>
        /// Clears the cached transaction type so that a reloaded row reads its type again by the
        /// new TransactionTypeID.
        /// </summary>
        protected override void Populate(System.Data.OleDb.OleDbDataReader reader)
        {
            _transactionType = null;
            base.Populate(reader);
        }
        #endregion


        #region Internal Methods
        /// <summary>
        /// Makes the lazy loads and Update use the given connection. Update then begins and commits
        /// a transaction on it itself.
        /// </summary>
        internal void AssignParallelConnection(OleDbServerConnection connection)
        {
            _connection = connection;
        }
        #endregion

        /// <summary>
        /// Throws when deleting would orphan data and returns normally otherwise. The first check
        /// counts pending transactions that point at this link's ID.
        /// </summary>
        public void ValidateForDelete()
        {
            int count = Obtaza.PrideLia.ComponentManager.ExecuteScalarAsInt(Obtaza.PrideLia.ComponentManager.PrepareSPCommand(
                string.Format("select count (*) from {0} where {1}={2}",
                "[RCPendingTransaction]",FIELD_TRANSACTIONTYPELINKID,TransactionTypeLinkID.ToString())));
            if(count>0)
            {
                throw new Exception(string.Format("This entry cannot be deleted as it is in use on {0} pending transactions!", count.ToString()));
            }
            // The second check counts posted transactions with this integration code whose sales
            // net, sales tax and receipt values add up to something other than zero. Quotes in the
            // code are doubled to fit inside the SQL literal.
            count = Obtaza.PrideLia.ComponentManager.ExecuteScalarAsInt(Obtaza.PrideLia.ComponentManager.PrepareSPCommand(
                string.Format("select count (*) from {0} where {1}='{2}' and (SalesNetValue+SalesTaxValue+ReceiptValue)<>0",
                "[RCPostedTransaction]", FIELD_INTEGRATIONCODE, IntegrationCode == null ? null : IntegrationCode.Replace("'", "''"))));
            if (count > 0)
            {
                throw new Exception(string.Format("This entry cannot be deleted as it is in use on {0} posted transactions!", count.ToString()));
            }
        }
	}
}
