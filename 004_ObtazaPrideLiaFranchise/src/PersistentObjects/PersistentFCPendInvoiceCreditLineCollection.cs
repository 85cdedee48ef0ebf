/*
 * Holds rows of the FCPendInvoiceCreditLine table as a typed list built on
 * OleDbBaseDataObjectCollection. Reads go through the base class's PrepareTextCommand and
 * ProcessReader. Single rows are loaded or deleted by their InvoiceCreditLineID. Items created
 * through AddNewCore are tied to this collection's server and start in the Added row state.
 */
using System.Linq;
using System.Data;
using System.Data.OleDb;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.Franchise.PersistentObjects
{
    public class PersistentFCPendInvoiceCreditLineCollection<T> : OleDbBaseDataObjectCollection<T>
    {
        public T First
        {
            get
            {
                // An empty collection gives default(T), which is null when T is a reference type,
                // rather than throwing.
                if (this.Items.Count == 0)
                    return default(T);
                return this.Items[0];
            }
        }

        public bool IsDirty
        {
            get
            {
                // Stops at the first item that reports IsDirty, and an empty collection gives
                // false.
                foreach (T item in this)
                    if ((item as OleDbBaseDataObject).IsDirty)
                        return true;
                return false;
            }
        }

        public PersistentFCPendInvoiceCreditLineCollection(OleDbServerConnection serverConnection)
            : base(serverConnection)
        {
            base._tableName = "FCPendInvoiceCreditLine";
        }

        public bool Load()
        {
            OleDbDataReader reader = null;

            // _defaultOrderBy is appended as is after the table name. ProcessReader's result is
            // returned directly, so unlike Load(int) this path never raises AvLoadFailedException.
            reader = (OleDbDataReader)PrepareTextCommand(string.Format("Select * From {0} {1}", _tableName, _defaultOrderBy)).ExecuteReader();
            return ProcessReader(reader);
        }

        public bool Load(int invoiceCreditLineID)
        {
            string SQLString = "Select * from {0} where {1}={2}";
            SQLString = string.Format(SQLString,
                _tableName, "InvoiceCreditLineID", invoiceCreditLineID.ToString());

            OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(SQLString);
            // The result goes through ProcessDataReader, which turns a false result from
            // ProcessReader into AvLoadFailedException when _throwNoDataException is set.
            return ProcessDataReader(cmd.ExecuteReader());
        }

        public void Delete(int invoiceCreditLineID)
        {
            string SQLString = "Delete from {0} where {1}={2}";
            SQLString = string.Format(SQLString,
                _tableName, "InvoiceCreditLineID", invoiceCreditLineID.ToString());

            OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(SQLString);
            // Runs straight against the database, and items already loaded into this collection
            // stay in the list.
            cmd.ExecuteNonQuery();
        }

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

        protected override object AddNewCore()
        {
            IOleDbPersistentObject t = (IOleDbPersistentObject)base.AddNewCore();
            t.DBServer = this._server;
            // The new item gets this collection's _server and starts as Added, the state that
            // persistent objects such as PersistentFCPostInvoiceCredit treat in Update as a
            // pending insert.
            t.RowState = DataRowState.Added;
            return t;
        }

    }
}
