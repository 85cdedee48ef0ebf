/*
 * Maps one row of the FCQueryTransactionLine table to an object whose six columns each live in a
 * DataField holding a current and an original value. The constructor registers every field in
 * _fields and then gives each a default, so validation walks all six columns. Property setters
 * report a Modified state when a value changes and flag the field dirty. Populate loads a row and
 * resets the state to Unchanged, and Update then picks an INSERT, UPDATE or DELETE command from
 * that state, validating first for inserts and updates, and reads the new key back after an
 * insert.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Collections.Generic; 

using Obtaza.CodeBase;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.Franchise.PersistentObjects
{
	public class PersistentFCQueryTransactionLine :OleDbBaseDataObject
	{
		#region DB Field Mappings
		/// <summary>
		/// The bracketed name is used in the delete command and in validation errors, while the
		/// insert and update statements spell the table name out without brackets.
		/// </summary>
		public const	string TABLE_NAME = "[FCQueryTransactionLine]";
		public const	string FIELD_QUERYTRANSACTIONLINEID = "QueryTransactionLineID";
		public const	string FIELD_QUERYTRANSACTIONID = "QueryTransactionID";
		public const	string FIELD_LINENUMBER = "LineNumber";
		public const	string FIELD_PRODUCTCODE = "ProductCode";
		public const	string FIELD_QUERYTYPEID = "QueryTypeID";
		public const	string FIELD_QUERYNOTES = "QueryNotes";

		/// <summary>
		/// Only the key field passes true as the third DataField argument; every other column
		/// passes false.
		/// </summary>
		protected DataField _queryTransactionLineID = new DataField(FIELD_QUERYTRANSACTIONLINEID
				, typeof(Int32), true); 
		protected DataField _queryTransactionID = new DataField(FIELD_QUERYTRANSACTIONID
				, typeof(Int32), false); 
		protected DataField _lineNumber = new DataField(FIELD_LINENUMBER
				, typeof(Int32), false); 
		protected DataField _productCode = new DataField(FIELD_PRODUCTCODE
				, typeof(String), false); 
		protected DataField _queryTypeID = new DataField(FIELD_QUERYTYPEID
				, typeof(Int32), false); 
		protected DataField _queryNotes = new DataField(FIELD_QUERYNOTES
				, typeof(String), false); 
		#endregion

		/// <summary>
		/// Registering the fields first lets ValidateField iterate all six; SetDefaults then gives
		/// each a non-null starting value (0 or an empty string), which ValidateField needs because
		/// it calls ToString on CurrentValue.
		/// </summary>
		public PersistentFCQueryTransactionLine()
		{
			InitializeDataFieldCollection();
			SetDefaults();
		}

		#region DB Field Properties
		public int QueryTransactionLineID
		{  
			// CurrentValue can hold a raw reader value after Populate or a string after an insert,
			// so Convert.ToInt32 normalises both, e.g. the string "42" becomes 42.
			get{ return Convert.ToInt32(_queryTransactionLineID.CurrentValue);}
			set
			{ 
				// The row state is reported only when the value differs, but IsDirty is set even
				// on an equal assignment, so setting 3 over 3 marks the field dirty without
				// touching the row state.
				if ( Convert.ToInt32(_queryTransactionLineID.CurrentValue) != value )
				{
					DataStateChanged(DataRowState.Modified, FIELD_QUERYTRANSACTIONLINEID);
				}
				_queryTransactionLineID.CurrentValue = Convert.ToInt32(value);
				_queryTransactionLineID.IsDirty = true;
			}
		}
		public int QueryTransactionID
		{  
			get{ return Convert.ToInt32(_queryTransactionID.CurrentValue);}
			set
			{ 
				if ( Convert.ToInt32(_queryTransactionID.CurrentValue) != value )
				{
					DataStateChanged(DataRowState.Modified, FIELD_QUERYTRANSACTIONID);
				}
				_queryTransactionID.CurrentValue = Convert.ToInt32(value);
				_queryTransactionID.IsDirty = true;
			}
		}
		public int LineNumber
		{  
			get{ return Convert.ToInt32(_lineNumber.CurrentValue);}
			set
			{ 
				if ( Convert.ToInt32(_lineNumber.CurrentValue) != value )
				{
					DataStateChanged(DataRowState.Modified, FIELD_LINENUMBER);
				}
				_lineNumber.CurrentValue = Convert.ToInt32(value);
				_lineNumber.IsDirty = true;
			}
		}
		public string ProductCode
		{  
			get{ return Convert.ToString(_productCode.CurrentValue);}
			set
			{ 
				if ( Convert.ToString(_productCode.CurrentValue) != value )
				{
					DataStateChanged(DataRowState.Modified, FIELD_PRODUCTCODE);
				}
				_productCode.CurrentValue = Convert.ToString(value);
				_productCode.IsDirty = true;
			}
		}
		public int QueryTypeID
		{  
			get{ return Convert.ToInt32(_queryTypeID.CurrentValue);}
			set
			{ 
				if ( Convert.ToInt32(_queryTypeID.CurrentValue) != value )
				{
					DataStateChanged(DataRowState.Modified, FIELD_QUERYTYPEID);
				}
				_queryTypeID.CurrentValue = Convert.ToInt32(value);
				_queryTypeID.IsDirty = true;
			}
		}
		public string QueryNotes
		{  
			get{ return Convert.ToString(_queryNotes.CurrentValue);}
			set
			{ 
				if ( Convert.ToString(_queryNotes.CurrentValue) != value )
				{
					DataStateChanged(DataRowState.Modified, FIELD_QUERYNOTES);
				}
				_queryNotes.CurrentValue = Convert.ToString(value);
				_queryNotes.IsDirty = true;
			}
		}
		#endregion

		/// <summary>
		/// Columns that come back as DBNull are skipped, so they keep the constructor defaults (0
		/// or an empty string).
		/// </summary>
		protected override void Populate(OleDbDataReader reader)
		{
			if ( reader[FIELD_QUERYTRANSACTIONLINEID] != DBNull.Value )
			{
				// Setting both current and original values makes the loaded data the baseline for
				// later change tracking.
				_queryTransactionLineID.CurrentValue = reader[FIELD_QUERYTRANSACTIONLINEID];
				_queryTransactionLineID.OriginalValue = reader[FIELD_QUERYTRANSACTIONLINEID];
			}
			if ( reader[FIELD_QUERYTRANSACTIONID] != DBNull.Value )
			{
				_queryTransactionID.CurrentValue = reader[FIELD_QUERYTRANSACTIONID];
				_queryTransactionID.OriginalValue = reader[FIELD_QUERYTRANSACTIONID];
			}
			if ( reader[FIELD_LINENUMBER] != DBNull.Value )
			{
				_lineNumber.CurrentValue = reader[FIELD_LINENUMBER];
				_lineNumber.OriginalValue = reader[FIELD_LINENUMBER];
			}
			if ( reader[FIELD_PRODUCTCODE] != DBNull.Value )
			{
				_productCode.CurrentValue = reader[FIELD_PRODUCTCODE];
				_productCode.OriginalValue = reader[FIELD_PRODUCTCODE];
			}
			if ( reader[FIELD_QUERYTYPEID] != DBNull.Value )
			{
				_queryTypeID.CurrentValue = reader[FIELD_QUERYTYPEID];
				_queryTypeID.OriginalValue = reader[FIELD_QUERYTYPEID];
			}
			if ( reader[FIELD_QUERYNOTES] != DBNull.Value )
			{
				_queryNotes.CurrentValue = reader[FIELD_QUERYNOTES];
				_queryNotes.OriginalValue = reader[FIELD_QUERYNOTES];
			}
			// Marking the row Unchanged makes a following Update do nothing until a setter changes
			// a value.
			_dataRowState = DataRowState.Unchanged;
		}

		#region Commit changes to database
		public override void Update()
		{
			// An unchanged row returns before any command is created, so nothing is sent to the
			// database.
			if ( _dataRowState == DataRowState.Unchanged)
			{
				return;
			}

			// create command to execute;
			using (OleDbCommand cmd = new OleDbCommand())
			{
				// Taking the connection and transaction from _serverConnection makes this write
				// part of whatever transaction is active there.
				cmd.Connection = (OleDbConnection)_serverConnection.ActiveConnection;
				cmd.CommandType = CommandType.Text;
				cmd.Transaction = (OleDbTransaction)_serverConnection.ActiveTransaction;
				if ( _dataRowState == DataRowState.Added )
				{
					// Validation runs before the command is built, so invalid values throw
					// AvValidationException before anything is sent.
					ValidateField();
					InitInsertCommand(cmd);
				}
				else if ( _dataRowState == DataRowState.Modified )
				{
					ValidateField();
					InitUpdateCommand(cmd);
				}
				else if ( _dataRowState == DataRowState.Deleted )
				{
					// Deletes skip validation because only the key is needed.
					InitDeleteCommand(cmd);
				}
				cmd.ExecuteNonQuery();
				if ( _dataRowState == DataRowState.Added )
				{
					// The insert parameters are cleared because the identity query takes none;
					// because it runs on the same connection, @@IDENTITY returns the key generated
					// by this session's insert.
					cmd.Parameters.Clear();
					cmd.CommandText = "SELECT @@IDENTITY;";
					_queryTransactionLineID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
				}
			}
			// Any successful insert, update or delete leaves the object Unchanged.
			_dataRowState = DataRowState.Unchanged;
		}

		#region init command methods

		/// <summary>
		/// Subclasses can override this hook; an override that does not add the field keeps that
		/// column out of validation.
		/// </summary>
		protected virtual void OnAddingDataFieldToCollection(DataField field)
		{
			_fields.Add(field);
		}

		protected void InitializeDataFieldCollection()
		{ 
			OnAddingDataFieldToCollection(_queryTransactionLineID);
			OnAddingDataFieldToCollection(_queryTransactionID);
			OnAddingDataFieldToCollection(_lineNumber);
			OnAddingDataFieldToCollection(_productCode);
			OnAddingDataFieldToCollection(_queryTypeID);
			OnAddingDataFieldToCollection(_queryNotes);
		}
		#endregion

		#region Validations
		// Checks required fields and maximum string lengths
		// before saving the data
		protected virtual void ValidateField()
		{
			// Every failing field is collected before throwing, so the caller sees all problems in
			// one AvValidationException rather than only the first.
			bool isInvalid = false;
			List<AvDataException> exceptions = new List<AvDataException>();
			foreach ( DataField field in _fields)
			{
				if ( ! field.Nullable )
				{
					if ( field.DataType == typeof(String))
					{
						// A non-nullable string fails when it is blank after trimming, e.g. a
						// ProductCode of three spaces yields AvMissingDataException.
						if ( field.CurrentValue.ToString().Trim() == string.Empty )
						{
							isInvalid = true;
							exceptions.Add(new AvMissingDataException(field));
						}
					}
					else if ( field.DataType == typeof(DateTime) )
					{
						// No column of this table is a DateTime, so this branch never fires here.
						if ( MyDateTime.IsMinValue((DateTime)field.CurrentValue))
						{
							isInvalid = true;
							exceptions.Add(new AvInvalidDataException(field));
						}
					}
				}
				// The length check runs whether or not the field is nullable; MaxLength -1 means
				// no limit.
				if ( field.DataType == typeof(string))
				{
					// With ProductCode limited to 20, a 21-character code yields
					// AvDataOverflowException; integer columns are never checked, so 0 passes.
					if ( field.MaxLength != -1 && field.CurrentValue.ToString().Length > field.MaxLength )
					{
						isInvalid = true;
						exceptions.Add(new AvDataOverflowException(field));
					}
				}
			}
			if ( isInvalid )
			{ 
				throw new AvValidationException(
					"Update",  TABLE_NAME, exceptions);
			}
		}
		#endregion
		#endregion

		/// <summary>
		/// Every column is non-nullable, so a new line needs a non-blank ProductCode and QueryNotes
		/// before Update will succeed.
		/// </summary>
		private void SetDefaults()
		{
			_queryTransactionLineID.CurrentValue = Convert.ToInt32(0);
			_queryTransactionLineID.OriginalValue = _queryTransactionLineID.CurrentValue;
			_queryTransactionLineID.Nullable = false;
			_queryTransactionLineID.IsIdentity = false;
			_queryTransactionID.CurrentValue = Convert.ToInt32(0);
			_queryTransactionID.OriginalValue = _queryTransactionID.CurrentValue;
			_queryTransactionID.Nullable = false;
			_queryTransactionID.IsIdentity = false;
			_lineNumber.CurrentValue = Convert.ToInt32(0);
			_lineNumber.OriginalValue = _lineNumber.CurrentValue;
			_lineNumber.Nullable = false;
			_lineNumber.IsIdentity = false;
			_productCode.CurrentValue = Convert.ToString(string.Empty);
			_productCode.OriginalValue = _productCode.CurrentValue;
			_productCode.Nullable = false;
			_productCode.IsIdentity = false;
			// The 20 and 255 limits set here drive the overflow check in ValidateField.
			_productCode.MaxLength = 20;
			_queryTypeID.CurrentValue = Convert.ToInt32(0);
			_queryTypeID.OriginalValue = _queryTypeID.CurrentValue;
			_queryTypeID.Nullable = false;
			_queryTypeID.IsIdentity = false;
			_queryNotes.CurrentValue = Convert.ToString(string.Empty);
			_queryNotes.OriginalValue = _queryNotes.CurrentValue;
			_queryNotes.Nullable = false;
			_queryNotes.IsIdentity = false;
			_queryNotes.MaxLength = 255;
		}

		#region private methods
		
		private void InitInsertCommand(OleDbCommand cmd)
		{
			// OleDb binds ? placeholders by position, not by name, so the AddWithValue calls below
			// must follow the column order; the key is left out.
			string sql ="INSERT INTO FCQueryTransactionLine (QueryTransactionID,LineNumber,ProductCode,QueryTypeID,QueryNotes) Values (?,?,?,?,?)";     
			cmd.Parameters.AddWithValue(FIELD_QUERYTRANSACTIONID, QueryTransactionID);
			cmd.Parameters.AddWithValue(FIELD_LINENUMBER, LineNumber);
			cmd.Parameters.AddWithValue(FIELD_PRODUCTCODE, ProductCode);
			cmd.Parameters.AddWithValue(FIELD_QUERYTYPEID, QueryTypeID);
			cmd.Parameters.AddWithValue(FIELD_QUERYNOTES, QueryNotes);
			cmd.CommandText = sql;
		}
		
		private void InitUpdateCommand(OleDbCommand cmd)
		{
			string sql = "UPDATE FCQueryTransactionLine Set QueryTransactionID=?, LineNumber=?, ProductCode=?, QueryTypeID=?, QueryNotes=? where QueryTransactionLineID=?";
			cmd.Parameters.AddWithValue(FIELD_QUERYTRANSACTIONID, QueryTransactionID);
			cmd.Parameters.AddWithValue(FIELD_LINENUMBER, LineNumber);
			cmd.Parameters.AddWithValue(FIELD_PRODUCTCODE, ProductCode);
			cmd.Parameters.AddWithValue(FIELD_QUERYTYPEID, QueryTypeID);
			cmd.Parameters.AddWithValue(FIELD_QUERYNOTES, QueryNotes);
			// The key parameter is added last to match the placeholder in the WHERE clause.
			cmd.Parameters.AddWithValue(FIELD_QUERYTRANSACTIONLINEID, QueryTransactionLineID);
			cmd.CommandText = sql;
		}
		
		private void InitDeleteCommand(OleDbCommand cmd)
		{
			string sql ="Delete from {0} where {1}={2}";
			// The key's current value is formatted straight into the statement text, so no
			// parameters are added.
			sql = String.Format(sql,TABLE_NAME,FIELD_QUERYTRANSACTIONLINEID,_queryTransactionLineID.CurrentValue.ToString());
			cmd.CommandText = sql;
		}

		private string FormatSQLDate(object date)
		{
			// The result has the form yyyy-MM-dd HH:mm:ss with a 24-hour clock.
			return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
		}
		
		private string FormatSQLString(object value)
		{
			// A null value returns an empty string; anything else goes through the string overload
			// via ToString.
			if ( value == null ) return string.Empty;
			return FormatSQLString(value.ToString());
		}
		
		private string FormatSQLString(string value)
		{
			// Each single quote is doubled, e.g. it's becomes it''s.
			value = value.Replace("'", "''");
			return value;
		}
		#endregion
	}
}
