using System.Data;
using System.Data.OleDb;
using System.Data.SqlClient;
using Obtaza.Data.Core;
using Obtaza.CodeBase;
namespace Obtaza.PrideLia.Franchise.PersistentObjects
{
		#region PersistentFCQueryTransactionCollection<T>

		/// <summary>
		/// This is a collection of objects derived from <c>PersistentFCQueryTransaction</c>.
		/// </summary>
		public class PersistentFCQueryTransactionCollection<T> : OleDbBaseDataObjectCollection<T>
		{
			#region Constructors

			/// <summary>
			/// Initializes a new empty instance of the PersistentFCQueryTransactionCollection<T> class.
			/// </summary>
			public PersistentFCQueryTransactionCollection(OleDbServerConnection serverConnection)
				: base(serverConnection)
			{
				// The table name is kept without brackets and is placed directly into the SELECT
				// and DELETE text built below.
				_tableName = "FCQueryTransaction";
			}
			#endregion

			#region Implementation

            /// <summary>
            /// Returns the first item from the Collection
            /// </summary>
            public T First
            {
                get
                {
                    // An empty collection yields default(T), so callers get null for reference
                    // types rather than an exception.
                    if(this.Items.Count == 0)
                    {
                        return default(T);
                    }
                    else
                    {
                        return this.Items[0];
                    }
                }
            }

			/// <summary>
			/// Checks if any item has been modified
			/// </summary>
			public bool IsDirty
			{
				get
				{
					// This stops at the first dirty item. An empty collection reports false.
					foreach ( T item in this )
					{
						// Every item is assumed to derive from OleDbBaseDataObject. Any other item
						// makes the cast yield null, and reading IsDirty on it throws.
						if((item as OleDbBaseDataObject).IsDirty)
						{
							return true;
						}
                    }
					return false;
                }

            }

            		/// <summary>
		/// Load all FCQueryTransaction objects.
		/// </summary>
		public bool Load()
		{
			OleDbDataReader reader = null;
			// This returns the result of ProcessReader directly, so a table with no rows never
			// raises the no-data exception that Load(int) can raise.
			reader = (OleDbDataReader)((OleDbCommand) PrepareTextCommand(string.Format("Select * From {0} {1}", _tableName, _defaultOrderBy))).ExecuteReader();
			return ProcessReader(reader);
		}

		/// <summary>
		/// Load a <c>PersistentFCQueryTransaction</c> object using within a collection QueryTransactionID.
		/// </summary>
		public bool Load(int queryTransactionID)
		{
			string sql = "Select * from {0} where {1}={2}";
			// The id is an int, so only digits and a sign can enter the SQL text.
			sql = string.Format( sql,	_tableName, PersistentFCQueryTransaction.FIELD_QUERYTRANSACTIONID, queryTransactionID.ToString() );
			OleDbCommand cmd = (OleDbCommand) PrepareTextCommand(sql);
			return ProcessDataReader(cmd.ExecuteReader());
		}
			#endregion

		/// <summary>
		/// Delete a <c>PersistentFCQueryTransaction</c> object using within a collection QueryTransactionID.
        /// </summary>
		public void Delete(int queryTransactionID)
		{
            string sql = "Delete from {0} where {1}={2}";
            sql = string.Format( sql,	_tableName, PersistentFCQueryTransaction.FIELD_QUERYTRANSACTIONID, queryTransactionID.ToString() );
            ((OleDbCommand) PrepareTextCommand(sql)).ExecuteNonQuery();
        }
		/// <summary>
		/// Populate the Collection with the data from SQL.
		/// </summary>
		private bool ProcessDataReader(OleDbDataReader reader)
		{
			// When no row is read, the outcome depends on _throwNoDataException: either
			// AvLoadFailedException naming the table is thrown, or false is returned.
			if(!(ProcessReader(reader)))
			{
				if(_throwNoDataException)
				{
					throw new AvLoadFailedException(_tableName);
                }
				else
				{
					return false;
                }
            }
			return true;
		}

		#region Overriden Functions
		/// <summary>
		/// Define DBServer and RowState property after AddNew method execution.
		/// </summary>
		protected override object AddNewCore()
        {
			// Each new item must share the collection's server and start as Added, so that its
			// Update() performs an INSERT rather than an UPDATE.
			IOleDbPersistentObject retval = (IOleDbPersistentObject) base.AddNewCore();
			retval.DBServer = _server;
			retval.RowState = DataRowState.Added;
			return retval;
		}
		#endregion

		#endregion  // PersistentFCQueryTransactionCollection<T>
	}
}
