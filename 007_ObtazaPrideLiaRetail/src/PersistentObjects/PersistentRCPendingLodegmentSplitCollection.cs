/*
 * Loads, lists and deletes RCPendingLodegmentSplit rows as a typed collection on one OleDb server
 * connection, taking the key column name from PersistentRCPendingLodegmentSplit. Items created
 * through the base AddNewCore get the server and an Added state, so the entity's Update inserts
 * them.
 */
using System.Data;
using System.Data.OleDb;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.Retail.PersistentObjects
{
    public class PersistentRCPendingLodegmentSplitCollection<T> : OleDbBaseDataObjectCollection<T>
    {
        public PersistentRCPendingLodegmentSplitCollection(OleDbServerConnection serverConnection)
            : base(serverConnection)
        {
            _tableName = "RCPendingLodegmentSplit";
        }
        public T First 
        {
            get
            {
                // An empty collection yields default(T), which is null for reference types.
                if(this.Items.Count == 0)
                    return default(T);
                else
                    return this.Items[0];
            }
        }
		public bool IsDirty
		{
			get 
			{
				foreach(T item in this)
				{
					// Items are cast with as to OleDbBaseDataObject, and one dirty item makes the
					// whole collection dirty.
					if((item as OleDbBaseDataObject).IsDirty)
						return true;
				}	
				return false;
			}
		}
		public bool Load()
		{
			OleDbDataReader reader = null;
            reader = (OleDbDataReader)base.PrepareTextCommand("Select * From " + _tableName + " " + _defaultOrderBy).ExecuteReader();
			return base.ProcessReader(reader); 
		}
		/// <summary>
		/// Unlike Load(), this goes through ProcessDataReader, so a false result from ProcessReader
		/// raises AvLoadFailedException when _throwNoDataException is set.
		/// </summary>
		public bool Load(int pendingLodgementSplitID)
		{
            string strSelect = "Select * from {0} where {1}={2}";
            strSelect = string.Format(strSelect, _tableName, PersistentRCPendingLodegmentSplit.FIELD_PENDINGLODGEMENTSPLITID, pendingLodgementSplitID.ToString());

            OleDbCommand command = (OleDbCommand)base.PrepareTextCommand(strSelect);

            return ProcessDataReader(command.ExecuteReader());      
		}		
	
		public void Delete(int pendingLodgementSplitID)
		{
			string strDelete = "Delete from {0} where {1}={2}";
		    strDelete = string.Format(strDelete,_tableName, PersistentRCPendingLodegmentSplit.FIELD_PENDINGLODGEMENTSPLITID, 
			    pendingLodgementSplitID.ToString());
		    // Removes the row only in the database; items already loaded stay in the collection.
		    base.PrepareTextCommand(strDelete).ExecuteNonQuery();
		}

        private bool ProcessDataReader(OleDbDataReader reader)
        {
            if (!base.ProcessReader(reader))
            {
                if (_throwNoDataException)
                    throw new AvLoadFailedException(_tableName);
                else
                    return false;
            }
            return true;
        }
		
        protected override object AddNewCore()
        {
            IOleDbPersistentObject newItem = (IOleDbPersistentObject) base.AddNewCore() ;
            newItem.DBServer = _server;
            // Setting RowState to Added is what makes the entity's Update take the INSERT branch.
            newItem.RowState = DataRowState.Added;
            return newItem;
        }

    }
}
