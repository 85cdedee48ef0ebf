/*
 * Maps one row of the RCTransactionTypeLink table onto an object whose columns live in DataField
 * slots, and provides a generic collection that loads, deletes and creates such rows. A new object
 * gets starting values and validation rules from SetDefaults; Populate copies a reader row into
 * the slots and marks the row Unchanged, while property setters report a Modified change through
 * DataStateChanged. Update picks an INSERT, UPDATE or DELETE text command from the row state,
 * validates first for inserts and updates, runs it on the shared connection and transaction, and
 * resets the state to Unchanged. The collection's AddNewCore gives each new item the server and
 * the Added state, so a later Update on that item inserts it.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Collections.Generic;
using System.ComponentModel;

using Obtaza.CodeBase;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.Retail.PersistentObjects
{
	/// <summary>
	/// PersistentRCTransactionTypeLink persistence manager.
	/// </summary>
	public class PersistentRCTransactionTypeLink : OleDbBaseDataObject
	{
		#region Table and Field Constants

		/// <summary>
		/// The bracketed name is used in validation errors and in the item's DELETE; the INSERT and
		/// UPDATE text spell the table name without brackets, and the collection keeps its own
		/// unbracketed copy in _tableName.
		/// </summary>
		public const string TABLE_NAME = "[RCTransactionTypeLink]";
		public const string FIELD_TRANSACTIONTYPELINKID = "TransactionTypeLinkID";
		public const string FIELD_TRANSACTIONTYPEID = "TransactionTypeID";
		public const string FIELD_INTEGRATIONCODE = "IntegrationCode";
		public const string FIELD_INTEGRATIONCODETAX = "IntegrationCodeTax";
		public const string FIELD_DESCRIPTION = "Description";
		public const string FIELD_BANKACCOUNTNUMBER = "BankAccountNumber";
		public const string FIELD_BANKACCOUNTNAME = "BankAccountName";
		public const string FIELD_SAGENOMINALCODE = "SageNominalCode";
		public const string FIELD_SAGENOMINALDESCR = "SageNominalDescr";
		public const string FIELD_SAGETAXCODE = "SageTaxCode";
		public const string FIELD_SAGETAXRATE = "SageTaxRate";
		public const string FIELD_ALLOWEDIT = "AllowEdit";
		public const string FIELD_LOGINNAME = "LoginName";
		public const string FIELD_RECORDTIMESTAMP = "RecordTimeStamp";
		public const string FIELD_ISGROSSVALUE = "IsGrossValue";
		#endregion

		#region Table Properties
		/// <summary>
		/// These declarations fix only the column name and CLR type; Nullable, IsIdentity and
		/// MaxLength for every slot are assigned later in SetDefaults, and ValidateField reads
		/// DataType to decide which checks apply.
		/// </summary>
		protected DataField _transactionTypeLinkID = new DataField(FIELD_TRANSACTIONTYPELINKID, typeof(int), true);  // Primary key
		protected DataField _transactionTypeID = new DataField(FIELD_TRANSACTIONTYPEID, typeof(int), false);
		protected DataField _integrationCode = new DataField(FIELD_INTEGRATIONCODE, typeof(string), false);
		protected DataField _integrationCodeTax = new DataField(FIELD_INTEGRATIONCODETAX, typeof(string), false);  // Nullable field
		protected DataField _description = new DataField(FIELD_DESCRIPTION, typeof(string), false);
		protected DataField _bankAccountNumber = new DataField(FIELD_BANKACCOUNTNUMBER, typeof(string), false);  // Nullable field
		protected DataField _bankAccountName = new DataField(FIELD_BANKACCOUNTNAME, typeof(string), false);  // Nullable field
		protected DataField _sageNominalCode = new DataField(FIELD_SAGENOMINALCODE, typeof(string), false);  // Nullable field
		protected DataField _sageNominalDescr = new DataField(FIELD_SAGENOMINALDESCR, typeof(string), false);  // Nullable field
		protected DataField _sageTaxCode = new DataField(FIELD_SAGETAXCODE, typeof(string), false);  // Nullable field
		protected DataField _sageTaxRate = new DataField(FIELD_SAGETAXRATE, typeof(double), false);  // Nullable field
		protected DataField _allowEdit = new DataField(FIELD_ALLOWEDIT, typeof(bool), false);
		protected DataField _loginName = new DataField(FIELD_LOGINNAME, typeof(string), false);
		protected DataField _recordTimeStamp = new DataField(FIELD_RECORDTIMESTAMP, typeof(DateTime), false);
		protected DataField _isGrossValue = new DataField(FIELD_ISGROSSVALUE, typeof(bool), false);
		#endregion

		#region Constructor
		/// <summary>
		/// PersistentRCTransactionTypeLink constructor
		/// </summary>
		public PersistentRCTransactionTypeLink()
		{
			// Slots are registered in _fields first, and SetDefaults then gives them starting
			// values plus the Nullable and MaxLength rules; both must have run before Populate or
			// Update use the slots.
			InitializeDataFieldCollection();
			SetDefaults();
		}
		#endregion

		#region Table Property Accessors
		public int TransactionTypeLinkID
		{
			// After an insert, Update stores the identity as a string from ExecuteScalarAsString,
			// so this conversion also parses text, e.g. "42" becomes 42.
			get { return Convert.ToInt32(_transactionTypeLinkID.CurrentValue); }
			set 
			{
				// DataStateChanged is raised only when the value really differs, but IsDirty is
				// set on every assignment; assigning 0 to a fresh object leaves the row state
				// alone yet still marks the slot dirty.
				if (Convert.ToInt32(_transactionTypeLinkID.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_TRANSACTIONTYPELINKID);
				}
				_transactionTypeLinkID.CurrentValue = Convert.ToInt32(value);
				_transactionTypeLinkID.IsDirty = true;
			}
		}
		public int TransactionTypeID
		{
			get { return Convert.ToInt32(_transactionTypeID.CurrentValue); }
			set 
			{
				// Same pattern as the key: compare the converted current value, report a change
				// only on difference, then store and flag the slot dirty.
				if (Convert.ToInt32(_transactionTypeID.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_TRANSACTIONTYPEID);
				}
				_transactionTypeID.CurrentValue = Convert.ToInt32(value);
				_transactionTypeID.IsDirty = true;
			}
		}
		public string IntegrationCode
		{
			get { return Convert.ToString(_integrationCode.CurrentValue); }
			set 
			{
				// Assigning null stores null, because Convert.ToString(string) returns its
				// argument unchanged, while the getter returns an empty string because
				// Convert.ToString(object) maps null to empty. The comparison therefore sees "" !=
				// null and raises a change; ValidateField then treats the null like an empty
				// string, and the SQL builders write it as ''.
				if (Convert.ToString(_integrationCode.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_INTEGRATIONCODE);
				}
				_integrationCode.CurrentValue = Convert.ToString(value);
				_integrationCode.IsDirty = true;
			}
		}
		public string IntegrationCodeTax
		{
			get { return Convert.ToString(_integrationCodeTax.CurrentValue); }
			set 
			{
				// This column is marked Nullable in SetDefaults, so an empty value passes
				// validation, although its 10-character limit is still checked.
				if (Convert.ToString(_integrationCodeTax.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_INTEGRATIONCODETAX);
				}
				_integrationCodeTax.CurrentValue = Convert.ToString(value);
				_integrationCodeTax.IsDirty = true;
			}
		}
		public string Description
		{
			get { return Convert.ToString(_description.CurrentValue); }
			set 
			{
				if (Convert.ToString(_description.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_DESCRIPTION);
				}
				_description.CurrentValue = Convert.ToString(value);
				_description.IsDirty = true;
			}
		}
		public string BankAccountNumber
		{
			get { return Convert.ToString(_bankAccountNumber.CurrentValue); }
			set 
			{
				// Marked Nullable in SetDefaults; only the 8-character limit applies here.
				if (Convert.ToString(_bankAccountNumber.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_BANKACCOUNTNUMBER);
				}
				_bankAccountNumber.CurrentValue = Convert.ToString(value);
				_bankAccountNumber.IsDirty = true;
			}
		}
		public string BankAccountName
		{
			get { return Convert.ToString(_bankAccountName.CurrentValue); }
			set 
			{
				if (Convert.ToString(_bankAccountName.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_BANKACCOUNTNAME);
				}
				_bankAccountName.CurrentValue = Convert.ToString(value);
				_bankAccountName.IsDirty = true;
			}
		}
		public string SageNominalCode
		{
			get { return Convert.ToString(_sageNominalCode.CurrentValue); }
			set 
			{
				// Marked Nullable in SetDefaults with an 8-character limit.
				if (Convert.ToString(_sageNominalCode.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_SAGENOMINALCODE);
				}
				_sageNominalCode.CurrentValue = Convert.ToString(value);
				_sageNominalCode.IsDirty = true;
			}
		}
		public string SageNominalDescr
		{
			get { return Convert.ToString(_sageNominalDescr.CurrentValue); }
			set 
			{
				if (Convert.ToString(_sageNominalDescr.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_SAGENOMINALDESCR);
				}
				_sageNominalDescr.CurrentValue = Convert.ToString(value);
				_sageNominalDescr.IsDirty = true;
			}
		}
		public string SageTaxCode
		{
			get { return Convert.ToString(_sageTaxCode.CurrentValue); }
			set 
			{
				// Marked Nullable in SetDefaults; its 3-character limit is the tightest of all the
				// string columns.
				if (Convert.ToString(_sageTaxCode.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_SAGETAXCODE);
				}
				_sageTaxCode.CurrentValue = Convert.ToString(value);
				_sageTaxCode.IsDirty = true;
			}
		}
		public double SageTaxRate
		{
			get { return Convert.ToDouble(_sageTaxRate.CurrentValue); }
			set 
			{
				// Doubles are compared exactly, so two rates that differ only in their last bits
				// still count as a change.
				if (Convert.ToDouble(_sageTaxRate.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_SAGETAXRATE);
				}
				_sageTaxRate.CurrentValue = Convert.ToDouble(value);
				_sageTaxRate.IsDirty = true;
			}
		}
		public bool AllowEdit
		{
			get { return Convert.ToBoolean(_allowEdit.CurrentValue); }
			set 
			{
				// Booleans are never checked by ValidateField, so both values always pass
				// regardless of the Nullable flag.
				if (Convert.ToBoolean(_allowEdit.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_ALLOWEDIT);
				}
				_allowEdit.CurrentValue = Convert.ToBoolean(value);
				_allowEdit.IsDirty = true;
			}
		}
		public string LoginName
		{
			get { return Convert.ToString(_loginName.CurrentValue); }
			set 
			{
				// Non-nullable with a 30-character limit, so an empty or whitespace-only login
				// name makes Update throw.
				if (Convert.ToString(_loginName.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_LOGINNAME);
				}
				_loginName.CurrentValue = Convert.ToString(value);
				_loginName.IsDirty = true;
			}
		}
		public DateTime RecordTimeStamp
		{
			get { return Convert.ToDateTime(_recordTimeStamp.CurrentValue); }
			set 
			{
				// ValidateField rejects this column when MyDateTime.IsMinValue reports true for
				// its value, so assigning DateTime.MinValue makes the next insert or update fail.
				if (Convert.ToDateTime(_recordTimeStamp.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_RECORDTIMESTAMP);
				}
				_recordTimeStamp.CurrentValue = Convert.ToDateTime(value);
				_recordTimeStamp.IsDirty = true;
			}
		}
		public bool IsGrossValue
		{
			get { return Convert.ToBoolean(_isGrossValue.CurrentValue); }
			set 
			{
				// Like AllowEdit, this flag is written to SQL as a bare True or False rather than
				// as a quoted string.
				if (Convert.ToBoolean(_isGrossValue.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_ISGROSSVALUE);
				}
				_isGrossValue.CurrentValue = Convert.ToBoolean(value);
				_isGrossValue.IsDirty = true;
			}
		}
		#endregion

		#region Protected Methods
		/// <summary>
		/// Populates this persistent business object from supplied database reader.
		/// </summary>
		/// <param name="reader">A valid reader containing table data</param>
		protected override void Populate(OleDbDataReader reader)
		{
			// Columns that hold DBNull are skipped, so their slots keep whatever they held before,
			// which on a fresh object is the SetDefaults value. Current and original values are
			// set together so the slot starts out matching the database, and the raw provider
			// value is stored as-is, leaving conversion to the property getters.
			if (reader[PersistentRCTransactionTypeLink.FIELD_TRANSACTIONTYPELINKID] != DBNull.Value)
			{
				_transactionTypeLinkID.CurrentValue = reader[PersistentRCTransactionTypeLink.FIELD_TRANSACTIONTYPELINKID]; 
				_transactionTypeLinkID.OriginalValue = reader[PersistentRCTransactionTypeLink.FIELD_TRANSACTIONTYPELINKID]; 
			}
			if (reader[PersistentRCTransactionTypeLink.FIELD_TRANSACTIONTYPEID] != DBNull.Value)
			{
				_transactionTypeID.CurrentValue = reader[PersistentRCTransactionTypeLink.FIELD_TRANSACTIONTYPEID]; 
				_transactionTypeID.OriginalValue = reader[PersistentRCTransactionTypeLink.FIELD_TRANSACTIONTYPEID]; 
			}
			if (reader[PersistentRCTransactionTypeLink.FIELD_INTEGRATIONCODE] != DBNull.Value)
			{
				_integrationCode.CurrentValue = reader[PersistentRCTransactionTypeLink.FIELD_INTEGRATIONCODE]; 
				_integrationCode.OriginalValue = reader[PersistentRCTransactionTypeLink.FIELD_INTEGRATIONCODE]; 
			}
			if (reader[PersistentRCTransactionTypeLink.FIELD_INTEGRATIONCODETAX] != DBNull.Value)
			{
				_integrationCodeTax.CurrentValue = reader[PersistentRCTransactionTypeLink.FIELD_INTEGRATIONCODETAX]; 
				_integrationCodeTax.OriginalValue = reader[PersistentRCTransactionTypeLink.FIELD_INTEGRATIONCODETAX]; 
			}
			if (reader[PersistentRCTransactionTypeLink.FIELD_DESCRIPTION] != DBNull.Value)
			{
				_description.CurrentValue = reader[PersistentRCTransactionTypeLink.FIELD_DESCRIPTION]; 
				_description.OriginalValue = reader[PersistentRCTransactionTypeLink.FIELD_DESCRIPTION]; 
			}
			if (reader[PersistentRCTransactionTypeLink.FIELD_BANKACCOUNTNUMBER] != DBNull.Value)
			{
				_bankAccountNumber.CurrentValue = reader[PersistentRCTransactionTypeLink.FIELD_BANKACCOUNTNUMBER]; 
				_bankAccountNumber.OriginalValue = reader[PersistentRCTransactionTypeLink.FIELD_BANKACCOUNTNUMBER]; 
			}
			if (reader[PersistentRCTransactionTypeLink.FIELD_BANKACCOUNTNAME] != DBNull.Value)
			{
				_bankAccountName.CurrentValue = reader[PersistentRCTransactionTypeLink.FIELD_BANKACCOUNTNAME]; 
				_bankAccountName.OriginalValue = reader[PersistentRCTransactionTypeLink.FIELD_BANKACCOUNTNAME]; 
			}
			if (reader[PersistentRCTransactionTypeLink.FIELD_SAGENOMINALCODE] != DBNull.Value)
			{
				_sageNominalCode.CurrentValue = reader[PersistentRCTransactionTypeLink.FIELD_SAGENOMINALCODE]; 
				_sageNominalCode.OriginalValue = reader[PersistentRCTransactionTypeLink.FIELD_SAGENOMINALCODE]; 
			}
			if (reader[PersistentRCTransactionTypeLink.FIELD_SAGENOMINALDESCR] != DBNull.Value)
			{
				_sageNominalDescr.CurrentValue = reader[PersistentRCTransactionTypeLink.FIELD_SAGENOMINALDESCR]; 
				_sageNominalDescr.OriginalValue = reader[PersistentRCTransactionTypeLink.FIELD_SAGENOMINALDESCR]; 
			}
			if (reader[PersistentRCTransactionTypeLink.FIELD_SAGETAXCODE] != DBNull.Value)
			{
				_sageTaxCode.CurrentValue = reader[PersistentRCTransactionTypeLink.FIELD_SAGETAXCODE]; 
				_sageTaxCode.OriginalValue = reader[PersistentRCTransactionTypeLink.FIELD_SAGETAXCODE]; 
			}
			if (reader[PersistentRCTransactionTypeLink.FIELD_SAGETAXRATE] != DBNull.Value)
			{
				_sageTaxRate.CurrentValue = reader[PersistentRCTransactionTypeLink.FIELD_SAGETAXRATE]; 
				_sageTaxRate.OriginalValue = reader[PersistentRCTransactionTypeLink.FIELD_SAGETAXRATE]; 
			}
			if (reader[PersistentRCTransactionTypeLink.FIELD_ALLOWEDIT] != DBNull.Value)
			{
				_allowEdit.CurrentValue = reader[PersistentRCTransactionTypeLink.FIELD_ALLOWEDIT]; 
				_allowEdit.OriginalValue = reader[PersistentRCTransactionTypeLink.FIELD_ALLOWEDIT]; 
			}
			if (reader[PersistentRCTransactionTypeLink.FIELD_LOGINNAME] != DBNull.Value)
			{
				_loginName.CurrentValue = reader[PersistentRCTransactionTypeLink.FIELD_LOGINNAME]; 
				_loginName.OriginalValue = reader[PersistentRCTransactionTypeLink.FIELD_LOGINNAME]; 
			}
			if (reader[PersistentRCTransactionTypeLink.FIELD_RECORDTIMESTAMP] != DBNull.Value)
			{
				_recordTimeStamp.CurrentValue = reader[PersistentRCTransactionTypeLink.FIELD_RECORDTIMESTAMP]; 
				_recordTimeStamp.OriginalValue = reader[PersistentRCTransactionTypeLink.FIELD_RECORDTIMESTAMP]; 
			}
			if (reader[PersistentRCTransactionTypeLink.FIELD_ISGROSSVALUE] != DBNull.Value)
			{
				_isGrossValue.CurrentValue = reader[PersistentRCTransactionTypeLink.FIELD_ISGROSSVALUE]; 
				_isGrossValue.OriginalValue = reader[PersistentRCTransactionTypeLink.FIELD_ISGROSSVALUE]; 
			}

			// Marking the row Unchanged means an Update right after loading, with no property
			// changes, returns without touching the database.
			this._dataRowState = DataRowState.Unchanged;
		}

		/// <summary>
		/// Saves current PersistentRCTransactionTypeLink data to the database back-end
		/// </summary>
		public override void Update()
		{
			// Nothing has changed since the last load or save, so no command is built or run.
			if (this._dataRowState == DataRowState.Unchanged) return;

			// The command joins the connection's active transaction, so the write commits or rolls
			// back together with any other work done on that connection.
			using (OleDbCommand cmd = new OleDbCommand())
			{
				cmd.Connection = this._serverConnection.ActiveConnection;
				cmd.CommandType = CommandType.Text;
				cmd.Transaction = this._serverConnection.ActiveTransaction;

				// Inserts and updates are validated before any SQL is built, so an
				// AvValidationException leaves the database untouched and the row state unchanged;
				// deletes skip validation entirely.
				if(this._dataRowState == DataRowState.Added)
				{
					ValidateField();

					InitInsertCommand(cmd);

				}
				else if(this._dataRowState == DataRowState.Modified)
				{
					ValidateField();
		
					InitUpdateCommand(cmd);
				}
				else if(this._dataRowState == DataRowState.Deleted)
				{
					InitDeleteCommand(cmd);
				}

				// After this call the row has been written; if the identity lookup below throws,
				// the row state is still Added, and a repeated Update would insert the row again.
				cmd.ExecuteNonQuery();

				if(this._dataRowState == DataRowState.Added)
				{
					// The same command object is reused so the identity lookup runs on the same
					// connection and transaction as the INSERT, which @@IDENTITY needs in order to
					// return the key generated by that insert.
					cmd.CommandText = "SELECT @@IDENTITY;";
					_transactionTypeLinkID.CurrentValue = this._serverConnection.ExecuteScalarAsString(cmd);
				}
			}

			// The state is reset after every branch, including Deleted, so a second Update call on
			// the same object does nothing.
			this._dataRowState = DataRowState.Unchanged;
		}
		/// <summary>
		/// Callback before data field is added to the collection.
		/// </summary>
		/// <param name="field">Data field 	 object</param>
		protected virtual void OnAddingDataFieldToCollection(DataField field)
		{
			// This is the only place fields join _fields; an override that does not call the base
			// leaves the field out of ValidateField's checks.
			_fields.Add(field);
		}
		/// <summary>
		/// Place data fields here.
		/// </summary>
		protected void InitializeDataFieldCollection()
		{
			// Registration order here sets the order in which ValidateField visits the fields and
			// so the order of exceptions in its report.
			OnAddingDataFieldToCollection(_transactionTypeLinkID);
			OnAddingDataFieldToCollection(_transactionTypeID);
			OnAddingDataFieldToCollection(_integrationCode);
			OnAddingDataFieldToCollection(_integrationCodeTax);
			OnAddingDataFieldToCollection(_description);
			OnAddingDataFieldToCollection(_bankAccountNumber);
			OnAddingDataFieldToCollection(_bankAccountName);
			OnAddingDataFieldToCollection(_sageNominalCode);
			OnAddingDataFieldToCollection(_sageNominalDescr);
			OnAddingDataFieldToCollection(_sageTaxCode);
			OnAddingDataFieldToCollection(_sageTaxRate);
			OnAddingDataFieldToCollection(_allowEdit);
			OnAddingDataFieldToCollection(_loginName);
			OnAddingDataFieldToCollection(_recordTimeStamp);
			OnAddingDataFieldToCollection(_isGrossValue);
		}

		protected virtual void ValidateField()
		{
			// Every failing field is collected before anything is thrown, so one
			// AvValidationException reports all of the problems together.
			bool blnThrowException = false;
			List<AvDataException> exceptions = new List<AvDataException>();
			// Find all required field
			foreach (DataField field in _fields)
			{
				// Only strings and DateTimes get a required-value check; non-nullable int, double
				// and bool fields always pass, so a TransactionTypeID of 0 is accepted.
				if (field.Nullable == false)
				{
					if (field.DataType == typeof(string))
					{
						// Whitespace counts as missing: a Description of three spaces trims to an
						// empty string and adds an AvMissingDataException.
						if (Convert.ToString(field.CurrentValue).Trim() == string.Empty)
						{
							blnThrowException = true;
							exceptions.Add(new AvMissingDataException(field));
						}
					}
					// Date
					else if (field.DataType == typeof(DateTime))
					{
						// The cast assumes the slot holds a boxed DateTime, which SetDefaults, the
						// RecordTimeStamp setter and a typical date column from the reader all
						// supply.
						if (MyDateTime.IsMinValue((DateTime)field.CurrentValue))
						{
							blnThrowException = true;
							exceptions.Add(new AvInvalidDataException(field));
						}
					}
				}
				// Max length
				if (field.DataType == typeof(string) && field.MaxLength != -1)
				{
					if (Convert.ToString(field.CurrentValue).Length > field.MaxLength)
					{
						blnThrowException = true;
						exceptions.Add(new AvDataOverflowException(field));
					}
				}			
			}
			if (blnThrowException)
			{
				// The exception carries the operation name and the bracketed table name along with
				// the collected per-field exceptions.
				throw new AvValidationException("Update", TABLE_NAME, exceptions);
			}
		}

		#endregion

		#region Private Methods
		/// <summary>
		/// Initialize default values.
		/// </summary>
		private void SetDefaults()
		{
			// PK
			_transactionTypeLinkID.CurrentValue = Convert.ToInt32(0);
			// Setting the original value equal to the default lets a new object start with no
			// difference between its current and original values.
			_transactionTypeLinkID.OriginalValue = _transactionTypeLinkID.CurrentValue;
			_transactionTypeLinkID.Nullable = false;
			// The key is not flagged as identity, but the INSERT leaves this column out and reads
			// the generated value back through @@IDENTITY regardless.
			_transactionTypeLinkID.IsIdentity = false;
			_transactionTypeID.CurrentValue = Convert.ToInt32(0);
			_transactionTypeID.OriginalValue = _transactionTypeID.CurrentValue;
			_transactionTypeID.Nullable = false;
			_transactionTypeID.IsIdentity = false;
			_integrationCode.CurrentValue = Convert.ToString(string.Empty);
			_integrationCode.OriginalValue = _integrationCode.CurrentValue;
			_integrationCode.Nullable = false;
			_integrationCode.IsIdentity = false;
			// These MaxLength values are the limits ValidateField enforces; string slots that
			// never get one, if any, would skip the length check only if DataField defaults
			// MaxLength to -1.
			_integrationCode.MaxLength = 10;
			_integrationCodeTax.CurrentValue = Convert.ToString(string.Empty);
			_integrationCodeTax.OriginalValue = _integrationCodeTax.CurrentValue;
			_integrationCodeTax.Nullable = true;
			_integrationCodeTax.IsIdentity = false;
			_integrationCodeTax.MaxLength = 10;
			_description.CurrentValue = Convert.ToString(string.Empty);
			_description.OriginalValue = _description.CurrentValue;
			_description.Nullable = false;
			_description.IsIdentity = false;
			_description.MaxLength = 60;
			_bankAccountNumber.CurrentValue = Convert.ToString(string.Empty);
			_bankAccountNumber.OriginalValue = _bankAccountNumber.CurrentValue;
			_bankAccountNumber.Nullable = true;
			_bankAccountNumber.IsIdentity = false;
			_bankAccountNumber.MaxLength = 8;
			_bankAccountName.CurrentValue = Convert.ToString(string.Empty);
			_bankAccountName.OriginalValue = _bankAccountName.CurrentValue;
			_bankAccountName.Nullable = true;
			_bankAccountName.IsIdentity = false;
			_bankAccountName.MaxLength = 60;
			_sageNominalCode.CurrentValue = Convert.ToString(string.Empty);
			_sageNominalCode.OriginalValue = _sageNominalCode.CurrentValue;
			_sageNominalCode.Nullable = true;
			_sageNominalCode.IsIdentity = false;
			_sageNominalCode.MaxLength = 8;
			_sageNominalDescr.CurrentValue = Convert.ToString(string.Empty);
			_sageNominalDescr.OriginalValue = _sageNominalDescr.CurrentValue;
			_sageNominalDescr.Nullable = true;
			_sageNominalDescr.IsIdentity = false;
			_sageNominalDescr.MaxLength = 60;
			_sageTaxCode.CurrentValue = Convert.ToString(string.Empty);
			_sageTaxCode.OriginalValue = _sageTaxCode.CurrentValue;
			_sageTaxCode.Nullable = true;
			_sageTaxCode.IsIdentity = false;
			_sageTaxCode.MaxLength = 3;
			_sageTaxRate.CurrentValue = Convert.ToDouble(0);
			_sageTaxRate.OriginalValue = _sageTaxRate.CurrentValue;
			_sageTaxRate.Nullable = true;
			_sageTaxRate.IsIdentity = false;
			// Convert.ToBoolean(0) is false, so edits default to not allowed.
			_allowEdit.CurrentValue = Convert.ToBoolean(0);
			_allowEdit.OriginalValue = _allowEdit.CurrentValue;
			_allowEdit.Nullable = false;
			_allowEdit.IsIdentity = false;
			_loginName.CurrentValue = Convert.ToString(string.Empty);
			_loginName.OriginalValue = _loginName.CurrentValue;
			_loginName.Nullable = false;
			_loginName.IsIdentity = false;
			_loginName.MaxLength = 30;
			// Defaulting to the construction time lets a new row pass the MinValue check on
			// RecordTimeStamp without the caller setting it.
			_recordTimeStamp.CurrentValue = Convert.ToDateTime(DateTime.Now);
			_recordTimeStamp.OriginalValue = _recordTimeStamp.CurrentValue;
			_recordTimeStamp.Nullable = false;
			_recordTimeStamp.IsIdentity = false;
			_isGrossValue.CurrentValue = Convert.ToBoolean(false);
			_isGrossValue.OriginalValue = _isGrossValue.CurrentValue;
			_isGrossValue.Nullable = false;
			_isGrossValue.IsIdentity = false;
		}
		/// <summary>
		/// Creates an Insert SQL command
		/// </summary>
		/// <param name="cmd">An OleDbCommand object</param>
		private void InitInsertCommand(OleDbCommand cmd)
		{
			// The column list leaves out TransactionTypeLinkID so the database generates it, and
			// the values appended below must follow exactly this column order.
			string strSQL = "INSERT INTO RCTransactionTypeLink (TransactionTypeID,IntegrationCode,IntegrationCodeTax,Description,BankAccountNumber,BankAccountName,SageNominalCode,SageNominalDescr,SageTaxCode,SageTaxRate,AllowEdit,LoginName,RecordTimeStamp,IsGrossValue) Values (" ;
				// The integer is written inside quotes, e.g. 5 becomes '5', without passing
				// through FormatSQLString.
				strSQL = string.Format("{0}'{1}'", strSQL, _transactionTypeID.CurrentValue.ToString());
				strSQL = string.Format("{0},'{1}'", strSQL, FormatSQLString(_integrationCode.CurrentValue));
				strSQL = string.Format("{0},'{1}'", strSQL, FormatSQLString(_integrationCodeTax.CurrentValue));
				strSQL = string.Format("{0},'{1}'", strSQL, FormatSQLString(_description.CurrentValue));
				strSQL = string.Format("{0},'{1}'", strSQL, FormatSQLString(_bankAccountNumber.CurrentValue));
				strSQL = string.Format("{0},'{1}'", strSQL, FormatSQLString(_bankAccountName.CurrentValue));
				strSQL = string.Format("{0},'{1}'", strSQL, FormatSQLString(_sageNominalCode.CurrentValue));
				strSQL = string.Format("{0},'{1}'", strSQL, FormatSQLString(_sageNominalDescr.CurrentValue));
				strSQL = string.Format("{0},'{1}'", strSQL, FormatSQLString(_sageTaxCode.CurrentValue));
				// The rate is written with the object's own ToString inside quotes, so it is not
				// passed through quote doubling.
				strSQL = string.Format("{0},'{1}'", strSQL, _sageTaxRate.CurrentValue.ToString());
				// Booleans go in without quotes: FormatSQLString calls bool.ToString, so true is
				// written as True.
				strSQL = string.Format("{0},{1}", strSQL, FormatSQLString(_allowEdit.CurrentValue));
				strSQL = string.Format("{0},'{1}'", strSQL, FormatSQLString(_loginName.CurrentValue));
				// FormatSQLDate produces a four-digit year, month, day and 24-hour time, which is
				// then wrapped in quotes.
				strSQL = string.Format("{0},'{1}'", strSQL, FormatSQLDate(_recordTimeStamp.CurrentValue));
				strSQL = string.Format("{0},{1}", strSQL, FormatSQLString(_isGrossValue.CurrentValue));
			// Closes the VALUES list opened in the first line of the statement.
			strSQL += ")";
			cmd.CommandText = strSQL;
		}
		/// <summary>
		/// Creates an Update SQL command
		/// </summary>
		/// <param name="cmd">An OleDbCommand object</param>
		private void InitUpdateCommand(OleDbCommand cmd)
		{
			// Every non-key column is rewritten from its current value, whether or not its slot is
			// dirty, so fields left untouched are written back with their loaded or default
			// values.
			string strSQL = "UPDATE RCTransactionTypeLink";
				strSQL = string.Format("{0} Set TransactionTypeID='{1}'", strSQL, _transactionTypeID.CurrentValue.ToString());
				strSQL = string.Format("{0}, IntegrationCode='{1}'", strSQL, FormatSQLString(_integrationCode.CurrentValue));
				strSQL = string.Format("{0}, IntegrationCodeTax='{1}'", strSQL, FormatSQLString(_integrationCodeTax.CurrentValue));
				strSQL = string.Format("{0}, Description='{1}'", strSQL, FormatSQLString(_description.CurrentValue));
				strSQL = string.Format("{0}, BankAccountNumber='{1}'", strSQL, FormatSQLString(_bankAccountNumber.CurrentValue));
				strSQL = string.Format("{0}, BankAccountName='{1}'", strSQL, FormatSQLString(_bankAccountName.CurrentValue));
				strSQL = string.Format("{0}, SageNominalCode='{1}'", strSQL, FormatSQLString(_sageNominalCode.CurrentValue));
				strSQL = string.Format("{0}, SageNominalDescr='{1}'", strSQL, FormatSQLString(_sageNominalDescr.CurrentValue));
				strSQL = string.Format("{0}, SageTaxCode='{1}'", strSQL, FormatSQLString(_sageTaxCode.CurrentValue));
				strSQL = string.Format("{0}, SageTaxRate='{1}'", strSQL, _sageTaxRate.CurrentValue.ToString());
				strSQL = string.Format("{0}, AllowEdit={1}", strSQL, FormatSQLString(_allowEdit.CurrentValue));
				strSQL = string.Format("{0}, LoginName='{1}'", strSQL, FormatSQLString(_loginName.CurrentValue));
				strSQL = string.Format("{0}, RecordTimeStamp='{1}'", strSQL, FormatSQLDate(_recordTimeStamp.CurrentValue));
				strSQL = string.Format("{0}, IsGrossValue={1}", strSQL, FormatSQLString(_isGrossValue.CurrentValue));
				// The row is matched on the current key value, written unquoted; an object that
				// was never loaded or inserted still has key 0 and only matches a row with ID 0.
				strSQL = string.Format("{0} where TransactionTypeLinkID={1}", strSQL, _transactionTypeLinkID.CurrentValue.ToString());
			cmd.CommandText = strSQL;
		}
		/// <summary>
		/// Delete command
		/// </summary>
		/// <param name="cmd">An OleDbCommand object</param>
		private void InitDeleteCommand(OleDbCommand cmd)
		{
			// Only the primary key is used, so the delete affects the single row with this
			// object's current TransactionTypeLinkID.
			string strSQL = "Delete from {0} where {1}={2}";
				strSQL = string.Format(strSQL, TABLE_NAME, FIELD_TRANSACTIONTYPELINKID, _transactionTypeLinkID.CurrentValue.ToString());
			cmd.CommandText = strSQL;
		}
		private string FormatSQLDate(object date)
		{
			// Accepts any value Convert.ToDateTime understands and always formats it with a
			// 24-hour clock, so afternoon times are not ambiguous.
			return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
		}
		private string FormatSQLString(object value)
		{
			// A null value becomes an empty string, which the callers then wrap in quotes to
			// produce ''.
			if(value == null)
			{
				return string.Empty;
			}else
			{
				// Non-null values are turned into text with ToString and then passed to the string
				// overload for quote doubling.
				return FormatSQLString(value.ToString());
			}
		}
		private string FormatSQLString(string value)
		{
			// Each single quote is doubled so the text stays inside its SQL string literal, e.g.
			// it's becomes it''s.
			value = value.Replace("'","''");
			return value;
		}
		#endregion
	}

	#region PersistentRCTransactionTypeLinkCollection<T> Class
	/// <summary>
	/// Represents PersistentRCTransactionTypeLink collection
	/// </summary>
	/// <typeparam name="T"></typeparam>
	public class PersistentRCTransactionTypeLinkCollection<T> : OleDbBaseDataObjectCollection<T>
	{
		#region Constructor
		/// <param name="serverConnection">OleDbConnection object</param>
		public PersistentRCTransactionTypeLinkCollection(OleDbServerConnection serverConnection) : base(serverConnection)
		{
			// This unbracketed name is what the Load and Delete queries below format into their
			// SQL.
			_tableName = "RCTransactionTypeLink";
		}
        #endregion

        #region Public Properties
        /// <summary>
        /// Returns the first PersistentRCTransactionTypeLink object in the collection
        /// </summary>
        public T First
        {
            get
            {
                // An empty collection returns default(T), which is null for reference types,
                // instead of throwing.
                if (Items.Count == 0)
                {
                    return default(T);
                }

                return Items[0];
            }
        }
        /// <summary>
		/// Dirty flag
		/// </summary>
		public bool IsDirty
		{
			get
			{
				// Each element must derive from OleDbBaseDataObject for the cast to work; the loop
				// stops at the first dirty element, and an empty collection reports false.
				foreach (T element in this)
				{
					if ((element as OleDbBaseDataObject).IsDirty) return true;
				}
				return false;
			}
		} 
        #endregion

        #region Public Methods
        /// <summary>
        /// Loads all records into a collection.
        /// </summary>
        /// <returns>true if data found otherwise false</returns>
        public bool Load()
        {
            OleDbDataReader reader = null;
            // _defaultOrderBy is appended after the table name, and the result of ProcessReader is
            // returned directly, so an empty table yields false and never raises
            // AvLoadFailedException.
            reader = (OleDbDataReader)PrepareTextCommand(string.Format("Select * From {0} {1}", _tableName, _defaultOrderBy)).ExecuteReader();
            return ProcessReader(reader);
        }
        /// <summary>
        /// Loads all records into a collection
        /// </summary>
        /// <param name="transactionTypeLinkID">Transaction Type Link ID</param>
        /// <returns>true if data found otherwise false</returns>
        public bool Load(int transactionTypeLinkID)
        {
            // The key is formatted straight into the WHERE clause, and the reader goes through
            // ProcessDataReader, which can throw when no row is found.
            string strSQL = "Select * from {0} where {1}={2}";
            strSQL = string.Format(strSQL, _tableName, "TransactionTypeLinkID", transactionTypeLinkID.ToString());
            OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(strSQL);
            return ProcessDataReader(cmd.ExecuteReader());
        }
        /// <summary>
        /// Deletes specified PK record from the database
        /// </summary>
        /// <param name="transactionTypeLinkID">Transaction Type Link ID</param>
        public void Delete(int transactionTypeLinkID)
        {
            // The delete runs immediately on the database; it does not go through any item's
            // Update and does not remove a loaded item from this collection.
            string strSQL = "Delete from {0} where {1}={2}";
            strSQL = string.Format(strSQL, _tableName, "TransactionTypeLinkID", transactionTypeLinkID.ToString());
            OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(strSQL);
            cmd.ExecuteNonQuery(); 
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Processes the reader object
        /// </summary>
        /// <param name="reader">Data reader object</param>
        /// <returns>true if data found, otherwise false</returns>
        private bool ProcessDataReader(OleDbDataReader reader)
        {
            // When ProcessReader finds no data, _throwNoDataException decides between raising
            // AvLoadFailedException and returning false.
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
            else
            {
                return true;
            }
        } 
        #endregion

        #region Event Overrides
        /// <summary>
        /// Adds a new item to the collection.
        /// </summary>
        /// <returns>An object representing the new item.</returns>
        protected override object AddNewCore()
        {
            // The base creates the item, and the cast requires T to implement
            // IOleDbPersistentObject.
            IOleDbPersistentObject obj = (IOleDbPersistentObject)base.AddNewCore();
            
            // Add new item to be handle by this instance.
            obj.DBServer = this._server;
            // Marking the item Added makes its next Update validate it and issue an INSERT rather
            // than an UPDATE.
            obj.RowState = DataRowState.Added;

            return obj;
        }
        #endregion
    } 
    #endregion
}
