/*
 * Maps one row of the FCSupplierInvoiceQuery table onto twelve DataField slots and writes changes
 * back through OLE DB. The constructor registers every slot in _fields and then gives each its
 * default, nullability and length limit. Populate copies a reader row into both current and
 * original values and marks the row Unchanged. Property setters report changed values through
 * DataStateChanged, and Update later reads _dataRowState to issue an INSERT, UPDATE or DELETE on
 * the connection's active transaction. Inserts and updates are first checked by ValidateField
 * against the rules that SetDefaults placed on each slot.
 */
namespace Obtaza.PrideLia.Franchise.PersistentObjects
{
	using System;
	using System.Data;

	using Obtaza.CodeBase;
	using Obtaza.Data.Core;

	#region class PersistentFCSupplierInvoiceQuery
	/// <summary>
	/// Class PersistentFCSupplierInvoiceQuery
	/// Encapsulates the table FCSupplierInvoiceQuery
	/// </summary>
	public class PersistentFCSupplierInvoiceQuery : OleDbBaseDataObject
	{
	    /// <summary>
	    /// The bracketed name is used in the DELETE text and in validation errors, while the INSERT
	    /// and UPDATE statements spell the table name out without brackets.
	    /// </summary>
	    public const string TABLE_NAME = @"[FCSupplierInvoiceQuery]";
	    public const string FIELD_SUPPLIERINVOICEQUERYTID = @"SupplierInvoiceQuerytID";
	    public const string FIELD_SUPPLIERINVOICEID = @"SupplierInvoiceID";
	    public const string FIELD_QUERYNOTES = @"QueryNotes";
	    public const string FIELD_ISLOGGED = @"IsLogged";
	    public const string FIELD_LOGGEDDATE = @"LoggedDate";
	    public const string FIELD_LOGGEDBY = @"LoggedBy";
	    public const string FIELD_ISCLOSED = @"IsClosed";
	    public const string FIELD_CLOSEDNOTES = @"ClosedNotes";
	    public const string FIELD_CLOSEDDATE = @"ClosedDate";
	    public const string FIELD_CLOSEDBY = @"ClosedBy";
	    public const string FIELD_LOGINNAME = @"LoginName";
	    public const string FIELD_RECORDTIMESTAMP = @"RecordTimeStamp";

		#region Instance Variables
		/// <summary>
		/// Each DataField holds a CurrentValue and an OriginalValue: Populate and SetDefaults set
		/// both, while the property setters change only CurrentValue.
		/// </summary>
		protected DataField _supplierInvoiceQuerytID =
			new DataField("SupplierInvoiceQuerytID", typeof(int), true);
		protected DataField _supplierInvoiceID =
			new DataField("SupplierInvoiceID", typeof(int), false);
		protected DataField _queryNotes =
			new DataField("QueryNotes", typeof(String), false);
		protected DataField _isLogged =
			new DataField("IsLogged", typeof(bool), false);
		protected DataField _loggedDate =
			new DataField("LoggedDate", typeof(DateTime), false);
		protected DataField _loggedBy =
			new DataField("LoggedBy", typeof(String), false);
		protected DataField _isClosed =
			new DataField("IsClosed", typeof(bool), false);
		protected DataField _closedNotes =
			new DataField("ClosedNotes", typeof(String), false);
		protected DataField _closedDate =
			new DataField("ClosedDate", typeof(DateTime), false);
		protected DataField _closedBy =
			new DataField("ClosedBy", typeof(String), false);
		protected DataField _loginName =
			new DataField("LoginName", typeof(String), false);
		protected DataField _recordTimeStamp =
			new DataField("RecordTimeStamp", typeof(DateTime), false);
		#endregion

		#region Constructors
		/// <summary>
		/// Constructor
		/// </summary>
		public PersistentFCSupplierInvoiceQuery()
		{
			// Registration must come first, because ValidateField walks _fields and relies on the
			// Nullable and MaxLength values that SetDefaults then assigns to those same objects.
			InitializeDataFieldCollection();
			SetDefaults();
		}
		#endregion

		#region Public properties
		/// <summary>
		/// After an insert, Update stores the new key as the string returned by
		/// ExecuteScalarAsString, so this getter's Convert.ToInt32 turns it back into a number.
		/// </summary>
		public int SupplierInvoiceQuerytID
		{
			get
			{
				return Convert.ToInt32(_supplierInvoiceQuerytID.CurrentValue);
			}
			set
			{
				// DataStateChanged is called only when the converted old value differs from the
				// new one; every other property setter below follows this same compare, store and
				// flag pattern.
				if(Convert.ToInt32(_supplierInvoiceQuerytID.CurrentValue) != (int)value) DataStateChanged(
					DataRowState.Modified,
					FIELD_SUPPLIERINVOICEQUERYTID);
				_supplierInvoiceQuerytID.CurrentValue = Convert.ToInt32(value);
				// The slot is flagged dirty even when the assigned value equals the current one,
				// so assigning any value counts as a change for the dirty check.
				_supplierInvoiceQuerytID.IsDirty = true;
			}
		}

		public int SupplierInvoiceID
		{
			get
			{
				return Convert.ToInt32(_supplierInvoiceID.CurrentValue);
			}
			set
			{
				if(Convert.ToInt32(_supplierInvoiceID.CurrentValue) != (int)value) DataStateChanged(
					DataRowState.Modified,
					FIELD_SUPPLIERINVOICEID);
				_supplierInvoiceID.CurrentValue = Convert.ToInt32(value);
				_supplierInvoiceID.IsDirty = true;
			}
		}

		public string QueryNotes
		{
			get
			{
				return Convert.ToString(_queryNotes.CurrentValue);
			}
			set
			{
				if(Convert.ToString(_queryNotes.CurrentValue) != (string)value) DataStateChanged(
					DataRowState.Modified,
					FIELD_QUERYNOTES);
				_queryNotes.CurrentValue = Convert.ToString(value);
				_queryNotes.IsDirty = true;
			}
		}

		public bool IsLogged
		{
			get
			{
				return Convert.ToBoolean(_isLogged.CurrentValue);
			}
			set
			{
				if(Convert.ToBoolean(_isLogged.CurrentValue) != (bool)value) DataStateChanged(
					DataRowState.Modified,
					FIELD_ISLOGGED);
				_isLogged.CurrentValue = Convert.ToBoolean(value);
				_isLogged.IsDirty = true;
			}
		}

		public DateTime LoggedDate
		{
			get
			{
				return Convert.ToDateTime(_loggedDate.CurrentValue);
			}
			set
			{
				// The comparison uses full ticks, but ToSQLDate writes the value rounded down to
				// the whole second, so a value with milliseconds differs from what a reload
				// returns.
				if(Convert.ToDateTime(_loggedDate.CurrentValue) != (System.DateTime)value) DataStateChanged(
					DataRowState.Modified,
					FIELD_LOGGEDDATE);
				_loggedDate.CurrentValue = Convert.ToDateTime(value);
				_loggedDate.IsDirty = true;
			}
		}

		public string LoggedBy
		{
			get
			{
				return Convert.ToString(_loggedBy.CurrentValue);
			}
			set
			{
				if(Convert.ToString(_loggedBy.CurrentValue) != (string)value) DataStateChanged(
					DataRowState.Modified,
					FIELD_LOGGEDBY);
				_loggedBy.CurrentValue = Convert.ToString(value);
				_loggedBy.IsDirty = true;
			}
		}

		public bool IsClosed
		{
			get
			{
				return Convert.ToBoolean(_isClosed.CurrentValue);
			}
			set
			{
				if(Convert.ToBoolean(_isClosed.CurrentValue) != (bool)value) DataStateChanged(
					DataRowState.Modified,
					FIELD_ISCLOSED);
				_isClosed.CurrentValue = Convert.ToBoolean(value);
				_isClosed.IsDirty = true;
			}
		}

		public string ClosedNotes
		{
			get
			{
				return Convert.ToString(_closedNotes.CurrentValue);
			}
			set
			{
				if(Convert.ToString(_closedNotes.CurrentValue) != (string)value) DataStateChanged(
					DataRowState.Modified,
					FIELD_CLOSEDNOTES);
				_closedNotes.CurrentValue = Convert.ToString(value);
				_closedNotes.IsDirty = true;
			}
		}

		public DateTime ClosedDate
		{
			get
			{
				return Convert.ToDateTime(_closedDate.CurrentValue);
			}
			set
			{
				if(Convert.ToDateTime(_closedDate.CurrentValue) != (System.DateTime)value) DataStateChanged(
					DataRowState.Modified,
					FIELD_CLOSEDDATE);
				_closedDate.CurrentValue = Convert.ToDateTime(value);
				_closedDate.IsDirty = true;
			}
		}

		public string ClosedBy
		{
			get
			{
				return Convert.ToString(_closedBy.CurrentValue);
			}
			set
			{
				if(Convert.ToString(_closedBy.CurrentValue) != (string)value) DataStateChanged(
					DataRowState.Modified,
					FIELD_CLOSEDBY);
				_closedBy.CurrentValue = Convert.ToString(value);
				_closedBy.IsDirty = true;
			}
		}

		public string LoginName
		{
			get
			{
				return Convert.ToString(_loginName.CurrentValue);
			}
			set
			{
				if(Convert.ToString(_loginName.CurrentValue) != (string)value) DataStateChanged(
					DataRowState.Modified,
					FIELD_LOGINNAME);
				_loginName.CurrentValue = Convert.ToString(value);
				_loginName.IsDirty = true;
			}
		}

		public DateTime RecordTimeStamp
		{
			get
			{
				return Convert.ToDateTime(_recordTimeStamp.CurrentValue);
			}
			set
			{
				if(Convert.ToDateTime(_recordTimeStamp.CurrentValue) != (System.DateTime)value) DataStateChanged(
					DataRowState.Modified,
					FIELD_RECORDTIMESTAMP);
				_recordTimeStamp.CurrentValue = Convert.ToDateTime(value);
				_recordTimeStamp.IsDirty = true;
			}
		}

    	#endregion

		#region Populate
		/// <summary>
		/// A column holding DBNull is skipped, so that slot keeps whatever value it already had,
		/// which on a new object is the default from SetDefaults.
		/// </summary>
		protected override void Populate(System.Data.OleDb.OleDbDataReader reader)
		{
			if(reader[FIELD_SUPPLIERINVOICEQUERYTID]!=System.DBNull.Value)
			{
			  _supplierInvoiceQuerytID.CurrentValue = reader[FIELD_SUPPLIERINVOICEQUERYTID];
			  _supplierInvoiceQuerytID.OriginalValue = reader[FIELD_SUPPLIERINVOICEQUERYTID];
			}
			if(reader[FIELD_SUPPLIERINVOICEID]!=System.DBNull.Value)
			{
			  _supplierInvoiceID.CurrentValue = reader[FIELD_SUPPLIERINVOICEID];
			  _supplierInvoiceID.OriginalValue = reader[FIELD_SUPPLIERINVOICEID];
			}
			if(reader[FIELD_QUERYNOTES]!=System.DBNull.Value)
			{
			  _queryNotes.CurrentValue = reader[FIELD_QUERYNOTES];
			  _queryNotes.OriginalValue = reader[FIELD_QUERYNOTES];
			}
			if(reader[FIELD_ISLOGGED]!=System.DBNull.Value)
			{
			  _isLogged.CurrentValue = reader[FIELD_ISLOGGED];
			  _isLogged.OriginalValue = reader[FIELD_ISLOGGED];
			}
			if(reader[FIELD_LOGGEDDATE]!=System.DBNull.Value)
			{
			  _loggedDate.CurrentValue = reader[FIELD_LOGGEDDATE];
			  _loggedDate.OriginalValue = reader[FIELD_LOGGEDDATE];
			}
			if(reader[FIELD_LOGGEDBY]!=System.DBNull.Value)
			{
			  _loggedBy.CurrentValue = reader[FIELD_LOGGEDBY];
			  _loggedBy.OriginalValue = reader[FIELD_LOGGEDBY];
			}
			if(reader[FIELD_ISCLOSED]!=System.DBNull.Value)
			{
			  _isClosed.CurrentValue = reader[FIELD_ISCLOSED];
			  _isClosed.OriginalValue = reader[FIELD_ISCLOSED];
			}
			if(reader[FIELD_CLOSEDNOTES]!=System.DBNull.Value)
			{
			  _closedNotes.CurrentValue = reader[FIELD_CLOSEDNOTES];
			  _closedNotes.OriginalValue = reader[FIELD_CLOSEDNOTES];
			}
			if(reader[FIELD_CLOSEDDATE]!=System.DBNull.Value)
			{
			  _closedDate.CurrentValue = reader[FIELD_CLOSEDDATE];
			  _closedDate.OriginalValue = reader[FIELD_CLOSEDDATE];
			}
			if(reader[FIELD_CLOSEDBY]!=System.DBNull.Value)
			{
			  _closedBy.CurrentValue = reader[FIELD_CLOSEDBY];
			  _closedBy.OriginalValue = reader[FIELD_CLOSEDBY];
			}
			if(reader[FIELD_LOGINNAME]!=System.DBNull.Value)
			{
			  _loginName.CurrentValue = reader[FIELD_LOGINNAME];
			  _loginName.OriginalValue = reader[FIELD_LOGINNAME];
			}
			if(reader[FIELD_RECORDTIMESTAMP]!=System.DBNull.Value)
			{
			  _recordTimeStamp.CurrentValue = reader[FIELD_RECORDTIMESTAMP];
			  _recordTimeStamp.OriginalValue = reader[FIELD_RECORDTIMESTAMP];
			}
			// Marking the row Unchanged makes Update return at once for an object that has just
			// been loaded and not edited.
			_dataRowState = DataRowState.Unchanged;
		}
		#endregion

		#region Update
		/// <summary>
		/// Update this data object
		/// </summary>
		public override void Update()
		{
			//return immediately if the data row state is unchanged
			if(_dataRowState==DataRowState.Unchanged)
				return;

			// The command borrows the server connection's active connection and transaction, so
			// these must already be set up by the caller before Update runs.
			using (System.Data.OleDb.OleDbCommand cmd = new System.Data.OleDb.OleDbCommand())
			{
				cmd.Connection = (System.Data.OleDb.OleDbConnection)_serverConnection.ActiveConnection;
				cmd.CommandType = System.Data.CommandType.Text;
				cmd.Transaction = (System.Data.OleDb.OleDbTransaction)_serverConnection.ActiveTransaction;
				if(_dataRowState==DataRowState.Added)
				{
					// Only inserts and updates are validated, so a delete can go ahead even when
					// the fields hold values that would fail the checks.
					ValidateField();
					InitInsertCommand(cmd);
				}
				else if(_dataRowState==DataRowState.Modified)
				{
					ValidateField();
					InitUpdateCommand(cmd);
				}
				else if(_dataRowState==DataRowState.Deleted)
				{
					InitDeleteCommand(cmd);
				}
				// If execution throws, the method exits before the state reset below, and the row
				// keeps its Added, Modified or Deleted state for a retry.
				cmd.ExecuteNonQuery();
				if(_dataRowState == DataRowState.Added)
				{
				
					// The insert parameters are cleared so the identity query can run on the same
					// command and connection, since @@IDENTITY reports the last identity generated
					// on that connection.
					cmd.Parameters.Clear();
					cmd.CommandText = "SELECT @@IDENTITY;";
					// For example, if the database assigns key 57, the scalar comes back as "57"
					// and the SupplierInvoiceQuerytID getter reads it as 57.
					_supplierInvoiceQuerytID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
				}
			}
			// The state is reset only after a successful write, so the object now matches the
			// database row.
			_dataRowState = DataRowState.Unchanged;
		}
    	#endregion

    	#region Fields Initialization
		/// <summary>
		/// OnAddingDataFieldToCollection
		/// </summary>
		protected virtual void OnAddingDataFieldToCollection(DataField field)
		{
			// This is a virtual hook, so a subclass can override it to filter or wrap each slot
			// before it reaches _fields.
			_fields.Add (field);
		}

		/// <summary>
		/// InitializeDataFieldCollection
		/// </summary>
		protected void InitializeDataFieldCollection()
		{
			OnAddingDataFieldToCollection(_supplierInvoiceQuerytID);
			OnAddingDataFieldToCollection(_supplierInvoiceID);
			OnAddingDataFieldToCollection(_queryNotes);
			OnAddingDataFieldToCollection(_isLogged);
			OnAddingDataFieldToCollection(_loggedDate);
			OnAddingDataFieldToCollection(_loggedBy);
			OnAddingDataFieldToCollection(_isClosed);
			OnAddingDataFieldToCollection(_closedNotes);
			OnAddingDataFieldToCollection(_closedDate);
			OnAddingDataFieldToCollection(_closedBy);
			OnAddingDataFieldToCollection(_loginName);
			OnAddingDataFieldToCollection(_recordTimeStamp);
		}
		#endregion

		#region Validation
		/// <summary>
		/// ValidateField
		/// </summary>
		protected virtual void ValidateField()
		{
			// Errors are collected rather than thrown at the first one, so a single
			// AvValidationException lists every failing field.
			bool fault = false;
			System.Collections.Generic.List<AvDataException> missing = new System.Collections.Generic.List<AvDataException>();
			foreach(DataField field in this._fields)
			{
				if(!field.Nullable)
				{
					if(field.DataType == typeof(String))
					{
						// A non-nullable string fails when it is blank after trimming. For
						// example, QueryNotes set to "   " becomes "" and is reported as missing.
						if(field.CurrentValue.ToString().Trim() == String.Empty)
						{
							fault = true;
							missing.Add(new AvMissingDataException(field));
						}
					}
					else if(field.DataType == typeof(DateTime))
					{
						// A non-nullable date that still holds the MyDateTime minimum counts as
						// unset. With the defaults, RecordTimeStamp fails here until it is given a
						// real value.
						if(MyDateTime.IsMinValue((DateTime)field.CurrentValue))
						{
							fault = true;
							missing.Add(new AvInvalidDataException(field));
						}
					}
				}
				if(field.DataType == typeof(String))
				{					
					// A MaxLength of -1 skips the length check. This test runs whether or not the
					// field is nullable.
					if(field.MaxLength != -1)
					{
						if(field.CurrentValue.ToString().Length > field.MaxLength)
						{
							fault = true;
							missing.Add(new AvDataOverflowException(field));
						}
					}
				}
			}
			if (fault)
			{
			  // The exception carries the operation name, the table and the whole list of field
			  // errors.
			  throw new AvValidationException("Update",TABLE_NAME,missing);
			}
		}
		#endregion

		#region Sets defaults on each of the DataField
		/// <summary>
		/// SetDefaults - This method sets the initial values to the defaults and also sets
		/// the ALLOW NULL for that field
		/// </summary>
		private void SetDefaults()
		{
			// Both the current and original values get the default, so a new object starts with no
			// difference between them.
			_supplierInvoiceQuerytID.CurrentValue = Convert.ToInt32(0);
			_supplierInvoiceQuerytID.OriginalValue = _supplierInvoiceQuerytID.CurrentValue;
			_supplierInvoiceQuerytID.Nullable = false;
			_supplierInvoiceQuerytID.IsIdentity = false;

			_supplierInvoiceID.CurrentValue = Convert.ToInt32(0);
			_supplierInvoiceID.OriginalValue = _supplierInvoiceID.CurrentValue;
			_supplierInvoiceID.Nullable = false;
			_supplierInvoiceID.IsIdentity = false;

			_queryNotes.CurrentValue = Convert.ToString(String.Empty);
			_queryNotes.OriginalValue = _queryNotes.CurrentValue;
			_queryNotes.Nullable = false;
			_queryNotes.IsIdentity = false;
			// For example, a QueryNotes value of 300 characters exceeds 255 and causes
			// AvDataOverflowException during validation.
			_queryNotes.MaxLength = 255;

			_isLogged.CurrentValue = Convert.ToBoolean(false);
			_isLogged.OriginalValue = _isLogged.CurrentValue;
			_isLogged.Nullable = false;
			_isLogged.IsIdentity = false;

			// Because this date is nullable, keeping the minimum value passes validation and is
			// written as is.
			_loggedDate.CurrentValue = Convert.ToDateTime(MyDateTime.MinValue);
			_loggedDate.OriginalValue = _loggedDate.CurrentValue;
			_loggedDate.Nullable = true;
			_loggedDate.IsIdentity = false;

			_loggedBy.CurrentValue = Convert.ToString(String.Empty);
			_loggedBy.OriginalValue = _loggedBy.CurrentValue;
			_loggedBy.Nullable = true;
			_loggedBy.IsIdentity = false;
			_loggedBy.MaxLength = 30;

			_isClosed.CurrentValue = Convert.ToBoolean(false);
			_isClosed.OriginalValue = _isClosed.CurrentValue;
			_isClosed.Nullable = false;
			_isClosed.IsIdentity = false;

			_closedNotes.CurrentValue = Convert.ToString(String.Empty);
			_closedNotes.OriginalValue = _closedNotes.CurrentValue;
			_closedNotes.Nullable = true;
			_closedNotes.IsIdentity = false;
			_closedNotes.MaxLength = 255;

			_closedDate.CurrentValue = Convert.ToDateTime(MyDateTime.MinValue);
			_closedDate.OriginalValue = _closedDate.CurrentValue;
			_closedDate.Nullable = true;
			_closedDate.IsIdentity = false;

			_closedBy.CurrentValue = Convert.ToString(String.Empty);
			_closedBy.OriginalValue = _closedBy.CurrentValue;
			_closedBy.Nullable = true;
			_closedBy.IsIdentity = false;
			_closedBy.MaxLength = 30;

			_loginName.CurrentValue = Convert.ToString(String.Empty);
			_loginName.OriginalValue = _loginName.CurrentValue;
			// LoginName is non-nullable, so it must be set to a non-blank value of at most 30
			// characters before any insert or update.
			_loginName.Nullable = false;
			_loginName.IsIdentity = false;
			_loginName.MaxLength = 30;

			_recordTimeStamp.CurrentValue = Convert.ToDateTime(MyDateTime.MinValue);
			_recordTimeStamp.OriginalValue = _recordTimeStamp.CurrentValue;
			// This date is non-nullable, so ValidateField rejects the minimum default and the
			// caller must assign a timestamp before saving.
			_recordTimeStamp.Nullable = false;
			_recordTimeStamp.IsIdentity = false;

		}
    	#endregion

		#region SqlCommand Initialization
		/// <summary>
		/// InitInsertCommand
		/// </summary>
		/// <param name="cmd">cmd</param>
		private void InitInsertCommand(System.Data.OleDb.OleDbCommand cmd)
		{
			// OLE DB binds ? placeholders by position, not by the parameter names, so the
			// AddWithValue calls must follow the column order. The key column is left out because
			// Update reads it back afterwards.
			string sqlInsert = "INSERT INTO FCSupplierInvoiceQuery (SupplierInvoiceID,QueryNotes,IsLogged,LoggedDate,LoggedBy,IsClosed,ClosedNotes,ClosedDate,ClosedBy,LoginName,RecordTimeStamp) Values (?,?,?,?,?,?,?,?,?,?,?)";
			cmd.Parameters.Clear();
			cmd.Parameters.AddWithValue("@SupplierInvoiceID", Convert.ToInt32(_supplierInvoiceID.CurrentValue));
			cmd.Parameters.AddWithValue("@QueryNotes", Convert.ToString(_queryNotes.CurrentValue));
			cmd.Parameters.AddWithValue("@IsLogged", Convert.ToBoolean(_isLogged.CurrentValue));
			cmd.Parameters.AddWithValue("@LoggedDate", ToSQLDate(_loggedDate.CurrentValue));
			cmd.Parameters.AddWithValue("@LoggedBy", Convert.ToString(_loggedBy.CurrentValue));
			cmd.Parameters.AddWithValue("@IsClosed", Convert.ToBoolean(_isClosed.CurrentValue));
			cmd.Parameters.AddWithValue("@ClosedNotes", Convert.ToString(_closedNotes.CurrentValue));
			cmd.Parameters.AddWithValue("@ClosedDate", ToSQLDate(_closedDate.CurrentValue));
			cmd.Parameters.AddWithValue("@ClosedBy", Convert.ToString(_closedBy.CurrentValue));
			cmd.Parameters.AddWithValue("@LoginName", Convert.ToString(_loginName.CurrentValue));
			cmd.Parameters.AddWithValue("@RecordTimeStamp", ToSQLDate(_recordTimeStamp.CurrentValue));
			cmd.CommandText = sqlInsert;
		}

		/// <summary>
		/// InitUpdateCommand
		/// </summary>
		/// <param name="cmd">cmd</param>
		private void InitUpdateCommand(System.Data.OleDb.OleDbCommand cmd)
		{
			// The positional rule applies here as well, which is why the key parameter is added
			// last to match the WHERE clause.
			string sqlUpdate = @"UPDATE FCSupplierInvoiceQuery Set SupplierInvoiceID=?, QueryNotes=?, IsLogged=?, LoggedDate=?, LoggedBy=?, IsClosed=?, ClosedNotes=?, ClosedDate=?, ClosedBy=?, LoginName=?, RecordTimeStamp=? where SupplierInvoiceQuerytID=?";
			cmd.Parameters.Clear();
			cmd.Parameters.AddWithValue("@SupplierInvoiceID", Convert.ToInt32(_supplierInvoiceID.CurrentValue));
			cmd.Parameters.AddWithValue("@QueryNotes", Convert.ToString(_queryNotes.CurrentValue));
			cmd.Parameters.AddWithValue("@IsLogged", Convert.ToBoolean(_isLogged.CurrentValue));
			cmd.Parameters.AddWithValue("@LoggedDate", ToSQLDate(_loggedDate.CurrentValue));
			cmd.Parameters.AddWithValue("@LoggedBy", Convert.ToString(_loggedBy.CurrentValue));
			cmd.Parameters.AddWithValue("@IsClosed", Convert.ToBoolean(_isClosed.CurrentValue));
			cmd.Parameters.AddWithValue("@ClosedNotes", Convert.ToString(_closedNotes.CurrentValue));
			cmd.Parameters.AddWithValue("@ClosedDate", ToSQLDate(_closedDate.CurrentValue));
			cmd.Parameters.AddWithValue("@ClosedBy", Convert.ToString(_closedBy.CurrentValue));
			cmd.Parameters.AddWithValue("@LoginName", Convert.ToString(_loginName.CurrentValue));
			cmd.Parameters.AddWithValue("@RecordTimeStamp", ToSQLDate(_recordTimeStamp.CurrentValue));
			cmd.Parameters.AddWithValue("@SupplierInvoiceQuerytID", Convert.ToInt32(_supplierInvoiceQuerytID.CurrentValue));
			cmd.CommandText = sqlUpdate;
		}
			
		/// <summary>
		/// InitDeleteCommand
		/// </summary>
		/// <param name="cmd">cmd</param>
		private void InitDeleteCommand(System.Data.OleDb.OleDbCommand cmd)
		{
			string sqlDelete = @"Delete from {0} where {1}={2}";
			// The key is written into the SQL text directly rather than passed as a parameter, so
			// this command carries no parameters.
			sqlDelete = string.Format(sqlDelete, TABLE_NAME, FIELD_SUPPLIERINVOICEQUERYTID, _supplierInvoiceQuerytID.CurrentValue.ToString());
			cmd.CommandText = sqlDelete;
		}
		#endregion

		#region SQLFormat
		private string FormatSQLDate(object date)
		{
			return(Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss"));
		}
		private DateTime ToSQLDate(object date)
		{
			DateTime value = Convert.ToDateTime(date);
			// Ticks past the whole second are removed. For example, 10:15:30.750 holds 7,500,000
			// extra ticks, and taking them off gives 10:15:30.000.
			return value.AddTicks(-(value.Ticks % TimeSpan.TicksPerSecond));
		}
		private string FormatSQLString(object value)
		{
			if (value == null)
				return string.Empty;
			
			return FormatSQLString(value.ToString());
		}
		private string FormatSQLString(string value)
		{
			// Each single quote is doubled, so O'Neil becomes O''Neil.
			value = value.Replace("'", "''");
			return value;
		}
    	#endregion	

	}
	#endregion
}
