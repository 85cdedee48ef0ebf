/*
 * Shows a transaction type by its name and exposes its ID as TransactionTypeEnum.
 */
namespace Obtaza.PrideLia.Retail.BusinessObjects
{
    public class RCTransactionType: PersistentObjects.PersistentRCTransactionType
    {
        public TransactionTypeEnum TransactionType
        {
            get { return (TransactionTypeEnum)TransactionTypeID; }
        }

        public override string ToString()
        {
            return TransactionName;
        }
    }
}
