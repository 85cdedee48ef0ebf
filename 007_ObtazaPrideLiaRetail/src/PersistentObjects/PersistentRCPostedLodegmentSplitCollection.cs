using Obtaza.Data.Core;
using Obtaza.PrideLia.Retail.PersistentObjects;
using System.Data.OleDb;
using System;

namespace Obtaza.PrideLia.Retail.PersistentObjects
{
    /// <summary>
    /// A class used to encapsulate a collection of PersistentRCPostedLodegmentSplit
    /// </summary>
    public class PersistentRCPostedLodegmentSplitCollection<T> : OleDbBaseDataObjectCollection<T>
    {

        /// <summary>
        /// Initializes a collection of PersistentRCPostedLodegmentSplit instances
        /// </summary>
        /// <param name="serverConnection">
        /// Type <see cref="Obtaza.Data.Core.OleDbServerConnection">OleDbServerConnection</see>
        /// </param>
        public PersistentRCPostedLodegmentSplitCollection(OleDbServerConnection serverConnection)
            : base(serverConnection)
        {
            // The plain table name is used in this collection's queries, while the row class
            // deletes through the bracketed name.
            _tableName = "RCPostedLodegmentSplit";
        }

        /// <summary>
        /// convenience method that returns the first row of data in the collection as a specified type.
        /// </summary>
        public T First
        {
            get
            {
                // An empty collection yields default(T), which is null for reference types, so
                // callers must check before use.
                if (Items.Count == 0) return default(T);
                else return Items[0];
            }
        }

        /// <summary>
        /// Returns <code>true</code> when any PersistentRCPostedLodegmentSplit
        /// in the collection is dirty.
        /// </summary>
        /// 
        public bool IsDirty
        {
            get
            {
                foreach (T item in this)
                {
                    // Each item is cast through object to OleDbBaseDataObject; a T that is not one
                    // gives null here and the IsDirty call throws.
                    if (((object)item as OleDbBaseDataObject).IsDirty)
                        return true;
                }
                // Only reached when no item is dirty, including when the collection is empty.
                return false;
            }
        }



        /// <summary>
        /// Loads all PersistentRCPostedLodegmentSplit rows - no filtering on load.
        /// </summary>
        public Boolean Load()
        {
            OleDbDataReader rdr = null;
            // _defaultOrderBy is appended after the table name as raw text, so it must be empty or
            // a complete ORDER BY clause.
            rdr = (OleDbDataReader)PrepareTextCommand(string.Format("Select * From {0} {1}", _tableName, _defaultOrderBy)).ExecuteReader();
            // This overload returns the reader result directly and never throws the no-data
            // exception, unlike the filtered Load.
            Boolean success = ProcessReader(rdr);
            return success;
        }

        /// <summary>
        /// Loads PostedLodegmentSplit for specified PostedLodgementSplitID.
        /// </summary>
        public Boolean Load(int postedLodgementSplitID)
        {
            // The id is an int, so formatting it into the text cannot break the statement.
            string sqlText = "Select * from {0} where {1}={2}";
            sqlText = string.Format(sqlText

                ,_tableName
                ,PersistentRCPostedLodegmentSplit.FIELD_POSTEDLODGEMENTSPLITID
                ,postedLodgementSplitID.ToString()
                );
            OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(sqlText);
            // With no matching row this either throws or returns false, depending on
            // _throwNoDataException.
            return ProcessDataReader(cmd.ExecuteReader());
        }

        /// <summary>
        /// Deletes PostedLodegmentSplit for specified PostedLodgementSplitID.
        /// </summary>
        public void Delete(int postedLodgementSplitID)
        {
            // Deleting an id that has no row runs without error; the affected row count is
            // discarded.
            string sqlText = "Delete from {0} where {1}={2}";
            sqlText = string.Format(sqlText
                , _tableName
                , PersistentRCPostedLodegmentSplit.FIELD_POSTEDLODGEMENTSPLITID
                , postedLodgementSplitID.ToString()
                );
            ((OleDbCommand)PrepareTextCommand(sqlText)).ExecuteNonQuery();;
        }

        private Boolean ProcessDataReader(OleDbDataReader reader)
        {
            // ProcessReader returning false is treated as "no data", which becomes an exception
            // only when the collection is set to throw.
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
            else { return true; }
        }

        #region AddNewCore Support

        /// <summary>
        /// This methods give the ability to plug in new object types when
        /// an object is being added to the collection.
        /// </summary>
        protected override object AddNewCore()
        {
            // Create and initialize a new business object by calling
            //a built in AddNewCore method.
            IOleDbPersistentObject newObj = (IOleDbPersistentObject)base.AddNewCore();
            // New items must carry the collection's server so their own Update can reach the
            // database.
            newObj.DBServer = _server;
            // Marking the item Added makes its Update issue an INSERT and then read back the new
            // id.
            newObj.RowState = System.Data.DataRowState.Added;
            return newObj;
        }

        #endregion
    }
}
