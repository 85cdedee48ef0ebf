/*
 * Holds a list of FCSupplierInvoiceQuery objects of type T and loads or deletes rows through the
 * shared server connection, using the table name set in the constructor. Load fills the list from
 * a reader, and ProcessDataReader can turn an empty result into an exception. New items made
 * through AddNewCore come already bound to the server and marked Added, so their own Update
 * performs an insert.
 */
namespace Obtaza.PrideLia.Franchise.PersistentObjects
{
	using System.Data;
	using Obtaza.Data.Core;

	#region PersistentFCSupplierInvoiceQueryCollection
	/// <summary>
	/// Class PersistentFCSupplierInvoiceQueryCollection
	/// Collection of PersistentFCSupplierInvoiceQuery
	/// </summary>
	public class PersistentFCSupplierInvoiceQueryCollection<T> : OleDbBaseDataObjectCollection<T>
	{
		#region Constructors
		/// <summary>
		/// Constructor
		/// </summary>
		public PersistentFCSupplierInvoiceQueryCollection(OleDbServerConnection serverConnection):base(serverConnection)
		{
			// The base class uses this table name for the SELECT and DELETE text built below, and
			// it is also the name reported in AvLoadFailedException.
			_tableName = @"FCSupplierInvoiceQuery";
		}
		#endregion

		#region First
		public T First
		{
			get
			{
				// An empty list returns default(T) rather than throwing, which is null when T is a
				// reference type.
				if (this.Items.Count == 0)
					return default (T);
				else
					return this.Items[0];
			}
		}
		#endregion

		#region IsDirty
	    /// <summary>
	    /// Returns true when any object in the collection has unsaved changes.
	    /// </summary>
		public bool IsDirty
		{
			get
			{
				foreach(T obj in this)
				{
					// Each item is cast to OleDbBaseDataObject, and the loop stops at the first
					// dirty item it finds.
					if( (obj as OleDbBaseDataObject).IsDirty)
						return true;
				}
				return false;
			}
		}
		#endregion

		#region Loading methods
		public bool Load()
		{
			System.Data.OleDb.OleDbDataReader reader = null;
			// The rows are ordered by _defaultOrderBy. Unlike the keyed Load below, an empty
			// result only returns the ProcessReader result and never throws.
			reader = ((System.Data.OleDb.OleDbCommand)PrepareTextCommand(string.Format(@"Select * From {0} {1}", _tableName, _defaultOrderBy))).ExecuteReader();
			
			return ProcessReader(reader);
		}

		public bool Load(int supplierInvoiceQuerytID)
		{
			string sql = @"Select * from {0} where {1}={2}";
			sql = string.Format(sql, _tableName, PersistentFCSupplierInvoiceQuery.FIELD_SUPPLIERINVOICEQUERYTID, supplierInvoiceQuerytID.ToString());
			System.Data.OleDb.OleDbCommand cmd =  (System.Data.OleDb.OleDbCommand)PrepareTextCommand(sql);
			// The reader passes through ProcessDataReader, so a missing key can raise
			// AvLoadFailedException.
			return ProcessDataReader(cmd.ExecuteReader());
		 }
		public void Delete(int supplierInvoiceQuerytID)
		{
			string sql = @"Delete from {0} where {1}={2}";
			// This deletes the row directly by key without loading it, so any matching object
			// already in this list is left as it is.
			sql = string.Format(sql, _tableName, PersistentFCSupplierInvoiceQuery.FIELD_SUPPLIERINVOICEQUERYTID, supplierInvoiceQuerytID.ToString());
			((System.Data.OleDb.OleDbCommand)PrepareTextCommand(sql)).ExecuteNonQuery();
		}

		private bool ProcessDataReader(System.Data.OleDb.OleDbDataReader reader)
		{
			if(!ProcessReader(reader))
			{
				// With _throwNoDataException set, an empty result raises an exception; otherwise
				// the method just returns false.
				if(this._throwNoDataException)
				{
					throw (new AvLoadFailedException(_tableName));
				}
				return false;
			}
			else
			{
				return true;
			}
		}
		#endregion

		#region AddNew
		protected override object AddNewCore()
		{
			IOleDbPersistentObject obj = (IOleDbPersistentObject)base.AddNewCore ();
			obj.DBServer = _server;
			// The Added state makes the object's Update run ValidateField and then an INSERT.
			obj.RowState = DataRowState.Added;
			return obj;			
		}
		#endregion

	}
	#endregion
}
