/*
 * Holds rows of the RCPostedTransaction table as a typed list over an OleDb connection, building
 * plain SQL text from _tableName and a key and passing it to the base class's PrepareTextCommand.
 * The no-key Load hands its reader straight to ProcessReader. The keyed Load goes through
 * ProcessDataReader, which turns a false result into an AvLoadFailedException when
 * _throwNoDataException is set.
 */
using System;
using System.Linq;
using Obtaza.Data.Core;
using System.Data.OleDb;

namespace Obtaza.PrideLia.Retail.PersistentObjects
{
	public class PersistentRCPostedTransactionCollection<T>: OleDbBaseDataObjectCollection<T>
	{
		public PersistentRCPostedTransactionCollection(OleDbServerConnection serverConnection):base(serverConnection)
		{
			_tableName = "RCPostedTransaction";
		}

		public T First
		{
			get
			{
				// An empty list gives default(T), which is null for reference types, instead of
				// throwing.
				if (this.Items.Count == 0)
				{
					return default(T);
				}

				return this.Items[0];
			}
		}

		public Boolean IsDirty
		{
			get
			{
				foreach (T aObj in this)
				{
					// Each item is cast to OleDbBaseDataObject, and one dirty item is enough to
					// report true; an empty collection reports false.
					if (((object)aObj as OleDbBaseDataObject).IsDirty)
					{
						return true;
					}
				}
				return false;

			}
		}

		public Boolean Load()
		{
			OleDbDataReader reader = null;
			string cmdText = "Select * From {0} {1}";
			// Whatever _defaultOrderBy holds is placed after the table name, so it decides the
			// order of the loaded rows.
			OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(string.Format(cmdText, _tableName, _defaultOrderBy));
			reader = (OleDbDataReader)cmd.ExecuteReader();
			return ProcessReader(reader);
		}

		public Boolean Load(int postedTransactionID)
		{
			String cmdText;
			cmdText = "Select * from {0} where {1}={2}";
			// For an ID of 42 this gives "Select * from RCPostedTransaction where
			// PostedTransactionID=42".
			cmdText = String.Format(cmdText,
						_tableName,
						"PostedTransactionID",
						postedTransactionID.ToString());
			OleDbCommand cmd = (OleDbCommand)this.PrepareTextCommand(cmdText);


			return ProcessDataReader(cmd.ExecuteReader());
		}

		public void Delete(int postedTransactionID)
		{
			String cmdText;
			cmdText = "Delete from {0} where {1}={2}";
			cmdText = String.Format(cmdText,
						_tableName,
						"PostedTransactionID",
						postedTransactionID.ToString());
			OleDbCommand cmd = (OleDbCommand)this.PrepareTextCommand(cmdText);
			cmd.ExecuteNonQuery();
		}

		private Boolean ProcessDataReader(OleDbDataReader reader)
		{
			if (ProcessReader(reader) == false)
			{
				if (this._throwNoDataException)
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

		protected override object AddNewCore()
		{
			// The new row gets the collection's _server and the Added state, so it is handled as a
			// row to insert rather than one read from the table.
			IOleDbPersistentObject newRow = (IOleDbPersistentObject)base.AddNewCore();
			newRow.DBServer = _server;

			newRow.RowState = System.Data.DataRowState.Added;

			return newRow;
		}

	}
}
