/*
 * Holds a list of RCAutoImportLogShop row objects of type T and loads, deletes and creates them
 * through the OLE DB server connection given to the constructor. Load runs a select and hands the
 * reader to the base class, which fills the list. AddNewCore gives each new item the same server
 * and marks it Added, so that the item's own Update inserts it.
 */
using System.Linq;
using Obtaza.Data.Core;
using System.Data;
using System.Data.OleDb;

namespace Obtaza.PrideLia.Retail.PersistentObjects
{
    /// <summary>
    /// PersistentRCAutoImportLogShop
    /// </summary>
    public class PersistentRCAutoImportLogShopCollection<T> : OleDbBaseDataObjectCollection<T>
    {
        #region Constructor

        /// <summary>
        /// Creates an instance of a PersistentRCAutoImportLogShopCollection wrapper class.
        /// </summary>
        /// <param name="serverConnection">The server connection to use.</param>
        public PersistentRCAutoImportLogShopCollection(OleDbServerConnection serverConnection)
            : base(serverConnection)
        {
            // Unbracketed table name used in every statement this class builds.
            _tableName = "RCAutoImportLogShop";
        }
        #endregion

        #region Public Properties

        /// <summary>
        /// First PersistentRCAutoImportLogShop loaded.
        /// </summary>
        public T First
        {
            get
            {
                // Returns the default of T (null for a class type) instead of throwing when
                // nothing has been loaded.
                if (Count == 0)
                    return default(T);
                return this[0];
            }
        }

        /// <summary>
        /// Is this collection dirty (i.e. is any BO in the collection IsDirty)
        /// </summary>
        public bool IsDirty
        {
            get
            {
                foreach (T item in this)
                {
                    // Each item is cast with as to OleDbBaseDataObject, so T must derive from it;
                    // the loop stops at the first dirty item.
                    if (((item as OleDbBaseDataObject)).IsDirty)
                        return true;
                }
                return false;
            }
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// Loads every row in _defaultOrderBy order and returns the base reader result, without the
        /// no-data exception that the keyed Load can raise.
        /// </summary>
        public bool Load()
        {
            OleDbDataReader reader = null;
            string cmdText = string.Format("Select * From {0} {1}", _tableName, _defaultOrderBy);
            OleDbCommand cmd = PrepareTextCommand(cmdText);
            reader = cmd.ExecuteReader();
            return base.ProcessReader(reader);
        }

        /// <summary>
        /// Load the defined PersistentRCAutoImportLogShop.
        /// </summary>
        public bool Load(int autoImportLogShopID)
        {
            string cmdText = "Select * from {0} where {1}={2}";
            // The key is an int, so it is written unquoted into the where clause.
            cmdText = string.Format(cmdText, _tableName, PersistentRCAutoImportLogShop.FIELD_AUTOIMPORTLOGSHOPID, autoImportLogShopID.ToString());
            OleDbCommand sqlCmd = PrepareTextCommand(cmdText);
            return ProcessDataReader(sqlCmd.ExecuteReader());
        }

        /// <summary>
        /// Deletes in the database directly; items already in this collection are left as they are.
        /// </summary>
        public void Delete(int autoImportLogShopID)
        {
            string cmdText = "Delete from {0} where {1}={2}";
            cmdText = string.Format(cmdText, _tableName, PersistentRCAutoImportLogShop.FIELD_AUTOIMPORTLOGSHOPID, autoImportLogShopID.ToString());
            OleDbCommand sqlCmd = PrepareTextCommand(cmdText);
            sqlCmd.ExecuteNonQuery();
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// Turns an empty result into AvLoadFailedException when _throwNoDataException is set, and
        /// into false otherwise.
        /// </summary>
        private bool ProcessDataReader(OleDbDataReader reader)
        {
            if (base.ProcessReader(reader) == false)
            {
                if (_throwNoDataException)
                    throw new AvLoadFailedException(_tableName);
                return false;
            }
            return true;
        }
        #endregion

        #region New method
        protected override object AddNewCore()
        {
            // The server lets the new item's Update find the active connection, and the Added
            // state makes that Update issue an INSERT.
            IOleDbPersistentObject item = (IOleDbPersistentObject)base.AddNewCore();
            item.DBServer = _server;
            item.RowState = DataRowState.Added;
            return item;
        } // AddNewCore
        #endregion

    } // Class: PersistentRCAutoImportLogShopCollection
} // End of namespace
