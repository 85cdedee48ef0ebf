/*
 * Holds RCTransactionType rows as a typed list over an OleDb connection, with the same load,
 * delete and add-new flow as the posted-transaction collection. The key column comes from
 * PersistentRCTransactionType.FIELD_TRANSACTIONTYPEID.
 */
using System;
using System.Linq;
using Obtaza.Data.Core;
using System.Data.OleDb;

namespace Obtaza.PrideLia.Retail.PersistentObjects
{
	public class PersistentRCTransactionTypeCollection<T>: OleDbBaseDataObjectCollection<T>
	{
		public PersistentRCTransactionTypeCollection(OleDbServerConnection serverConnection):base(serverConnection)
		{
			_tableName = "RCTransactionType";
		}

		public T First
		{
			get
			{
				// An empty list gives default(T) instead of throwing.
				if (this.Items.Count == 0)
				{
					return default(T);
				}

				return this.Items[0];
			}
		}


		public Boolean Load()
		{
			OleDbDataReader reader = null;
			string cmdText = "Select * From {0} {1}";
			OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(string.Format(cmdText, _tableName, _defaultOrderBy));
			reader = (OleDbDataReader)cmd.ExecuteReader();
			return ProcessReader(reader);
		}

		public Boolean Load(int transactionTypeID)
		{
			String cmdText;
			cmdText = "Select * from {0} where {1}={2}";
			// For an ID of 3 this gives "Select * from RCTransactionType where
			// TransactionTypeID=3".
			cmdText = String.Format(cmdText,
						_tableName,
						PersistentRCTransactionType.FIELD_TRANSACTIONTYPEID,
						transactionTypeID.ToString());
			OleDbCommand cmd = (OleDbCommand)this.PrepareTextCommand(cmdText);


			return ProcessDataReader(cmd.ExecuteReader());
		}

		public void Delete(int transactionTypeID)
		{
			String cmdText;
			cmdText = "Delete from {0} where {1}={2}";
			cmdText = String.Format(cmdText,
						_tableName,
						PersistentRCTransactionType.FIELD_TRANSACTIONTYPEID,
						transactionTypeID.ToString());
			OleDbCommand cmd = (OleDbCommand)this.PrepareTextCommand(cmdText);
			cmd.ExecuteNonQuery();
		}

		private Boolean ProcessDataReader(OleDbDataReader reader)
		{
			// When ProcessReader reports false, _throwNoDataException decides between throwing
			// AvLoadFailedException and returning false.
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
			// row to insert.
			IOleDbPersistentObject newRow = (IOleDbPersistentObject)base.AddNewCore();
			newRow.DBServer = _server;

			newRow.RowState = System.Data.DataRowState.Added;

			return newRow;
		}


	}
}
