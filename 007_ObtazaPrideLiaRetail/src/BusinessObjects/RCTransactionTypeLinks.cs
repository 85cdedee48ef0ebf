/*
 * Holds transaction-type links, sorted by transaction type and then integration code, and saves or
 * checks them together. Each link is validated and saved on its own, so one failure does not stop
 * the rest. The collection can also be loaded by integration code or cleared from the table
 * completely.
 */
using System.Data;
using Obtaza.PrideLia.Retail.PersistentObjects;
using Obtaza.Data.Core;
using static SageL50Shell.Core.Component;

namespace Obtaza.PrideLia.Retail.BusinessObjects
{
	public class RCTransactionTypeLinks: PersistentRCTransactionTypeLinkCollection<RCTransactionTypeLink>
	{
        public RCTransactionTypeLinks()
            : base(DataServer)
		{
            // The same default sort is set in both constructors so that every load lists links
            // grouped by type, then by code.
            _defaultOrderBy = string.Format("order by {0},{1}", "TransactionTypeID", "IntegrationCode");
        }
        public RCTransactionTypeLinks(OleDbServerConnection connection)
            : base(connection)
        {
            _defaultOrderBy = string.Format("order by {0},{1}", "TransactionTypeID", "IntegrationCode");
        }
        protected override object AddNewCore()
        {
            RCTransactionTypeLink link = (RCTransactionTypeLink)base.AddNewCore();
            link.RowState = DataRowState.Added;
            return link;
        }
        
        /// <summary>
        /// True as soon as any link, or any of its shop links, has unsaved changes. The loop may
        /// therefore load shop links for links that have not loaded them yet.
        /// </summary>
        public new bool IsDirty
        {
            get
            {
                foreach (RCTransactionTypeLink item in this)
                {
                    if (item.IsDirty)
                    {
                        return true;
                    }
                }
                return false;
            }
        }

        /// <summary>
        /// Matches the code exactly after doubling quotes. A null code formats as an empty string,
        /// so it searches for an empty code.
        /// </summary>
        public bool Load(string integrationCode)
        {
            string sql = "select * from {0} where {1}='{2}'";
            sql = string.Format(sql, _tableName, "IntegrationCode", integrationCode == null ? null : integrationCode.Replace("'", "''"));
            return Load(PrepareTextCommand(sql));
        }

        /// <summary>
        /// Goes through every link even after a failure. Each failed link keeps its message in
        /// ErrorMessage, and the result is false if any link failed.
        /// </summary>
        public bool UpdateAll()
        {
            bool anyError = false;
            foreach(RCTransactionTypeLink link in this)
            {
                if(!link.ValidateAndUpdate())
                {
                    anyError = true;
                }
            }
            return !anyError;
        }

        /// <summary>
        /// Deletes all transaction-type link rows at once, without loading or validating them.
        /// </summary>
        public void TruncateTable()
        {
            string sql = string.Format("delete from {0}", "[RCTransactionTypeLink]");
            PrepareTextCommand(sql).ExecuteNonQuery();
        }
    }
}
