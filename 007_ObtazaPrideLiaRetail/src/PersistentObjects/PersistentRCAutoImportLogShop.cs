/*
 * Maps one row of the RCAutoImportLogShop table onto an object with typed properties and writes
 * its changes back through OLE DB. Each column is held in a DataField that keeps a current and an
 * original value. The constructor registers the fields in _fields and gives them defaults.
 * Populate fills them from a reader and marks the row Unchanged, and the property setters mark it
 * Modified when a value changes. Update then picks an INSERT, UPDATE or DELETE by the row state,
 * validating the fields first for insert and update, and resets the state to Unchanged afterwards.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Obtaza.Data.Core;
using System.Data;
using System.Data.OleDb;

namespace Obtaza.PrideLia.Retail.PersistentObjects
{
    public class PersistentRCAutoImportLogShop : OleDbBaseDataObject
    {
        #region Database Constants

        /// <summary>
        /// Bracketed name used only by the delete statement; the insert and update statements spell
        /// the table name without brackets.
        /// </summary>
        public const string TABLE_NAME = "[RCAutoImportLogShop]";
        /// <summary>
        /// Column names; the collection class also uses FIELD_AUTOIMPORTLOGSHOPID to build its
        /// keyed select and delete.
        /// </summary>
        public const string FIELD_AUTOIMPORTLOGSHOPID = "AutoImportLogShopID";
        public const string FIELD_AUTOIMPORTID = "AutoImportID";
        public const string FIELD_SHOPID = "ShopID";
        public const string FIELD_SALESFILEPATH = "SalesFilePath";
        public const string FIELD_CASHFILEPATH = "CashFilePath";
        public const string FIELD_STATUSID = "StatusID";
        public const string FIELD_RESPONSEMESSAGE = "ResponseMessage";
        public const string FIELD_HELPMESSAGE = "HelpMessage";
        public const string FIELD_CONNECTIONSTARTED = "ConnectionStarted";
        public const string FIELD_CONNECTIONENDED = "ConnectionEnded";

        #endregion

        #region Data Fields

        /// <summary>
        /// Key column; Update overwrites its current value with the identity read back after an
        /// insert, and the update and delete statements find the row by it.
        /// </summary>
        protected DataField _autoImportLogShopID = new DataField(FIELD_AUTOIMPORTLOGSHOPID, typeof(int), true);

        protected DataField _autoImportID = new DataField(FIELD_AUTOIMPORTID, typeof(int), false);

        protected DataField _shopID = new DataField(FIELD_SHOPID, typeof(int), false);

        /// <summary>
        /// Once SetDefaults has run, the two file paths must be non-blank and at most 255
        /// characters, which ValidateField enforces.
        /// </summary>
        protected DataField _salesFilePath = new DataField(FIELD_SALESFILEPATH, typeof(string), false);

        protected DataField _cashFilePath = new DataField(FIELD_CASHFILEPATH, typeof(string), false);

        /// <summary>
        /// Held as Int16, so the getter and setter convert through Convert.ToInt16 rather than
        /// Convert.ToInt32.
        /// </summary>
        protected DataField _statusID = new DataField(FIELD_STATUSID, typeof(Int16), false);

        /// <summary>
        /// The two message fields are the only ones SetDefaults marks nullable, so they may stay
        /// empty, but they still have the 255-character limit.
        /// </summary>
        protected DataField _responseMessage = new DataField(FIELD_RESPONSEMESSAGE, typeof(string), false);

        protected DataField _helpMessage = new DataField(FIELD_HELPMESSAGE, typeof(string), false);

        /// <summary>
        /// Both times start at CodeBase.MyDateTime.MinValue, which ValidateField rejects, so they
        /// must be set before an insert or update.
        /// </summary>
        protected DataField _connectionStarted = new DataField(FIELD_CONNECTIONSTARTED, typeof(DateTime), false);

        protected DataField _connectionEnded = new DataField(FIELD_CONNECTIONENDED, typeof(DateTime), false);

        #endregion

        #region Constructor

        /// <summary>
        /// Creates an instance of the PersistentRCAutoImportLogShop class.	
        /// </summary>
        public PersistentRCAutoImportLogShop()
        {
            // Registers the fields in _fields, which ValidateField iterates; SetDefaults then sets
            // the starting values and the Nullable and MaxLength flags that validation reads.
            InitializeDataFieldCollection();
            SetDefaults();
        }
        #endregion

        #region Public Properties

        public int AutoImportLogShopID
        {
            // Convert.ToInt32 also accepts the string that Update stores here after an insert.
            get { return Convert.ToInt32(_autoImportLogShopID.CurrentValue); }
            set
            {
                // Only a real change calls DataStateChanged, but the value is written and IsDirty
                // is set in every case, so assigning the same value still marks the field dirty
                // without altering the row state.
                if (Convert.ToInt32(_autoImportLogShopID.CurrentValue) != value)
                {
                    DataStateChanged(DataRowState.Modified, FIELD_AUTOIMPORTLOGSHOPID);
                }
                _autoImportLogShopID.CurrentValue = Convert.ToInt32(value);
                _autoImportLogShopID.IsDirty = true;
            }
        }

        public int AutoImportID
        {
            get { return Convert.ToInt32(_autoImportID.CurrentValue); }
            set
            {
                if (Convert.ToInt32(_autoImportID.CurrentValue) != value)
                {
                    DataStateChanged(DataRowState.Modified, FIELD_AUTOIMPORTID);
                }
                _autoImportID.CurrentValue = Convert.ToInt32(value);
                _autoImportID.IsDirty = true;
            }
        }

        public int ShopID
        {
            get { return Convert.ToInt32(_shopID.CurrentValue); }
            set
            {
                if (Convert.ToInt32(_shopID.CurrentValue) != value)
                {
                    DataStateChanged(DataRowState.Modified, FIELD_SHOPID);
                }
                _shopID.CurrentValue = Convert.ToInt32(value);
                _shopID.IsDirty = true;
            }
        }

        public String SalesFilePath
        {
            get { return Convert.ToString(_salesFilePath.CurrentValue); }
            set
            {
                // String != is ordinal and case-sensitive, so a change in letter case alone counts
                // as a change.
                if (Convert.ToString(_salesFilePath.CurrentValue) != value)
                {
                    DataStateChanged(DataRowState.Modified, FIELD_SALESFILEPATH);
                }
                _salesFilePath.CurrentValue = Convert.ToString(value);
                _salesFilePath.IsDirty = true;
            }
        }

        public String CashFilePath
        {
            get { return Convert.ToString(_cashFilePath.CurrentValue); }
            set
            {
                if (Convert.ToString(_cashFilePath.CurrentValue) != value)
                {
                    DataStateChanged(DataRowState.Modified, FIELD_CASHFILEPATH);
                }
                _cashFilePath.CurrentValue = Convert.ToString(value);
                _cashFilePath.IsDirty = true;
            }
        }

        public Int16 StatusID
        {
            get { return Convert.ToInt16(_statusID.CurrentValue); }
            set
            {
                if (Convert.ToInt16(_statusID.CurrentValue) != value)
                {
                    DataStateChanged(DataRowState.Modified, FIELD_STATUSID);
                }
                // The value is stored as Int16, matching the type given to the DataField.
                _statusID.CurrentValue = Convert.ToInt16(value);
                _statusID.IsDirty = true;
            }
        }

        public String ResponseMessage
        {
            get { return Convert.ToString(_responseMessage.CurrentValue); }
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

        public String HelpMessage
        {
            get { return Convert.ToString(_helpMessage.CurrentValue); }
            set
            {
                if (Convert.ToString(_helpMessage.CurrentValue) != value)
                {
                    DataStateChanged(DataRowState.Modified, FIELD_HELPMESSAGE);
                }
                _helpMessage.CurrentValue = Convert.ToString(value);
                _helpMessage.IsDirty = true;
            }
        }

        public DateTime ConnectionStarted
        {
            // Before a load or assignment this returns CodeBase.MyDateTime.MinValue from
            // SetDefaults.
            get { return Convert.ToDateTime(_connectionStarted.CurrentValue); }
            set
            {
                // DateTime equality compares ticks only, so two values that differ only in Kind
                // count as unchanged here.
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
            get { return Convert.ToDateTime(_connectionEnded.CurrentValue); }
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

        #region Protected Methods

        /// <summary>
        /// Copies each column into both the current and the original value, so a loaded object
        /// starts with no pending change. A DBNull column is skipped and keeps its default from
        /// SetDefaults; for example, a NULL ResponseMessage reads back as an empty string. The
        /// reader must expose all ten columns by name, because looking up a missing name throws.
        /// </summary>
        protected override void Populate(OleDbDataReader reader)
        {
            if (reader[FIELD_AUTOIMPORTLOGSHOPID] != DBNull.Value)
            {
                _autoImportLogShopID.CurrentValue = reader[FIELD_AUTOIMPORTLOGSHOPID];
                _autoImportLogShopID.OriginalValue = reader[FIELD_AUTOIMPORTLOGSHOPID];
            }
            if (reader[FIELD_AUTOIMPORTID] != DBNull.Value)
            {
                _autoImportID.CurrentValue = reader[FIELD_AUTOIMPORTID];
                _autoImportID.OriginalValue = reader[FIELD_AUTOIMPORTID];
            }
            if (reader[FIELD_SHOPID] != DBNull.Value)
            {
                _shopID.CurrentValue = reader[FIELD_SHOPID];
                _shopID.OriginalValue = reader[FIELD_SHOPID];
            }
            if (reader[FIELD_SALESFILEPATH] != DBNull.Value)
            {
                _salesFilePath.CurrentValue = reader[FIELD_SALESFILEPATH];
                _salesFilePath.OriginalValue = reader[FIELD_SALESFILEPATH];
            }
            if (reader[FIELD_CASHFILEPATH] != DBNull.Value)
            {
                _cashFilePath.CurrentValue = reader[FIELD_CASHFILEPATH];
                _cashFilePath.OriginalValue = reader[FIELD_CASHFILEPATH];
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
            if (reader[FIELD_HELPMESSAGE] != DBNull.Value)
            {
                _helpMessage.CurrentValue = reader[FIELD_HELPMESSAGE];
                _helpMessage.OriginalValue = reader[FIELD_HELPMESSAGE];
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
            // Set directly rather than through DataStateChanged, so loading never counts as a
            // modification.
            _dataRowState = DataRowState.Unchanged;
        }

        /// <summary>
        /// Writes the pending change for this row on the server connection's active connection and
        /// transaction, so it joins any open transaction. An Unchanged row returns before any
        /// command is created.
        /// </summary>
        public override void Update()
        {
            if (_dataRowState == DataRowState.Unchanged)
                return;

            using (OleDbCommand cmd = new OleDbCommand())
            {
                cmd.Connection = (OleDbConnection)_serverConnection.ActiveConnection;
                cmd.CommandType = CommandType.Text;
                cmd.Transaction = (OleDbTransaction)_serverConnection.ActiveTransaction;

                // Added and Modified rows are validated first, so a validation failure throws
                // before any SQL runs and leaves the row state as it was. Deleted rows skip
                // validation.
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
                    InitDeleteCommand(cmd);
                }

                cmd.ExecuteNonQuery();
                if (_dataRowState == DataRowState.Added)
                {
                    // The insert leaves the key out, so the database-assigned value is read back
                    // with @@IDENTITY on the same command, connection and transaction. It is
                    // stored as a string, which the AutoImportLogShopID getter converts to int.
                    cmd.CommandText = "SELECT @@IDENTITY;";
                    _autoImportLogShopID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
                }
            }
            // Reached only after the command succeeds; an exception leaves the state untouched.
            _dataRowState = DataRowState.Unchanged;
        } // Update

        #endregion

        #region Protected New Methods

        /// <summary>
        /// Virtual hook through which every field reaches _fields; an override that does not add a
        /// field also removes it from validation.
        /// </summary>
        protected virtual void OnAddingDataFieldToCollection(DataField field)
        {
            _fields.Add(field);
        }

        /// <summary>
        /// The order here is the order in which ValidateField checks the fields and lists their
        /// exceptions.
        /// </summary>
        protected void InitializeDataFieldCollection()
        {
            OnAddingDataFieldToCollection(_autoImportLogShopID);
            OnAddingDataFieldToCollection(_autoImportID);
            OnAddingDataFieldToCollection(_shopID);
            OnAddingDataFieldToCollection(_salesFilePath);
            OnAddingDataFieldToCollection(_cashFilePath);
            OnAddingDataFieldToCollection(_statusID);
            OnAddingDataFieldToCollection(_responseMessage);
            OnAddingDataFieldToCollection(_helpMessage);
            OnAddingDataFieldToCollection(_connectionStarted);
            OnAddingDataFieldToCollection(_connectionEnded);
        }

        /// <summary>
        /// Checks every registered field and collects all problems before throwing once. A
        /// non-nullable string that is blank after trimming gives AvMissingDataException, and a
        /// non-nullable DateTime still at the minimum value gives AvInvalidDataException. Any
        /// string longer than its MaxLength (-1 means no limit) gives AvDataOverflowException. For
        /// example, a SalesFilePath of three spaces and a 300-character HelpMessage yield two
        /// exceptions in one AvValidationException. Integer fields are not checked.
        /// </summary>
        protected virtual void ValidateField()
        {
            bool foundError = false;
            List<AvDataException> dataExceptions = new List<AvDataException>();

            foreach (DataField field in _fields)
            {
                if (!field.Nullable)
                {
                    if (field.DataType == typeof(String))
                    {
                        if (Convert.ToString(field.CurrentValue).Trim() == String.Empty)
                        {
                            foundError = true;
                            dataExceptions.Add(new AvMissingDataException(field));
                        }
                    }
                    else if (field.DataType == typeof(DateTime))
                    {
                        // The cast assumes CurrentValue holds a DateTime, which SetDefaults, the
                        // setters and a DateTime column supply.
                        if (CodeBase.MyDateTime.IsMinValue((DateTime)field.CurrentValue))
                        {
                            foundError = true;
                            dataExceptions.Add(new AvInvalidDataException(field));
                        }
                    }
                }
                // Runs for nullable strings too, so the message fields are length-checked even
                // though they may be empty.
                if (field.DataType == typeof(String))
                {
                    if (field.MaxLength != -1)
                    {
                        if (Convert.ToString(field.CurrentValue).Length > field.MaxLength)
                        {
                            foundError = true;
                            dataExceptions.Add(new AvDataOverflowException(field));
                        }
                    }
                }
            }
            if (foundError)
            {
                // Raised under the name "Update" for both inserts and updates.
                throw new AvValidationException("Update", TABLE_NAME, dataExceptions);
            }
        }

        #endregion

        #region Privat Methods

        /// <summary>
        /// Gives every field a zero, empty or minimum-date value and copies it into the original
        /// value, so a new object starts without changes. Only ResponseMessage and HelpMessage are
        /// nullable, and the four string fields get a 255-character limit.
        /// </summary>
        private void SetDefaults()
        {
            _autoImportLogShopID.CurrentValue = Convert.ToInt32(0);
            _autoImportLogShopID.OriginalValue = _autoImportLogShopID.CurrentValue;
            _autoImportLogShopID.Nullable = false;
            _autoImportLogShopID.IsIdentity = false;
            _autoImportID.CurrentValue = Convert.ToInt32(0);
            _autoImportID.OriginalValue = _autoImportID.CurrentValue;
            _autoImportID.Nullable = false;
            _autoImportID.IsIdentity = false;
            _shopID.CurrentValue = Convert.ToInt32(0);
            _shopID.OriginalValue = _shopID.CurrentValue;
            _shopID.Nullable = false;
            _shopID.IsIdentity = false;
            _salesFilePath.CurrentValue = Convert.ToString(string.Empty);
            _salesFilePath.OriginalValue = _salesFilePath.CurrentValue;
            _salesFilePath.Nullable = false;
            _salesFilePath.IsIdentity = false;
            _salesFilePath.MaxLength = 255;
            _cashFilePath.CurrentValue = Convert.ToString(string.Empty);
            _cashFilePath.OriginalValue = _cashFilePath.CurrentValue;
            _cashFilePath.Nullable = false;
            _cashFilePath.IsIdentity = false;
            _cashFilePath.MaxLength = 255;
            _statusID.CurrentValue = Convert.ToInt16(0);
            _statusID.OriginalValue = _statusID.CurrentValue;
            _statusID.Nullable = false;
            _statusID.IsIdentity = false;
            _responseMessage.CurrentValue = Convert.ToString(string.Empty);
            _responseMessage.OriginalValue = _responseMessage.CurrentValue;
            _responseMessage.Nullable = true;
            _responseMessage.IsIdentity = false;
            _responseMessage.MaxLength = 255;
            _helpMessage.CurrentValue = Convert.ToString(string.Empty);
            _helpMessage.OriginalValue = _helpMessage.CurrentValue;
            _helpMessage.Nullable = true;
            _helpMessage.IsIdentity = false;
            _helpMessage.MaxLength = 255;
            // The minimum date marks a time that has not been set, and ValidateField refuses to
            // save it.
            _connectionStarted.CurrentValue = Convert.ToDateTime(CodeBase.MyDateTime.MinValue);
            _connectionStarted.OriginalValue = _connectionStarted.CurrentValue;
            _connectionStarted.Nullable = false;
            _connectionStarted.IsIdentity = false;
            _connectionEnded.CurrentValue = Convert.ToDateTime(CodeBase.MyDateTime.MinValue);
            _connectionEnded.OriginalValue = _connectionEnded.CurrentValue;
            _connectionEnded.Nullable = false;
            _connectionEnded.IsIdentity = false;
        }

        /// <summary>
        /// Builds the INSERT text by appending one quoted value per column, in the same order as
        /// the column list. The key column is omitted because the database assigns it. Integers are
        /// quoted too and left to the database to convert; strings go through FormatSQLString and
        /// dates through FormatSQLDate.
        /// </summary>
        private void InitInsertCommand(OleDbCommand cmd)
        {
            string sqlCommand = "INSERT INTO RCAutoImportLogShop (AutoImportID,ShopID,SalesFilePath,CashFilePath,StatusID,ResponseMessage,HelpMessage,ConnectionStarted,ConnectionEnded) Values (";
            sqlCommand = string.Format("{0}'{1}'", sqlCommand, _autoImportID.CurrentValue.ToString());
            sqlCommand = string.Format("{0},'{1}'", sqlCommand, _shopID.CurrentValue.ToString());
            sqlCommand = string.Format("{0},'{1}'", sqlCommand, FormatSQLString(_salesFilePath.CurrentValue));
            sqlCommand = string.Format("{0},'{1}'", sqlCommand, FormatSQLString(_cashFilePath.CurrentValue));
            sqlCommand = string.Format("{0},'{1}'", sqlCommand, _statusID.CurrentValue.ToString());
            sqlCommand = string.Format("{0},'{1}'", sqlCommand, FormatSQLString(_responseMessage.CurrentValue));
            sqlCommand = string.Format("{0},'{1}'", sqlCommand, FormatSQLString(_helpMessage.CurrentValue));
            sqlCommand = string.Format("{0},'{1}'", sqlCommand, FormatSQLDate(_connectionStarted.CurrentValue));
            sqlCommand = string.Format("{0},'{1}'", sqlCommand, FormatSQLDate(_connectionEnded.CurrentValue));
            sqlCommand += ")";
            cmd.CommandText = sqlCommand;
        }

        /// <summary>
        /// Sets every non-key column whether or not it changed, and targets the row by its current
        /// key, which is written unquoted.
        /// </summary>
        private void InitUpdateCommand(OleDbCommand cmd)
        {
            string sqlCommand = "UPDATE RCAutoImportLogShop";
            sqlCommand = string.Format("{0} Set AutoImportID='{1}'", sqlCommand, _autoImportID.CurrentValue.ToString());
            sqlCommand = string.Format("{0}, ShopID='{1}'", sqlCommand, _shopID.CurrentValue.ToString());
            sqlCommand = string.Format("{0}, SalesFilePath='{1}'", sqlCommand, FormatSQLString(_salesFilePath.CurrentValue));
            sqlCommand = string.Format("{0}, CashFilePath='{1}'", sqlCommand, FormatSQLString(_cashFilePath.CurrentValue));
            sqlCommand = string.Format("{0}, StatusID='{1}'", sqlCommand, _statusID.CurrentValue.ToString());
            sqlCommand = string.Format("{0}, ResponseMessage='{1}'", sqlCommand, FormatSQLString(_responseMessage.CurrentValue));
            sqlCommand = string.Format("{0}, HelpMessage='{1}'", sqlCommand, FormatSQLString(_helpMessage.CurrentValue));
            sqlCommand = string.Format("{0}, ConnectionStarted='{1}'", sqlCommand, FormatSQLDate(_connectionStarted.CurrentValue));
            sqlCommand = string.Format("{0}, ConnectionEnded='{1}'", sqlCommand, FormatSQLDate(_connectionEnded.CurrentValue));
            sqlCommand = string.Format("{0} where AutoImportLogShopID={1}", sqlCommand, _autoImportLogShopID.CurrentValue.ToString());
            cmd.CommandText = sqlCommand;
        }

        /// <summary>
        /// Uses the bracketed TABLE_NAME and removes the row whose key matches the current
        /// AutoImportLogShopID.
        /// </summary>
        private void InitDeleteCommand(OleDbCommand cmd)
        {
            string sqlCommand = "Delete from {0} where {1}={2}";
            sqlCommand = string.Format(sqlCommand, TABLE_NAME, FIELD_AUTOIMPORTLOGSHOPID, _autoImportLogShopID.CurrentValue.ToString());
            cmd.CommandText = sqlCommand;
        }

        /// <summary>
        /// Formats year-month-day followed by a 24-hour time, so 2:05 PM appears as 14:05:00 in the
        /// time part.
        /// </summary>
        private string FormatSQLDate(object date)
        {
            return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
        }
        /// <summary>
        /// A null value becomes an empty string; anything else is converted with ToString and then
        /// escaped.
        /// </summary>
        private string FormatSQLString(object value)
        {
            if (value == null)
                return string.Empty;
            return FormatSQLString(value.ToString());
        }
        private string FormatSQLString(string value)
        {
            // Doubling each apostrophe keeps the value inside its quoted SQL literal; for example,
            // it's becomes it''s.
            value = value.Replace("'", "''");
            return value;
        }

        #endregion
    } // Class: PersistentRCAutoImportLogShop
} // End of namespace
