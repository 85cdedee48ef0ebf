/*
 * Maps one row of the NLReportColumn table to an object that keeps each column in a DataField
 * holding a current and an original value. The constructor registers the fields in the shared
 * _fields list and fills in defaults. Property setters mark the object Modified when a value
 * changes, and Populate copies a reader row in and resets the state to Unchanged. Update then acts
 * on the row state: Added and Modified rows are validated and sent as positional INSERT or UPDATE
 * statements, and Deleted rows as a DELETE, all on the server connection's active connection and
 * transaction. After an insert, the new key is read back with SELECT @@IDENTITY.
 */
using System;
using System.Collections.Generic;
using System.Data.OleDb;
using Obtaza.Data.Core;
using Obtaza.CodeBase;
using System.Data;

namespace Obtaza.PrideLia.COVelmeria.PersistentObjects
{
    //Data Object
    public class PersistentNLReportColumn : OleDbBaseDataObject
    {
        /// <summary>
        /// The bracketed name is used only by the DELETE text and the validation exception; the
        /// INSERT and UPDATE statements name the table without brackets.
        /// </summary>
        public const String TABLE_NAME = "[NLReportColumn]";


        /// <summary>
        /// These names serve as reader column keys in Populate, as the field names given to
        /// DataStateChanged and DataField, and as the column in the DELETE's WHERE clause.
        /// </summary>
        public const String FIELD_REPORTCOLUMNID = "ReportColumnID";
        public const String FIELD_REPORTID = "ReportID";
        public const String FIELD_TITLE = "Title";
        public const String FIELD_PERIODTYPEID = "PeriodTypeID";
        public const String FIELD_PERIODNO = "PeriodNo";
        public const String FIELD_VALUETYPEID = "ValueTypeID";
        public const String FIELD_VALUEYEARID = "ValueYearID";
        public const String FIELD_SORTINDEX = "SortIndex";
        public const String FIELD_LOGINNAME = "LoginName";
        public const String FIELD_RECORDTIMESTAMP = "RecordTimeStamp";

        /// <summary>
        /// The key is left out of the INSERT column list. Update sets it from the identity value
        /// read back after the insert, and it is the WHERE value for UPDATE and DELETE.
        /// </summary>
        protected DataField _reportColumnID = new DataField(FIELD_REPORTCOLUMNID, typeof(Int32),true);
        protected DataField _reportID = new DataField(FIELD_REPORTID, typeof(Int32),false);
        protected DataField _title = new DataField(FIELD_TITLE, typeof(String),false);
        protected DataField _periodTypeID = new DataField(FIELD_PERIODTYPEID, typeof(Int32),false);
        protected DataField _periodNo = new DataField(FIELD_PERIODNO, typeof(Int32),false);
        protected DataField _valueTypeID = new DataField(FIELD_VALUETYPEID, typeof(Int32),false);
        protected DataField _valueYearID = new DataField(FIELD_VALUEYEARID, typeof(Int32),false);
        protected DataField _sortIndex = new DataField(FIELD_SORTINDEX, typeof(Int32),false);

        protected DataField _loginName = new DataField(FIELD_LOGINNAME, typeof(String),false);
        protected DataField _recordTimeStamp = new DataField(FIELD_RECORDTIMESTAMP, typeof(DateTime),false);

        /// <summary>
        /// Both calls must run before any getter, setter or Update: ValidateField walks _fields,
        /// and the getters convert CurrentValue, which stays unset until SetDefaults runs.
        /// </summary>
        public PersistentNLReportColumn()
        {
        InitializeDataFieldCollection();
        SetDefaults();
        }

        public int ReportColumnID
        {
        get { return Convert.ToInt32(_reportColumnID.CurrentValue); }
        set
        {
            // The row state changes only when the new value differs, but IsDirty is set on every
            // assignment; setting ReportColumnID to 7 when it is already 7 leaves the row state
            // alone yet still marks the field dirty.
            if (Convert.ToInt32(_reportColumnID.CurrentValue) != value)
            DataStateChanged(DataRowState.Modified, FIELD_REPORTCOLUMNID);
            _reportColumnID.CurrentValue = Convert.ToInt32(value);
            _reportColumnID.IsDirty = true;
        }
        }

        public int ReportID
        {
        get { return Convert.ToInt32(_reportID.CurrentValue); }
        set
        {
            if (Convert.ToInt32(_reportID.CurrentValue) != value)
            DataStateChanged(DataRowState.Modified, FIELD_REPORTID);
            _reportID.CurrentValue = Convert.ToInt32(value);
            _reportID.IsDirty = true;
        }
        }

        public string Title
        {
        get { return Convert.ToString(_title.CurrentValue); }
        set
        {
            // This is ordinal string equality, so a change in case alone, such as "Total" to
            // "total", counts as a modification.
            if (Convert.ToString(_title.CurrentValue) != value)
            DataStateChanged(DataRowState.Modified, FIELD_TITLE);
            _title.CurrentValue = Convert.ToString(value);
            _title.IsDirty = true;
        }
        }

        public int PeriodTypeID
        {
        get { return Convert.ToInt32(_periodTypeID.CurrentValue); }
        set
        {
            if (Convert.ToInt32(_periodTypeID.CurrentValue) != value)
            DataStateChanged(DataRowState.Modified, FIELD_PERIODTYPEID);
            _periodTypeID.CurrentValue = Convert.ToInt32(value);
            _periodTypeID.IsDirty = true;
        }
        }

        public int PeriodNo
        {
        get { return Convert.ToInt32(_periodNo.CurrentValue); }
        set
        {
            if (Convert.ToInt32(_periodNo.CurrentValue) != value)
            DataStateChanged(DataRowState.Modified, FIELD_PERIODNO);
            _periodNo.CurrentValue = Convert.ToInt32(value);
            _periodNo.IsDirty = true;
        }
        }

        public int ValueTypeID
        {
        get { return Convert.ToInt32(_valueTypeID.CurrentValue); }
        set
        {
            if (Convert.ToInt32(_valueTypeID.CurrentValue) != value)
            DataStateChanged(DataRowState.Modified, FIELD_VALUETYPEID);
            _valueTypeID.CurrentValue = Convert.ToInt32(value);
            _valueTypeID.IsDirty = true;
        }
        }

        public int ValueYearID
        {
        get { return Convert.ToInt32(_valueYearID.CurrentValue); }
        set
        {
            if (Convert.ToInt32(_valueYearID.CurrentValue) != value)
            DataStateChanged(DataRowState.Modified, FIELD_VALUEYEARID);
            _valueYearID.CurrentValue = Convert.ToInt32(value);
            _valueYearID.IsDirty = true;
        }
        }

        public int SortIndex
        {
        get { return Convert.ToInt32(_sortIndex.CurrentValue); }
        set
        {
            if (Convert.ToInt32(_sortIndex.CurrentValue) != value)
            DataStateChanged(DataRowState.Modified, FIELD_SORTINDEX);
            _sortIndex.CurrentValue = Convert.ToInt32(value);
            _sortIndex.IsDirty = true;
        }
        }


        public string LoginName
        {
        get { return Convert.ToString(_loginName.CurrentValue); }
        set
        {
            if (Convert.ToString(_loginName.CurrentValue) != value)
            DataStateChanged(DataRowState.Modified, FIELD_LOGINNAME);
            _loginName.CurrentValue = Convert.ToString(value);
            _loginName.IsDirty = true;
        }
        }

        public DateTime RecordTimeStamp
        {
        get { return Convert.ToDateTime(_recordTimeStamp.CurrentValue); }
        set
        {
            // DateTime inequality compares ticks, so a value that differs only in milliseconds
            // still marks the row Modified, even though FormatSQLDate later drops those
            // milliseconds.
            if (Convert.ToDateTime(_recordTimeStamp.CurrentValue) != value)
            DataStateChanged(DataRowState.Modified, FIELD_RECORDTIMESTAMP);
            _recordTimeStamp.CurrentValue = Convert.ToDateTime(value);
            _recordTimeStamp.IsDirty = true;
        }
        }

        /// <summary>
        /// Columns holding DBNull are skipped and keep their SetDefaults value. Current and
        /// original values are both set, so a freshly loaded field holds the same value in each.
        /// Values are stored as the reader's boxed types, and the property getters convert them on
        /// read.
        /// </summary>
        protected override void Populate(OleDbDataReader reader)
        {
        if (reader[FIELD_REPORTCOLUMNID] != System.DBNull.Value)
        {
            _reportColumnID.CurrentValue = reader[FIELD_REPORTCOLUMNID];
            _reportColumnID.OriginalValue = reader[FIELD_REPORTCOLUMNID];
        }

        if (reader[FIELD_REPORTID] != System.DBNull.Value)
        {
            _reportID.CurrentValue = reader[FIELD_REPORTID];
            _reportID.OriginalValue = reader[FIELD_REPORTID];
        }

        if (reader[FIELD_TITLE] != System.DBNull.Value)
        {
            _title.CurrentValue = reader[FIELD_TITLE];
            _title.OriginalValue = reader[FIELD_TITLE];
        }

        if (reader[FIELD_PERIODTYPEID] != System.DBNull.Value)
        {
            _periodTypeID.CurrentValue = reader[FIELD_PERIODTYPEID];
            _periodTypeID.OriginalValue = reader[FIELD_PERIODTYPEID];
        }

        if (reader[FIELD_PERIODNO] != System.DBNull.Value)
        {
            _periodNo.CurrentValue = reader[FIELD_PERIODNO];
            _periodNo.OriginalValue = reader[FIELD_PERIODNO];
        }

        if (reader[FIELD_VALUETYPEID] != System.DBNull.Value)
        {
            _valueTypeID.CurrentValue = reader[FIELD_VALUETYPEID];
            _valueTypeID.OriginalValue = reader[FIELD_VALUETYPEID];
        }

        if (reader[FIELD_VALUEYEARID] != System.DBNull.Value)
        {
            _valueYearID.CurrentValue = reader[FIELD_VALUEYEARID];
            _valueYearID.OriginalValue = reader[FIELD_VALUEYEARID];
        }

        if (reader[FIELD_SORTINDEX] != System.DBNull.Value)
        {
            _sortIndex.CurrentValue = reader[FIELD_SORTINDEX];
            _sortIndex.OriginalValue = reader[FIELD_SORTINDEX];
        }

        if (reader[FIELD_LOGINNAME] != System.DBNull.Value)
        {
            _loginName.CurrentValue = reader[FIELD_LOGINNAME];
            _loginName.OriginalValue = reader[FIELD_LOGINNAME];
        }

        if (reader[FIELD_RECORDTIMESTAMP] != System.DBNull.Value)
        {
            _recordTimeStamp.CurrentValue = reader[FIELD_RECORDTIMESTAMP];
            _recordTimeStamp.OriginalValue = reader[FIELD_RECORDTIMESTAMP];
        }

        // This runs after the copy so that Update does nothing on a loaded object until a setter
        // actually changes a value.
        _dataRowState = DataRowState.Unchanged;
        }

        public override void Update()
        {
            // An unchanged object returns before any command is created, so no connection or
            // transaction is needed in that case.
            if (_dataRowState == DataRowState.Unchanged) return;

            using (OleDbCommand cmd = new OleDbCommand())
            {
                // The active connection and transaction are cast to the OleDb types, so the server
                // connection must hold OleDb objects or these casts throw.
                cmd.Connection = (OleDbConnection) _serverConnection.ActiveConnection;
                cmd.CommandType = CommandType.Text;
                cmd.Transaction = (OleDbTransaction)_serverConnection.ActiveTransaction;

                if (_dataRowState == DataRowState.Added)
                {
                    // Validation runs before the command is built, so an AvValidationException
                    // leaves the row state as it was and sends nothing to the database. Deleted
                    // rows skip validation.
                    ValidateField();
                    this.InitInsertCommand(cmd);
                }
                else if (_dataRowState == DataRowState.Modified)
                {
                    ValidateField();
                    this.InitUpdateCommand(cmd);
                }
                else if (_dataRowState == DataRowState.Deleted)
                {
                    this.InitDeleteCommand(cmd);
                }

                cmd.ExecuteNonQuery();

                if (_dataRowState == DataRowState.Added)
        {
            // The INSERT parameters are cleared so they are not sent with the scalar query. The
            // same command, connection and transaction are reused, so @@IDENTITY is read in the
            // session that did the insert.
            cmd.Parameters.Clear();
            cmd.CommandText = "SELECT @@IDENTITY;";
            // The key is stored as a string, and the ReportColumnID getter's Convert.ToInt32
            // parses it later; for example, "42" reads back as 42.
            _reportColumnID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
        }
            }

            // This is reached only if execution did not throw. On failure the row state is kept,
            // so a later Update call tries the same operation again.
            _dataRowState = DataRowState.Unchanged;
        }

        /// <summary>
        /// A virtual hook called once per field during construction, so subclasses can intercept or
        /// extend field registration.
        /// </summary>
        protected virtual void OnAddingDataFieldToCollection(DataField field)
        {
            _fields.Add(field);
        }

        /// <summary>
        /// The order of registration sets the order in which ValidateField checks fields and adds
        /// its exceptions.
        /// </summary>
        protected void InitializeDataFieldCollection()
        {
            OnAddingDataFieldToCollection(_reportColumnID);
            OnAddingDataFieldToCollection(_reportID);
            OnAddingDataFieldToCollection(_title);
            OnAddingDataFieldToCollection(_periodTypeID);
            OnAddingDataFieldToCollection(_periodNo);
            OnAddingDataFieldToCollection(_valueTypeID);
            OnAddingDataFieldToCollection(_valueYearID);
            OnAddingDataFieldToCollection(_sortIndex);

            OnAddingDataFieldToCollection(_loginName);
            OnAddingDataFieldToCollection(_recordTimeStamp);

        }

        /// <summary>
        /// Collects every failure instead of stopping at the first. Non-nullable strings must be
        /// non-blank, non-nullable DateTimes must not be at MyDateTime's minimum, and strings with
        /// a MaxLength other than -1 must fit within it. Integers are not checked, so IDs of 0
        /// pass. With the defaults, a new object that sets only Title still fails, because
        /// LoginName is blank and RecordTimeStamp is at the minimum.
        /// </summary>
        protected virtual void ValidateField()
        {
        bool exceptionFound = false;
        List<AvDataException> exceptionCollection = new List<AvDataException>();

        foreach (DataField field in _fields)
        {
            if (!field.Nullable)
            {
            if (field.DataType == typeof(String))
            {
                // Trimming makes a whitespace-only value such as "   " count as missing.
                if (field.CurrentValue.ToString().Trim() == String.Empty)
                {
                    exceptionFound = true;
                    exceptionCollection.Add(new AvMissingDataException(field));
                }
            }

            else if (field.DataType == typeof(DateTime))
            {
                if (MyDateTime.IsMinValue((DateTime)field.CurrentValue))
                {
                    exceptionFound = true;
                    exceptionCollection.Add(new AvInvalidDataException(field));
                }
            }
            }

            // The length check runs whether or not the field is nullable, and it measures the
            // untrimmed string; a 51-character Title exceeds its limit of 50.
            if (field.DataType == typeof(String))
            {
            if (field.MaxLength != -1)
            {
                if (field.CurrentValue.ToString().Length > field.MaxLength)
                {
                    exceptionFound = true;
                    exceptionCollection.Add(new AvDataOverflowException(field));
                }
            }
            }
        }
        if (exceptionFound)
        {
            // A single exception carries all the collected errors, tagged with the "Update"
            // operation and the bracketed table name.
            throw new AvValidationException("Update", TABLE_NAME, exceptionCollection);
        }

        }

        /// <summary>
        /// Every field is made non-nullable and non-identity. Integers start at 0, strings at empty
        /// and the timestamp at MyDateTime.MinValue, and each original value is set equal to its
        /// current value.
        /// </summary>
        private void SetDefaults()
        {
            _reportColumnID.CurrentValue = Convert.ToInt32(0);
            _reportColumnID.OriginalValue = _reportColumnID.CurrentValue;
            _reportColumnID.Nullable = false;
            _reportColumnID.IsIdentity = false;

            _reportID.CurrentValue = Convert.ToInt32(0);
            _reportID.OriginalValue = _reportID.CurrentValue;
            _reportID.Nullable = false;
            _reportID.IsIdentity = false;

            _title.CurrentValue = Convert.ToString(String.Empty);
            _title.OriginalValue = _title.CurrentValue;
            _title.Nullable = false;
            _title.IsIdentity = false;
            // These limits, 50 here and 30 for LoginName below, are the lengths ValidateField
            // enforces.
            _title.MaxLength = 50;

            _periodTypeID.CurrentValue = Convert.ToInt32(0);
            _periodTypeID.OriginalValue = _periodTypeID.CurrentValue;
            _periodTypeID.Nullable = false;
            _periodTypeID.IsIdentity = false;

            _periodNo.CurrentValue = Convert.ToInt32(0);
            _periodNo.OriginalValue = _periodNo.CurrentValue;
            _periodNo.Nullable = false;
            _periodNo.IsIdentity = false;

            _valueTypeID.CurrentValue = Convert.ToInt32(0);
            _valueTypeID.OriginalValue = _valueTypeID.CurrentValue;
            _valueTypeID.Nullable = false;
            _valueTypeID.IsIdentity = false;

            _valueYearID.CurrentValue = Convert.ToInt32(0);
            _valueYearID.OriginalValue = _valueYearID.CurrentValue;
            _valueYearID.Nullable = false;
            _valueYearID.IsIdentity = false;

            _sortIndex.CurrentValue = Convert.ToInt32(0);
            _sortIndex.OriginalValue = _sortIndex.CurrentValue;
            _sortIndex.Nullable = false;
            _sortIndex.IsIdentity = false;

            _loginName.CurrentValue = Convert.ToString(String.Empty);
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
        /// OleDb binds "?" placeholders by position and ignores the parameter names, so the order
        /// of the AddWithValue calls must match the column list. Every value is passed as a string,
        /// and the timestamp goes through FormatSQLDate.
        /// </summary>
        private void InitInsertCommand(OleDbCommand cmd)
        {
            String sql = "INSERT INTO NLReportColumn (ReportID,Title,PeriodTypeID,PeriodNo,ValueTypeID,ValueYearID,SortIndex,LoginName,RecordTimeStamp) Values (?,?,?,?,?,?,?,?,?)";
            cmd.Parameters.AddWithValue("?", _reportID.CurrentValue.ToString());
            cmd.Parameters.AddWithValue("?", Convert.ToString(_title.CurrentValue));
            cmd.Parameters.AddWithValue("?", _periodTypeID.CurrentValue.ToString());
            cmd.Parameters.AddWithValue("?", _periodNo.CurrentValue.ToString());
            cmd.Parameters.AddWithValue("?", _valueTypeID.CurrentValue.ToString());
            cmd.Parameters.AddWithValue("?", _valueYearID.CurrentValue.ToString());
            cmd.Parameters.AddWithValue("?", _sortIndex.CurrentValue.ToString());
            cmd.Parameters.AddWithValue("?", Convert.ToString(_loginName.CurrentValue));
            cmd.Parameters.AddWithValue("?", FormatSQLDate(_recordTimeStamp.CurrentValue));

            cmd.CommandText = sql;
        }
        /// <summary>
        /// Each SET fragment is appended right beside its parameter to keep positions aligned. The
        /// key parameter is added last because it belongs to the trailing WHERE placeholder.
        /// </summary>
        private void InitUpdateCommand(OleDbCommand cmd)
        {
            String sql = "UPDATE NLReportColumn";
            sql = String.Format("{0} Set ReportID=?", sql);
            cmd.Parameters.AddWithValue("?", _reportID.CurrentValue.ToString());
            sql = String.Format("{0}, Title=?", sql);
            cmd.Parameters.AddWithValue("?", Convert.ToString(_title.CurrentValue));
            sql = String.Format("{0}, PeriodTypeID=?", sql);
            cmd.Parameters.AddWithValue("?", _periodTypeID.CurrentValue.ToString());
            sql = String.Format("{0}, PeriodNo=?", sql);
            cmd.Parameters.AddWithValue("?", _periodNo.CurrentValue.ToString());
            sql = String.Format("{0}, ValueTypeID=?", sql);
            cmd.Parameters.AddWithValue("?", _valueTypeID.CurrentValue.ToString());
            sql = String.Format("{0}, ValueYearID=?", sql);
            cmd.Parameters.AddWithValue("?", _valueYearID.CurrentValue.ToString());
            sql = String.Format("{0}, SortIndex=?", sql);
            cmd.Parameters.AddWithValue("?", _sortIndex.CurrentValue.ToString());
            sql = String.Format("{0}, LoginName=?", sql);
            cmd.Parameters.AddWithValue("?", Convert.ToString(_loginName.CurrentValue));
            sql = String.Format("{0}, RecordTimeStamp=?", sql);
            cmd.Parameters.AddWithValue("?", FormatSQLDate(_recordTimeStamp.CurrentValue));

            sql = String.Format("{0} where ReportColumnID=?", sql);
            cmd.Parameters.AddWithValue("?", _reportColumnID.CurrentValue.ToString());
            cmd.CommandText = sql;
        }
        /// <summary>
        /// The key value is written into the SQL text rather than passed as a parameter, so this
        /// command carries no parameters.
        /// </summary>
        private void InitDeleteCommand(OleDbCommand cmd)
        {
            String sql = "Delete from {0} where {1}={2}";
            sql = String.Format(sql, TABLE_NAME, FIELD_REPORTCOLUMNID, this._reportColumnID.CurrentValue.ToString());
            cmd.CommandText = sql;
        }

        /// <summary>
        /// Produces a 24-hour, second-precision string; fractions of a second are dropped. The date
        /// argument may be a DateTime or anything Convert.ToDateTime accepts.
        /// </summary>
        private String FormatSQLDate(Object date)
        {
        return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
        }

    }
}
