/*
 * Collection of transaction types that loads on DataServer or on a given connection, and marks new
 * items as Added.
 */
using Obtaza.PrideLia.Retail.PersistentObjects;
using static SageL50Shell.Core.Component;
using Obtaza.Data.Core;
using System.Data;

namespace Obtaza.PrideLia.Retail.BusinessObjects
{
	public class RCTransactionTypes: PersistentRCTransactionTypeCollection<RCTransactionType>
	{
        public RCTransactionTypes()
            : base(DataServer)
		{
        }
        public RCTransactionTypes(OleDbServerConnection connection)
            : base(connection)
        {
        }
        /// <summary>
        /// Items added through the binding list are flagged Added so that they save as new rows.
        /// </summary>
        protected override object AddNewCore()
        {
            RCTransactionType type = (RCTransactionType)base.AddNewCore();
            type.RowState = DataRowState.Added;
            return type;
        }
	}
}
