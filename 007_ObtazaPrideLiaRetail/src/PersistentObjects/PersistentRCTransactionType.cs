/*
 * Maps one row of the RCTransactionType table to an integer key and a name, and writes changes
 * back through the shared connection. The constructor registers both DataField objects in _fields
 * and sets their defaults (0 and an empty name, both non-nullable). Populate copies reader values
 * into current and original values and marks the row Unchanged. The property setters mark a field
 * dirty and report Modified when the value differs. Update picks INSERT, UPDATE or DELETE text by
 * row state, validates before insert and update, and after an insert reads the new key back with
 * SELECT @@IDENTITY.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Data.SqlClient;
using System.Collections.Generic;

using Obtaza.CodeBase;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.Retail.PersistentObjects
{
	public class PersistentRCTransactionType : OleDbBaseDataObject
	{
		public const string TABLE_NAME = "[RCTransactionType]";

		public const string FIELD_TRANSACTIONTYPEID = "TransactionTypeID";
		public const string FIELD_TRANSACTIONNAME = "TransactionName";

		/// <summary>
		/// The key is what the UPDATE and DELETE texts select by; the INSERT text leaves it out, so
		/// the database assigns it.
		/// </summary>
		protected DataField _transactionTypeID = new DataField(FIELD_TRANSACTIONTYPEID, typeof(Int32), true);
		protected DataField _transactionName = new DataField(FIELD_TRANSACTIONNAME, typeof(String), false);

		public PersistentRCTransactionType()
		{
			InitializeDataFieldCollection();

			SetDefaults();
		}

		public Int32 TransactionTypeID
		{
			get { return Convert.ToInt32(_transactionTypeID.CurrentValue); }
			set
			{
				// DataStateChanged runs only on a real change, but IsDirty is set on every
				// assignment: setting 5 over 5 marks the field dirty without reporting Modified.
				if (Convert.ToInt32(_transactionTypeID.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_TRANSACTIONTYPEID);
				}
				_transactionTypeID.CurrentValue = Convert.ToInt32(value);
				_transactionTypeID.IsDirty = true;
			}
		}

		public String TransactionName
		{
			get { return Convert.ToString(_transactionName.CurrentValue); }
			set
			{
				if (Convert.ToString(_transactionName.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_TRANSACTIONNAME);
				}
				_transactionName.CurrentValue = Convert.ToString(value);
				_transactionName.IsDirty = true;
			}
		}

		protected override void Populate(OleDbDataReader reader)
		{

			// A DBNull column is skipped, so the field keeps its earlier value, which on a fresh
			// object is the SetDefaults value.
			if (reader[FIELD_TRANSACTIONTYPEID] != DBNull.Value)
			{
				_transactionTypeID.CurrentValue = reader[FIELD_TRANSACTIONTYPEID];
				_transactionTypeID.OriginalValue = reader[FIELD_TRANSACTIONTYPEID];
			}

			if (reader[FIELD_TRANSACTIONNAME] != DBNull.Value)
			{
				_transactionName.CurrentValue = reader[FIELD_TRANSACTIONNAME];
				_transactionName.OriginalValue = reader[FIELD_TRANSACTIONNAME];
			}

			// Resetting to Unchanged means Update does nothing until a setter changes the state.
			_dataRowState = System.Data.DataRowState.Unchanged;
		}

		public override void Update()
		{
			if (_dataRowState == System.Data.DataRowState.Unchanged)
				return;

			using (OleDbCommand cmd = new OleDbCommand())
			{
				// The command uses the connection's active connection and transaction, so the
				// write takes part in whatever transaction is open there.
				cmd.Connection = (OleDbConnection)_serverConnection.ActiveConnection;
				cmd.CommandType = System.Data.CommandType.Text;
				cmd.Transaction = (OleDbTransaction)_serverConnection.ActiveTransaction;

				if (_dataRowState == System.Data.DataRowState.Added)
				{
					// Only inserts and updates are validated; deletes skip ValidateField.
					ValidateField();
					InitInsertCommand(cmd);
				}
				else if (_dataRowState == System.Data.DataRowState.Modified)
				{
					ValidateField();
					InitUpdateCommand(cmd);
				}
				else if (_dataRowState == System.Data.DataRowState.Deleted)
				{
					InitDeleteCommand(cmd);
				}

				cmd.ExecuteNonQuery();

				// The same command is reused to read the key the database generated. The returned
				// text is stored as the current value, and the getter converts it back with
				// Convert.ToInt32.
				if (_dataRowState == System.Data.DataRowState.Added)
				{
					cmd.CommandText = "SELECT @@IDENTITY;";
					_transactionTypeID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);

				}
			}
			_dataRowState = DataRowState.Unchanged;
		}

		protected virtual void OnAddingDataFieldToCollection(DataField field)
		{
			_fields.Add(field);
		}

		protected void InitializeDataFieldCollection()
		{
			OnAddingDataFieldToCollection(_transactionTypeID);
			OnAddingDataFieldToCollection(_transactionName);
		}

		protected virtual void ValidateField()
		{
			bool Invalid = false;

			List<AvDataException> validationErrors = new List<AvDataException>();

			// Every field is checked before anything is thrown, so one AvValidationException lists
			// every failing field. A non-nullable string that trims to empty fails, as does a
			// non-nullable DateTime at its minimum value, and so does a string longer than a
			// MaxLength other than -1. For example, a TransactionName of "   " adds an
			// AvMissingDataException.
			foreach (DataField aDataField in this._fields)
			{
				if (!aDataField.Nullable)
				{
					if (aDataField.DataType == typeof(string))
					{
						if (aDataField.CurrentValue.ToString().Trim() == string.Empty)
						{
							Invalid = true;
							validationErrors.Add(new AvMissingDataException(aDataField));
						}
					}
					else if (aDataField.DataType == typeof(DateTime))
					{
						if (MyDateTime.IsMinValue((DateTime)aDataField.CurrentValue))
						{
							Invalid = true;
							validationErrors.Add(new AvInvalidDataException(aDataField));
						}
					}
				}

				if (aDataField.DataType == typeof(String))
				{
					if (aDataField.MaxLength != -1)
					{
						if (aDataField.CurrentValue.ToString().Length > aDataField.MaxLength)
						{
							Invalid = true;
							validationErrors.Add(new AvDataOverflowException(aDataField));
						}
					}
				}
			}

			if (Invalid)
			{
				throw new AvValidationException("Update", TABLE_NAME, validationErrors);
			}
		}

		private void SetDefaults()
		{

			_transactionTypeID.CurrentValue = Convert.ToInt32(0);
			_transactionTypeID.OriginalValue = _transactionTypeID.CurrentValue;
			// Non-nullable here only makes a difference to the name, because ValidateField checks
			// only string and DateTime fields.
			_transactionTypeID.Nullable = false;
			_transactionTypeID.IsIdentity = false;

			_transactionName.CurrentValue = Convert.ToString(string.Empty);
			_transactionName.OriginalValue = _transactionName.CurrentValue;
			_transactionName.Nullable = false;
			_transactionName.IsIdentity = false;

		}


		private void InitInsertCommand(OleDbCommand cmd)
		{
			string cmdText = "INSERT INTO RCTransactionType (TransactionName) Values (";
			// A name of Cash's gives "INSERT INTO RCTransactionType (TransactionName) Values
			// ('Cash''s')".
			cmdText = string.Format("{0}'{1}'", cmdText, FormatSQLString(_transactionName.CurrentValue));
			cmdText += ")";

			cmd.CommandText = cmdText;
		}

		private void InitUpdateCommand(OleDbCommand cmd)
		{
			string cmdText = "UPDATE RCTransactionType";
			cmdText = string.Format("{0} Set TransactionName='{1}'", cmdText, FormatSQLString(_transactionName.CurrentValue));
			// For a name of Refund and a key of 7 this gives "UPDATE RCTransactionType Set
			// TransactionName='Refund' where TransactionTypeID=7".
			cmdText = string.Format("{0} where TransactionTypeID={1}", cmdText, _transactionTypeID.CurrentValue.ToString());

			cmd.CommandText = cmdText;
		}

		private void InitDeleteCommand(OleDbCommand cmd)
		{
			string cmdText = "Delete from {0} where {1}='{2}'";
			// For a key of 7 this gives "Delete from [RCTransactionType] where
			// TransactionTypeID='7'".
			cmdText = string.Format(cmdText, TABLE_NAME,
						FIELD_TRANSACTIONTYPEID,
						_transactionTypeID.CurrentValue.ToString());

			cmd.CommandText = cmdText;
		}

		private string FormatSQLDate(object date)
		{
			return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
		}

		private string FormatSQLString(object value)
		{
			// A null value becomes an empty string. Otherwise each single quote is doubled so the
			// value can sit inside a quoted SQL literal.
			if (value == null) return String.Empty;
			return FormatSQLString(value.ToString());
		}

		private string FormatSQLString(String value)
		{
			value = value.Replace("'", "''");
			return value;
		}



	}


}
