using System;
using System.Data;
using System.Data.OleDb;
using System.Windows.Forms;

using Obtaza.Data.Core;
using Obtaza.CodeBase;
using Obtaza.Windows.Forms;

namespace Obtaza.PrideLia.PersistentObjects
{
	///<summary>
	/// This is a generic collection class for PersistentSysUILabel items
	///</summary>
	public class PersistentSysUILabelCollection<T> : OleDbBaseDataObjectCollection<T>
	{
		/// <summary>
		/// This constructor defines the OLEDB dataserver to use
		/// as well as the default sort 
		/// </summary>
		public PersistentSysUILabelCollection(OleDbServerConnection serverConnection) : base (serverConnection)
		{
            // This is the bare table name, without the brackets used in
            // PersistentSysUILabel.TABLE_NAME.
            _tableName = "SysUILabel";
		}// PersistentSysUILabelCollectionConstructor
		

		/// <summary>
		/// Returns default(T), which is null for reference types, when nothing was loaded, so
		/// callers must check for null.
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
				// Please note that this only loops through items currently in the 
				// Items(Collection<T>) subset or the collection based on the current query 
				// from the database i.e. these are the items that will get saved.  Do not loop
				// through every item in the database!  
				foreach (T item in this)
				{
					// Each item is cast to OleDbBaseDataObject; an item of any other type would
					// make this line throw.
					if ((item as OleDbBaseDataObject).IsDirty)
					{
						return true;
					}
				}
				return false;
			}
		}

		/// <summary>
		/// This method is used when you want to load and scroll through the entire
		/// collection of items.  It doesn't support a where clause in the statement
		/// It is usually better to build your own statement using familiar SQL sytanx
		/// since using the LINQ of the base class only gets you so far.
		/// </summary>
		public bool Load()
		{
			// OleDb syntax does not support the top N feature from SQL server
			// you must consider the Dataview which is SQL only
			OleDbDataReader reader = null;
			
			// to add a where clause consider overloading this in a derived class and
			// the default sort order can be changed by changing _defaultOrderBy in the constructor
			reader = (OleDbDataReader)PrepareTextCommand(string.Format("Select * From {0} {1}", _tableName, _defaultOrderBy)).ExecuteReader();

			// Returns false when nothing is read, without checking _throwNoDataException, unlike
			// the keyed Load.
			return ProcessReader(reader);

		}// Load()

		/// <summary>
		/// This method can be used to load an item by key.
		/// The _throwNoDataException property determines behavior
		/// when the item is not found.
		/// </summary>
		public bool Load(Int32 uILabelID)
		{
			// this overloading method doesn't support a default order by clause or the TOP option in SQL
			// because it's intended to load one item from the table.

			string sql = "Select * from {0} where {1}={2}";
			// The key is an integer, so putting it straight into the SQL text cannot break the
			// statement.
			sql = string.Format(sql, _tableName, PersistentSysUILabel.FIELD_UILABELID, uILabelID.ToString());

			OleDbCommand cx = (OleDbCommand)PrepareTextCommand(sql);
			 
 			return ProcessDataReader(cx.ExecuteReader());
		}// Load()

        /// <summary>
        /// Deletes straight from the database; items already loaded in this collection are not
        /// removed.
        /// </summary>
        public void Delete(Int32 uILabelID)
        {
            string sql = "Delete from {0} where {1}={2}";
            sql = string.Format(sql, _tableName, PersistentSysUILabel.FIELD_UILABELID, uILabelID.ToString());

            OleDbCommand cx = (OleDbCommand)PrepareTextCommand(sql);
            cx.ExecuteNonQuery();
        }
		private bool ProcessDataReader(OleDbDataReader reader)
		{
			// An empty result either throws or returns false, depending on _throwNoDataException.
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

		/// <summary>
		/// Creates an empty business adapter with its values set to default 
		/// </summary>
		protected override object AddNewCore()
		{
			// The new item gets the shared server connection and is marked Added, so its first
			// Update runs an INSERT.
			IOleDbPersistentObject itm = (IOleDbPersistentObject)base.AddNewCore();
			itm.DBServer = _server;
			itm.RowState = DataRowState.Added;
			return itm;
		}// AddNewCore

	}// PersistentSysUILabelCollection
}
