/*
 * Loads, lists and deletes rows of the RCParameter table as a typed collection on one OleDb server
 * connection. Reads go through the base class's PrepareTextCommand and ProcessReader. New items
 * from the base AddNewCore are given the server and marked Added, so a later save inserts them.
 */
using System.Linq;
using System.Data;
using System.Data.OleDb;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.Retail.PersistentObjects
{
    public class PersistentRCParameterCollection<T> : OleDbBaseDataObjectCollection<T>
    {
        public PersistentRCParameterCollection(OleDbServerConnection serverConnection)
            : base(serverConnection)
        {
            _tableName = "RCParameter";
        }
        /// <summary>
        /// Returns default(T), which is null for reference types, when the collection is empty.
        /// </summary>
        public T First
        {
            get
            {
                if (this.Items.Count == 0)
                    return default(T);
                else
                    return this.Items[0];
            }
        }
        public bool IsDirty
        {
            get
            {
                // Each item is cast with as to OleDbBaseDataObject, and the collection counts as
                // dirty as soon as one item is dirty.
                foreach (T item in this)
                {
                    if ((item as OleDbBaseDataObject).IsDirty)
                        return true;
                }
                return false;
            }
        }
        public bool Load()
        {
            OleDbDataReader reader = null;
            // _defaultOrderBy is appended after the table name. This overload does not go through
            // ProcessDataReader, so an empty read just returns the base result.
            reader = (OleDbDataReader)base.PrepareTextCommand("Select * From " + _tableName + " " + _defaultOrderBy).ExecuteReader();
            return base.ProcessReader(reader);
        }
        public bool Load(int parameterID)
        {
            string strSelect = "Select * from {0} where {1}={2}";
            strSelect = string.Format(strSelect, _tableName, "ParameterID", parameterID.ToString());

            OleDbCommand command = (OleDbCommand)base.PrepareTextCommand(strSelect);

            return ProcessDataReader(command.ExecuteReader());
        }       

        public void Delete(int parameterID)
        {
            string strDelete = "Delete from {0} where {1}={2}";
            strDelete = string.Format(strDelete,_tableName, "ParameterID", 
                parameterID.ToString());
            // Deletes only in the database; items already loaded into this collection stay in it.
            base.PrepareTextCommand(strDelete).ExecuteNonQuery();
        }

        private bool ProcessDataReader(OleDbDataReader reader)
        {
            if (!base.ProcessReader(reader))
            {
                // When _throwNoDataException is set, a false result from ProcessReader becomes
                // AvLoadFailedException naming the table; otherwise the caller gets false.
                if (_throwNoDataException)
                    throw new AvLoadFailedException(_tableName);
                else
                    return false;
            }
            return true;
        }

        protected override object AddNewCore()
        {
            IOleDbPersistentObject newItem = (IOleDbPersistentObject)base.AddNewCore();
            newItem.DBServer = _server;
            newItem.RowState = DataRowState.Added;
            return newItem;
        }

    }
}
