/*
 * Loads, deletes and creates FCTaxCode rows as a typed collection on top of
 * OleDbBaseDataObjectCollection, whose PrepareTextCommand and ProcessReader run the SQL and fill
 * the items. The Load overloads and Delete(int) build SQL text against _tableName. New items from
 * AddNewCore get the collection's server and the Added state, so their own Update inserts them.
 */
using System;
using System.Data.OleDb;
using Obtaza.Data.Core;
using System.Data;

namespace Obtaza.PrideLia.Franchise.PersistentObjects
{
    public class PersistentFCTaxCodeCollection<T> : OleDbBaseDataObjectCollection<T>
    {
        /// <summary>
        /// This is the bracketed table name, whereas the constructor sets _tableName without
        /// brackets.
        /// </summary>
        public const string TABLE_FCTaxCode = PersistentFCTaxCode.TABLE_NAME;

        public PersistentFCTaxCodeCollection(OleDbServerConnection serverConnection)
            : base(serverConnection)
        {
            _tableName = "FCTaxCode";
        }
        /// <summary>
        /// An empty collection returns default(T), which is null for reference types, instead of
        /// throwing.
        /// </summary>
        public T First
        {
            get
            {
                if (base.Items.Count == 0)
                {
                    return default(T);
                }
                else
                {
                    return (T)this[0];
                }
            }
        }
        /// <summary>
        /// Each item is cast with as, so every item has to be an OleDbBaseDataObject; the loop
        /// returns true at the first dirty item.
        /// </summary>
        public bool IsDirty
        {
            get
            {
                foreach (T item in this)
                {
                    if ((item as OleDbBaseDataObject).IsDirty)
                    {
                        return true;
                    }
                }
                return false;
            }
        }

        /// <summary>
        /// The whole table is read in _defaultOrderBy order and ProcessReader's result is returned
        /// directly, without the _throwNoDataException check that Load(int) applies.
        /// </summary>
        public bool Load()
        {
            OleDbDataReader dataReader = null;
            OleDbCommand command = (OleDbCommand)PrepareTextCommand(string.Format("Select * From {0} {1}", _tableName, _defaultOrderBy));
            dataReader = command.ExecuteReader();
            return ProcessReader(dataReader);
        }
        #region Load method
        /// <summary>
        /// Loads the row with that TaxCodeID. When ProcessReader returns false, this returns false,
        /// or throws AvLoadFailedException if _throwNoDataException is set.
        /// </summary>
        public bool Load(int taxCodeID)
        {
            String sqlStr = "Select * from {0} where {1}={2}";
            sqlStr = string.Format(sqlStr, _tableName, PersistentFCTaxCode.FIELD_TAXCODEID, taxCodeID.ToString());
            OleDbCommand command = (OleDbCommand)PrepareTextCommand(sqlStr);
            return ProcessDataReader(command.ExecuteReader());
        }
        #endregion
        /// <summary>
        /// The row is deleted in the database at once, independent of any item's row state; items
        /// already loaded in the collection are left as they are.
        /// </summary>
        public void Delete(int taxCodeID)
        {
            string sqlStr = "Delete from {0} where {1}={2}";
            sqlStr = string.Format(sqlStr, _tableName, PersistentFCTaxCode.FIELD_TAXCODEID, 
				taxCodeID.ToString());
            OleDbCommand command = (OleDbCommand)PrepareTextCommand(sqlStr);
            command.ExecuteNonQuery();
        }
        #region ProcessDataReader method
        private bool ProcessDataReader(OleDbDataReader reader)
        {
            if (!ProcessReader(reader))
            {
                if (_throwNoDataException)
                {
                    throw new AvLoadFailedException(_tableName);
                }
                return false;
            }
            return true;
        }
        #endregion
        /// <summary>
        /// Giving the new object the server and the Added state means its Update takes the
        /// validate-and-INSERT path.
        /// </summary>
        protected override object AddNewCore()
        {
            IOleDbPersistentObject newObj = (IOleDbPersistentObject)base.AddNewCore();
            newObj.DBServer = _server;
            newObj.RowState = DataRowState.Added;
            return newObj;
        }
    }
}
