/*
 * Holds rows of the FCPostInvoiceCredit table, whose row type is PersistentFCPostInvoiceCredit, as
 * a typed list on OleDbBaseDataObjectCollection. It loads all rows or one row by InvoiceCreditID
 * and deletes by that key. New items come from AddNewCore ready to be inserted by their own
 * Update.
 */
using System.Linq;
using System.Data;
using System.Data.OleDb;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.Franchise.PersistentObjects
{
    public class PersistentFCPostInvoiceCreditCollection<T> : OleDbBaseDataObjectCollection<T>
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
                // Returns true on the first dirty item, and an empty collection gives false.
                foreach (T item in this)
                    if ((item as OleDbBaseDataObject).IsDirty)
                        return true;
                return false;
            }
        }

        public PersistentFCPostInvoiceCreditCollection(OleDbServerConnection serverConnection)
            : base(serverConnection)
        {
            // The name is set without brackets, unlike PersistentFCPostInvoiceCredit.TABLE_NAME.
            base._tableName = "FCPostInvoiceCredit";
        }

        public bool Load()
        {
            OleDbDataReader reader = null;

            // The ProcessReader result is returned unchanged, so no AvLoadFailedException comes
            // from this overload.
            reader = (OleDbDataReader)PrepareTextCommand(string.Format("Select * From {0} {1}", _tableName, _defaultOrderBy)).ExecuteReader();
            return ProcessReader(reader);
        }

        public bool Load(int invoiceCreditID)
        {
            string SQLString = "Select * from {0} where {1}={2}";
            SQLString = string.Format(SQLString,
                _tableName, "InvoiceCreditID", invoiceCreditID.ToString());

            OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(SQLString);
            // ProcessDataReader raises AvLoadFailedException on a false result from ProcessReader
            // when _throwNoDataException is set, and otherwise returns false.
            return ProcessDataReader(cmd.ExecuteReader());
        }

        public void Delete(int invoiceCreditID)
        {
            string SQLString = "Delete from {0} where {1}={2}";
            SQLString = string.Format(SQLString,
                _tableName, "InvoiceCreditID", invoiceCreditID.ToString());

            OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(SQLString);
            // Deletes in the database only, so objects already in this collection stay in the
            // list.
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
            // In the Added state, PersistentFCPostInvoiceCredit.Update validates and inserts the
            // item, then reads its new InvoiceCreditID.
            t.RowState = DataRowState.Added;
            return t;
        }

    }
}
