/*
 * Holds FCPendInvoiceCredit rows as items of type T over one OleDb server connection. Load fills
 * the list from the table, either whole or by key, and Delete removes a row in the database at
 * once. New items added through the list are marked Added and bound to the server, so their own
 * Update inserts them.
 */
using System;
using System.Data;
using Obtaza.Data.Core;
using System.Data.OleDb;

namespace Obtaza.PrideLia.Franchise.PersistentObjects
{
    public class PersistentFCPendInvoiceCreditCollection<T> : OleDbBaseDataObjectCollection<T>
    {
      	#region Constructors
        public PersistentFCPendInvoiceCreditCollection(OleDbServerConnection serverConnection): base(serverConnection)
        {
            _tableName = "FCPendInvoiceCredit";
        }
        #endregion

        #region Properties
        /// <summary>
        /// Returns default(T) for an empty list, for example null when T is a reference type.
        /// </summary>
        public T First
        {
            get
            {
                if (this.Items.Count == 0)
                    return default(T);

                return Items[0];
            }
        }
        #endregion

        #region Load Methods
        /// <summary>
        /// Reads every row in _defaultOrderBy order and returns ProcessReader's result directly, so
        /// an empty table gives false rather than an exception.
        /// </summary>
        public bool Load()
        {
          OleDbDataReader reader = null;
          string sql = String.Format("Select * From {0} {1}",_tableName, _defaultOrderBy);
          OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(sql);
          reader = cmd.ExecuteReader();
          return ProcessReader(reader);
        }

        /// <summary>
        /// Reads by key through ProcessDataReader, which can throw when no row matches.
        /// </summary>
        public bool Load(int invoiceCreditID)
        {
            String sql = "Select * from {0} where {1}={2}";
            sql = String.Format(sql, _tableName,"InvoiceCreditID",invoiceCreditID.ToString());
            OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(sql);
            return ProcessDataReader(cmd.ExecuteReader());
        }
        #endregion

        #region Delete Methods
        /// <summary>
        /// Runs immediately against the database and leaves any loaded item for that key in the
        /// list.
        /// </summary>
        public void Delete(int invoiceCreditID)
        {
            String sql = "Delete from {0} where {1}={2}";
            sql = String.Format(sql, _tableName,"InvoiceCreditID",invoiceCreditID.ToString());
            OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(sql);
            cmd.ExecuteNonQuery();
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Turns a failed read into AvLoadFailedException when _throwNoDataException is set, and
        /// otherwise into false.
        /// </summary>
        private bool ProcessDataReader(OleDbDataReader reader)
        {
            if (!ProcessReader(reader))
            {
                if (_throwNoDataException)
                    throw new AvLoadFailedException(_tableName);
                
                return false;
            }
            return true;
        }

        /// <summary>
        /// Setting the server and the Added state makes a new item's own Update run an insert.
        /// </summary>
        protected override object AddNewCore()
        {
            IOleDbPersistentObject obj = (IOleDbPersistentObject)base.AddNewCore();
            obj.DBServer = _server;
            
            obj.RowState = DataRowState.Added;
            return obj;
        }
        #endregion


    }
}
