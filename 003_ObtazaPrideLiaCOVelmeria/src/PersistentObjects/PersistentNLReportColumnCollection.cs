/*
 * Loads, deletes and creates NLReportColumn rows through the OleDb base collection. The Load
 * methods build SELECT text, run it with the base PrepareTextCommand and pass the reader to the
 * base ProcessReader. The key-based load can throw AvLoadFailedException when
 * _throwNoDataException is set and no rows load. AddNewCore marks each new item Added and binds it
 * to the server, so its Update performs an insert.
 */
using System;
using System.Data.OleDb;
using Obtaza.Data.Core;
using Obtaza.CodeBase;
using System.Data;



namespace Obtaza.PrideLia.COVelmeria.PersistentObjects
{
    //Data Object Collection
    public class PersistentNLReportColumnCollection<T> : OleDbBaseDataObjectCollection<T>
    {
        public PersistentNLReportColumnCollection(OleDbServerConnection serverConnection) : base(serverConnection)
        {
            _tableName = "NLReportColumn";
        }

        public T First
        {
            get
            {
                // Returns default(T), which is null for reference types, when the collection is
                // empty.
                return this.Items.Count == 0 ? default(T) : this.Items[0];
            }
        }

        public bool IsDirty
        {
            get
            {
                foreach (T obj in this)
                {
                    // Stops at the first dirty item. Each item must be an OleDbBaseDataObject;
                    // otherwise the "as" cast yields null and this line throws.
                    if ((obj as OleDbBaseDataObject).IsDirty) return true;
                }
                return false;
            }
        }
        public bool Load()
        {
            OleDbDataReader reader = null;
            reader = (OleDbDataReader)((OleDbCommand)base.PrepareTextCommand(String.Format("Select * From {0} {1}", _tableName, _defaultOrderBy))).ExecuteReader();
            return ProcessReader(reader);
        }

        public bool Load(int reportColumnID)
        {
            // The key is formatted into the SQL text, so only the row with that exact
            // ReportColumnID is read.
            String sql = "Select * from {0} where {1}={2}";
            sql = String.Format(sql, _tableName, PersistentNLReportColumn.FIELD_REPORTCOLUMNID, reportColumnID.ToString());
            OleDbCommand cmd = (OleDbCommand)base.PrepareTextCommand(sql);
            return ProcessDataReader(cmd.ExecuteReader());
        }

        public void Delete(int reportColumnID)
        {
            // Runs immediately on the database and does not remove any item already loaded into
            // this collection.
            String sql = "Delete from {0} where {1}={2}";
            sql = String.Format(sql, _tableName, PersistentNLReportColumn.FIELD_REPORTCOLUMNID, reportColumnID.ToString());
            OleDbCommand cmd = (OleDbCommand)base.PrepareTextCommand(sql);
            cmd.ExecuteNonQuery();
        }

        private bool ProcessDataReader(OleDbDataReader reader)
        {
            if (!ProcessReader(reader))
            {
                if (_throwNoDataException) throw new AvLoadFailedException(_tableName);
                return false;
            }
            return true;
        }

        protected override object AddNewCore()
        {
            IOleDbPersistentObject item = (IOleDbPersistentObject)base.AddNewCore();
            item.DBServer = this._server;
            // Marking the item Added makes its Update validate the item and run the INSERT path.
            item.RowState = DataRowState.Added;
            return item;
        }
    }
}
