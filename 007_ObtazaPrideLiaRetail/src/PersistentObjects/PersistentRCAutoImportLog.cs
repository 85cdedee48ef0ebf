/*
 * Maps one row of the RCAutoImportLog table to an object, and provides a typed collection of those
 * objects, over OLE DB. Each column is a DataField kept in a shared field list. Setters record
 * changes, Populate copies a reader row in and marks the object unchanged, and Update turns the
 * row state into one INSERT, UPDATE or DELETE on the connection's active transaction, validating
 * first for inserts and updates. After an insert, the generated key is read back. The collection
 * loads rows by query and deletes rows by key. It gives each new item the collection's server and
 * the Added state, so the item's first Update inserts it.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Collections.Generic;

using Obtaza.Data.Core;
using Obtaza.CodeBase;

namespace Obtaza.PrideLia.Retail.PersistentObjects
{
	/// <summary>
	/// A class representing the Oledb table: RCAutoImportLog
	/// </summary>
	public class PersistentRCAutoImportLog : OleDbBaseDataObject 
	{
	    #region Constants
	    public const string TABLE_NAME = "[RCAutoImportLog]";
	    public const string FIELD_AUTOIMPORTID = "AutoImportID";
		public const string FIELD_RUNDATE = "RunDate";
		public const string FIELD_RUNBY = "RunBy";
		public const string FIELD_STATUSID = "StatusID";
		public const string FIELD_RESPONSEMESSAGE = "ResponseMessage";
		public const string FIELD_CONNECTIONSTARTED = "ConnectionStarted";
		public const string FIELD_CONNECTIONENDED = "ConnectionEnded";
        #endregion
	
        #region Fields
        /// <summary>
        /// The third argument is true only for this key field, and the key column is left out of
        /// the INSERT statement.
        /// </summary>
        protected DataField _autoImportID = new DataField(FIELD_AUTOIMPORTID, typeof(int), true);
		protected DataField _runDate = new DataField(FIELD_RUNDATE, typeof(DateTime), false);
		protected DataField _runBy = new DataField(FIELD_RUNBY, typeof(string), false);
		protected DataField _statusID = new DataField(FIELD_STATUSID, typeof(short), false);
		protected DataField _responseMessage = new DataField(FIELD_RESPONSEMESSAGE, typeof(string), false);
		protected DataField _connectionStarted = new DataField(FIELD_CONNECTIONSTARTED, typeof(DateTime), false);
		protected DataField _connectionEnded = new DataField(FIELD_CONNECTIONENDED, typeof(DateTime), false);
        #endregion

		#region Constructor
		/// <summary>
		/// Registering the fields puts them in _fields, the list that ValidateField walks;
		/// SetDefaults then gives each field its starting value, nullability and length limit.
		/// </summary>
		public PersistentRCAutoImportLog()  
		{
			// Initialize the datafields collection		
			InitializeDataFieldCollection();
			
			// Initialized the default values for a new record.
			SetDefaults();
		}
		#endregion
		
		#region Properties

        //keyfield
		public int AutoImportID 
		{
			get
			{
                // Convert.ToInt32 also accepts the numeric string that Update stores here after an
                // insert.
                return Convert.ToInt32(_autoImportID.CurrentValue);
			}
			set
			{	
				// The row is marked modified only when the value actually changes, but IsDirty is
				// set on every assignment, even when the same value is assigned again.
				if (Convert.ToInt32(_autoImportID.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_AUTOIMPORTID);
				}
				
				_autoImportID.CurrentValue = Convert.ToInt32(value);
				_autoImportID.IsDirty = true;
			}
		}
		
		
		public DateTime RunDate
		{
			get
			{
                return Convert.ToDateTime(_runDate.CurrentValue);
			}
			set
			{	
				if (Convert.ToDateTime(_runDate.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_RUNDATE);
				}
				
				_runDate.CurrentValue = Convert.ToDateTime(value);
				_runDate.IsDirty = true;
			}
		}
		
		
		/// <summary>
		/// RunBy is non-nullable and limited to 30 characters, so a blank or longer value fails
		/// validation at Update.
		/// </summary>
		public string RunBy
		{
			get
			{
				return Convert.ToString(_runBy.CurrentValue);
			}
			set
			{	
				if (Convert.ToString(_runBy.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_RUNBY);
				}
				
				_runBy.CurrentValue = Convert.ToString(value);
				_runBy.IsDirty = true;
			}
		}
		
		
		/// <summary>
		/// StatusID has no range check, because ValidateField only checks string and DateTime
		/// fields.
		/// </summary>
		public short StatusID
		{
			get
			{
                return Convert.ToInt16(_statusID.CurrentValue);
			}
			set
			{	
				if (Convert.ToInt16(_statusID.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_STATUSID);
				}
				
				_statusID.CurrentValue = Convert.ToInt16(value);
				_statusID.IsDirty = true;
			}
		}
		
		
		/// <summary>
		/// This field is nullable, so an empty message passes validation, but text longer than 255
		/// characters still fails the length check.
		/// </summary>
		public string ResponseMessage
		{
			get
			{
				return Convert.ToString(_responseMessage.CurrentValue);
			}
			set
			{	
				if (Convert.ToString(_responseMessage.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_RESPONSEMESSAGE);
				}
				
				_responseMessage.CurrentValue = Convert.ToString(value);
				_responseMessage.IsDirty = true;
			}
		}
		
		
		/// <summary>
		/// Both connection times start at MyDateTime.MinValue and are non-nullable, so
		/// ValidateField tests them with MyDateTime.IsMinValue before any insert or update.
		/// </summary>
		public DateTime ConnectionStarted
		{
			get
			{
                return Convert.ToDateTime(_connectionStarted.CurrentValue);
			}
			set
			{	
				if (Convert.ToDateTime(_connectionStarted.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_CONNECTIONSTARTED);
				}
				
				_connectionStarted.CurrentValue = Convert.ToDateTime(value);
				_connectionStarted.IsDirty = true;
			}
		}
		
		
		public DateTime ConnectionEnded
		{
			get
			{
                return Convert.ToDateTime(_connectionEnded.CurrentValue);
			}
			set
			{	
				if (Convert.ToDateTime(_connectionEnded.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_CONNECTIONENDED);
				}
				
				_connectionEnded.CurrentValue = Convert.ToDateTime(value);
				_connectionEnded.IsDirty = true;
			}
		}
		
        #endregion
        
        #region Methods


        /// <summary>
        /// Sets both the current and the original value from the row. A DBNull column leaves the
        /// field at its SetDefaults value, so a null ResponseMessage reads back as an empty string.
        /// </summary>
        protected override void Populate(OleDbDataReader reader)
        {
            if (reader[FIELD_AUTOIMPORTID] != DBNull.Value)
            {
            	_autoImportID.CurrentValue = reader[FIELD_AUTOIMPORTID];
                _autoImportID.OriginalValue = reader[FIELD_AUTOIMPORTID];
            }
            if (reader[FIELD_RUNDATE] != DBNull.Value)
            {
            	_runDate.CurrentValue = reader[FIELD_RUNDATE];
                _runDate.OriginalValue = reader[FIELD_RUNDATE];
            }
            if (reader[FIELD_RUNBY] != DBNull.Value)
            {
            	_runBy.CurrentValue = reader[FIELD_RUNBY];
                _runBy.OriginalValue = reader[FIELD_RUNBY];
            }
            if (reader[FIELD_STATUSID] != DBNull.Value)
            {
            	_statusID.CurrentValue = reader[FIELD_STATUSID];
                _statusID.OriginalValue = reader[FIELD_STATUSID];
            }
            if (reader[FIELD_RESPONSEMESSAGE] != DBNull.Value)
            {
            	_responseMessage.CurrentValue = reader[FIELD_RESPONSEMESSAGE];
                _responseMessage.OriginalValue = reader[FIELD_RESPONSEMESSAGE];
            }
            if (reader[FIELD_CONNECTIONSTARTED] != DBNull.Value)
            {
            	_connectionStarted.CurrentValue = reader[FIELD_CONNECTIONSTARTED];
                _connectionStarted.OriginalValue = reader[FIELD_CONNECTIONSTARTED];
            }
            if (reader[FIELD_CONNECTIONENDED] != DBNull.Value)
            {
            	_connectionEnded.CurrentValue = reader[FIELD_CONNECTIONENDED];
                _connectionEnded.OriginalValue = reader[FIELD_CONNECTIONENDED];
            }
    
            // Because the object is marked unchanged, calling Update on a freshly loaded object
            // does nothing until a setter changes a value.
            _dataRowState = DataRowState.Unchanged;
        }
        
        
        /// <summary>
        /// Runs at most one statement for the current row state. It uses the server connection's
        /// active connection and transaction, so the change commits or rolls back with any
        /// transaction the caller has open.
        /// </summary>
        public override void Update() 
		{
		    if (_dataRowState == DataRowState.Unchanged)
		    {
		        return;
		    }

		    using (OleDbCommand cmd = new OleDbCommand())
		    {
			    cmd.Connection = (OleDbConnection)_serverConnection.ActiveConnection;
			    cmd.CommandType = CommandType.Text;
			    cmd.Transaction = (OleDbTransaction)_serverConnection.ActiveTransaction;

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
                    // Deletes skip validation, because only the key is used.
                    InitDeleteCommand(cmd);
                }

                // If this statement throws, the state reset below is never reached, so the row
                // keeps its pending state.
                cmd.ExecuteNonQuery();
                if (_dataRowState == DataRowState.Added)
                {
                    // Reusing the same command keeps this query on the same connection and
                    // transaction, which @@IDENTITY needs in order to return the key just
                    // generated. The key comes back as a string, which the AutoImportID getter
                    // converts.
                    cmd.CommandText = "SELECT @@IDENTITY;";
                    _autoImportID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
                }
		    }
            // This line runs for every state, Deleted included, so a second Update call issues
            // nothing.
            _dataRowState = DataRowState.Unchanged;
		}

        /// <summary>
        /// A virtual hook called once per field during construction; an override decides which
        /// fields reach _fields, and so which fields ValidateField checks.
        /// </summary>
        protected virtual void OnAddingDataFieldToCollection(DataField field)
        {
            _fields.Add(field);
        }

        protected void InitializeDataFieldCollection()
        {
            OnAddingDataFieldToCollection(_autoImportID);
            OnAddingDataFieldToCollection(_runDate);
            OnAddingDataFieldToCollection(_runBy);
            OnAddingDataFieldToCollection(_statusID);
            OnAddingDataFieldToCollection(_responseMessage);
            OnAddingDataFieldToCollection(_connectionStarted);
            OnAddingDataFieldToCollection(_connectionEnded);
        }
        /// <summary>
        /// Checks every registered field and collects every failure before throwing one
        /// AvValidationException that lists them all. For example, a new record whose RunBy is
        /// still empty adds an AvMissingDataException entry.
        /// </summary>
        protected virtual void ValidateField()
        {

            // Validate the fields
            bool            hasErrors = false;
            List<AvDataException>   exceptionList = new List<AvDataException>();

            foreach (DataField field in _fields)
            {
                if (field.Nullable == false)
                {
                    if (field.DataType == typeof(System.String))
                    {
                        // Because of the Trim, text made only of whitespace counts as missing.
                        if (Convert.ToString(field.CurrentValue).Trim() == string.Empty)
                        {
                            hasErrors = true;
                            exceptionList.Add(new AvMissingDataException(field));
                        }
                    }
                    else if (field.DataType == typeof(System.DateTime))
                    {
                        if (MyDateTime.IsMinValue((DateTime)field.CurrentValue))
                        {
                            hasErrors = true;
                            exceptionList.Add(new AvInvalidDataException(field));
                        }
                    }
                }

                // validate max length allowed
                if (field.DataType == typeof(System.String))
                {
                    // A MaxLength of -1 skips the length check; otherwise the check runs whether
                    // or not the field is nullable.
                    if (field.MaxLength != -1)
                    {
                        if (Convert.ToString(field.CurrentValue).Length > field.MaxLength)
                        {
                            hasErrors = true;
                            exceptionList.Add(new AvDataOverflowException(field));
                        }
                    }
                }
            }
            // throw validation exception if field validation failed.
            if (hasErrors)
            {
                throw new AvValidationException("Update", TABLE_NAME, exceptionList);
            }
        }
        
        /// <summary>
        /// Sets the values a new record starts with: key 0 until the database assigns one, RunDate
        /// at the moment of construction, empty strings, status 0, and both connection times at
        /// MyDateTime.MinValue.
        /// </summary>
        private void SetDefaults() 
        {
            #region _autoImportID (KeyField)
            _autoImportID.CurrentValue = Convert.ToInt32(0);
            _autoImportID.OriginalValue = _autoImportID.CurrentValue;
            _autoImportID.Nullable = false;
            _autoImportID.IsIdentity = false;
            #endregion


            #region _runDate
            _runDate.CurrentValue = Convert.ToDateTime(DateTime.Now);
            _runDate.OriginalValue = _runDate.CurrentValue;
            _runDate.Nullable = false;
            _runDate.IsIdentity = false;
            #endregion


            #region _runBy
            _runBy.CurrentValue = Convert.ToString(string.Empty);
            _runBy.OriginalValue = _runBy.CurrentValue;
            _runBy.Nullable = false;
            _runBy.IsIdentity = false;
            _runBy.MaxLength = 30;
            #endregion


            #region _statusID
            _statusID.CurrentValue = Convert.ToInt16(0);
            _statusID.OriginalValue = _statusID.CurrentValue;
            _statusID.Nullable = false;
            _statusID.IsIdentity = false;
            #endregion


            #region _responseMessage
            _responseMessage.CurrentValue = Convert.ToString(string.Empty);
            _responseMessage.OriginalValue = _responseMessage.CurrentValue;
            _responseMessage.Nullable = true;
            _responseMessage.IsIdentity = false;
            _responseMessage.MaxLength = 255;
            #endregion


            #region _connectionStarted
            _connectionStarted.CurrentValue = Convert.ToDateTime(MyDateTime.MinValue);
            _connectionStarted.OriginalValue = _connectionStarted.CurrentValue;
            _connectionStarted.Nullable = false;
            _connectionStarted.IsIdentity = false;
            #endregion


            #region _connectionEnded
            _connectionEnded.CurrentValue = Convert.ToDateTime(MyDateTime.MinValue);
            _connectionEnded.OriginalValue = _connectionEnded.CurrentValue;
            _connectionEnded.Nullable = false;
            _connectionEnded.IsIdentity = false;
            #endregion


        }
        
		/// <summary>
		/// AutoImportID is left out, so the database supplies it. Every value, StatusID included,
		/// is written as a quoted literal; FormatSQLString doubles the quotes in strings, and the
		/// connection times use FormatSQLDate's pattern.
		/// </summary>
		private void InitInsertCommand(OleDbCommand cmd)
		{
            string command = "INSERT INTO RCAutoImportLog (RunDate,RunBy,StatusID,ResponseMessage,ConnectionStarted,ConnectionEnded) Values (";
            command = string.Format("{0}'{1}'", command, _runDate.CurrentValue.ToString());
            command = string.Format("{0},'{1}'", command, FormatSQLString(_runBy.CurrentValue));
            command = string.Format("{0},'{1}'", command, _statusID.CurrentValue.ToString());
            command = string.Format("{0},'{1}'", command, FormatSQLString(_responseMessage.CurrentValue));
            command = string.Format("{0},'{1}'", command, FormatSQLDate(_connectionStarted.CurrentValue));
            command = string.Format("{0},'{1}'", command, FormatSQLDate(_connectionEnded.CurrentValue));
            command = command + ")";
            cmd.CommandText = command;
		}
		
		/// <summary>
		/// Rewrites every non-key column, changed or not, on the row that matches the current key.
		/// </summary>
		private void InitUpdateCommand(OleDbCommand cmd)
		{
            string command = "UPDATE RCAutoImportLog";
            command = string.Format("{0} Set RunDate='{1}'", command, _runDate.CurrentValue.ToString());
            command = string.Format("{0}, RunBy='{1}'", command, FormatSQLString(_runBy.CurrentValue));
            command = string.Format("{0}, StatusID='{1}'", command, _statusID.CurrentValue.ToString());
            command = string.Format("{0}, ResponseMessage='{1}'", command, FormatSQLString(_responseMessage.CurrentValue));
            command = string.Format("{0}, ConnectionStarted='{1}'", command, FormatSQLDate(_connectionStarted.CurrentValue));
            command = string.Format("{0}, ConnectionEnded='{1}'", command, FormatSQLDate(_connectionEnded.CurrentValue));
            command = string.Format("{0} where AutoImportID={1}", command, _autoImportID.CurrentValue.ToString());
            cmd.CommandText = command;
		}
		
        /// <summary>
        /// The key is written unquoted as a number, and TABLE_NAME keeps its brackets.
        /// </summary>
        private void InitDeleteCommand(OleDbCommand cmd) 
        {
            string command = "Delete from {0} where {1}={2}";
            command = string.Format(command, TABLE_NAME, FIELD_AUTOIMPORTID, _autoImportID.CurrentValue.ToString());
            cmd.CommandText = command;
        }

        private string FormatSQLDate(object date)
        {
            // Produces year-month-day followed by 24-hour time, using the pattern yyyy-MM-dd
            // HH:mm:ss.
            return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
        }
        private string FormatSQLString(object value)
        {
            // A null value becomes an empty string. Anything else goes through ToString, and since
            // the argument is then a string, the string overload is called instead of this one.
            if (value == null) return string.Empty;
            return FormatSQLString(value.ToString());
        }

        private string FormatSQLString(string value)
        {
            // Doubling each quote keeps text such as it's inside the quoted literal as it''s.
            value = value.Replace("'", "''");
            return value;
        }
        #endregion
        
       
	}
	
	/// <summary>
	/// A collection class which holds PersistentRCAutoImportLog objs
	/// </summary>
	public class PersistentRCAutoImportLogCollection<T> : OleDbBaseDataObjectCollection<T>  
	{
	    #region Constructor

		public PersistentRCAutoImportLogCollection(OleDbServerConnection serverConnection) : base(serverConnection)
		{
			// The table name without brackets, used by Load, Load(int) and Delete to build their
			// queries.
			_tableName = "RCAutoImportLog";
		}
		#endregion

        #region Properties

        public T First
        {
            get
            {
                // Returns default(T), which is null for reference types, when the collection is
                // empty.
                if(this.Items.Count == 0)
                    return default(T);
                return this.Items[0];
            }
        }
        
		/// <summary>
		/// Returns true if any object in the collection is dirty
		/// </summary>
		public bool IsDirty
		{
		    get
		    {
		        foreach(T item in this)
		        {
		            // Returns at the first dirty item.
		            if(((object)item as OleDbBaseDataObject).IsDirty)
		            {
		                return true;
		            }
		        }
		        
		        return false;
		    }
		}
		#endregion
		
	    #region Methods

		/// <summary>
		/// Loads all of the persistent RCAutoImportLog objects from the database into the collection
		/// This also resets the collection (objs. in the collection are removed prior to load)
		/// </summary>
    	public bool Load()
		{
            OleDbDataReader reader = null;

            // _defaultOrderBy is appended after the table name, so it supplies any ORDER BY
            // clause.
            reader = (OleDbDataReader)((OleDbCommand)PrepareTextCommand(
                string.Format("Select * From {0} {1}", _tableName, _defaultOrderBy))).ExecuteReader();

			return ProcessReader(reader);	
		}

        public bool Load(int autoImportID)
        {
            string query = "Select * from {0} where {1}={2}";
            query = string.Format(query, _tableName, "AutoImportID", autoImportID.ToString());
            OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(query);
            // Unlike Load(), an empty result here throws AvLoadFailedException when
            // _throwNoDataException is set, and otherwise returns false.
            return ProcessDataReader(cmd.ExecuteReader());
        }

        /// <summary>
        /// Runs the DELETE against the database straight away; this method removes no object from
        /// the collection.
        /// </summary>
        public void Delete(int autoImportID)
        {
            string query = "Delete from {0} where {1}={2}";
            query = string.Format(query, _tableName, "AutoImportID", autoImportID.ToString());
            OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(query);
            cmd.ExecuteNonQuery();
        }

        private bool ProcessDataReader(OleDbDataReader reader)
        {
            if (!ProcessReader(reader))
            {
                if (_throwNoDataException)
                    throw new AvLoadFailedException(_tableName);
                return false;
            }

            return true;
        }
        #endregion

        #region Methods
        protected override object  AddNewCore()
		{
			// New items get the collection's server and the Added state, so their first Update
			// inserts them.
			IOleDbPersistentObject obj = (IOleDbPersistentObject)base.AddNewCore();
			obj.DBServer = this._server;
			obj.RowState = DataRowState.Added;
			
			return obj;
		}		
		#endregion				
	}
}
