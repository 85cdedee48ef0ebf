using System;
using System.Collections.ObjectModel;

using System.Data;
using System.Data.OleDb;

using Obtaza.Data.Core;

namespace Obtaza.PrideLia.Retail.PersistentObjects
{
    #region History Collection

    ///<summary>
    /// History Collection Class for Persistent RCAutoImportLogShopDay
    /// This Collection contains all records tied to
    /// PersistentObject: PersistentRCAutoImportLogShopDay and Table: [RCAutoImportLogShopDay].  It defines the attributes, and methods to
    /// perform on the collection.
    ///
    /// Created On: 12/9/2013 10:23:28 AM
    ///
    /// </summary>
    public class PersistentRCAutoImportLogShopDayCollection<T> : OleDbBaseDataObjectCollection<T>
    {
        #region Constructors

        ///<summary>
        /// Constructor.
        /// </summary>
        ///
        /// <param name="serverConnection">The datasource upon which to operate on.</param>
        public PersistentRCAutoImportLogShopDayCollection(OleDbServerConnection serverConnection) :
            base(serverConnection)
        {
            // Unbracketed name, used by every query in this collection.
            _tableName = "RCAutoImportLogShopDay";
        }

        #endregion

        #region Accessors

        /// <summary>
        /// Returns the default value (null for reference types) instead of throwing when the
        /// collection is empty.
        /// </summary>
        public T First
        {
            get
            {
                if (Items.Count == 0)
                {
                    return default(T);
                }
                return Items[0];
            }
        }

        public bool IsDirty
        {
            get
            {
                foreach (T item in this)
                {
                    // An item that is not an OleDbBaseDataObject makes the cast yield null and
                    // throws here.
                    if (((item as OleDbBaseDataObject).IsDirty == true))
                        return true;
                }
                return false;
            }
        }

        #endregion

        #region Methods


        /// <summary>
        /// This method loads all records from
        /// the table [RCAutoImportLogShopDay].
        /// </summary>
        ///
        /// <returns>true if any records were loaded; the collection
        /// will be set to whatever is in the database.</returns>
        public bool Load()
        {
            OleDbDataReader reader = null;
            // _defaultOrderBy is appended as is, so an empty value leaves the rows unordered.
            String strCmd = String.Format("Select * From {0} {1}", _tableName, _defaultOrderBy);

            reader = (OleDbDataReader)((OleDbCommand)PrepareTextCommand(strCmd)).ExecuteReader();

            // Unlike the keyed Load, this never throws on an empty table; it just returns false.
            return base.ProcessReader(reader);
        }

        /// <summary>
        /// GetByRCAutoImportLogShopDayID
        /// This method loads data based the
        /// column(s) which make up the table's primary key.
        ///
        /// Created On: 12/9/2013 10:23:28 AM
        ///
        /// </summary>
        ///
        /// <param name="autoImportLogShopDayID">AutoImportLogShopDayID.</param>
        ///
        /// <returns>true if data was loaded; the collection
        /// will be set to the return set of the query.  If no data is returned
        /// and no-data exceptions are enabled, an exception will be thrown.</returns>
        public bool Load(Int32 autoImportLogShopDayID)
        {
            // The ID is an Int32, so string formatting cannot inject text into the query.
            string strCmd = "Select * from {0} where {1}={2}";
            strCmd = string.Format(strCmd
                , _tableName, "AutoImportLogShopDayID", autoImportLogShopDayID.ToString());

            OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(strCmd);
            return ProcessDataReader(cmd.ExecuteReader());
        }

        /// <summary>
        /// Delete
        /// This method deletes data based the
        /// column(s) which make up the table's primary key.
        ///
        /// Created On: 12/9/2013 10:23:28 AM
        ///
        /// </summary>
        ///
        /// <param name="autoImportLogShopDayID">AutoImportLogShopDayID.</param>
        ///
        /// <returns>nothing returned.</returns>
        public void Delete(Int32 autoImportLogShopDayID)
        {
            string strCmd = "Delete from {0} where {1}={2}";
            strCmd = string.Format(strCmd, _tableName, "AutoImportLogShopDayID", autoImportLogShopDayID.ToString());
            ((OleDbCommand)PrepareTextCommand(strCmd)).ExecuteNonQuery();
        }

        #endregion

        #region Private Methods

        private bool ProcessDataReader(OleDbDataReader reader)
        {
            bool returnValue = base.ProcessReader(reader);

            if (!returnValue)
            {
                // With the flag off, no rows is reported only by the false return.
                if (_throwNoDataException)
                {
                    throw new AvLoadFailedException(_tableName);
                }
                return false;
            }
            return true;
        }

        protected override object AddNewCore()
        {
            IOleDbPersistentObject newObject = (IOleDbPersistentObject)base.AddNewCore();
            // New items get the collection's server and Added state, so their first Update runs an
            // INSERT.
            newObject.DBServer = _server;
            newObject.RowState = DataRowState.Added;
            return newObject;
        }

        #endregion
    }

    #endregion
}
