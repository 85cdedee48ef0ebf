/*
 * Maps one row of the FCPendInvoiceCredit table to an object whose thirteen DataField members each
 * hold a current and an original value for one column. The constructor registers the fields in a
 * list and gives them starting values. Populate fills them from a data reader and marks the row
 * Unchanged, and the property setters change values and report Modified. Update then picks an
 * insert, update or delete statement from the row state and validates the fields for inserts and
 * updates. It runs the statement on the connection's active connection and transaction, reads back
 * the generated key after an insert, and returns the state to Unchanged.
 */
using System;
using System.Data;
using Obtaza.Data.Core;
using System.Data.OleDb;
using System.Collections.Generic;
using Obtaza.CodeBase;
namespace Obtaza.PrideLia.Franchise.PersistentObjects
{
    /// <summary>
    /// Relies on the base OleDbBaseDataObject for _fields, _dataRowState, _serverConnection and
    /// DataStateChanged, which this class reads and writes but does not declare.
    /// </summary>
    public class PersistentFCPendInvoiceCredit : OleDbBaseDataObject
    {
        /// <summary>
        /// The bracketed name is used only by the delete statement and the validation error; the
        /// insert and update statements and the collection's queries write the bare table name.
        /// </summary>
        public const string TABLE_NAME = "[FCPendInvoiceCredit]";

        /// <summary>
        /// These names serve both as the reader column indexes in Populate and as the names the
        /// DataFields are built with, so each must match the database column exactly.
        /// </summary>
        public const string FIELD_INVOICECREDITID = "InvoiceCreditID";
        public const string FIELD_SUPPLIERINVOICEID = "SupplierInvoiceID";
        public const string FIELD_SHOPID = "ShopID";
        public const string FIELD_SUPPLIERCODE = "SupplierCode";
        public const string FIELD_DOCUMENTTYPEID = "DocumentTypeID";
        public const string FIELD_DOCUMENTNUMBER = "DocumentNumber";
        public const string FIELD_DOCUMENTDATE = "DocumentDate";
        public const string FIELD_TOTALNETVALUE = "TotalNetValue";
        public const string FIELD_TOTALTAXVALUE = "TotalTaxValue";
        public const string FIELD_TOTALDISCOUNT = "TotalDiscount";
        public const string FIELD_SYSNOTES = "SysNotes";
        public const string FIELD_LOGINNAME = "LoginName";
        public const string FIELD_RECORDTIMESTAMP = "RecordTimeStamp";

        // The names the business objects read: TableName, PK_NAME and the FIELD_ names they use.
        public const string TableName = TABLE_NAME;
        public const string PK_NAME = FIELD_INVOICECREDITID;
        public const string FIELD_SupplierInvoiceID = FIELD_SUPPLIERINVOICEID;
        public const string FIELD_SupplierCode = FIELD_SUPPLIERCODE;
        public const string FIELD_DocumentTypeID = FIELD_DOCUMENTTYPEID;
        public const string FIELD_DocumentNumber = FIELD_DOCUMENTNUMBER;
        public const string FIELD_DocumentDate = FIELD_DOCUMENTDATE;
        public const string FIELD_TotalNetValue = FIELD_TOTALNETVALUE;
        public const string FIELD_TotalTaxValue = FIELD_TOTALTAXVALUE;
        public const string FIELD_LoginName = FIELD_LOGINNAME;

        /// <summary>
        /// The DataField members already exist here because field initializers run before the
        /// constructor body. Registering them first puts all thirteen in _fields for ValidateField,
        /// and SetDefaults then gives each a starting value with OriginalValue equal to
        /// CurrentValue.
        /// </summary>
        public PersistentFCPendInvoiceCredit()
        {
            InitializeDataFieldCollection();
            SetDefaults();
        }

        #region Fields

        protected DataField _invoiceCreditID = new DataField(FIELD_INVOICECREDITID, typeof(Int32), true);
        protected DataField _supplierInvoiceID = new DataField(FIELD_SUPPLIERINVOICEID, typeof(Int32), false);
        protected DataField _shopID = new DataField(FIELD_SHOPID, typeof(Int32), false);
        protected DataField _supplierCode = new DataField(FIELD_SUPPLIERCODE, typeof(string), false);
        /// <summary>
        /// Because the getter uses Convert.ToInt16, a stored value outside -32768..32767 throws
        /// OverflowException when read.
        /// </summary>
        protected DataField _documentTypeID = new DataField(FIELD_DOCUMENTTYPEID, typeof(short), false);
        protected DataField _documentNumber = new DataField(FIELD_DOCUMENTNUMBER, typeof(string), false);
        protected DataField _documentDate = new DataField(FIELD_DOCUMENTDATE, typeof(DateTime), false);
        protected DataField _totalNetValue = new DataField(FIELD_TOTALNETVALUE, typeof(Double), false);
        protected DataField _totalTaxValue = new DataField(FIELD_TOTALTAXVALUE, typeof(Double), false);
        protected DataField _totalDiscount = new DataField(FIELD_TOTALDISCOUNT, typeof(Double), false);
        protected DataField _sysNotes = new DataField(FIELD_SYSNOTES, typeof(string), false);
        protected DataField _loginName = new DataField(FIELD_LOGINNAME, typeof(string), false);
        /// <summary>
        /// Its default is the clock time at construction, not at save, so the insert writes when
        /// the object was created unless a caller sets it.
        /// </summary>
        protected DataField _recordTimeStamp = new DataField(FIELD_RECORDTIMESTAMP, typeof(DateTime), false);
        #endregion

        #region Properties
        /// <summary>
        /// Every setter follows this pattern: it reports a Modified change only when the new value
        /// differs, but stores the value and sets IsDirty either way. For example, assigning 5 over
        /// 5 leaves the row state alone yet still flags the field dirty. The getter converts
        /// whatever Populate stored, so a numeric column read as another type still comes back as
        /// int.
        /// </summary>
        public int InvoiceCreditID
        {
            get { return Convert.ToInt32(_invoiceCreditID.CurrentValue); }
            set
            {
                if (Convert.ToInt32(_invoiceCreditID.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_INVOICECREDITID);
                _invoiceCreditID.CurrentValue = Convert.ToInt32(value);
                _invoiceCreditID.IsDirty = true;
            }
        }

        public int SupplierInvoiceID
        {
            get { return Convert.ToInt32(_supplierInvoiceID.CurrentValue); }
            set
            {
                if (Convert.ToInt32(_supplierInvoiceID.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_SUPPLIERINVOICEID);
                _supplierInvoiceID.CurrentValue = Convert.ToInt32(value);
                _supplierInvoiceID.IsDirty = true;
            }
        }

        public int ShopID
        {
            get { return Convert.ToInt32(_shopID.CurrentValue); }
            set
            {
                if (Convert.ToInt32(_shopID.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_SHOPID);
                _shopID.CurrentValue = Convert.ToInt32(value);
                _shopID.IsDirty = true;
            }
        }

        /// <summary>
        /// Assigning null compares unequal to a stored empty string and so reports Modified. It
        /// then stores null, which the getter returns as an empty string and ValidateField treats
        /// as missing.
        /// </summary>
        public string SupplierCode
        {
            get { return Convert.ToString(_supplierCode.CurrentValue); }
            set
            {
                if (Convert.ToString(_supplierCode.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_SUPPLIERCODE);
                _supplierCode.CurrentValue = Convert.ToString(value);
                _supplierCode.IsDirty = true;
            }
        }

        public short DocumentTypeID
        {
            get { return Convert.ToInt16(_documentTypeID.CurrentValue); }
            set
            {
                if (Convert.ToInt16(_documentTypeID.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_DOCUMENTTYPEID);
                _documentTypeID.CurrentValue = Convert.ToInt16(value);
                _documentTypeID.IsDirty = true;
            }
        }

        public string DocumentNumber
        {
            get { return Convert.ToString(_documentNumber.CurrentValue); }
            set
            {
                if (Convert.ToString(_documentNumber.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_DOCUMENTNUMBER);
                _documentNumber.CurrentValue = Convert.ToString(value);
                _documentNumber.IsDirty = true;
            }
        }

        /// <summary>
        /// The comparison is exact to the tick, so a date that differs only in its time part still
        /// counts as a change.
        /// </summary>
        public DateTime DocumentDate
        {
            get { return Convert.ToDateTime(_documentDate.CurrentValue); }
            set
            {
                if (Convert.ToDateTime(_documentDate.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_DOCUMENTDATE);
                _documentDate.CurrentValue = Convert.ToDateTime(value);
                _documentDate.IsDirty = true;
            }
        }

        /// <summary>
        /// Doubles are compared exactly, so any difference in the last bits of the value reports
        /// Modified.
        /// </summary>
        public double TotalNetValue
        {
            get { return Convert.ToDouble(_totalNetValue.CurrentValue); }
            set
            {
                if (Convert.ToDouble(_totalNetValue.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_TOTALNETVALUE);
                _totalNetValue.CurrentValue = Convert.ToDouble(value);
                _totalNetValue.IsDirty = true;
            }
        }

        public double TotalTaxValue
        {
            get { return Convert.ToDouble(_totalTaxValue.CurrentValue); }
            set
            {
                if (Convert.ToDouble(_totalTaxValue.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_TOTALTAXVALUE);
                _totalTaxValue.CurrentValue = Convert.ToDouble(value);
                _totalTaxValue.IsDirty = true;
            }
        }

        public double TotalDiscount
        {
            get { return Convert.ToDouble(_totalDiscount.CurrentValue); }
            set
            {
                if (Convert.ToDouble(_totalDiscount.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_TOTALDISCOUNT);
                _totalDiscount.CurrentValue = Convert.ToDouble(value);
                _totalDiscount.IsDirty = true;
            }
        }

        public string SysNotes
        {
            get { return Convert.ToString(_sysNotes.CurrentValue); }
            set
            {
                if (Convert.ToString(_sysNotes.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_SYSNOTES);
                _sysNotes.CurrentValue = Convert.ToString(value);
                _sysNotes.IsDirty = true;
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
                if (Convert.ToDateTime(_recordTimeStamp.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_RECORDTIMESTAMP);
                _recordTimeStamp.CurrentValue = Convert.ToDateTime(value);
                _recordTimeStamp.IsDirty = true;
            }
        }
        #endregion

        #region Populate
        /// <summary>
        /// Copies one reader row into the fields without going through the setters, so no Modified
        /// change is reported while loading.
        /// </summary>
        protected override void Populate(OleDbDataReader reader)
        {
            // A DBNull column is skipped, so the field keeps what it held before; for a freshly
            // built object that is its SetDefaults value.
            if (reader[FIELD_INVOICECREDITID] != System.DBNull.Value)
            {
                // The raw reader value is stored unconverted, in both CurrentValue and
                // OriginalValue, so the field starts with no pending difference.
                _invoiceCreditID.CurrentValue = reader[FIELD_INVOICECREDITID];
                _invoiceCreditID.OriginalValue = reader[FIELD_INVOICECREDITID];
            }
            if (reader[FIELD_SUPPLIERINVOICEID] != System.DBNull.Value)
            {
                _supplierInvoiceID.CurrentValue = reader[FIELD_SUPPLIERINVOICEID];
                _supplierInvoiceID.OriginalValue = reader[FIELD_SUPPLIERINVOICEID];
            }
            if (reader[FIELD_SHOPID] != System.DBNull.Value)
            {
                _shopID.CurrentValue = reader[FIELD_SHOPID];
                _shopID.OriginalValue = reader[FIELD_SHOPID];
            }
            if (reader[FIELD_SUPPLIERCODE] != System.DBNull.Value)
            {
                _supplierCode.CurrentValue = reader[FIELD_SUPPLIERCODE];
                _supplierCode.OriginalValue = reader[FIELD_SUPPLIERCODE];
            }
            if (reader[FIELD_DOCUMENTTYPEID] != System.DBNull.Value)
            {
                _documentTypeID.CurrentValue = reader[FIELD_DOCUMENTTYPEID];
                _documentTypeID.OriginalValue = reader[FIELD_DOCUMENTTYPEID];
            }
            if (reader[FIELD_DOCUMENTNUMBER] != System.DBNull.Value)
            {
                _documentNumber.CurrentValue = reader[FIELD_DOCUMENTNUMBER];
                _documentNumber.OriginalValue = reader[FIELD_DOCUMENTNUMBER];
            }
            if (reader[FIELD_DOCUMENTDATE] != System.DBNull.Value)
            {
                _documentDate.CurrentValue = reader[FIELD_DOCUMENTDATE];
                _documentDate.OriginalValue = reader[FIELD_DOCUMENTDATE];
            }
            if (reader[FIELD_TOTALNETVALUE] != System.DBNull.Value)
            {
                _totalNetValue.CurrentValue = reader[FIELD_TOTALNETVALUE];
                _totalNetValue.OriginalValue = reader[FIELD_TOTALNETVALUE];
            }
            if (reader[FIELD_TOTALTAXVALUE] != System.DBNull.Value)
            {
                _totalTaxValue.CurrentValue = reader[FIELD_TOTALTAXVALUE];
                _totalTaxValue.OriginalValue = reader[FIELD_TOTALTAXVALUE];
            }
            if (reader[FIELD_TOTALDISCOUNT] != System.DBNull.Value)
            {
                _totalDiscount.CurrentValue = reader[FIELD_TOTALDISCOUNT];
                _totalDiscount.OriginalValue = reader[FIELD_TOTALDISCOUNT];
            }
            if (reader[FIELD_SYSNOTES] != System.DBNull.Value)
            {
                _sysNotes.CurrentValue = reader[FIELD_SYSNOTES];
                _sysNotes.OriginalValue = reader[FIELD_SYSNOTES];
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
            // Setting Unchanged makes a following Update return at once until a setter reports a
            // change.
            _dataRowState = DataRowState.Unchanged;
        }
        #endregion

        #region Update
        /// <summary>
        /// Saves the row according to _dataRowState. Any state other than Added, Modified or
        /// Deleted sets no command text before ExecuteNonQuery runs.
        /// </summary>
        public override void Update()
        {
            // if no changes required, just return.
            if (_dataRowState == DataRowState.Unchanged)
                return;

            using (OleDbCommand cmd = new OleDbCommand())
            {
                // The command takes the shared connection and whatever transaction is active on
                // it, so the write commits or rolls back with that transaction.
                cmd.Connection = (OleDbConnection)_serverConnection.ActiveConnection;
                cmd.CommandType = CommandType.Text;
                cmd.Transaction = (OleDbTransaction)_serverConnection.ActiveTransaction;
                // Only inserts and updates are validated; a delete runs without checking field
                // values.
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
                    InitDeleteCommand(cmd);

                // ValidateField throws before this point when a field fails, so nothing is written
                // and the row state stays as it was.
                cmd.ExecuteNonQuery();

                // @@IDENTITY is asked on the same command, and so on the same connection and
                // transaction, right after the insert. The result arrives as a string such as
                // "57", which the InvoiceCreditID getter converts to 57.
                if (_dataRowState == DataRowState.Added)
                {
                    cmd.CommandText = "SELECT @@IDENTITY;";
                    _invoiceCreditID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
                }
            }

            // This is reached only when the statement did not throw, so a failed write keeps its
            // Added, Modified or Deleted state for a retry.
            _dataRowState = DataRowState.Unchanged;
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// This virtual hook lets a subclass inspect, wrap or skip each field as it is registered.
        /// </summary>
        protected virtual void OnAddingDataFieldToCollection(DataField field)
        {
            _fields.Add(field);
        }

        /// <summary>
        /// The order of these calls sets the order of _fields, which is the order ValidateField
        /// reports errors in.
        /// </summary>
        protected void InitializeDataFieldCollection()
        {
            OnAddingDataFieldToCollection(_invoiceCreditID);
            OnAddingDataFieldToCollection(_supplierInvoiceID);
            OnAddingDataFieldToCollection(_shopID);
            OnAddingDataFieldToCollection(_supplierCode);
            OnAddingDataFieldToCollection(_documentTypeID);
            OnAddingDataFieldToCollection(_documentNumber);
            OnAddingDataFieldToCollection(_documentDate);
            OnAddingDataFieldToCollection(_totalNetValue);
            OnAddingDataFieldToCollection(_totalTaxValue);
            OnAddingDataFieldToCollection(_totalDiscount);
            OnAddingDataFieldToCollection(_sysNotes);
            OnAddingDataFieldToCollection(_loginName);
            OnAddingDataFieldToCollection(_recordTimeStamp);
        }

        /// <summary>
        /// Checks every registered field and gathers all problems before throwing, so the caller
        /// gets one exception listing each bad field instead of only the first.
        /// </summary>
        protected virtual void ValidateField()
        {
            bool hasError = false;
            List<AvDataException> Exceptions = new List<AvDataException>();
            foreach(DataField df in _fields)
            {
                // Only string and DateTime fields get a required-value check; numeric fields that
                // are not nullable pass with any value, including the default 0.
                if(!df.Nullable)
                {
                    if(df.DataType == typeof(string))
                    {
                        // Whitespace counts as empty, so a SupplierCode of "   " is reported as
                        // missing.
                        if(Convert.ToString(df.CurrentValue).Trim() == string.Empty)
                        {
                            hasError = true;
                            Exceptions.Add(new AvMissingDataException(df));
                        }
                    }
                    else if(df.DataType == typeof(DateTime))
                    {
                        // The direct cast requires the stored value to be a DateTime. The value
                        // equal to MyDateTime.MinValue, which is the DocumentDate default, is
                        // reported as invalid.
                        if(MyDateTime.IsMinValue((DateTime)df.CurrentValue))
                        {
                            hasError = true;
                            Exceptions.Add(new AvInvalidDataException(df));
                        }
                    }
                }
                // The length check applies to nullable strings such as SysNotes as well, and a
                // MaxLength of -1 skips it.
                if(df.DataType == typeof(string))
                {
                    if(df.MaxLength != -1 && Convert.ToString(df.CurrentValue).Length > df.MaxLength)
                    {
            	        hasError = true;
                        Exceptions.Add(new AvDataOverflowException(df));
                    }
                }
            }
            // The AvValidationException carries "Update" and the table name along with the list,
            // and is thrown from Update before any statement runs.
            if(hasError)
            {
                throw new AvValidationException("Update", TABLE_NAME, Exceptions);
            }
        }

        /// <summary>
        /// Numbers start at 0, strings at empty, and dates at a marker value or the current time.
        /// OriginalValue copies CurrentValue so that a new object shows no difference.
        /// </summary>
        private void SetDefaults()
        {
            _invoiceCreditID.CurrentValue = Convert.ToInt32(0);
            _invoiceCreditID.OriginalValue = _invoiceCreditID.CurrentValue;
            // Not nullable only matters to ValidateField for string and DateTime fields, so this
            // flag on the key has no effect there.
            _invoiceCreditID.Nullable = false;
            _invoiceCreditID.IsIdentity = false;
            _supplierInvoiceID.CurrentValue = Convert.ToInt32(0);
            _supplierInvoiceID.OriginalValue = _supplierInvoiceID.CurrentValue;
            _supplierInvoiceID.Nullable = false;
            _supplierInvoiceID.IsIdentity = false;
            _shopID.CurrentValue = Convert.ToInt32(0);
            _shopID.OriginalValue = _shopID.CurrentValue;
            _shopID.Nullable = false;
            _shopID.IsIdentity = false;
            // As an empty, non-nullable string, SupplierCode fails validation until it is set, and
            // so do DocumentNumber and LoginName.
            _supplierCode.CurrentValue = Convert.ToString(String.Empty);
            _supplierCode.OriginalValue = _supplierCode.CurrentValue;
            _supplierCode.Nullable = false;
            _supplierCode.IsIdentity = false;
            _documentTypeID.CurrentValue = Convert.ToInt16(0);
            _documentTypeID.OriginalValue = _documentTypeID.CurrentValue;
            _documentTypeID.Nullable = false;
            _documentTypeID.IsIdentity = false;
            _documentNumber.CurrentValue = Convert.ToString(String.Empty);
            _documentNumber.OriginalValue = _documentNumber.CurrentValue;
            _documentNumber.Nullable = false;
            _documentNumber.IsIdentity = false;
            // This default fails ValidateField, so a new record needs a real DocumentDate before
            // Update can save it.
            _documentDate.CurrentValue = Convert.ToDateTime(MyDateTime.MinValue);
            _documentDate.OriginalValue = _documentDate.CurrentValue;
            _documentDate.Nullable = false;
            _documentDate.IsIdentity = false;
            _totalNetValue.CurrentValue = Convert.ToDouble(0);
            _totalNetValue.OriginalValue = _totalNetValue.CurrentValue;
            // The three totals and SysNotes are the only nullable fields here, so they may keep
            // their defaults when saved.
            _totalNetValue.Nullable = true;
            _totalNetValue.IsIdentity = false;
            _totalTaxValue.CurrentValue = Convert.ToDouble(0);
            _totalTaxValue.OriginalValue = _totalTaxValue.CurrentValue;
            _totalTaxValue.Nullable = true;
            _totalTaxValue.IsIdentity = false;
            _totalDiscount.CurrentValue = Convert.ToDouble(0);
            _totalDiscount.OriginalValue = _totalDiscount.CurrentValue;
            _totalDiscount.Nullable = true;
            _totalDiscount.IsIdentity = false;
            _sysNotes.CurrentValue = Convert.ToString(String.Empty);
            _sysNotes.OriginalValue = _sysNotes.CurrentValue;
            _sysNotes.Nullable = true;
            _sysNotes.IsIdentity = false;
            _loginName.CurrentValue = Convert.ToString(String.Empty);
            _loginName.OriginalValue = _loginName.CurrentValue;
            _loginName.Nullable = false;
            _loginName.IsIdentity = false;
            // DateTime.Now is read once per construction. A row loaded by Populate keeps this
            // value only when its column is DBNull.
            _recordTimeStamp.CurrentValue = Convert.ToDateTime(DateTime.Now);
            _recordTimeStamp.OriginalValue = _recordTimeStamp.CurrentValue;
            _recordTimeStamp.Nullable = false;
            _recordTimeStamp.IsIdentity = false;
        }

        private void InitInsertCommand(OleDbCommand cmd)
        {
            String sql = "INSERT INTO " + 
                "FCPendInvoiceCredit " +
                "(SupplierInvoiceID" +
                ",ShopID" +
                ",SupplierCode" +
                ",DocumentTypeID" +
                ",DocumentNumber" +
                ",DocumentDate" +
                ",TotalNetValue" +
                ",TotalTaxValue" +
                ",TotalDiscount" +
                ",SysNotes" +
                ",LoginName" +
                ",RecordTimeStamp" +
                ") Values (";
            // Every value is quoted, numbers included, and String.Format inserts it with ToString.
            sql = String.Format("{0}'{1}'", sql, _supplierInvoiceID.CurrentValue.ToString());
            sql = String.Format("{0},'{1}'", sql, _shopID.CurrentValue.ToString());
            // String values go through FormatSQLString, so a value such as a'b is written as
            // 'a''b'.
            sql = String.Format("{0},'{1}'", sql, FormatSQLString(_supplierCode.CurrentValue));
            sql = String.Format("{0},'{1}'", sql, _documentTypeID.CurrentValue.ToString());
            sql = String.Format("{0},'{1}'", sql, FormatSQLString(_documentNumber.CurrentValue));
            // Dates go through FormatSQLDate, so fractional seconds are dropped from the stored
            // value.
            sql = String.Format("{0},'{1}'", sql, FormatSQLDate(_documentDate.CurrentValue));
            sql = String.Format("{0},'{1}'", sql, _totalNetValue.CurrentValue.ToString());
            sql = String.Format("{0},'{1}'", sql, _totalTaxValue.CurrentValue.ToString());
            sql = String.Format("{0},'{1}'", sql, _totalDiscount.CurrentValue.ToString());
            sql = String.Format("{0},'{1}'", sql, FormatSQLString(_sysNotes.CurrentValue));
            sql = String.Format("{0},'{1}'", sql, FormatSQLString(_loginName.CurrentValue));
            sql = String.Format("{0},'{1}'", sql, FormatSQLDate(_recordTimeStamp.CurrentValue));
            // The closing parenthesis is added only after all twelve values, matching the twelve
            // listed columns.
            sql += ")";
            cmd.CommandText = sql;
        }

        /// <summary>
        /// Rewrites every column except the key regardless of IsDirty, so each field's current
        /// value, changed or not, replaces the stored one.
        /// </summary>
        private void InitUpdateCommand(OleDbCommand cmd)
        {
            String sql = "UPDATE FCPendInvoiceCredit";
            sql = String.Format("{0} Set SupplierInvoiceID='{1}'", sql, _supplierInvoiceID.CurrentValue.ToString());
            sql = String.Format("{0}, ShopID='{1}'", sql, _shopID.CurrentValue.ToString());
            sql = String.Format("{0}, SupplierCode='{1}'", sql, FormatSQLString(_supplierCode.CurrentValue));
            sql = String.Format("{0}, DocumentTypeID='{1}'", sql, _documentTypeID.CurrentValue.ToString());
            sql = String.Format("{0}, DocumentNumber='{1}'", sql, FormatSQLString(_documentNumber.CurrentValue));
            sql = String.Format("{0}, DocumentDate='{1}'", sql, FormatSQLDate(_documentDate.CurrentValue));
            sql = String.Format("{0}, TotalNetValue='{1}'", sql, _totalNetValue.CurrentValue.ToString());
            sql = String.Format("{0}, TotalTaxValue='{1}'", sql, _totalTaxValue.CurrentValue.ToString());
            sql = String.Format("{0}, TotalDiscount='{1}'", sql, _totalDiscount.CurrentValue.ToString());
            sql = String.Format("{0}, SysNotes='{1}'", sql, FormatSQLString(_sysNotes.CurrentValue));
            sql = String.Format("{0}, LoginName='{1}'", sql, FormatSQLString(_loginName.CurrentValue));
            sql = String.Format("{0}, RecordTimeStamp='{1}'", sql, FormatSQLDate(_recordTimeStamp.CurrentValue));
            // The key is written unquoted and matches one row by InvoiceCreditID.
            sql = String.Format("{0} where InvoiceCreditID={1}", sql, _invoiceCreditID.CurrentValue.ToString());
            cmd.CommandText = sql;
        }

        /// <summary>
        /// Builds the DELETE from TABLE_NAME, matching on the quoted key value.
        /// </summary>
        private void InitDeleteCommand(OleDbCommand cmd)
        {
            String sql = "Delete from {0} where {1}='{2}'";
            sql = String.Format(sql, TABLE_NAME, FIELD_INVOICECREDITID, _invoiceCreditID.CurrentValue.ToString());
            cmd.CommandText = sql;
        }

        /// <summary>
        /// Produces a four-digit year, two-digit month and day, and 24-hour time to the second.
        /// Convert.ToDateTime accepts a DateTime or a parseable string.
        /// </summary>
        private string FormatSQLDate(object date)
        {
            return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
        }

        /// <summary>
        /// This overload receives the object-typed CurrentValue. Null becomes an empty string, and
        /// any other value is converted with ToString and passed to the string overload.
        /// </summary>
        private string FormatSQLString(object value)
        {
            if (value == null)
                return String.Empty;
            return FormatSQLString(value.ToString());
        }

        private string FormatSQLString(String value)
        {
            // Doubling each single quote keeps the value inside the surrounding quoted literal, so
            // "it's" becomes "it''s".
            value = value.Replace("'","''");
            return value; 
        }
        #endregion


    }
}
