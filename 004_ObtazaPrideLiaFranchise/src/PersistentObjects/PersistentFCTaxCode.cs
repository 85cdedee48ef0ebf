/*
 * Maps one row of the FCTaxCode table to an object whose columns are held as eight DataField
 * values, each with a current and an original value. The constructor registers the fields in the
 * base _fields collection and gives each a non-null default. Populate fills them from a reader row
 * and marks the object Unchanged, and the property setters record edits through DataStateChanged
 * and IsDirty. Update then acts on the row state those calls leave: Added and Modified rows pass
 * ValidateField and are written by an INSERT or UPDATE built as SQL text, and Deleted rows by a
 * DELETE. An insert reads the new identity back into TaxCodeID, and every command runs on the
 * connection and transaction currently held in _serverConnection.
 */
using System;
using System.Collections.Generic;
using System.Data.OleDb;
using System.Data;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.Franchise.PersistentObjects
{
    /// <summary>
    /// Column values live in DataField members rather than plain backing fields, so ValidateField
    /// can walk _fields generically and each value keeps the one read from the database next to the
    /// edited one.
    /// </summary>
    public class PersistentFCTaxCode : OleDbBaseDataObject
    {
        /// <summary>
        /// This is the bracketed name, used by InitDeleteCommand and in validation errors; the
        /// INSERT and UPDATE text name the table without brackets.
        /// </summary>
        public const string TABLE_NAME = "[FCTaxCode]";
        public const string FIELD_TAXCODEID = "TaxCodeID";
        public const string FIELD_TAXCODE = "TaxCode";
        public const string FIELD_TAXCODENAME = "TaxCodeName";
        public const string FIELD_TAXRATE = "TaxRate";
        public const string FIELD_SAGETAXCODE = "SageTaxCode";
        public const string FIELD_SAGETAXCODENAME = "SageTaxCodeName";
        public const string FIELD_LOGINNAME = "LoginName";
        public const string FIELD_RECORDTIMESTAMP = "RecordTimeStamp";

        // The names the business objects read: TableName, PK_NAME and the FIELD_ names they use.
        public const string TableName = TABLE_NAME;
        public const string PK_NAME = FIELD_TAXCODEID;
        public const string FIELD_TaxCode = FIELD_TAXCODE;
        public const string FIELD_TaxRate = FIELD_TAXRATE;
        public const string FIELD_SageTaxCode = FIELD_SAGETAXCODE;
        /// <summary>
        /// These are table names taken from PersistentFCPendInvoiceCreditLine and
        /// PersistentFCPostInvoiceCreditLine, exposed through this class next to its own names.
        /// </summary>
        public const string TABLE_FCPendInvoiceCreditLine = PersistentFCPendInvoiceCreditLine.TABLE_NAME;
        public const string TABLE_FCPostInvoiceCreditLine = PersistentFCPostInvoiceCreditLine.TABLE_NAME;

        /// <summary>
        /// Each DataField is named after its column, so the name must stay equal to the FIELD_
        /// constant that Populate uses to index the reader.
        /// </summary>
        protected DataField _taxCodeID = new DataField("TaxCodeID", typeof(int), true);
        protected DataField _taxCode = new DataField("TaxCode", typeof(string), false);
        protected DataField _taxCodeName = new DataField("TaxCodeName", typeof(string), false);
        protected DataField _taxRate = new DataField("TaxRate", typeof(double), false);
        protected DataField _sageTaxCode = new DataField("SageTaxCode", typeof(int), false);
        protected DataField _sageTaxCodeName = new DataField("SageTaxCodeName", typeof(string), false);
        protected DataField _loginName = new DataField("LoginName", typeof(string), false);
        protected DataField _recordTimeStamp = new DataField("RecordTimeStamp", typeof(DateTime), false);

        /// <summary>
        /// Fields are registered before SetDefaults runs. The defaults leave no field null, which
        /// ValidateField needs because it casts the timestamp's CurrentValue straight to DateTime.
        /// </summary>
        public PersistentFCTaxCode() : base()
        {
            InitializeDataFieldCollection();
            SetDefaults();
        }

        public int TaxCodeID
        {
            get { return Convert.ToInt32(_taxCodeID.CurrentValue); }
            set
            {
                // DataStateChanged is raised only when the value really differs, but the field is
                // flagged dirty on every assignment, so writing the same ID back sets IsDirty
                // without changing the row state.
                if (Convert.ToInt32(_taxCodeID.CurrentValue) != value)
                {
                    DataStateChanged(DataRowState.Modified, FIELD_TAXCODEID);
                }
                _taxCodeID.CurrentValue = Convert.ToInt32(value);
                _taxCodeID.IsDirty = true;
            }
        }


        public string TaxCode
        {
            get { return Convert.ToString(_taxCode.CurrentValue); }
            set
            {
                if (Convert.ToString(_taxCode.CurrentValue) != value)
                {
                    DataStateChanged(DataRowState.Modified, FIELD_TAXCODE);
                }
                _taxCode.CurrentValue = Convert.ToString(value);
                _taxCode.IsDirty = true;
            }
        }


        public string TaxCodeName
        {
            get { return Convert.ToString(_taxCodeName.CurrentValue); }
            set
            {
                if (Convert.ToString(_taxCodeName.CurrentValue) != value)
                {
                    DataStateChanged(DataRowState.Modified, FIELD_TAXCODENAME);
                }
                _taxCodeName.CurrentValue = Convert.ToString(value);
                _taxCodeName.IsDirty = true;
            }
        }


        public double TaxRate
        {
            get { return Convert.ToDouble(_taxRate.CurrentValue); }
            set
            {
                // This is an exact double comparison: setting 0.3 over a stored 0.1 + 0.2
                // (0.30000000000000004) counts as a change and marks the row Modified.
                if (Convert.ToDouble(_taxRate.CurrentValue) != value)
                {
                    DataStateChanged(DataRowState.Modified, FIELD_TAXRATE);
                }
                _taxRate.CurrentValue = Convert.ToDouble(value);
                _taxRate.IsDirty = true;
            }
        }


        public int SageTaxCode
        {
            get { return Convert.ToInt32(_sageTaxCode.CurrentValue); }
            set
            {
                if (Convert.ToInt32(_sageTaxCode.CurrentValue) != value)
                {
                    DataStateChanged(DataRowState.Modified, FIELD_SAGETAXCODE);
                }
                _sageTaxCode.CurrentValue = Convert.ToInt32(value);
                _sageTaxCode.IsDirty = true;
            }
        }


        public string SageTaxCodeName
        {
            get { return Convert.ToString(_sageTaxCodeName.CurrentValue); }
            set
            {
                if (Convert.ToString(_sageTaxCodeName.CurrentValue) != value)
                {
                    DataStateChanged(DataRowState.Modified, FIELD_SAGETAXCODENAME);
                }
                _sageTaxCodeName.CurrentValue = Convert.ToString(value);
                _sageTaxCodeName.IsDirty = true;
            }
        }


        public string LoginName
        {
            get { return Convert.ToString(_loginName.CurrentValue); }
            set
            {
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
            // Until a row is read or a value is set, this returns MyDateTime.MinValue from
            // SetDefaults, which ValidateField rejects.
            get { return Convert.ToDateTime(_recordTimeStamp.CurrentValue); }
            set
            {
                if (Convert.ToDateTime(_recordTimeStamp.CurrentValue) != value)
                {
                    DataStateChanged(DataRowState.Modified, FIELD_RECORDTIMESTAMP);
                }
                _recordTimeStamp.CurrentValue = Convert.ToDateTime(value);
                _recordTimeStamp.IsDirty = true;
            }
        }

        /// <summary>
        /// Each column present in the row is copied into both the current and the original value. A
        /// DBNull column is skipped, so that field keeps what it held before; on a fresh object
        /// that is the SetDefaults value (empty string, 0 or MyDateTime.MinValue).
        /// </summary>
        protected override void Populate(OleDbDataReader reader)
        {
            if (reader[FIELD_TAXCODEID] != DBNull.Value)
            {
                _taxCodeID.CurrentValue = reader[FIELD_TAXCODEID];
                _taxCodeID.OriginalValue = reader[FIELD_TAXCODEID];
            }
            if (reader[FIELD_TAXCODE] != DBNull.Value)
            {
                _taxCode.CurrentValue = reader[FIELD_TAXCODE];
                _taxCode.OriginalValue = reader[FIELD_TAXCODE];
            }
            if (reader[FIELD_TAXCODENAME] != DBNull.Value)
            {
                _taxCodeName.CurrentValue = reader[FIELD_TAXCODENAME];
                _taxCodeName.OriginalValue = reader[FIELD_TAXCODENAME];
            }
            if (reader[FIELD_TAXRATE] != DBNull.Value)
            {
                _taxRate.CurrentValue = reader[FIELD_TAXRATE];
                _taxRate.OriginalValue = reader[FIELD_TAXRATE];
            }
            if (reader[FIELD_SAGETAXCODE] != DBNull.Value)
            {
                _sageTaxCode.CurrentValue = reader[FIELD_SAGETAXCODE];
                _sageTaxCode.OriginalValue = reader[FIELD_SAGETAXCODE];
            }
            if (reader[FIELD_SAGETAXCODENAME] != DBNull.Value)
            {
                _sageTaxCodeName.CurrentValue = reader[FIELD_SAGETAXCODENAME];
                _sageTaxCodeName.OriginalValue = reader[FIELD_SAGETAXCODENAME];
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
            // Marking the freshly read row Unchanged makes a following Update do nothing until a
            // setter reports a change.
            _dataRowState = DataRowState.Unchanged;
        }
        /// <summary>
        /// This dispatches on _dataRowState as left by Populate, the property setters, or the
        /// collection's AddNewCore.
        /// </summary>
        public override void Update()
        {
            // When there is nothing to write, no command is built and the connection is not
            // touched.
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
                    // Validation runs before the SQL is built, so an invalid object throws
                    // AvValidationException and nothing reaches the database; the delete branch
                    // skips validation.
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

                // For a new row, the same command (same connection and transaction) is reused to
                // ask for the identity the insert just produced. That value becomes TaxCodeID, and
                // the getter converts whatever ExecuteScalarAsString returned with
                // Convert.ToInt32.
                if (_dataRowState == DataRowState.Added)
                {
                    cmd.CommandText = "SELECT @@IDENTITY;";
                    this._taxCodeID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
                }
            }
            // After a completed write the object counts as clean again. If ExecuteNonQuery throws,
            // this line is not reached and the row state stays as it was.
            _dataRowState = DataRowState.Unchanged;
        }


        /// <summary>
        /// This is a virtual hook, so a subclass can override it to act on each field as it is
        /// registered; this version just appends to _fields.
        /// </summary>
        protected virtual void OnAddingDataFieldToCollection(DataField field)
        {
            this._fields.Add(field);
        }

        /// <summary>
        /// Registration order is the order in which ValidateField visits fields, and so the order
        /// of errors in its exception list.
        /// </summary>
        protected void InitializeDataFieldCollection()
        {
            OnAddingDataFieldToCollection(_taxCodeID);
            OnAddingDataFieldToCollection(_taxCode);
            OnAddingDataFieldToCollection(_taxCodeName);
            OnAddingDataFieldToCollection(_taxRate);
            OnAddingDataFieldToCollection(_sageTaxCode);
            OnAddingDataFieldToCollection(_sageTaxCodeName);
            OnAddingDataFieldToCollection(_loginName);
            OnAddingDataFieldToCollection(_recordTimeStamp);
        }

        /// <summary>
        /// Every problem is collected rather than stopping at the first, then a single
        /// AvValidationException carrying the whole list is thrown.
        /// </summary>
        protected virtual void ValidateField()
        {
            bool invalidData = false;
            List<AvDataException> exList = new List<AvDataException>();

            foreach (DataField field in _fields)
            {
                // Non-nullable strings must be non-blank after trimming, and non-nullable dates
                // must not be MyDateTime's minimum. Non-nullable int and double fields are not
                // checked, so a TaxRate of 0 passes. With the defaults, a new object fails on
                // TaxCode, SageTaxCodeName, LoginName and RecordTimeStamp until all four are set.
                if (!field.Nullable)
                {
                    if (field.DataType == typeof(string))
                    {
                        if (Convert.ToString(field.CurrentValue).Trim() == String.Empty)
                        {
                            invalidData = true;
                            exList.Add(new AvMissingDataException(field));
                        }
                    }
                    else if (field.DataType == typeof(DateTime))
                    {
                        if (Obtaza.CodeBase.MyDateTime.IsMinValue(((DateTime)field.CurrentValue)))
                        {
                            invalidData = true;
                            exList.Add(new AvInvalidDataException(field));
                        }
                    }
                }
                // The length limit applies to nullable strings too, and a MaxLength of -1 skips
                // it. For example, TaxCode "VAT" passes its limit of 3, "VAT5" adds an
                // AvDataOverflowException, and a 101-character TaxCodeName fails even though that
                // field is nullable.
                if ((field.DataType == typeof(string)) && (field.MaxLength != -1))
                {
                    if (Convert.ToString(field.CurrentValue).Length > field.MaxLength)
                    {
                        invalidData = true;
                        exList.Add(new AvDataOverflowException(field));
                    }
                }
            }

            if (invalidData)
            {
                throw new AvValidationException("Update", TABLE_NAME, exList);
            }

        }
        #region SetDefaults method
        /// <summary>
        /// Besides starting values, this sets the rules ValidateField reads: the Nullable flags and
        /// the MaxLength limits (TaxCode 3, TaxCodeName 100, SageTaxCodeName 60, LoginName 30).
        /// Each original value is set equal to its current value.
        /// </summary>
        private void SetDefaults()
        {
            _taxCodeID.CurrentValue = Convert.ToInt32(0);
            _taxCodeID.OriginalValue = _taxCodeID.CurrentValue;
            _taxCodeID.Nullable = false;
            _taxCodeID.IsIdentity = false;
            _taxCode.CurrentValue = Convert.ToString(string.Empty);
            _taxCode.OriginalValue = _taxCode.CurrentValue;
            _taxCode.Nullable = false;
            _taxCode.IsIdentity = false;
            _taxCode.MaxLength = 3;
            _taxCodeName.CurrentValue = Convert.ToString(string.Empty);
            _taxCodeName.OriginalValue = _taxCodeName.CurrentValue;
            // TaxCodeName is the one nullable field here, so its empty default passes validation.
            _taxCodeName.Nullable = true;
            _taxCodeName.IsIdentity = false;
            _taxCodeName.MaxLength = 100;
            _taxRate.CurrentValue = Convert.ToDouble(0);
            _taxRate.OriginalValue = _taxRate.CurrentValue;
            _taxRate.Nullable = false;
            _taxRate.IsIdentity = false;
            _sageTaxCode.CurrentValue = Convert.ToInt32(0);
            _sageTaxCode.OriginalValue = _sageTaxCode.CurrentValue;
            _sageTaxCode.Nullable = false;
            _sageTaxCode.IsIdentity = false;
            _sageTaxCodeName.CurrentValue = Convert.ToString(string.Empty);
            _sageTaxCodeName.OriginalValue = _sageTaxCodeName.CurrentValue;
            _sageTaxCodeName.Nullable = false;
            _sageTaxCodeName.IsIdentity = false;
            _sageTaxCodeName.MaxLength = 60;
            _loginName.CurrentValue = Convert.ToString(string.Empty);
            _loginName.OriginalValue = _loginName.CurrentValue;
            _loginName.Nullable = false;
            _loginName.IsIdentity = false;
            _loginName.MaxLength = 30;
            _recordTimeStamp.CurrentValue = Convert.ToDateTime(Obtaza.CodeBase.MyDateTime.MinValue);
            _recordTimeStamp.OriginalValue = _recordTimeStamp.CurrentValue;
            _recordTimeStamp.Nullable = false;
            _recordTimeStamp.IsIdentity = false;
        }
        #endregion
        #region InitInsertCommand method
        private void InitInsertCommand(OleDbCommand cmd)
        {
            string sqlStr = "INSERT INTO FCTaxCode (TaxCode,TaxCodeName,TaxRate,SageTaxCode,SageTaxCodeName,LoginName,RecordTimeStamp) Values (";
            sqlStr = string.Format("{0}'{1}'", sqlStr, FormatSQLString(_taxCode.CurrentValue));
            sqlStr = string.Format("{0},'{1}'", sqlStr, FormatSQLString(_taxCodeName.CurrentValue));
            sqlStr = string.Format("{0},'{1}'", sqlStr, _taxRate.CurrentValue.ToString());
            sqlStr = string.Format("{0},'{1}'", sqlStr, _sageTaxCode.CurrentValue.ToString());
            sqlStr = string.Format("{0},'{1}'", sqlStr, FormatSQLString(_sageTaxCodeName.CurrentValue));
            sqlStr = string.Format("{0},'{1}'", sqlStr, FormatSQLString(_loginName.CurrentValue));
            // The timestamp goes in as text produced by FormatSQLDate.
            sqlStr = string.Format("{0},'{1}'", sqlStr, FormatSQLDate(_recordTimeStamp.CurrentValue));
            sqlStr = sqlStr + ")";
            cmd.CommandText = sqlStr;
        }
        #endregion
        #region InitUpdateCommand method
        /// <summary>
        /// All seven non-key columns are rewritten, not just the dirty ones, for the row whose
        /// TaxCodeID matches; the key itself is written without quotes.
        /// </summary>
        private void InitUpdateCommand(OleDbCommand cmd)
        {
            string sqlStr = "UPDATE FCTaxCode";
            sqlStr = string.Format("{0} Set TaxCode='{1}'", sqlStr, FormatSQLString(_taxCode.CurrentValue));
            sqlStr = string.Format("{0}, TaxCodeName='{1}'", sqlStr, FormatSQLString(_taxCodeName.CurrentValue));
            sqlStr = string.Format("{0}, TaxRate='{1}'", sqlStr, _taxRate.CurrentValue.ToString());
            sqlStr = string.Format("{0}, SageTaxCode='{1}'", sqlStr, _sageTaxCode.CurrentValue.ToString());
            sqlStr = string.Format("{0}, SageTaxCodeName='{1}'", sqlStr, FormatSQLString(_sageTaxCodeName.CurrentValue));
            sqlStr = string.Format("{0}, LoginName='{1}'", sqlStr, FormatSQLString(_loginName.CurrentValue));
            sqlStr = string.Format("{0}, RecordTimeStamp='{1}'", sqlStr, FormatSQLDate(_recordTimeStamp.CurrentValue));
            sqlStr = string.Format("{0} where TaxCodeID={1}", sqlStr, _taxCodeID.CurrentValue.ToString());
            cmd.CommandText = sqlStr;
        }
        #endregion
        #region InitDeleteCommand method
        /// <summary>
        /// Only the bracketed TABLE_NAME and the current TaxCodeID are used; no other column
        /// affects which row is removed.
        /// </summary>
        private void InitDeleteCommand(OleDbCommand cmd)
        {
            string sqlStr = "Delete from {0} where {1}={2}";
            sqlStr = string.Format(sqlStr, TABLE_NAME, FIELD_TAXCODEID, _taxCodeID.CurrentValue.ToString());
            cmd.CommandText = sqlStr;
        }
        #endregion
        /// <summary>
        /// The pattern stops at seconds, so any fractional seconds are dropped from the written
        /// value.
        /// </summary>
        private string FormatSQLDate(object date)
        {
            string ret;
            ret = Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
            return ret;
        }

        /// <summary>
        /// Null becomes an empty string, so a null value is written as ''. Anything else goes
        /// through ToString and then the string overload.
        /// </summary>
        private string FormatSQLString(object value)
        {
            if (value == null)
            {
                return string.Empty;
            }
            return FormatSQLString(value.ToString());
        }
        /// <summary>
        /// Each single quote is doubled so the value stays inside the quoted literal the command
        /// text wraps around it.
        /// </summary>
        private string FormatSQLString(string value)
        {
            value = value.Replace("'", "''");
            return value;
        }
    }
}
