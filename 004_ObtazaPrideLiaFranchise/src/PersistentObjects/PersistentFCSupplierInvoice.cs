/*
 * Maps one row of the FCSupplierInvoice table onto a set of DataField objects and writes changes
 * back through OleDb. The constructor registers every field in the inherited _fields collection
 * and then gives each one its defaults, nullability and length limits. Populate fills current and
 * original values from a data reader and marks the object Unchanged. Typed properties convert the
 * stored values when read, and when written they report a Modified state change if the value
 * differs. Update validates the fields, builds an INSERT, UPDATE or DELETE text command from the
 * row state, runs it on the shared connection and transaction, and returns the state to Unchanged.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using Obtaza.CodeBase;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.Franchise.PersistentObjects
{
    /// <summary>
    /// Each instance holds one invoice row. Its twelve DataField members are the columns, and the
    /// inherited _dataRowState decides which SQL statement Update sends.
    /// </summary>
    public class PersistentFCSupplierInvoice : OleDbBaseDataObject
    {
        /// <summary>
        /// TABLE_NAME carries square brackets and is used as it stands only in the DELETE
        /// statement. The INSERT and UPDATE text names the table without brackets.
        /// </summary>
        public const string TABLE_NAME = "[FCSupplierInvoice]";
        public const string FIELD_SUPPLIERINVOICEID = "SupplierInvoiceID";
        public const string FIELD_SUPPLIERCODE = "SupplierCode";
        public const string FIELD_DOCUMENTNUMBER = "DocumentNumber";
        public const string FIELD_DOCUMENTDATE = "DocumentDate";
        public const string FIELD_TOTALNETVALUE = "TotalNetValue";
        public const string FIELD_TOTALTAXVALUE = "TotalTaxValue";
        public const string FIELD_TOTALDISCOUNT = "TotalDiscount";
        public const string FIELD_FILENAME = "FileName";
        public const string FIELD_SYSNOTES = "SysNotes";
        public const string FIELD_LOGINNAME = "LoginName";
        public const string FIELD_RECORDTIMESTAMP = "RecordTimeStamp";
        public const string FIELD_POSTEDSTATUSID = "PostedStatusID";

        // The names the business objects read: TableName, PK_NAME and the FIELD_ names they use.
        public const string TableName = TABLE_NAME;
        /// <summary>
        /// PK_NAME resolves to SupplierInvoiceID. This is the key that the INSERT leaves out and
        /// that UPDATE and DELETE filter on.
        /// </summary>
        public const string PK_NAME = FIELD_SUPPLIERINVOICEID;
        public const string FIELD_DocumentNumber = FIELD_DOCUMENTNUMBER;
        public const string FIELD_DocumentDate = FIELD_DOCUMENTDATE;
        public const string FIELD_FileName = FIELD_FILENAME;
        public const string FIELD_PostedStatusID = FIELD_POSTEDSTATUSID;

        // Data Fields
        protected DataField _supplierInvoiceID = new DataField("SupplierInvoiceID", typeof(int), true);
        /// <summary>
        /// Each DataField keeps a CurrentValue and an OriginalValue for its column. ValidateField
        /// tests the type declared here, while Nullable and MaxLength are set later in SetDefaults.
        /// </summary>
        protected DataField _supplierCode = new DataField("SupplierCode", typeof(string), false);
        protected DataField _documentNumber = new DataField("DocumentNumber", typeof(string), false);
        protected DataField _documentDate = new DataField("DocumentDate", typeof(DateTime), false);
        protected DataField _totalNetValue = new DataField("TotalNetValue", typeof(double), false);
        protected DataField _totalTaxValue = new DataField("TotalTaxValue", typeof(double), false);
        protected DataField _totalDiscount = new DataField("TotalDiscount", typeof(double), false);
        protected DataField _fileName = new DataField("FileName", typeof(string), false);
        protected DataField _sysNotes = new DataField("SysNotes", typeof(string), false);
        protected DataField _loginName = new DataField("LoginName", typeof(string), false);
        protected DataField _recordTimeStamp = new DataField("RecordTimeStamp", typeof(DateTime), false);
        protected DataField _postedStatusID = new DataField("PostedStatusID", typeof(int), false);

        public PersistentFCSupplierInvoice()
        {
            // A field must be in _fields for ValidateField to see it. SetDefaults then gives every
            // field a starting value, so a new object has a non-null CurrentValue for each column
            // before any getter reads it.
            this.InitializeDataFieldCollection();
            this.SetDefaults();
        }

        public int SupplierInvoiceID
        {
            // The stored value may be the raw reader value, the Convert result from SetDefaults,
            // or the string returned by the identity query after an insert. Convert.ToInt32 turns
            // each of these into an int, for example the string "42" into 42.
            get { return Convert.ToInt32(_supplierInvoiceID.CurrentValue); }
            set
            {
                // A Modified state change is reported only when the converted old value differs,
                // but IsDirty is set on every assignment. Assigning the same ID again therefore
                // marks the field dirty without any state change.
                if (Convert.ToInt32(_supplierInvoiceID.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_SUPPLIERINVOICEID);
                _supplierInvoiceID.CurrentValue = Convert.ToInt32(value);
                _supplierInvoiceID.IsDirty = true;
            }
        }

        public string SupplierCode
        {
            get { return Convert.ToString(_supplierCode.CurrentValue); }
            set
            {
                // All the setters follow this pattern. Setting SupplierCode from "ABC" to "ABC"
                // sets IsDirty and reports nothing, while setting it from "ABC" to "XYZ" calls
                // DataStateChanged with Modified and this column's name.
                if (Convert.ToString(_supplierCode.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_SUPPLIERCODE);
                _supplierCode.CurrentValue = Convert.ToString(value);
                _supplierCode.IsDirty = true;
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

        public DateTime DocumentDate
        {
            get { return Convert.ToDateTime(_documentDate.CurrentValue); }
            set
            {
                // DateTime equality compares ticks, so a new value that differs only in
                // milliseconds still counts as a change.
                if (Convert.ToDateTime(_documentDate.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_DOCUMENTDATE);
                _documentDate.CurrentValue = Convert.ToDateTime(value);
                _documentDate.IsDirty = true;
            }
        }

        public double TotalNetValue
        {
            get { return Convert.ToDouble(_totalNetValue.CurrentValue); }
            set
            {
                // The double comparison is exact, so 10.0 and 10.000000001 count as different and
                // report a change.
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

        public string FileName
        {
            get { return Convert.ToString(_fileName.CurrentValue); }
            set
            {
                if (Convert.ToString(_fileName.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_FILENAME);
                _fileName.CurrentValue = Convert.ToString(value);
                _fileName.IsDirty = true;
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

        public int PostedStatusID
        {
            get { return Convert.ToInt32(_postedStatusID.CurrentValue); }
            set
            {
                if (Convert.ToInt32(_postedStatusID.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_POSTEDSTATUSID);
                _postedStatusID.CurrentValue = Convert.ToInt32(value);
                _postedStatusID.IsDirty = true;
            }
        }

        /// <summary>
        /// Copies each non-DBNull column into both CurrentValue and OriginalValue, so the two match
        /// right after loading. A DBNull column is skipped and keeps the value SetDefaults gave it,
        /// such as 0 for TotalDiscount or an empty string for SysNotes.
        /// </summary>
        protected override void Populate(OleDbDataReader reader)
        {
            // Columns are read by name, so the query that feeds this reader has to return every
            // column named in the FIELD_ constants.
            if (reader[PersistentFCSupplierInvoice.FIELD_SUPPLIERINVOICEID] != System.DBNull.Value)
            {
                // The raw reader value is stored without conversion; the property getters apply
                // Convert each time they read it.
                _supplierInvoiceID.CurrentValue = reader[PersistentFCSupplierInvoice.FIELD_SUPPLIERINVOICEID];
                _supplierInvoiceID.OriginalValue = reader[PersistentFCSupplierInvoice.FIELD_SUPPLIERINVOICEID];
            }
            if (reader[PersistentFCSupplierInvoice.FIELD_SUPPLIERCODE] != System.DBNull.Value)
            {
                _supplierCode.CurrentValue = reader[PersistentFCSupplierInvoice.FIELD_SUPPLIERCODE];
                _supplierCode.OriginalValue = reader[PersistentFCSupplierInvoice.FIELD_SUPPLIERCODE];
            }
            if (reader[PersistentFCSupplierInvoice.FIELD_DOCUMENTNUMBER] != System.DBNull.Value)
            {
                _documentNumber.CurrentValue = reader[PersistentFCSupplierInvoice.FIELD_DOCUMENTNUMBER];
                _documentNumber.OriginalValue = reader[PersistentFCSupplierInvoice.FIELD_DOCUMENTNUMBER];
            }
            if (reader[PersistentFCSupplierInvoice.FIELD_DOCUMENTDATE] != System.DBNull.Value)
            {
                _documentDate.CurrentValue = reader[PersistentFCSupplierInvoice.FIELD_DOCUMENTDATE];
                _documentDate.OriginalValue = reader[PersistentFCSupplierInvoice.FIELD_DOCUMENTDATE];
            }
            if (reader[PersistentFCSupplierInvoice.FIELD_TOTALNETVALUE] != System.DBNull.Value)
            {
                _totalNetValue.CurrentValue = reader[PersistentFCSupplierInvoice.FIELD_TOTALNETVALUE];
                _totalNetValue.OriginalValue = reader[PersistentFCSupplierInvoice.FIELD_TOTALNETVALUE];
            }
            if (reader[PersistentFCSupplierInvoice.FIELD_TOTALTAXVALUE] != System.DBNull.Value)
            {
                _totalTaxValue.CurrentValue = reader[PersistentFCSupplierInvoice.FIELD_TOTALTAXVALUE];
                _totalTaxValue.OriginalValue = reader[PersistentFCSupplierInvoice.FIELD_TOTALTAXVALUE];
            }
            if (reader[PersistentFCSupplierInvoice.FIELD_TOTALDISCOUNT] != System.DBNull.Value)
            {
                _totalDiscount.CurrentValue = reader[PersistentFCSupplierInvoice.FIELD_TOTALDISCOUNT];
                _totalDiscount.OriginalValue = reader[PersistentFCSupplierInvoice.FIELD_TOTALDISCOUNT];
            }
            if (reader[PersistentFCSupplierInvoice.FIELD_FILENAME] != System.DBNull.Value)
            {
                _fileName.CurrentValue = reader[PersistentFCSupplierInvoice.FIELD_FILENAME];
                _fileName.OriginalValue = reader[PersistentFCSupplierInvoice.FIELD_FILENAME];
            }
            if (reader[PersistentFCSupplierInvoice.FIELD_SYSNOTES] != System.DBNull.Value)
            {
                _sysNotes.CurrentValue = reader[PersistentFCSupplierInvoice.FIELD_SYSNOTES];
                _sysNotes.OriginalValue = reader[PersistentFCSupplierInvoice.FIELD_SYSNOTES];
            }
            if (reader[PersistentFCSupplierInvoice.FIELD_LOGINNAME] != System.DBNull.Value)
            {
                _loginName.CurrentValue = reader[PersistentFCSupplierInvoice.FIELD_LOGINNAME];
                _loginName.OriginalValue = reader[PersistentFCSupplierInvoice.FIELD_LOGINNAME];
            }
            if (reader[PersistentFCSupplierInvoice.FIELD_RECORDTIMESTAMP] != System.DBNull.Value)
            {
                _recordTimeStamp.CurrentValue = reader[PersistentFCSupplierInvoice.FIELD_RECORDTIMESTAMP];
                _recordTimeStamp.OriginalValue = reader[PersistentFCSupplierInvoice.FIELD_RECORDTIMESTAMP];
            }
            if (reader[PersistentFCSupplierInvoice.FIELD_POSTEDSTATUSID] != System.DBNull.Value)
            {
                _postedStatusID.CurrentValue = reader[PersistentFCSupplierInvoice.FIELD_POSTEDSTATUSID];
                _postedStatusID.OriginalValue = reader[PersistentFCSupplierInvoice.FIELD_POSTEDSTATUSID];
            }
            // defaulting this to unchanged because a newly created object would have an RowState of Added
            // that doesn't make sense for an object created from the db
            _dataRowState = DataRowState.Unchanged;
        }

        /// <summary>
        /// An Unchanged object sends nothing. Added and Modified objects are validated first, so a
        /// validation exception stops the write before any SQL runs. Deleted objects skip
        /// validation, since the delete only needs the key.
        /// </summary>
        public override void Update()
        {
            if (_dataRowState == DataRowState.Unchanged)
                return;

            using (OleDbCommand cmd = new OleDbCommand())
            {
                // The command borrows the connection and transaction already active on
                // _serverConnection. The write and the identity query that follows therefore run
                // inside the same transaction.
                cmd.Connection = (OleDbConnection)_serverConnection.ActiveConnection;
                cmd.CommandType = CommandType.Text;
                cmd.Transaction = (OleDbTransaction)_serverConnection.ActiveTransaction;

                if (_dataRowState == DataRowState.Added)
                {
                    ValidateField();
                    this.InitInsertCommand(cmd);
                }
                else if (_dataRowState == DataRowState.Modified)
                {
                    ValidateField();
                    this.InitUpdateCommand(cmd);
                }
                else if (_dataRowState == DataRowState.Deleted)
                    this.InitDeleteCommand(cmd);

                // If this call throws, the state is not reset. The object keeps its Added,
                // Modified or Deleted state for a later Update call.
                cmd.ExecuteNonQuery();

                if (_dataRowState == DataRowState.Added)
                {
                    // The same command, still on the same connection, is reused to read the
                    // identity generated by the insert. Only CurrentValue is set, and it holds the
                    // result as a string; the SupplierInvoiceID getter converts it, for example
                    // "105" to 105.
                    cmd.CommandText = "SELECT @@IDENTITY;";
                    _supplierInvoiceID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
                }
            }
            // This line is reached after any successful command, including a delete. A deleted
            // object therefore also ends Unchanged, and a second Update call does nothing.
            _dataRowState = DataRowState.Unchanged;
        }

        /// <summary>
        /// Every field enters _fields through this virtual hook. An override that does not add the
        /// field leaves it out of ValidateField's checks.
        /// </summary>
        protected virtual void OnAddingDataFieldToCollection(DataField field)
        {
            _fields.Add(field);
        }

        /// <summary>
        /// Fields are registered in the same order that the INSERT lists its columns, and
        /// ValidateField visits them and lists broken rules in this order.
        /// </summary>
        protected void InitializeDataFieldCollection()
        {
            this.OnAddingDataFieldToCollection(this._supplierInvoiceID);
            this.OnAddingDataFieldToCollection(this._supplierCode);
            this.OnAddingDataFieldToCollection(this._documentNumber);
            this.OnAddingDataFieldToCollection(this._documentDate);
            this.OnAddingDataFieldToCollection(this._totalNetValue);
            this.OnAddingDataFieldToCollection(this._totalTaxValue);
            this.OnAddingDataFieldToCollection(this._totalDiscount);
            this.OnAddingDataFieldToCollection(this._fileName);
            this.OnAddingDataFieldToCollection(this._sysNotes);
            this.OnAddingDataFieldToCollection(this._loginName);
            this.OnAddingDataFieldToCollection(this._recordTimeStamp);
            this.OnAddingDataFieldToCollection(this._postedStatusID);
        }

        /// <summary>
        /// Collects every broken rule across all fields before throwing, so one
        /// AvValidationException reports all problems at once. Only string and DateTime fields are
        /// checked: non-nullable strings must be non-blank after trimming, non-nullable dates must
        /// not be the MyDateTime minimum, and any string whose MaxLength is not -1 must fit. Int
        /// and double fields are never rejected.
        /// </summary>
        protected virtual void ValidateField()
        {
            // Length overflows also set this flag, so it records whether any rule broke, not only
            // missing values.
            bool missingRequiredField = false;
            List<AvDataException> brokenRules = new List<AvDataException>();

            foreach (DataField field in this._fields)
            {
                if (!field.Nullable)
                {
                    if (field.DataType == typeof(string))
                    {
                        // Whitespace counts as missing: a SupplierCode of "   " trims to empty and
                        // adds an AvMissingDataException. With the defaults, a new object fails
                        // here for SupplierCode, FileName and LoginName until they are set.
                        // DocumentNumber and SysNotes are nullable and may stay empty.
                        if (field.CurrentValue.ToString().Trim() == String.Empty)
                        {
                            missingRequiredField = true;
                            brokenRules.Add(new AvMissingDataException(field));
                        }
                    }
                    else if (field.DataType == typeof(DateTime))
                    {
                        // DocumentDate starts at MyDateTime.MinValue, so a document date that was
                        // never set is caught here. RecordTimeStamp starts at DateTime.Now and
                        // passes unless MyDateTime.IsMinValue reports it as the minimum.
                        if (MyDateTime.IsMinValue((DateTime)field.CurrentValue))
                        {
                            missingRequiredField = true;
                            brokenRules.Add(new AvInvalidDataException(field));
                        }
                    }
                }
                // The length check also runs for nullable fields and uses the untrimmed text. A
                // 9-character SupplierCode exceeds its MaxLength of 8 and adds an
                // AvDataOverflowException, and a 256-character SysNotes exceeds its limit of 255.
                if (field.DataType == typeof(string) && field.MaxLength != -1)
                {
                    if (field.CurrentValue.ToString().Length > field.MaxLength)
                    {
                        missingRequiredField = true;
                        brokenRules.Add(new AvDataOverflowException(field));
                    }
                }
            }

            if (missingRequiredField)
                throw new AvValidationException("Update", TABLE_NAME, brokenRules);
        }

        /// <summary>
        /// Gives every column a starting value and sets its OriginalValue equal to it, so a new
        /// object begins with no difference between the two. The nullability and MaxLength set here
        /// are the rules ValidateField enforces, and only the five string fields get a MaxLength.
        /// </summary>
        private void SetDefaults()
        {
            _supplierInvoiceID.CurrentValue = Convert.ToInt32(0);
            this._supplierInvoiceID.OriginalValue = this._supplierInvoiceID.CurrentValue;
            // The key is marked non-nullable, but it is an int, and ValidateField checks only
            // strings and dates. Its default of 0 therefore passes validation on insert.
            this._supplierInvoiceID.Nullable = false;
            this._supplierInvoiceID.IsIdentity = false;
            _supplierCode.CurrentValue = Convert.ToString(string.Empty);
            this._supplierCode.OriginalValue = this._supplierCode.CurrentValue;
            this._supplierCode.Nullable = false;
            this._supplierCode.IsIdentity = false;
            this._supplierCode.MaxLength = 8;
            _documentNumber.CurrentValue = Convert.ToString(string.Empty);
            this._documentNumber.OriginalValue = this._documentNumber.CurrentValue;
            this._documentNumber.Nullable = true;
            this._documentNumber.IsIdentity = false;
            this._documentNumber.MaxLength = 20;
            _documentDate.CurrentValue = Convert.ToDateTime(MyDateTime.MinValue);
            this._documentDate.OriginalValue = this._documentDate.CurrentValue;
            this._documentDate.Nullable = false;
            this._documentDate.IsIdentity = false;
            _totalNetValue.CurrentValue = Convert.ToDouble(0);
            this._totalNetValue.OriginalValue = this._totalNetValue.CurrentValue;
            this._totalNetValue.Nullable = false;
            this._totalNetValue.IsIdentity = false;
            _totalTaxValue.CurrentValue = Convert.ToDouble(0);
            this._totalTaxValue.OriginalValue = this._totalTaxValue.CurrentValue;
            this._totalTaxValue.Nullable = false;
            this._totalTaxValue.IsIdentity = false;
            _totalDiscount.CurrentValue = Convert.ToDouble(0);
            this._totalDiscount.OriginalValue = this._totalDiscount.CurrentValue;
            this._totalDiscount.Nullable = false;
            this._totalDiscount.IsIdentity = false;
            _fileName.CurrentValue = Convert.ToString(string.Empty);
            this._fileName.OriginalValue = this._fileName.CurrentValue;
            this._fileName.Nullable = false;
            this._fileName.IsIdentity = false;
            this._fileName.MaxLength = 100;
            _sysNotes.CurrentValue = Convert.ToString(string.Empty);
            this._sysNotes.OriginalValue = this._sysNotes.CurrentValue;
            this._sysNotes.Nullable = true;
            this._sysNotes.IsIdentity = false;
            this._sysNotes.MaxLength = 255;
            _loginName.CurrentValue = Convert.ToString(string.Empty);
            this._loginName.OriginalValue = this._loginName.CurrentValue;
            this._loginName.Nullable = false;
            this._loginName.IsIdentity = false;
            this._loginName.MaxLength = 30;
            // Stamped with the local time when the object is constructed. Populate replaces it
            // with the stored value when the column is not DBNull.
            _recordTimeStamp.CurrentValue = Convert.ToDateTime(DateTime.Now);
            this._recordTimeStamp.OriginalValue = this._recordTimeStamp.CurrentValue;
            this._recordTimeStamp.Nullable = false;
            this._recordTimeStamp.IsIdentity = false;
            _postedStatusID.CurrentValue = Convert.ToInt32(0);
            this._postedStatusID.OriginalValue = this._postedStatusID.CurrentValue;
            this._postedStatusID.Nullable = false;
            this._postedStatusID.IsIdentity = false;
        }

        /// <summary>
        /// Builds the INSERT by appending one quoted value per column, in the same order as the
        /// column list. It leaves out SupplierInvoiceID so that the database assigns it and Update
        /// reads it back. Every value, numbers included, is wrapped in single quotes.
        /// </summary>
        private void InitInsertCommand(OleDbCommand cmd)
        {
            string strSQL = @"INSERT INTO FCSupplierInvoice (SupplierCode,DocumentNumber,DocumentDate,TotalNetValue,TotalTaxValue,TotalDiscount,FileName,SysNotes,LoginName,RecordTimeStamp,PostedStatusID) Values (";
            // Strings pass through FormatSQLString, which doubles embedded quotes: a SupplierCode
            // of O'B becomes 'O''B' in the statement.
            strSQL = String.Format("{0}'{1}'", strSQL, this.FormatSQLString(_supplierCode.CurrentValue));
            strSQL = String.Format("{0},'{1}'", strSQL, this.FormatSQLString(_documentNumber.CurrentValue));
            // Dates are written in the fixed yyyy-MM-dd HH:mm:ss pattern, so fractional seconds
            // are dropped.
            strSQL = String.Format("{0},'{1}'", strSQL, this.FormatSQLDate(_documentDate.CurrentValue));
            // Numbers use the default ToString of the stored value, so their text follows the
            // current culture's number format.
            strSQL = String.Format("{0},'{1}'", strSQL, _totalNetValue.CurrentValue.ToString());
            strSQL = String.Format("{0},'{1}'", strSQL, _totalTaxValue.CurrentValue.ToString());
            strSQL = String.Format("{0},'{1}'", strSQL, _totalDiscount.CurrentValue.ToString());
            strSQL = String.Format("{0},'{1}'", strSQL, this.FormatSQLString(_fileName.CurrentValue));
            strSQL = String.Format("{0},'{1}'", strSQL, this.FormatSQLString(_sysNotes.CurrentValue));
            strSQL = String.Format("{0},'{1}'", strSQL, this.FormatSQLString(_loginName.CurrentValue));
            strSQL = String.Format("{0},'{1}'", strSQL, this.FormatSQLDate(_recordTimeStamp.CurrentValue));
            strSQL = String.Format("{0},'{1}'", strSQL, _postedStatusID.CurrentValue.ToString());
            strSQL = strSQL + ")";

            cmd.CommandText = strSQL;
        }

        private void InitUpdateCommand(OleDbCommand cmd)
        {
            string strSQL = "UPDATE FCSupplierInvoice";
            // Writes every column, not only those marked dirty, with the same quoting and date
            // formatting as the insert.
            strSQL = String.Format("{0} Set SupplierCode='{1}'", strSQL, this.FormatSQLString(_supplierCode.CurrentValue));
            strSQL = String.Format("{0}, DocumentNumber='{1}'", strSQL, this.FormatSQLString(_documentNumber.CurrentValue));
            strSQL = String.Format("{0}, DocumentDate='{1}'", strSQL, this.FormatSQLDate(_documentDate.CurrentValue));
            strSQL = String.Format("{0}, TotalNetValue='{1}'", strSQL, _totalNetValue.CurrentValue.ToString());
            strSQL = String.Format("{0}, TotalTaxValue='{1}'", strSQL, _totalTaxValue.CurrentValue.ToString());
            strSQL = String.Format("{0}, TotalDiscount='{1}'", strSQL, _totalDiscount.CurrentValue.ToString());
            strSQL = String.Format("{0}, FileName='{1}'", strSQL, this.FormatSQLString(_fileName.CurrentValue));
            strSQL = String.Format("{0}, SysNotes='{1}'", strSQL, this.FormatSQLString(_sysNotes.CurrentValue));
            strSQL = String.Format("{0}, LoginName='{1}'", strSQL, this.FormatSQLString(_loginName.CurrentValue));
            strSQL = String.Format("{0}, RecordTimeStamp='{1}'", strSQL, this.FormatSQLDate(_recordTimeStamp.CurrentValue));
            strSQL = String.Format("{0}, PostedStatusID='{1}'", strSQL, _postedStatusID.CurrentValue.ToString());

            // The placeholders are numbered out of order so that the key name comes first. With ID
            // 42 this appends "where SupplierInvoiceID=42", and the key is unquoted, unlike the
            // SET values.
            strSQL = String.Format("{0} where {2}={1}", strSQL, _supplierInvoiceID.CurrentValue.ToString(), PersistentFCSupplierInvoice.FIELD_SUPPLIERINVOICEID);
            cmd.CommandText = strSQL;
        }

        private void InitDeleteCommand(OleDbCommand cmd)
        {
            // Uses the bracketed TABLE_NAME and the current key. For ID 42 this gives "Delete from
            // [FCSupplierInvoice] where SupplierInvoiceID=42".
            string strSQL = "Delete from {0} where {1}={2}";
            strSQL = String.Format(strSQL, PersistentFCSupplierInvoice.TABLE_NAME, PersistentFCSupplierInvoice.FIELD_SUPPLIERINVOICEID, _supplierInvoiceID.CurrentValue.ToString());
            cmd.CommandText = strSQL;
        }

        private string FormatSQLDate(object date)
        {
            // HH gives 24-hour time, so 2 PM is written as 14.
            return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
        }

        private string FormatSQLString(object value)
        {
            // Null becomes an empty string, so a null field is written as '' and not as NULL.
            if (value == null)
                return string.Empty;
            else
                return FormatSQLString(value.ToString());
        }

        private string FormatSQLString(string value)
        {
            // Doubling each single quote keeps the value inside the quoted literal that the
            // builders wrap around it.
            value = value.Replace("'", "''");
            return value;
        }

    }
}
