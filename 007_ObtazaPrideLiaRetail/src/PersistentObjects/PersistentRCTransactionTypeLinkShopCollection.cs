/*
 * Generic collection for RCTransactionTypeLinkShop rows. It loads all rows or one row by key,
 * deletes by key and reports whether any item has unsaved changes. Items created through
 * AddNewCore are bound to the collection's server and marked Added, so their Update inserts them.
 */
using System.Data;
using System.Data.OleDb;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.Retail.PersistentObjects
{
    public class PersistentRCTransactionTypeLinkShopCollection<T>  : OleDbBaseDataObjectCollection<T>
    {

        public PersistentRCTransactionTypeLinkShopCollection(OleDbServerConnection serverConnection) : base(serverConnection) 
        {
            // Every statement in this collection uses this unbracketed name.
            _tableName = "RCTransactionTypeLinkShop";
        }

        /// <summary>
        /// Returns default(T), which is null for reference types, when the collection is empty.
        /// </summary>
        public T First
        {
            get
            {
                if (Items.Count>0)
                {
                    return Items[0];
                }
                return default(T);
            }
        }

	    /// <summary>
	    /// True as soon as one item is dirty, and false for an empty collection. Every item must
	    /// derive from OleDbBaseDataObject for the cast to yield an object.
	    /// </summary>
	    public bool IsDirty
	    {
		    get
		    {
                foreach(T item in this)
                {
                    if( (item as OleDbBaseDataObject).IsDirty)
                    {
                        return true;
                    }
                }
                return false;
		    }
	    }
        
        /// <summary>
        /// Returns ProcessReader's result directly, without the _throwNoDataException check that
        /// Load(int) applies.
        /// </summary>
        public bool Load()
        {
            OleDbDataReader reader = null;
            reader = (OleDbDataReader)PrepareTextCommand($"Select * From {_tableName} {_defaultOrderBy}").ExecuteReader();
            return ProcessReader(reader);
        }

        public bool Load(int transactionTypeLinkShopID)
        {
            string sql = "Select * from {0} where {1}={2}";
            sql = string.Format(sql, _tableName, PersistentRCTransactionTypeLinkShop.FIELD_TRANSACTIONTYPELINKSHOPID, transactionTypeLinkShopID.ToString());
            OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(sql);
            return ProcessDataReader(cmd.ExecuteReader());
        }  

        /// <summary>
        /// Runs the DELETE straight against the table; items already in the collection are left as
        /// they are.
        /// </summary>
        public void Delete(int transactionTypeLinkShopID)
        {
            string sql="Delete from {0} where {1}={2}";
			sql=string.Format(sql,_tableName,PersistentRCTransactionTypeLinkShop.FIELD_TRANSACTIONTYPELINKSHOPID,transactionTypeLinkShopID.ToString());
            OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(sql);
			cmd.ExecuteNonQuery();
        }  	

        /// <summary>
        /// When ProcessReader reports false and _throwNoDataException is set, AvLoadFailedException
        /// is raised instead of returning false.
        /// </summary>
        private bool ProcessDataReader(OleDbDataReader reader)
        {
            if (!ProcessReader(reader))
            {
                if (_throwNoDataException)
                {
                    throw new AvLoadFailedException(_tableName);
                }
                else
                {
                    return false;
                }
            }
            return true;
        }
        
        protected override object AddNewCore()
        {
            IOleDbPersistentObject item = (IOleDbPersistentObject)(base.AddNewCore());
            item.DBServer = _server;
            // Marking the item Added sends its first Update down the insert path.
            item.RowState = DataRowState.Added;
            return item;
        }      
    }
}
