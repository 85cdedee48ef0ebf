/*
 * Maps rows of the SysPurgedTranHistory table to objects and back, and provides a generic
 * collection that loads such rows. Each column is held in a DataField that keeps a current and an
 * original value. Populate fills these fields from a reader, and the typed properties read and
 * write them, with each setter reporting a Modified state. Update then chooses insert, update or
 * delete SQL from the row state, validating first for inserts and updates. It runs the SQL on the
 * connection and transaction held by the shared server connection, and for inserts it reads back
 * the generated key. The collection class builds select and delete text by key and stamps each new
 * item with the server and an Added state.
 */
using System;
using System.Collections.Generic;
using Obtaza.CodeBase;
using Obtaza.Data.Core;
using System.Data.OleDb;
using System.Data;

namespace Obtaza.PrideLia.PersistentObjects
{
    /// <summary>
    /// One instance stands for one table row. _dataRowState, _serverConnection and _fields are not
    /// declared here and come from the base class.
    /// </summary>
    public class PersistentSysPurgedTranHistory : OleDbBaseDataObject
    {
        #region Constructors
        /// <summary>
        /// Fields are registered in _fields first and then given defaults. ValidateField walks only
        /// _fields, so a field left out of registration is never validated.
        /// </summary>
        public PersistentSysPurgedTranHistory()
        {
            InitializeDataFieldCollection();
            SetDefaults();
        }
        #endregion
        #region OleDbBaseDataObject
        /// <summary>
        /// Each column that is not DBNull is copied into both the current and the original value,
        /// so a loaded field starts out matching the database. A column holding DBNull keeps its
        /// SetDefaults value: an empty string, zero, or the MyDateTime minimum. The reader is
        /// indexed by column name, so all ten columns must be present in its result set.
        /// </summary>
        protected override void Populate(OleDbDataReader reader)
        {
            if (reader[FIELD_PURGEDTRANHISTORYID] != DBNull.Value)
            {
                _purgedTranHistoryID.CurrentValue = reader[FIELD_PURGEDTRANHISTORYID];
                _purgedTranHistoryID.OriginalValue = reader[FIELD_PURGEDTRANHISTORYID];
            }
            if (reader[FIELD_MODULENAME] != DBNull.Value)
            {
                _moduleName.CurrentValue = reader[FIELD_MODULENAME];
                _moduleName.OriginalValue = reader[FIELD_MODULENAME];
            }
            if (reader[FIELD_TRANSACTIONDATE] != DBNull.Value)
            {
                _transactionDate.CurrentValue = reader[FIELD_TRANSACTIONDATE];
                _transactionDate.OriginalValue = reader[FIELD_TRANSACTIONDATE];
            }
            if (reader[FIELD_TRANSACTIONREFERENCE] != DBNull.Value)
            {
                _transactionReference.CurrentValue = reader[FIELD_TRANSACTIONREFERENCE];
                _transactionReference.OriginalValue = reader[FIELD_TRANSACTIONREFERENCE];
            }
            if (reader[FIELD_SECONDREFERENCE] != DBNull.Value)
            {
                _secondReference.CurrentValue = reader[FIELD_SECONDREFERENCE];
                _secondReference.OriginalValue = reader[FIELD_SECONDREFERENCE];
            }
            if (reader[FIELD_NETAMOUNT] != DBNull.Value)
            {
                _netAmount.CurrentValue = reader[FIELD_NETAMOUNT];
                _netAmount.OriginalValue = reader[FIELD_NETAMOUNT];
            }
            if (reader[FIELD_TAXAMOUNT] != DBNull.Value)
            {
                _taxAmount.CurrentValue = reader[FIELD_TAXAMOUNT];
                _taxAmount.OriginalValue = reader[FIELD_TAXAMOUNT];
            }
            if (reader[FIELD_RECEIPTAMOUNT] != DBNull.Value)
            {
                _receiptAmount.CurrentValue = reader[FIELD_RECEIPTAMOUNT];
                _receiptAmount.OriginalValue = reader[FIELD_RECEIPTAMOUNT];
            }
            if (reader[FIELD_LOGINNAME] != DBNull.Value)
            {
                _loginName.CurrentValue = reader[FIELD_LOGINNAME];
                _loginName.OriginalValue = reader[FIELD_LOGINNAME];
            }
            if (reader[FIELD_RECORDTIMESTAMP] != DBNull.Value)
            {
                _recordTimeStamp.CurrentValue = reader[FIELD_RECORDTIMESTAMP];
                _recordTimeStamp.OriginalValue = reader[FIELD_RECORDTIMESTAMP];
            }
            // Marking the row Unchanged makes a later Update a no-op until a setter or the
            // collection changes the state.
            _dataRowState = DataRowState.Unchanged;
        }
        public override void Update()
        {
            // Nothing is pending, so no command is built or sent.
            if (_dataRowState == DataRowState.Unchanged)
                return;

            using (OleDbCommand cmd = new OleDbCommand())
            {
                // Both the connection and the transaction come from _serverConnection, so this
                // write joins whatever transaction that connection currently has open.
                cmd.Connection = (OleDbConnection)_serverConnection.ActiveConnection;
                cmd.CommandType = CommandType.Text;
                cmd.Transaction = (OleDbTransaction)_serverConnection.ActiveTransaction;

                if (_dataRowState == DataRowState.Added)
                {
                    // Only inserts and updates are validated. A delete needs nothing but the key,
                    // so it skips ValidateField.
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

                // One statement affects the row. The same command object is then reused below for
                // an insert.
                cmd.ExecuteNonQuery();

                if (_dataRowState == DataRowState.Added)
                {
                    // PurgedTranHistoryID is left out of the insert column list, so the database
                    // assigns it. Querying @@IDENTITY on the same command keeps the same
                    // connection and transaction, so it returns the value generated on this
                    // connection.
                    cmd.CommandText = "SELECT @@IDENTITY;";
                    // The key is stored as the string that ExecuteScalarAsString returns. The
                    // PurgedTranHistoryID getter turns it back into an int with Convert.ToInt32.
                    _purgedTranHistoryID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
                }
            }

            // The state is reset after every successful execution, so calling Update twice sends
            // the statement only once.
            _dataRowState = DataRowState.Unchanged;
        }
        #endregion
        #region Persistent Data Members
        #region Constants
        /// <summary>
        /// The bracketed name is used by the delete statement and the validation exception, while
        /// the insert and update text use the bare table name.
        /// </summary>
        public const string TABLE_NAME = "[SysPurgedTranHistory]";
        public const string FIELD_PURGEDTRANHISTORYID = "PurgedTranHistoryID";
        public const string FIELD_MODULENAME = "ModuleName";
        public const string FIELD_TRANSACTIONDATE = "TransactionDate";
        public const string FIELD_TRANSACTIONREFERENCE = "TransactionReference";
        public const string FIELD_SECONDREFERENCE = "SecondReference";
        public const string FIELD_NETAMOUNT = "NetAmount";
        public const string FIELD_TAXAMOUNT = "TaxAmount";
        public const string FIELD_RECEIPTAMOUNT = "ReceiptAmount";
        public const string FIELD_LOGINNAME = "LoginName";
        public const string FIELD_RECORDTIMESTAMP = "RecordTimeStamp";
        #endregion
        #region Data Fields
        /// <summary>
        /// The declared type decides what ValidateField checks. Only String and DateTime fields are
        /// examined, so the Int32 and Double fields are never rejected.
        /// </summary>
        protected DataField _purgedTranHistoryID = new DataField(FIELD_PURGEDTRANHISTORYID, typeof(System.Int32), true);
        protected DataField _moduleName = new DataField(FIELD_MODULENAME, typeof(System.String), false);
        protected DataField _transactionDate = new DataField(FIELD_TRANSACTIONDATE, typeof(System.DateTime), false);
        protected DataField _transactionReference = new DataField(FIELD_TRANSACTIONREFERENCE, typeof(System.String), false);
        protected DataField _secondReference = new DataField(FIELD_SECONDREFERENCE, typeof(System.String), false);
        protected DataField _netAmount = new DataField(FIELD_NETAMOUNT, typeof(System.Double), false);
        protected DataField _taxAmount = new DataField(FIELD_TAXAMOUNT, typeof(System.Double), false);
        protected DataField _receiptAmount = new DataField(FIELD_RECEIPTAMOUNT, typeof(System.Double), false);
        protected DataField _loginName = new DataField(FIELD_LOGINNAME, typeof(System.String), false);
        protected DataField _recordTimeStamp = new DataField(FIELD_RECORDTIMESTAMP, typeof(System.DateTime), false);
        #endregion
        #region Properties
        /// <summary>
        /// Every property follows the same pattern. The getter converts the stored object. The
        /// setter reports DataStateChanged only when the converted current value differs, but it
        /// sets IsDirty even when the same value is assigned again.
        /// </summary>
        public System.Int32 PurgedTranHistoryID
        {
            get { return Convert.ToInt32(_purgedTranHistoryID.CurrentValue); }
            set
            {
                // The comparison converts the stored value first, so a key stored as a string
                // after an insert still compares numerically.
                if (Convert.ToInt32(_purgedTranHistoryID.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_PURGEDTRANHISTORYID);
                _purgedTranHistoryID.CurrentValue = Convert.ToInt32(value);
                _purgedTranHistoryID.IsDirty = true;
            }
        }
        public System.String ModuleName
        {
            get { return Convert.ToString(_moduleName.CurrentValue); }
            set
            {
                // String comparison is ordinal and case-sensitive, so changing only the letter
                // case counts as a modification.
                if (Convert.ToString(_moduleName.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_MODULENAME);
                _moduleName.CurrentValue = Convert.ToString(value);
                _moduleName.IsDirty = true;
            }
        }
        public System.DateTime TransactionDate
        {
            get { return Convert.ToDateTime(_transactionDate.CurrentValue); }
            set
            {
                // DateTime equality compares ticks, so a value differing by a fraction of a second
                // still counts as a change.
                if (Convert.ToDateTime(_transactionDate.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_TRANSACTIONDATE);
                _transactionDate.CurrentValue = Convert.ToDateTime(value);
                _transactionDate.IsDirty = true;
            }
        }
        public System.String TransactionReference
        {
            get { return Convert.ToString(_transactionReference.CurrentValue); }
            set
            {
                if (Convert.ToString(_transactionReference.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_TRANSACTIONREFERENCE);
                _transactionReference.CurrentValue = Convert.ToString(value);
                _transactionReference.IsDirty = true;
            }
        }
        public System.String SecondReference
        {
            get { return Convert.ToString(_secondReference.CurrentValue); }
            set
            {
                if (Convert.ToString(_secondReference.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_SECONDREFERENCE);
                _secondReference.CurrentValue = Convert.ToString(value);
                _secondReference.IsDirty = true;
            }
        }
        public System.Double NetAmount
        {
            get { return Convert.ToDouble(_netAmount.CurrentValue); }
            set
            {
                // Doubles are compared exactly. Storing 0.3 and then assigning 0.1 + 0.2 (which is
                // 0.30000000000000004) reports a modification.
                if (Convert.ToDouble(_netAmount.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_NETAMOUNT);
                _netAmount.CurrentValue = Convert.ToDouble(value);
                _netAmount.IsDirty = true;
            }
        }
        public System.Double TaxAmount
        {
            get { return Convert.ToDouble(_taxAmount.CurrentValue); }
            set
            {
                if (Convert.ToDouble(_taxAmount.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_TAXAMOUNT);
                _taxAmount.CurrentValue = Convert.ToDouble(value);
                _taxAmount.IsDirty = true;
            }
        }
        public System.Double ReceiptAmount
        {
            get { return Convert.ToDouble(_receiptAmount.CurrentValue); }
            set
            {
                if (Convert.ToDouble(_receiptAmount.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_RECEIPTAMOUNT);
                _receiptAmount.CurrentValue = Convert.ToDouble(value);
                _receiptAmount.IsDirty = true;
            }
        }
        public System.String LoginName
        {
            get { return Convert.ToString(_loginName.CurrentValue); }
            set
            {
                // When null is assigned, Convert.ToString turns it into an empty string for
                // storage, but the comparison against the stored string still reports a change.
                if (Convert.ToString(_loginName.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_LOGINNAME);
                _loginName.CurrentValue = Convert.ToString(value);
                _loginName.IsDirty = true;
            }
        }
        public System.DateTime RecordTimeStamp
        {
            get { return Convert.ToDateTime(_recordTimeStamp.CurrentValue); }
            set
            {
                if (Convert.ToDateTime(_recordTimeStamp.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_RECORDTIMESTAMP);
                _recordTimeStamp.CurrentValue = Convert.ToDateTime(value);
                _recordTimeStamp.IsDirty = true;
            }
        }
        #endregion
        #region Protected
        /// <summary>
        /// Every field passes through this virtual hook on its way into _fields. An override that
        /// does not call the base or add the field itself removes that field from validation.
        /// </summary>
        protected virtual void OnAddingDataFieldToCollection(DataField field)
        {
            _fields.Add(field);
        }

        /// <summary>
        /// Registration order is the order in which ValidateField visits fields, and so the order
        /// of errors in the exception list.
        /// </summary>
        protected void InitializeDataFieldCollection()
        {
            OnAddingDataFieldToCollection(_purgedTranHistoryID);
            OnAddingDataFieldToCollection(_moduleName);
            OnAddingDataFieldToCollection(_transactionDate);
            OnAddingDataFieldToCollection(_transactionReference);
            OnAddingDataFieldToCollection(_secondReference);
            OnAddingDataFieldToCollection(_netAmount);
            OnAddingDataFieldToCollection(_taxAmount);
            OnAddingDataFieldToCollection(_receiptAmount);
            OnAddingDataFieldToCollection(_loginName);
            OnAddingDataFieldToCollection(_recordTimeStamp);
        }

        /// <summary>
        /// Checks are collected rather than failing fast, so one exception reports every problem at
        /// once. Non-nullable strings must be non-blank, non-nullable dates must not equal the
        /// MyDateTime minimum, and any string with a length limit must fit it.
        /// </summary>
        protected virtual void ValidateField()
        {
            bool hasError = false;
            List<AvDataException> errorList = new List<AvDataException>();
            foreach (DataField field in _fields)
            {
                if (!field.Nullable)
                {
                    if (field.DataType == typeof(System.String))
                    {
                        // Whitespace-only text trims to empty, so a value of three spaces counts
                        // as missing data.
                        if (field.CurrentValue.ToString().Trim() == string.Empty)
                        {
                            hasError = true;
                            errorList.Add(new AvMissingDataException(field));
                        }
                    }
                    else if (field.DataType == typeof(System.DateTime))
                    {
                        // The minimum date is the default for both date fields, so an insert that
                        // never sets TransactionDate or RecordTimeStamp fails here.
                        if (MyDateTime.IsMinValue((System.DateTime)field.CurrentValue))
                        {
                            hasError = true;
                            errorList.Add(new AvInvalidDataException(field));
                        }
                    }
                }
                if (field.DataType == typeof(System.String))
                {
                    // A MaxLength of -1 means no limit. For example, a 21-character ModuleName
                    // exceeds its limit of 20 and produces an overflow error. A blank non-nullable
                    // string gives only a missing-data error, since its length is zero.
                    if (field.MaxLength != -1)
                    {
                        if (field.CurrentValue.ToString().Length > field.MaxLength)
                        {
                            hasError = true;
                            errorList.Add(new AvDataOverflowException(field));
                        }
                    }
                }
            }
            // The exception is raised before any SQL is built, so Update sends nothing and the row
            // state stays as it was.
            if (hasError)
                throw new AvValidationException("Update", TABLE_NAME, errorList);
        }
        #endregion
        #region Private
        /// <summary>
        /// Set default values for each field
        /// </summary>        
        private void SetDefaults()
        {
            // Every field is non-nullable and none is flagged as an identity here. The defaults
            // make untouched strings and dates fail validation, while zero amounts pass.
            _purgedTranHistoryID.CurrentValue = Convert.ToInt32(0);
            _purgedTranHistoryID.OriginalValue = _purgedTranHistoryID.CurrentValue;
            _purgedTranHistoryID.Nullable = false;
            _purgedTranHistoryID.IsIdentity = false;
            _moduleName.CurrentValue = Convert.ToString(string.Empty);
            _moduleName.OriginalValue = _moduleName.CurrentValue;
            _moduleName.Nullable = false;
            _moduleName.IsIdentity = false;
            // The string limits are 20 for ModuleName, 60 for both references and 30 for
            // LoginName. ValidateField enforces them before any write.
            _moduleName.MaxLength = 20;
            _transactionDate.CurrentValue = Convert.ToDateTime(MyDateTime.MinValue);
            _transactionDate.OriginalValue = _transactionDate.CurrentValue;
            _transactionDate.Nullable = false;
            _transactionDate.IsIdentity = false;
            _transactionReference.CurrentValue = Convert.ToString(string.Empty);
            _transactionReference.OriginalValue = _transactionReference.CurrentValue;
            _transactionReference.Nullable = false;
            _transactionReference.IsIdentity = false;
            _transactionReference.MaxLength = 60;
            _secondReference.CurrentValue = Convert.ToString(string.Empty);
            _secondReference.OriginalValue = _secondReference.CurrentValue;
            _secondReference.Nullable = false;
            _secondReference.IsIdentity = false;
            _secondReference.MaxLength = 60;
            _netAmount.CurrentValue = Convert.ToDouble(0);
            _netAmount.OriginalValue = _netAmount.CurrentValue;
            _netAmount.Nullable = false;
            _netAmount.IsIdentity = false;
            _taxAmount.CurrentValue = Convert.ToDouble(0);
            _taxAmount.OriginalValue = _taxAmount.CurrentValue;
            _taxAmount.Nullable = false;
            _taxAmount.IsIdentity = false;
            _receiptAmount.CurrentValue = Convert.ToDouble(0);
            _receiptAmount.OriginalValue = _receiptAmount.CurrentValue;
            _receiptAmount.Nullable = false;
            _receiptAmount.IsIdentity = false;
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
        /// Values must follow the same order as the column list. Strings are escaped by
        /// FormatSQLString, dates are formatted by FormatSQLDate, and the numeric amounts are
        /// written with ToString inside quotes as well.
        /// </summary>
        private void InitInsertCommand(OleDbCommand cmd)
        {
            string sql;
            sql = "INSERT INTO SysPurgedTranHistory (ModuleName,TransactionDate,TransactionReference,SecondReference,NetAmount,TaxAmount,ReceiptAmount,LoginName,RecordTimeStamp) Values (";
            sql = string.Format("{0}'{1}'", sql, FormatSQLString(_moduleName.CurrentValue));
            sql = string.Format("{0},'{1}'", sql, FormatSQLDate(_transactionDate.CurrentValue));
            sql = string.Format("{0},'{1}'", sql, FormatSQLString(_transactionReference.CurrentValue));
            sql = string.Format("{0},'{1}'", sql, FormatSQLString(_secondReference.CurrentValue));
            sql = string.Format("{0},'{1}'", sql, _netAmount.CurrentValue.ToString());
            sql = string.Format("{0},'{1}'", sql, _taxAmount.CurrentValue.ToString());
            sql = string.Format("{0},'{1}'", sql, _receiptAmount.CurrentValue.ToString());
            sql = string.Format("{0},'{1}'", sql, FormatSQLString(_loginName.CurrentValue));
            sql = string.Format("{0},'{1}'", sql, FormatSQLDate(_recordTimeStamp.CurrentValue));
            sql = sql + ")";
            cmd.CommandText = sql;
        }
        /// <summary>
        /// All nine non-key columns are rewritten whether or not they changed. The row is located
        /// by the current value of PurgedTranHistoryID.
        /// </summary>
        private void InitUpdateCommand(OleDbCommand cmd)
        {
            string sql = "UPDATE SysPurgedTranHistory";
            sql = string.Format("{0} Set ModuleName='{1}'", sql, FormatSQLString(_moduleName.CurrentValue));
            sql = string.Format("{0}, TransactionDate='{1}'", sql, FormatSQLDate(_transactionDate.CurrentValue));
            sql = string.Format("{0}, TransactionReference='{1}'", sql, FormatSQLString(_transactionReference.CurrentValue));
            sql = string.Format("{0}, SecondReference='{1}'", sql, FormatSQLString(_secondReference.CurrentValue));
            sql = string.Format("{0}, NetAmount='{1}'", sql, _netAmount.CurrentValue.ToString());
            sql = string.Format("{0}, TaxAmount='{1}'", sql, _taxAmount.CurrentValue.ToString());
            sql = string.Format("{0}, ReceiptAmount='{1}'", sql, _receiptAmount.CurrentValue.ToString());
            sql = string.Format("{0}, LoginName='{1}'", sql, FormatSQLString(_loginName.CurrentValue));
            sql = string.Format("{0}, RecordTimeStamp='{1}'", sql, FormatSQLDate(_recordTimeStamp.CurrentValue));
            sql = string.Format("{0} where PurgedTranHistoryID={1}", sql, _purgedTranHistoryID.CurrentValue.ToString());
            cmd.CommandText = sql;
        }
        /// <summary>
        /// The row is located by its current key value, using the bracketed table name constant.
        /// </summary>
        private void InitDeleteCommand(OleDbCommand cmd)
        {
            string sql = "Delete from {0} where {1}={2}";
            sql = string.Format(sql, TABLE_NAME, FIELD_PURGEDTRANHISTORYID, _purgedTranHistoryID.CurrentValue.ToString());
            cmd.CommandText = sql;
        }
        /// <summary>
        /// The output uses a 24-hour clock, so a time of 2:05:09 PM becomes "14:05:09" after the
        /// year-month-day part.
        /// </summary>
        private string FormatSQLDate(object date)
        {
            return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
        }
        /// <summary>
        /// A null value becomes an empty string. Anything else is converted with ToString and then
        /// escaped by the string overload.
        /// </summary>
        private string FormatSQLString(object value)
        {
            if (value == null)
                return string.Empty;
            return FormatSQLString(value.ToString());
        }
        /// <summary>
        /// Each single quote is doubled so it stays inside the quoted literal, for example "it's"
        /// becomes "it''s".
        /// </summary>
        private string FormatSQLString(string value)
        {
            value = value.Replace("'", "''");
            return value;
        }
        #endregion
        #endregion        
    }
    /// <summary>
    /// This collection is generic over the item type. IsDirty and AddNewCore cast items to
    /// OleDbBaseDataObject and IOleDbPersistentObject, so T must support those casts.
    /// </summary>
    public class PersistentSysPurgedTranHistoryCollection<T> : OleDbBaseDataObjectCollection<T>
    {
        #region Constructors
        public PersistentSysPurgedTranHistoryCollection(OleDbServerConnection serverConnection) :
            base(serverConnection)
        {
            // Every query built by this class uses this table name.
            _tableName = "SysPurgedTranHistory";
        }
        #endregion
        #region Methods
        /// <summary>
        /// This convenience method is used to load data from storage.
        /// </summary>
        /// <returns>True if all is well. False thus no data found.</returns>
        public bool Load()
        {
            // Loads all rows, with _defaultOrderBy appended after the table name. An empty table
            // returns whatever ProcessReader reports, without the no-data exception used by
            // Load(int).
            OleDbDataReader reader = null;
            reader = ((OleDbCommand)PrepareTextCommand(string.Format("Select * From {0} {1}", _tableName, _defaultOrderBy))).
                ExecuteReader();
            return base.ProcessReader(reader);
        }
        /// <summary>
        /// Loads the single row whose key matches. Going through ProcessDataReader means an empty
        /// result can throw instead of returning false.
        /// </summary>
        public bool Load(System.Int32 purgedTranHistoryID)
        {
            string cmdText = "Select * from {0} where {1}={2}";
            cmdText = string.Format(cmdText, _tableName, PersistentSysPurgedTranHistory.FIELD_PURGEDTRANHISTORYID, purgedTranHistoryID.ToString());
            OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(cmdText);
            OleDbDataReader reader = cmd.ExecuteReader();
            return ProcessDataReader(reader);
        }
        /// <summary>
        /// Deletes straight in the database by key. Items already loaded into this collection are
        /// left untouched.
        /// </summary>
        public void Delete(System.Int32 purgedTranHistoryID)
        {
            string cmdText = "Delete from {0} where {1}={2}";
            cmdText = string.Format(cmdText, _tableName, PersistentSysPurgedTranHistory.FIELD_PURGEDTRANHISTORYID, purgedTranHistoryID.ToString());
            OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(cmdText);
            cmd.ExecuteNonQuery();
        }
        /// <summary>
        /// When the reader yields no rows, this throws AvLoadFailedException if
        /// _throwNoDataException is set, and otherwise returns false.
        /// </summary>
        private bool ProcessDataReader(OleDbDataReader reader)
        {
            bool hasData = ProcessReader(reader);
            if (!hasData)
            {
                if (_throwNoDataException)
                    throw new AvLoadFailedException(_tableName);
                return false;
            }
            return true;
        }
        #endregion
        #region Properties
        /// <summary>
        /// Returns the first loaded item, or default(T) (null for reference types) when the
        /// collection is empty.
        /// </summary>
        public T First
        {
            get
            {
                if (this.Items.Count == 0) return default(T);
                return this.Items[0];
            }
        }
        /// <summary>
        /// Reports true as soon as any item is dirty. An item that is not an OleDbBaseDataObject
        /// becomes null under the as cast, and reading IsDirty on it throws.
        /// </summary>
        public bool IsDirty
        {
            get
            {
                foreach (T t in this)
                {
                    if ((t as OleDbBaseDataObject).IsDirty)
                        return true;
                }
                return false;
            }
        }
        #endregion
        #region Protected
        /// <summary>
        /// A new item gets the collection's server and is marked with DataRowState.Added before it
        /// is returned to the caller.
        /// </summary>
        protected override object AddNewCore()
        {
            IOleDbPersistentObject t = (IOleDbPersistentObject)base.AddNewCore();
            t.DBServer = _server;
            t.RowState = DataRowState.Added;
            return t;
        }
        #endregion
    }
}
