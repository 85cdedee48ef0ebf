/*
 * Maps one row of the FCQueryTransaction table onto an object whose typed properties read and
 * write DataField holders kept in the base class's _fields collection. The constructor registers
 * every field, then gives each a typed default, a nullability flag and, for strings, a length
 * limit. Setters report real changes through DataStateChanged. Populate copies a reader row into
 * both current and original values and marks the row Unchanged. Update turns the row state into an
 * INSERT, UPDATE or DELETE on the base connection's active connection and transaction, and after
 * an insert reads the new key back into QueryTransactionID.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Data.SqlClient;
using System.Collections.Generic;
using Obtaza.Data.Core;
using Obtaza.CodeBase;
namespace Obtaza.PrideLia.Franchise.PersistentObjects
{
	/// <summary>
	/// Works through members supplied by OleDbBaseDataObject: _fields, _dataRowState,
	/// _serverConnection and DataStateChanged; Populate and Update override that base class.
	/// </summary>
	public class PersistentFCQueryTransaction : OleDbBaseDataObject
	{

        #region "Field Name Definition"
		/// <summary>
		/// The table name is FCQueryTransaction.
		/// </summary>
        public const string TABLE_NAME = "[FCQueryTransaction]";
		/// <summary>
		/// QueryTransactionID(System.Int32) 
		/// </summary>
		public const string FIELD_QUERYTRANSACTIONID = "QueryTransactionID";
		/// <summary>
		/// SupplierInvoiceID(System.Int32) 
		/// </summary>
		public const string FIELD_SUPPLIERINVOICEID = "SupplierInvoiceID";
		/// <summary>
		/// ShopID(System.Int32) 
		/// </summary>
		public const string FIELD_SHOPID = "ShopID";
		/// <summary>
		/// SupplierCode(System.String) 
		/// </summary>
		public const string FIELD_SUPPLIERCODE = "SupplierCode";
		/// <summary>
		/// DocumentTypeID(System.Int32) 
		/// </summary>
		public const string FIELD_DOCUMENTTYPEID = "DocumentTypeID";
		/// <summary>
		/// DocumentNumber(System.String) 
		/// </summary>
		public const string FIELD_DOCUMENTNUMBER = "DocumentNumber";
		/// <summary>
		/// QueryNotes(System.String) 
		/// </summary>
		public const string FIELD_QUERYNOTES = "QueryNotes";
		/// <summary>
		/// IsLogged(System.Boolean) 
		/// </summary>
		public const string FIELD_ISLOGGED = "IsLogged";
		/// <summary>
		/// LoggedDate(System.DateTime) 
		/// </summary>
		public const string FIELD_LOGGEDDATE = "LoggedDate";
		/// <summary>
		/// LoggedBy(System.String) 
		/// </summary>
		public const string FIELD_LOGGEDBY = "LoggedBy";
		/// <summary>
		/// IsClosed(System.Boolean) 
		/// </summary>
		public const string FIELD_ISCLOSED = "IsClosed";
		/// <summary>
		/// ClosedNotes(System.String) 
		/// </summary>
		public const string FIELD_CLOSEDNOTES = "ClosedNotes";
		/// <summary>
		/// ClosedDate(System.DateTime) 
		/// </summary>
		public const string FIELD_CLOSEDDATE = "ClosedDate";
		/// <summary>
		/// ClosedBy(System.String) 
		/// </summary>
		public const string FIELD_CLOSEDBY = "ClosedBy";
		/// <summary>
		/// LoginName(System.String) 
		/// </summary>
		public const string FIELD_LOGINNAME = "LoginName";
		/// <summary>
		/// RecordTimeStamp(System.DateTime) 
		/// </summary>
		public const string FIELD_RECORDTIMESTAMP = "RecordTimeStamp";

		// The names the business objects read: TableName, PK_NAME and the FIELD_ names they use.
		public const string TableName = TABLE_NAME;
		/// <summary>
		/// The key column that Update's WHERE clause and the delete statement filter on, and that
		/// InitInsertCommand leaves out of its column list.
		/// </summary>
		public const string PK_NAME = FIELD_QUERYTRANSACTIONID;
		/// <summary>
		/// Mixed-case alias that holds the same column name as FIELD_SUPPLIERINVOICEID.
		/// </summary>
		public const string FIELD_SupplierInvoiceID = FIELD_SUPPLIERINVOICEID;
		#endregion

		#region "Fields"
		/// <summary>
		/// The key field is the only one built with true as the third argument; SetDefaults later
		/// sets IsIdentity false for it, as for every other field.
		/// </summary>
		protected DataField		_queryTransactionID = new DataField(FIELD_QUERYTRANSACTIONID, typeof(System.Int32), true);
		/// <summary>
		/// Fields are declared in the same order InitializeDataFieldCollection registers them,
		/// which is the order ValidateField reports problems in.
		/// </summary>
		protected DataField		_supplierInvoiceID = new DataField(FIELD_SUPPLIERINVOICEID, typeof(System.Int32),false);
		protected DataField		_shopID = new DataField(FIELD_SHOPID, typeof(System.Int32),false);
		protected DataField		_supplierCode = new DataField(FIELD_SUPPLIERCODE, typeof(System.String),false);
		protected DataField		_documentTypeID = new DataField(FIELD_DOCUMENTTYPEID, typeof(System.Int32),false);
		protected DataField		_documentNumber = new DataField(FIELD_DOCUMENTNUMBER, typeof(System.String),false);
		protected DataField		_queryNotes = new DataField(FIELD_QUERYNOTES, typeof(System.String),false);
		/// <summary>
		/// Logging and closing are kept as separate flag, date and name fields; nothing in this
		/// class ties IsLogged to LoggedDate or IsClosed to ClosedDate.
		/// </summary>
		protected DataField		_isLogged = new DataField(FIELD_ISLOGGED, typeof(System.Boolean),false);
		protected DataField		_loggedDate = new DataField(FIELD_LOGGEDDATE, typeof(System.DateTime),false);
		protected DataField		_loggedBy = new DataField(FIELD_LOGGEDBY, typeof(System.String),false);
		protected DataField		_isClosed = new DataField(FIELD_ISCLOSED, typeof(System.Boolean),false);
		protected DataField		_closedNotes = new DataField(FIELD_CLOSEDNOTES, typeof(System.String),false);
		protected DataField		_closedDate = new DataField(FIELD_CLOSEDDATE, typeof(System.DateTime),false);
		protected DataField		_closedBy = new DataField(FIELD_CLOSEDBY, typeof(System.String),false);
		protected DataField		_loginName = new DataField(FIELD_LOGINNAME, typeof(System.String),false);
		protected DataField		_recordTimeStamp = new DataField(FIELD_RECORDTIMESTAMP, typeof(System.DateTime),false);
		#endregion

		#region "Constructors"
		/// <summary>
		/// Default Constructor
		/// </summary>
		public PersistentFCQueryTransaction()
		{
            // Field initializers have already run, so every DataField exists here. Registering
            // them fills _fields, the list ValidateField walks; a field left out would never be
            // validated.
            InitializeDataFieldCollection();
			// Runs after registration and gives each field a typed starting value equal to its
			// original value, plus the Nullable and MaxLength settings that ValidateField reads.
			SetDefaults();
		}
		#endregion  // Constructors


		#region "Properties"
		/// <summary>
		/// Every property follows one pattern: the getter converts CurrentValue to the property
		/// type, and the setter compares, stores and flags the field.
		/// </summary>
		public int QueryTransactionID
		{
			get
			{
				return Convert.ToInt32(_queryTransactionID.CurrentValue);
			}
			set
			{
                // create an entry in the data state change table
				if(Convert.ToInt32(_queryTransactionID.CurrentValue) != value)
				{
					// DataStateChanged is called only when the new value differs; assigning 5 when
					// CurrentValue already converts to 5 skips the call.
					DataStateChanged(DataRowState.Modified, FIELD_QUERYTRANSACTIONID);
				}
				_queryTransactionID.CurrentValue = Convert.ToInt32(value);
				// IsDirty is set even when the value did not change, so re-assigning the same
				// number still marks the field dirty without a state change call.
				_queryTransactionID.IsDirty = true;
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
                // create an entry in the data state change table
				if(Convert.ToInt32(_supplierInvoiceID.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_SUPPLIERINVOICEID);
				}
				_supplierInvoiceID.CurrentValue = Convert.ToInt32(value);
				_supplierInvoiceID.IsDirty = true;
			}
		}
		public int ShopID
		{
			get
			{
				return Convert.ToInt32(_shopID.CurrentValue);
			}
			set
			{
                // create an entry in the data state change table
				if(Convert.ToInt32(_shopID.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_SHOPID);
				}
				_shopID.CurrentValue = Convert.ToInt32(value);
				_shopID.IsDirty = true;
			}
		}
		/// <summary>
		/// The != test on strings is ordinal and case-sensitive, so changing "ab" to "AB" counts as
		/// a modification.
		/// </summary>
		public string SupplierCode
		{
			get
			{
				return Convert.ToString(_supplierCode.CurrentValue);
			}
			set
			{
                // create an entry in the data state change table
				if(Convert.ToString(_supplierCode.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_SUPPLIERCODE);
				}
				_supplierCode.CurrentValue = Convert.ToString(value);
				_supplierCode.IsDirty = true;
			}
		}
		public int DocumentTypeID
		{
			get
			{
				return Convert.ToInt32(_documentTypeID.CurrentValue);
			}
			set
			{
                // create an entry in the data state change table
				if(Convert.ToInt32(_documentTypeID.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_DOCUMENTTYPEID);
				}
				_documentTypeID.CurrentValue = Convert.ToInt32(value);
				_documentTypeID.IsDirty = true;
			}
		}
		public string DocumentNumber
		{
			get
			{
				return Convert.ToString(_documentNumber.CurrentValue);
			}
			set
			{
                // create an entry in the data state change table
				if(Convert.ToString(_documentNumber.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_DOCUMENTNUMBER);
				}
				_documentNumber.CurrentValue = Convert.ToString(value);
				_documentNumber.IsDirty = true;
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
                // create an entry in the data state change table
				if(Convert.ToString(_queryNotes.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_QUERYNOTES);
				}
				_queryNotes.CurrentValue = Convert.ToString(value);
				_queryNotes.IsDirty = true;
			}
		}
		/// <summary>
		/// Booleans compare by value; Convert.ToBoolean in the getter turns whatever Populate
		/// stored from the reader into a bool.
		/// </summary>
		public bool IsLogged
		{
			get
			{
				return Convert.ToBoolean(_isLogged.CurrentValue);
			}
			set
			{
                // create an entry in the data state change table
				if(Convert.ToBoolean(_isLogged.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_ISLOGGED);
				}
				_isLogged.CurrentValue = Convert.ToBoolean(value);
				_isLogged.IsDirty = true;
			}
		}
		/// <summary>
		/// DateTime comparison uses full tick precision, but Update writes dates truncated to whole
		/// seconds by SQLDateValue. Moving 10:15:30.200 to 10:15:30.900 therefore counts as a
		/// change, even though the stored value ends up the same.
		/// </summary>
		public DateTime LoggedDate
		{
			get
			{
				return Convert.ToDateTime(_loggedDate.CurrentValue);
			}
			set
			{
                // create an entry in the data state change table
				if(Convert.ToDateTime(_loggedDate.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_LOGGEDDATE);
				}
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
                // create an entry in the data state change table
				if(Convert.ToString(_loggedBy.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_LOGGEDBY);
				}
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
                // create an entry in the data state change table
				if(Convert.ToBoolean(_isClosed.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_ISCLOSED);
				}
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
                // create an entry in the data state change table
				if(Convert.ToString(_closedNotes.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_CLOSEDNOTES);
				}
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
                // create an entry in the data state change table
				if(Convert.ToDateTime(_closedDate.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_CLOSEDDATE);
				}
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
                // create an entry in the data state change table
				if(Convert.ToString(_closedBy.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_CLOSEDBY);
				}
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
                // create an entry in the data state change table
				if(Convert.ToString(_loginName.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_LOGINNAME);
				}
				_loginName.CurrentValue = Convert.ToString(value);
				_loginName.IsDirty = true;
			}
		}
		/// <summary>
		/// RecordTimeStamp is non-nullable and starts at MyDateTime.MinValue, so ValidateField
		/// rejects an insert or update until a real time is assigned here.
		/// </summary>
		public DateTime RecordTimeStamp
		{
			get
			{
				return Convert.ToDateTime(_recordTimeStamp.CurrentValue);
			}
			set
			{
                // create an entry in the data state change table
				if(Convert.ToDateTime(_recordTimeStamp.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_RECORDTIMESTAMP);
				}
				_recordTimeStamp.CurrentValue = Convert.ToDateTime(value);
				_recordTimeStamp.IsDirty = true;
			}
		}
		#endregion


		#region "Functions - Database Related"

		/// <summary>
		/// Populate the object with values read from the database.
		/// </summary>
		protected override void Populate(OleDbDataReader reader)
		{
			// A DBNull column is skipped, so that field keeps its existing value, which on a fresh
			// object is the SetDefaults value. Non-null columns set both CurrentValue and
			// OriginalValue to the raw reader value, so a freshly read field matches its original.
			if(reader[FIELD_QUERYTRANSACTIONID] != System.DBNull.Value)
			{
				_queryTransactionID.CurrentValue = reader[FIELD_QUERYTRANSACTIONID];
				_queryTransactionID.OriginalValue = reader[FIELD_QUERYTRANSACTIONID];
			}
			if(reader[FIELD_SUPPLIERINVOICEID] != System.DBNull.Value)
			{
				_supplierInvoiceID.CurrentValue = reader[FIELD_SUPPLIERINVOICEID];
				_supplierInvoiceID.OriginalValue = reader[FIELD_SUPPLIERINVOICEID];
			}
			if(reader[FIELD_SHOPID] != System.DBNull.Value)
			{
				_shopID.CurrentValue = reader[FIELD_SHOPID];
				_shopID.OriginalValue = reader[FIELD_SHOPID];
			}
			if(reader[FIELD_SUPPLIERCODE] != System.DBNull.Value)
			{
				_supplierCode.CurrentValue = reader[FIELD_SUPPLIERCODE];
				_supplierCode.OriginalValue = reader[FIELD_SUPPLIERCODE];
			}
			if(reader[FIELD_DOCUMENTTYPEID] != System.DBNull.Value)
			{
				_documentTypeID.CurrentValue = reader[FIELD_DOCUMENTTYPEID];
				_documentTypeID.OriginalValue = reader[FIELD_DOCUMENTTYPEID];
			}
			if(reader[FIELD_DOCUMENTNUMBER] != System.DBNull.Value)
			{
				_documentNumber.CurrentValue = reader[FIELD_DOCUMENTNUMBER];
				_documentNumber.OriginalValue = reader[FIELD_DOCUMENTNUMBER];
			}
			if(reader[FIELD_QUERYNOTES] != System.DBNull.Value)
			{
				_queryNotes.CurrentValue = reader[FIELD_QUERYNOTES];
				_queryNotes.OriginalValue = reader[FIELD_QUERYNOTES];
			}
			if(reader[FIELD_ISLOGGED] != System.DBNull.Value)
			{
				_isLogged.CurrentValue = reader[FIELD_ISLOGGED];
				_isLogged.OriginalValue = reader[FIELD_ISLOGGED];
			}
			if(reader[FIELD_LOGGEDDATE] != System.DBNull.Value)
			{
				_loggedDate.CurrentValue = reader[FIELD_LOGGEDDATE];
				_loggedDate.OriginalValue = reader[FIELD_LOGGEDDATE];
			}
			if(reader[FIELD_LOGGEDBY] != System.DBNull.Value)
			{
				_loggedBy.CurrentValue = reader[FIELD_LOGGEDBY];
				_loggedBy.OriginalValue = reader[FIELD_LOGGEDBY];
			}
			if(reader[FIELD_ISCLOSED] != System.DBNull.Value)
			{
				_isClosed.CurrentValue = reader[FIELD_ISCLOSED];
				_isClosed.OriginalValue = reader[FIELD_ISCLOSED];
			}
			if(reader[FIELD_CLOSEDNOTES] != System.DBNull.Value)
			{
				_closedNotes.CurrentValue = reader[FIELD_CLOSEDNOTES];
				_closedNotes.OriginalValue = reader[FIELD_CLOSEDNOTES];
			}
			if(reader[FIELD_CLOSEDDATE] != System.DBNull.Value)
			{
				_closedDate.CurrentValue = reader[FIELD_CLOSEDDATE];
				_closedDate.OriginalValue = reader[FIELD_CLOSEDDATE];
			}
			if(reader[FIELD_CLOSEDBY] != System.DBNull.Value)
			{
				_closedBy.CurrentValue = reader[FIELD_CLOSEDBY];
				_closedBy.OriginalValue = reader[FIELD_CLOSEDBY];
			}
			if(reader[FIELD_LOGINNAME] != System.DBNull.Value)
			{
				_loginName.CurrentValue = reader[FIELD_LOGINNAME];
				_loginName.OriginalValue = reader[FIELD_LOGINNAME];
			}
			if(reader[FIELD_RECORDTIMESTAMP] != System.DBNull.Value)
			{
				_recordTimeStamp.CurrentValue = reader[FIELD_RECORDTIMESTAMP];
				_recordTimeStamp.OriginalValue = reader[FIELD_RECORDTIMESTAMP];
			}
			// Marks the row clean, so a later Update returns at once until a setter calls
			// DataStateChanged; the IsDirty flags on the fields are not touched here.
			_dataRowState = DataRowState.Unchanged;
		}

		/// <summary>
		/// Insert or Update the object in the database.
		/// </summary>
		public override void Update()
		{

			// Unchanged rows issue no SQL at all, including rows just filled by Populate.
			if(_dataRowState == DataRowState.Unchanged ) return;	// nothing to do

			// Construct SQL statement based on the given condition
            using (OleDbCommand cmd = new OleDbCommand())
            {
                // Casts the base connection's active connection and transaction to the OleDb
                // types, so the command joins whatever transaction the caller opened; the casts
                // require an OleDb connection.
                cmd.Connection = (OleDbConnection)_serverConnection.ActiveConnection;
                cmd.CommandType = CommandType.Text;
                cmd.Transaction = (OleDbTransaction)_serverConnection.ActiveTransaction;

                // Row state chooses the statement. Added and Modified rows are validated first, so
                // a validation exception is thrown before any SQL runs and the row state stays as
                // it was.
                if (_dataRowState == DataRowState.Added)
                {
                    ValidateField();
                    InitInsertCommand(cmd);
                }
                else if (_dataRowState == DataRowState.Modified)
                {
                    ValidateField();
                    InitUpdateCommand(cmd);
                }
                else if (_dataRowState == DataRowState.Deleted)
                {
                    // Deletes skip validation because only the key value is used.
                    InitDeleteCommand(cmd);
                }

                // Execute the SQL command
                cmd.ExecuteNonQuery();

                // If ExecuteNonQuery throws, control never reaches this point or the reset below,
                // so the row keeps its Added, Modified or Deleted state and Update can be called
                // again.
                if (_dataRowState == DataRowState.Added)
                {
                    // Reuses the same command, and so the same connection and transaction, so
                    // @@IDENTITY returns the key the insert just generated.
                    cmd.CommandText = "SELECT @@IDENTITY;";
                    // The key comes back as a string and is stored that way; the
                    // QueryTransactionID getter converts it, so "42" reads as 42.
                    _queryTransactionID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
                }
            }
			// Reached only after the SQL succeeded. A deleted row also ends up Unchanged, so a
			// second Update call does nothing.
			_dataRowState = DataRowState.Unchanged;
		}

		#endregion

		#region "Functions - Base class Abstract functions"
		/// <summary>
		/// Add DataField to Collection.
		/// </summary>
		protected virtual void OnAddingDataFieldToCollection(DataField field)
		{
			// Virtual hook called once per field during construction; an override decides what
			// enters _fields and therefore what ValidateField checks.
			_fields.Add(field);
		}
		/// <summary>
		/// Initialize Data Field Collection.
		/// </summary>
		protected void InitializeDataFieldCollection()
		{
			// Sixteen fields are registered, including the key, and each is registered once.
			OnAddingDataFieldToCollection(_queryTransactionID);
			OnAddingDataFieldToCollection(_supplierInvoiceID);
			OnAddingDataFieldToCollection(_shopID);
			OnAddingDataFieldToCollection(_supplierCode);
			OnAddingDataFieldToCollection(_documentTypeID);
			OnAddingDataFieldToCollection(_documentNumber);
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
		/// <summary>
		/// Validate if all required fields have been populated.
		/// </summary>
		protected virtual void ValidateField()
		{
			// Collects every problem before throwing, so one AvValidationException lists all
			// failures rather than stopping at the first.
			bool throwMissingError = false;
			List<AvDataException> invalidDataList = new List<AvDataException>();

			foreach(DataField field in _fields)
			{
				// Required-value checks apply only to non-nullable strings and DateTimes.
				// Non-nullable ints and booleans are never checked, so a SupplierInvoiceID of 0
				// passes.
				if(!field.Nullable)
				{
					if(field.DataType == typeof(string))
					{
						// A string of only spaces counts as missing because of Trim. A fresh
						// object with no strings or timestamp set has four missing strings
						// (SupplierCode, DocumentNumber, QueryNotes, LoginName) and an invalid
						// RecordTimeStamp, giving five entries.
						if(field.CurrentValue.ToString().Trim() == string.Empty)
						{
							throwMissingError = true;
							invalidDataList.Add(new AvMissingDataException(field));
                        }
                    }
					else if(field.DataType == typeof(DateTime))
					{
						// Casts CurrentValue straight to DateTime, so the stored object must be a
						// boxed DateTime.
						if( MyDateTime.IsMinValue( (DateTime) field.CurrentValue) )
						{
							throwMissingError = true;
							invalidDataList.Add(new AvInvalidDataException(field));
						}
                    }

                }
				// verify that a string value does not exceed MaxLength
				if(field.DataType == typeof(string))
				{
					// A MaxLength of -1 skips the check. The length test also runs for nullable
					// strings, so an over-long LoggedBy is rejected even though it may be empty.
					if(field.MaxLength != -1)
					{
						string value =  field.CurrentValue.ToString(); 
						// Example: SupplierCode has MaxLength 8, so "ABCDEFGHI", with 9
						// characters, adds an AvDataOverflowException.
						if(value.Length > field.MaxLength)
						{
							throwMissingError = true;
							invalidDataList.Add(new AvDataOverflowException(field));
						}
                    }
                }
            }
			if(throwMissingError)
			{
				// The exception carries the operation name, the bracketed table name and the
				// collected list.
				throw new AvValidationException("Update", TABLE_NAME, invalidDataList);
			}
		}
		#endregion


		#region "Functions - PersistentObject Specific"
		/// <summary>
		/// Each field gets a typed starting value equal to its original value, so a new object does
		/// not differ from its original. LoggedDate, LoggedBy, ClosedNotes, ClosedDate and ClosedBy
		/// are nullable; every other field is not.
		/// </summary>
		private void SetDefaults()
		{
			_queryTransactionID.CurrentValue = Convert.ToInt32(0);
			_queryTransactionID.OriginalValue = _queryTransactionID.CurrentValue;
			_queryTransactionID.Nullable = false;
			// IsIdentity is false for the key as well; the INSERT leaves the key out through its
			// own column list, not through this flag.
			_queryTransactionID.IsIdentity = false;
			_supplierInvoiceID.CurrentValue = Convert.ToInt32(0);
			_supplierInvoiceID.OriginalValue = _supplierInvoiceID.CurrentValue;
			_supplierInvoiceID.Nullable = false;
			_supplierInvoiceID.IsIdentity = false;
			_shopID.CurrentValue = Convert.ToInt32(0);
			_shopID.OriginalValue = _shopID.CurrentValue;
			_shopID.Nullable = false;
			_shopID.IsIdentity = false;
			_supplierCode.CurrentValue = Convert.ToString(string.Empty);
			_supplierCode.OriginalValue = _supplierCode.CurrentValue;
			_supplierCode.Nullable = false;
			_supplierCode.IsIdentity = false;
			// MaxLength is set only on string fields, at 8, 20, 255 or 30 characters;
			// ValidateField enforces these limits.
			_supplierCode.MaxLength = 8;
			_documentTypeID.CurrentValue = Convert.ToInt32(0);
			_documentTypeID.OriginalValue = _documentTypeID.CurrentValue;
			_documentTypeID.Nullable = false;
			_documentTypeID.IsIdentity = false;
			_documentNumber.CurrentValue = Convert.ToString(string.Empty);
			_documentNumber.OriginalValue = _documentNumber.CurrentValue;
			_documentNumber.Nullable = false;
			_documentNumber.IsIdentity = false;
			_documentNumber.MaxLength = 20;
			_queryNotes.CurrentValue = Convert.ToString(string.Empty);
			_queryNotes.OriginalValue = _queryNotes.CurrentValue;
			_queryNotes.Nullable = false;
			_queryNotes.IsIdentity = false;
			_queryNotes.MaxLength = 255;
			_isLogged.CurrentValue = Convert.ToBoolean(false);
			_isLogged.OriginalValue = _isLogged.CurrentValue;
			_isLogged.Nullable = false;
			_isLogged.IsIdentity = false;
			// Nullable dates start at MyDateTime.MinValue. Because they are nullable they pass
			// validation, but AddFieldParameters still sends that date value rather than DBNull.
			_loggedDate.CurrentValue = Convert.ToDateTime(MyDateTime.MinValue);
			_loggedDate.OriginalValue = _loggedDate.CurrentValue;
			_loggedDate.Nullable = true;
			_loggedDate.IsIdentity = false;
			_loggedBy.CurrentValue = Convert.ToString(string.Empty);
			_loggedBy.OriginalValue = _loggedBy.CurrentValue;
			_loggedBy.Nullable = true;
			_loggedBy.IsIdentity = false;
			_loggedBy.MaxLength = 30;
			_isClosed.CurrentValue = Convert.ToBoolean(false);
			_isClosed.OriginalValue = _isClosed.CurrentValue;
			_isClosed.Nullable = false;
			_isClosed.IsIdentity = false;
			_closedNotes.CurrentValue = Convert.ToString(string.Empty);
			_closedNotes.OriginalValue = _closedNotes.CurrentValue;
			_closedNotes.Nullable = true;
			_closedNotes.IsIdentity = false;
			_closedNotes.MaxLength = 255;
			_closedDate.CurrentValue = Convert.ToDateTime(MyDateTime.MinValue);
			_closedDate.OriginalValue = _closedDate.CurrentValue;
			_closedDate.Nullable = true;
			_closedDate.IsIdentity = false;
			_closedBy.CurrentValue = Convert.ToString(string.Empty);
			_closedBy.OriginalValue = _closedBy.CurrentValue;
			_closedBy.Nullable = true;
			_closedBy.IsIdentity = false;
			_closedBy.MaxLength = 30;
			_loginName.CurrentValue = Convert.ToString(string.Empty);
			_loginName.OriginalValue = _loginName.CurrentValue;
			_loginName.Nullable = false;
			_loginName.IsIdentity = false;
			_loginName.MaxLength = 30;
			_recordTimeStamp.CurrentValue = Convert.ToDateTime(MyDateTime.MinValue);
			_recordTimeStamp.OriginalValue = _recordTimeStamp.CurrentValue;
			_recordTimeStamp.Nullable = false;
			_recordTimeStamp.IsIdentity = false;
		}

		/// <summary>
		/// Initialize INSERT DB Command
		/// </summary>
		private void InitInsertCommand(OleDbCommand cmd)
		{
			// The key column is left out so the database assigns it. OleDb binds ? placeholders by
			// position, not by the @ names, so AddFieldParameters must add values in exactly this
			// column order.
			string sql = "INSERT INTO FCQueryTransaction (SupplierInvoiceID,ShopID,SupplierCode,DocumentTypeID,DocumentNumber,QueryNotes,IsLogged,LoggedDate,LoggedBy,IsClosed,ClosedNotes,ClosedDate,ClosedBy,LoginName,RecordTimeStamp) Values (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)";
			cmd.CommandText = sql;
			// Clears the parameters so the list holds only this statement's fifteen values.
			cmd.Parameters.Clear();
			AddFieldParameters(cmd);
		}
		private void InitUpdateCommand(OleDbCommand cmd)
		{
			// Uses the same fifteen columns, in the same order as the INSERT, followed by the key
			// for the WHERE clause, for sixteen placeholders in all.
			string sql = "UPDATE FCQueryTransaction Set SupplierInvoiceID=?, ShopID=?, SupplierCode=?, DocumentTypeID=?, DocumentNumber=?, QueryNotes=?, IsLogged=?, LoggedDate=?, LoggedBy=?, IsClosed=?, ClosedNotes=?, ClosedDate=?, ClosedBy=?, LoginName=?, RecordTimeStamp=? where QueryTransactionID=?";
			cmd.CommandText = sql;
			cmd.Parameters.Clear();
			AddFieldParameters(cmd);
			// Added last to line up with the trailing ? in the WHERE clause.
			cmd.Parameters.AddWithValue("@" + FIELD_QUERYTRANSACTIONID, Convert.ToInt32(_queryTransactionID.CurrentValue));
		}
		private void AddFieldParameters(OleDbCommand cmd)
		{
			// Adds fifteen values in the column order of both statements; moving a line here
			// changes which column receives which value.
			cmd.Parameters.AddWithValue("@" + FIELD_SUPPLIERINVOICEID, Convert.ToInt32(_supplierInvoiceID.CurrentValue));
			cmd.Parameters.AddWithValue("@" + FIELD_SHOPID, Convert.ToInt32(_shopID.CurrentValue));
			cmd.Parameters.AddWithValue("@" + FIELD_SUPPLIERCODE, Convert.ToString(_supplierCode.CurrentValue));
			cmd.Parameters.AddWithValue("@" + FIELD_DOCUMENTTYPEID, Convert.ToInt32(_documentTypeID.CurrentValue));
			cmd.Parameters.AddWithValue("@" + FIELD_DOCUMENTNUMBER, Convert.ToString(_documentNumber.CurrentValue));
			cmd.Parameters.AddWithValue("@" + FIELD_QUERYNOTES, Convert.ToString(_queryNotes.CurrentValue));
			cmd.Parameters.AddWithValue("@" + FIELD_ISLOGGED, Convert.ToBoolean(_isLogged.CurrentValue));
			// Dates pass through SQLDateValue, so milliseconds are dropped before they reach the
			// database.
			cmd.Parameters.AddWithValue("@" + FIELD_LOGGEDDATE, SQLDateValue(_loggedDate.CurrentValue));
			cmd.Parameters.AddWithValue("@" + FIELD_LOGGEDBY, Convert.ToString(_loggedBy.CurrentValue));
			cmd.Parameters.AddWithValue("@" + FIELD_ISCLOSED, Convert.ToBoolean(_isClosed.CurrentValue));
			cmd.Parameters.AddWithValue("@" + FIELD_CLOSEDNOTES, Convert.ToString(_closedNotes.CurrentValue));
			cmd.Parameters.AddWithValue("@" + FIELD_CLOSEDDATE, SQLDateValue(_closedDate.CurrentValue));
			cmd.Parameters.AddWithValue("@" + FIELD_CLOSEDBY, Convert.ToString(_closedBy.CurrentValue));
			cmd.Parameters.AddWithValue("@" + FIELD_LOGINNAME, Convert.ToString(_loginName.CurrentValue));
			cmd.Parameters.AddWithValue("@" + FIELD_RECORDTIMESTAMP, SQLDateValue(_recordTimeStamp.CurrentValue));
		}
		/// <summary>
		/// Return the date truncated to whole seconds.
		/// </summary>
		private DateTime SQLDateValue(object date)
		{
			// Converts first, so any value Convert.ToDateTime accepts works here.
			DateTime d = Convert.ToDateTime(date);
			// Rebuilds the date from its parts at whole seconds, so 10:15:30.789 becomes 10:15:30.
			// The constructor used gives DateTimeKind.Unspecified.
			return new DateTime(d.Year, d.Month, d.Day, d.Hour, d.Minute, d.Second);
		}
		private void InitDeleteCommand(OleDbCommand cmd)
		{
			string sql = "Delete from {0} where {1}={2}";
			// The key is written into the text rather than bound as a parameter; as an integer it
			// renders as digits only. TABLE_NAME brings its square brackets.
			sql = string.Format( sql,	TABLE_NAME, FIELD_QUERYTRANSACTIONID, _queryTransactionID.CurrentValue.ToString() );
			cmd.CommandText = sql;
		}
		/// <summary>
		/// Format the to SQL date. return '1990-01-01 05:05:05'
		/// </summary>
		private string FormatSQLDate(object date)
		{
			// Uses a four-digit year, a zero-padded month and day, and a 24-hour clock.
			return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
		}

		/// <summary>
		/// Format the to SQL string. replace ' with '' and return result.
		/// </summary>
		private string FormatSQLString(object value)
		{
			// A null object yields an empty string instead of throwing.
			if(value == null)
			{
				return string.Empty;
			}
			// Delegates to the string overload so both overloads share one escaping rule.
			return FormatSQLString(value.ToString());
		}
		/// <summary>
		/// Format the to SQL string. replace ' with '' and return result.
		/// </summary>
		private string FormatSQLString(string value)
		{
			// Doubling each single quote keeps it literal inside a quoted SQL string: it's becomes
			// it''s.
			value = value.Replace("'", "''");
			return value;
		}
		#endregion



	}
}
