/*
 * Keeps the rows of table FCPostInvoiceCreditLine in a typed collection. It loads them with SQL
 * text that goes through the base class's PrepareTextCommand and ProcessReader, and it deletes
 * rows by InvoiceCreditLineID. Each item created through AddNewCore is given the collection's
 * server and marked as an Added row.
 */
using System.Data.OleDb;

using Obtaza.Data.Core;

namespace Obtaza.PrideLia.Franchise.PersistentObjects
{
	public class PersistentFCPostInvoiceCreditLineCollection<T> : OleDbBaseDataObjectCollection<T> {
		public PersistentFCPostInvoiceCreditLineCollection(OleDbServerConnection serverConnection) 
			: base(serverConnection) {
			_tableName = "FCPostInvoiceCreditLine";
		}

		#region Public Property

		public T First {
			get {
				// An empty collection returns default(T), which is null when T is a reference
				// type, rather than throwing.
				if (Items.Count == 0) {
					return default(T);
				}
				return Items[0];
			}
		}

		public bool IsDirty {
			get {
				// Returns true at the first item that reports IsDirty, so an empty collection is
				// never dirty.
				foreach (T t in this) {
					if ((t as OleDbBaseDataObject).IsDirty) {
						return true;
					}
				}
				return false;
			}
		}

		#endregion Public Property

		#region Public Methods

		public bool Load() {
			OleDbDataReader reader = null;
			// The rows come back in the order set by _defaultOrderBy, which is appended after the
			// table name.
			reader = ((OleDbCommand) PrepareTextCommand(string.Format("Select * From {0} {1}", _tableName, _defaultOrderBy))).ExecuteReader();
			return ProcessReader(reader);
		}

		public bool Load(int invoiceCreditLineID)
		{
			string sql = "Select * from {0} where {1}={2}";
			sql = string.Format(sql, _tableName, "InvoiceCreditLineID", invoiceCreditLineID.ToString());
			OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(sql);
			return ProcessDataReader(cmd.ExecuteReader());
		}

		public void Delete(int invoiceCreditLineID)
		{
			string sql = "Delete from {0} where {1}={2}";
			sql = string.Format(sql, _tableName, "InvoiceCreditLineID", invoiceCreditLineID.ToString());
			OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(sql);
			cmd.ExecuteNonQuery();
		}

		#endregion Public Methods

		#region Private Methods

		/// <summary>
		/// Passes on ProcessReader's result, except that a false result throws
		/// AvLoadFailedException, naming the table, when _throwNoDataException is set.
		/// </summary>
		private bool ProcessDataReader(OleDbDataReader reader)
		{
			if (!ProcessReader(reader)) {
				if (_throwNoDataException) {
					throw new AvLoadFailedException(_tableName);
				}
				return false;
			}
			return true;
		}

		protected override object AddNewCore() {
			IOleDbPersistentObject obj = (IOleDbPersistentObject) base.AddNewCore();
			obj.DBServer = _server;
			obj.RowState = System.Data.DataRowState.Added;
			return obj;
		}
		#endregion Private Methods
	}
}
