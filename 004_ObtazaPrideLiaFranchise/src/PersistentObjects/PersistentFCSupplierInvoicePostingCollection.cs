/*
 * Typed collection over the FCSupplierInvoicePosting table, built on
 * OleDbBaseDataObjectCollection. Load fills it from the whole table or from one primary key, and
 * Delete removes a row by key straight in the database. Items created through AddNewCore share the
 * collection's server and start in the Added state. The table name set in the constructor feeds
 * every query.
 */
namespace Obtaza.PrideLia.Franchise.PersistentObjects
{
    using System;
    using System.Data;
    using System.Data.OleDb;
    using Obtaza.Data.Core;

    // Table: [FCSupplierInvoicePosting]
    public class PersistentFCSupplierInvoicePostingCollection<T> : OleDbBaseDataObjectCollection<T>
    {
        public T First
        {
            get
            {
                // Returns default(T), which is null for reference types, when the collection is
                // empty, rather than throwing.
                return (this.Items.Count > 0) ? this.Items[0] : default(T);
            }
        }
        
        public bool IsDirty
        {
            get 
            {
                // True as soon as any item reports IsDirty; an empty collection gives false.
                foreach (T item in this)
                {
                    OleDbBaseDataObject persistentFCSupplierInvoicePosting = item as OleDbBaseDataObject;
                    if (persistentFCSupplierInvoicePosting.IsDirty)
                    {
                        return true;
                    }
                }

                return false;
            }
        }

        public PersistentFCSupplierInvoicePostingCollection(OleDbServerConnection serverConnection) : base(serverConnection)
        {
        	_tableName = "FCSupplierInvoicePosting";
        }

        // Loads the whole [FCSupplierInvoicePosting] table
        public bool Load()
        {
            OleDbDataReader reader = null;
            // The rows come back in the order given by _defaultOrderBy. Unlike the keyed load,
            // this calls ProcessReader directly, so a failed load returns false and never throws
            // AvLoadFailedException.
            reader = (OleDbDataReader)((OleDbCommand)PrepareTextCommand(string.Format("Select * From {0} {1}", _tableName, _defaultOrderBy))).ExecuteReader();
            return ProcessReader(reader);
        }

        // Loads 1 row from the [FCSupplierInvoicePosting] table, based on the primary key value
        public bool Load(System.Int32 supplierInvoicePostingID)
        {
            string sqlAppend = "Select * from {0} where {1}={2}";
            // The key is written into the SQL text as a number, for example 42 gives "Select *
            // from FCSupplierInvoicePosting where SupplierInvoicePostingID=42".
            sqlAppend = string.Format(sqlAppend, _tableName, PersistentFCSupplierInvoicePosting.FIELD_SUPPLIERINVOICEPOSTINGID, supplierInvoicePostingID.ToString());
            OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(sqlAppend);
            return ProcessDataReader(cmd.ExecuteReader());
        }

        // Deletes 1 row from the [FCSupplierInvoicePosting] table, based on the primary key value
        public void Delete(System.Int32 supplierInvoicePostingID)
        {
            string sqlAppend = "Delete from {0} where {1}={2}";
            // The delete runs at once against the database, and this method does not remove any
            // item already loaded in the collection.
            sqlAppend = string.Format(sqlAppend, _tableName, PersistentFCSupplierInvoicePosting.FIELD_SUPPLIERINVOICEPOSTINGID, supplierInvoicePostingID.ToString());
            ((OleDbCommand)PrepareTextCommand(sqlAppend)).ExecuteNonQuery();
        }

        private bool ProcessDataReader(OleDbDataReader reader)
        {
            if (!ProcessReader(reader))
            {
                // When ProcessReader returns false, _throwNoDataException decides between throwing
                // AvLoadFailedException and returning false.
                if(_throwNoDataException)
                {
                    throw new AvLoadFailedException(_tableName);
                }
                return false;
            }
            return true;
        }

        protected override object AddNewCore()
        {
            IOleDbPersistentObject newSupplierInvoicePostingItem = (IOleDbPersistentObject)base.AddNewCore();
            // The new item takes the collection's server and the Added state, so its Update takes
            // the insert path.
            newSupplierInvoicePostingItem.DBServer = _server;
            newSupplierInvoicePostingItem.RowState = DataRowState.Added;
            return newSupplierInvoicePostingItem;
        }

    }
}
