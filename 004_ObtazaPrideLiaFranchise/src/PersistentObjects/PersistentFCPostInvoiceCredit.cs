/*
 * Maps one row of the FCPostInvoiceCredit table to an object that keeps each column in a DataField
 * holding a current and an original value. The constructor registers the fields in _fields and
 * sets their defaults, Populate fills them from a data reader, and the property setters report
 * changes through DataStateChanged. Update reads _dataRowState to pick an INSERT, UPDATE or
 * DELETE. It validates the fields before an insert or update and runs the SQL on the server
 * connection's active connection and transaction. It then marks the row Unchanged.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Data.OleDb;
using Obtaza.Data.Core;
using Obtaza.CodeBase;

namespace Obtaza.PrideLia.Franchise.PersistentObjects
{
    public class PersistentFCPostInvoiceCredit : OleDbBaseDataObject
    {
        /// <summary>
        /// This is the bracketed form, used by InitDeleteCommand and named in the
        /// AvValidationException from ValidateField. The INSERT and UPDATE texts write the table
        /// name without brackets.
        /// </summary>
        public const string TABLE_NAME = "[FCPostInvoiceCredit]";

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
        public const string FIELD_SUPPLIERINVOICEPOSTINGID = "SupplierInvoicePostingID";

        // The names the business objects read: TableName, PK_NAME and the FIELD_ names they use.
        public const string TableName = TABLE_NAME;
        /// <summary>
        /// PK_NAME points at InvoiceCreditID, the column that InitUpdateCommand and
        /// InitDeleteCommand use in their WHERE clause.
        /// </summary>
        public const string PK_NAME = FIELD_INVOICECREDITID;
        public const string FIELD_SupplierInvoiceID = FIELD_SUPPLIERINVOICEID;
        public const string FIELD_DocumentTypeID = FIELD_DOCUMENTTYPEID;
        public const string FIELD_DocumentNumber = FIELD_DOCUMENTNUMBER;
        public const string FIELD_DocumentDate = FIELD_DOCUMENTDATE;
        public const string FIELD_TotalNetValue = FIELD_TOTALNETVALUE;
        public const string FIELD_TotalTaxValue = FIELD_TOTALTAXVALUE;

        /// <summary>
        /// Among the fields declared here, the third constructor argument is true only for this key
        /// field.
        /// </summary>
        protected DataField _invoiceCreditID = new DataField("InvoiceCreditID", typeof(int), true);

        protected DataField _supplierInvoiceID = new DataField("SupplierInvoiceID", typeof(int), false);

        protected DataField _shopID = new DataField("ShopID", typeof(int), false);

        protected DataField _supplierCode = new DataField("SupplierCode", typeof(string), false);

        protected DataField _documentTypeID = new DataField("DocumentTypeID", typeof(short), false);

        protected DataField _documentNumber = new DataField("DocumentNumber", typeof(string), false);

        protected DataField _documentDate = new DataField("DocumentDate", typeof(DateTime), false);

        protected DataField _totalNetValue = new DataField("TotalNetValue", typeof(double), false);

        protected DataField _totalTaxValue = new DataField("TotalTaxValue", typeof(double), false);

        protected DataField _totalDiscount = new DataField("TotalDiscount", typeof(double), false);

        protected DataField _sysNotes = new DataField("SysNotes", typeof(string), false);

        protected DataField _loginName = new DataField("LoginName", typeof(string), false);

        protected DataField _recordTimeStamp = new DataField("RecordTimeStamp", typeof(DateTime), false);

        protected DataField _supplierInvoicePostingID = new DataField("SupplierInvoicePostingID", typeof(int), false);

        /// <summary>
        /// Fields are added to _fields first so that ValidateField, which walks _fields, sees them.
        /// SetDefaults then gives each one its starting value, nullability and maximum length.
        /// </summary>
        public PersistentFCPostInvoiceCredit()
        {
            InitializeDataFieldCollection();
            SetDefaults();
        }

        /// <summary>
        /// Every setter below follows one pattern. DataStateChanged is called only when the
        /// converted current value differs from the new one, but the value is stored and IsDirty is
        /// set on every call. For example, setting InvoiceCreditID to 0 on a new object raises no
        /// DataStateChanged yet still marks the field dirty.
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
        /// The getter uses Convert.ToString(object), which gives String.Empty for a null current
        /// value. The setter keeps a null string as null, and FormatSQLString later writes it as an
        /// empty string.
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

        /// <summary>
        /// Convert.ToInt16 throws OverflowException when the stored value is outside the short
        /// range, for example 40000 loaded into this field.
        /// </summary>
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
        /// DateTime values compare by ticks, so a value that differs only in milliseconds still
        /// counts as a change. FormatSQLDate drops those milliseconds when saving.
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
        /// Doubles are compared exactly, so a value that differs only by rounding noise still
        /// triggers DataStateChanged.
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

        /// <summary>
        /// RecordTimeStamp starts at DateTime.Now from SetDefaults, so a new object already holds a
        /// real time for the DateTime check in ValidateField.
        /// </summary>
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

        /// <summary>
        /// This field is nullable and starts at 0. The insert and update still write its value, so
        /// 0 is saved when it was never set.
        /// </summary>
        public int SupplierInvoicePostingID
        {
            get { return Convert.ToInt32(_supplierInvoicePostingID.CurrentValue); }
            set
            {
                if (Convert.ToInt32(_supplierInvoicePostingID.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_SUPPLIERINVOICEPOSTINGID);
                _supplierInvoicePostingID.CurrentValue = Convert.ToInt32(value);
                _supplierInvoicePostingID.IsDirty = true;
            }
        }
        protected override void Populate(OleDbDataReader reader)
        {
            // Columns that hold DBNull are skipped and keep the field's previous value, which for
            // a freshly built object is the SetDefaults value. A column missing from the result
            // set makes the reader's indexer throw, so the query must return all fourteen columns.
            // The collections' Select * does this.
            if (reader[FIELD_INVOICECREDITID] != DBNull.Value)
            {
                _invoiceCreditID.CurrentValue = reader[FIELD_INVOICECREDITID];
                _invoiceCreditID.OriginalValue = reader[FIELD_INVOICECREDITID];
            }
            if (reader[FIELD_SUPPLIERINVOICEID] != DBNull.Value)
            {
                _supplierInvoiceID.CurrentValue = reader[FIELD_SUPPLIERINVOICEID];
                _supplierInvoiceID.OriginalValue = reader[FIELD_SUPPLIERINVOICEID];
            }
            if (reader[FIELD_SHOPID] != DBNull.Value)
            {
                _shopID.CurrentValue = reader[FIELD_SHOPID];
                _shopID.OriginalValue = reader[FIELD_SHOPID];
            }
            if (reader[FIELD_SUPPLIERCODE] != DBNull.Value)
            {
                _supplierCode.CurrentValue = reader[FIELD_SUPPLIERCODE];
                _supplierCode.OriginalValue = reader[FIELD_SUPPLIERCODE];
            }
            if (reader[FIELD_DOCUMENTTYPEID] != DBNull.Value)
            {
                _documentTypeID.CurrentValue = reader[FIELD_DOCUMENTTYPEID];
                _documentTypeID.OriginalValue = reader[FIELD_DOCUMENTTYPEID];
            }
            if (reader[FIELD_DOCUMENTNUMBER] != DBNull.Value)
            {
                _documentNumber.CurrentValue = reader[FIELD_DOCUMENTNUMBER];
                _documentNumber.OriginalValue = reader[FIELD_DOCUMENTNUMBER];
            }
            if (reader[FIELD_DOCUMENTDATE] != DBNull.Value)
            {
                _documentDate.CurrentValue = reader[FIELD_DOCUMENTDATE];
                _documentDate.OriginalValue = reader[FIELD_DOCUMENTDATE];
            }
            if (reader[FIELD_TOTALNETVALUE] != DBNull.Value)
            {
                _totalNetValue.CurrentValue = reader[FIELD_TOTALNETVALUE];
                _totalNetValue.OriginalValue = reader[FIELD_TOTALNETVALUE];
            }
            if (reader[FIELD_TOTALTAXVALUE] != DBNull.Value)
            {
                _totalTaxValue.CurrentValue = reader[FIELD_TOTALTAXVALUE];
                _totalTaxValue.OriginalValue = reader[FIELD_TOTALTAXVALUE];
            }
            if (reader[FIELD_TOTALDISCOUNT] != DBNull.Value)
            {
                _totalDiscount.CurrentValue = reader[FIELD_TOTALDISCOUNT];
                _totalDiscount.OriginalValue = reader[FIELD_TOTALDISCOUNT];
            }
            if (reader[FIELD_SYSNOTES] != DBNull.Value)
            {
                _sysNotes.CurrentValue = reader[FIELD_SYSNOTES];
                _sysNotes.OriginalValue = reader[FIELD_SYSNOTES];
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
            if (reader[FIELD_SUPPLIERINVOICEPOSTINGID] != DBNull.Value)
            {
                _supplierInvoicePostingID.CurrentValue = reader[FIELD_SUPPLIERINVOICEPOSTINGID];
                _supplierInvoicePostingID.OriginalValue = reader[FIELD_SUPPLIERINVOICEPOSTINGID];
            }
            // A freshly loaded object ends marked Unchanged, so Update skips it until its state
            // changes.
            _dataRowState = DataRowState.Unchanged;
        }
        /// <summary>
        /// Saves the row according to _dataRowState. If validation or the SQL throws, the state is
        /// not reset, so calling Update again repeats the same operation.
        /// </summary>
        public override void Update()
        {
            if (_dataRowState == DataRowState.Unchanged)
                return;

            // The command uses the server connection's active connection and transaction, so the
            // write commits or rolls back with that transaction.
            using (OleDbCommand cmd = new OleDbCommand())
            {
                cmd.Connection = (OleDbConnection)_serverConnection.ActiveConnection;
                cmd.CommandType = CommandType.Text;
                cmd.Transaction = (OleDbTransaction)_serverConnection.ActiveTransaction;

                // Added and Modified rows are validated first, so missing or too-long data throws
                // AvValidationException before any SQL runs. A Deleted row is not validated.
                if (_dataRowState == System.Data.DataRowState.Added)
                {
                    ValidateField();
                    InitInsertCommand(cmd);
                }
                else if (_dataRowState == System.Data.DataRowState.Modified)
                {
                    ValidateField();
                    InitUpdateCommand(cmd);
                }
                else if (_dataRowState == System.Data.DataRowState.Deleted)
                {
                    InitDeleteCommand(cmd);
                }
                // The statement must run before the @@IDENTITY query below, which reads the
                // identity value the insert just produced.
                cmd.ExecuteNonQuery();

                if (_dataRowState == DataRowState.Added)
                {
                    // The same command, still on the insert's connection and transaction, fetches
                    // the new key. The result of ExecuteScalarAsString is stored as is, and the
                    // InvoiceCreditID getter converts it with Convert.ToInt32.
                    cmd.CommandText = "SELECT @@IDENTITY;";
                    this._invoiceCreditID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
                }
            }
            // This line is reached only when every step above succeeded. After it, the row counts
            // as saved and a second Update returns at once.
            _dataRowState = DataRowState.Unchanged;
            
        }
        /// <summary>
        /// Every field enters _fields through this hook. An override that does not call this base
        /// version keeps that field out of ValidateField.
        /// </summary>
        protected virtual void OnAddingDataFieldToCollection(DataField field)
        {
            this._fields.Add(field);
        }

        /// <summary>
        /// Registration order sets the order in which ValidateField visits fields, and so the order
        /// of the exceptions it collects.
        /// </summary>
        protected void InitializeDataFieldCollection()
        {
            this.OnAddingDataFieldToCollection(this._invoiceCreditID);
            this.OnAddingDataFieldToCollection(this._supplierInvoiceID);
            this.OnAddingDataFieldToCollection(this._shopID);
            this.OnAddingDataFieldToCollection(this._supplierCode);
            this.OnAddingDataFieldToCollection(this._documentTypeID);
            this.OnAddingDataFieldToCollection(this._documentNumber);
            this.OnAddingDataFieldToCollection(this._documentDate);
            this.OnAddingDataFieldToCollection(this._totalNetValue);
            this.OnAddingDataFieldToCollection(this._totalTaxValue);
            this.OnAddingDataFieldToCollection(this._totalDiscount);
            this.OnAddingDataFieldToCollection(this._sysNotes);
            this.OnAddingDataFieldToCollection(this._loginName);
            this.OnAddingDataFieldToCollection(this._recordTimeStamp);
            this.OnAddingDataFieldToCollection(this._supplierInvoicePostingID);
        }

        /// <summary>
        /// Collects every problem before throwing, so one AvValidationException lists all bad
        /// fields instead of stopping at the first. Only string and DateTime fields are checked, so
        /// numeric fields always pass.
        /// </summary>
        protected virtual void ValidateField()
        {
            bool hasError = false;
            List<AvDataException> exceptions = new List<AvDataException>();

            foreach (DataField field in _fields)
            {
                if (!field.Nullable)
                {
                    // A non-nullable string that is null, empty or only whitespace counts as
                    // missing, because Convert.ToString of null gives an empty string. For
                    // example, LoginName set to three spaces trims to empty and adds
                    // AvMissingDataException.
                    if (field.DataType == typeof(string))
                    {
                        if (Convert.ToString(field.CurrentValue).Trim() == string.Empty)
                        {
                            hasError = true;
                            exceptions.Add(new AvMissingDataException(field));
                        }
                    }
                    else if (field.DataType == typeof(DateTime))
                    {
                        // DocumentDate and RecordTimeStamp are the two non-nullable DateTime
                        // fields. The cast needs CurrentValue to hold a boxed DateTime, which the
                        // DateTime setters and SetDefaults provide.
                        if (MyDateTime.IsMinValue((DateTime)field.CurrentValue))
                        {
                            hasError = true;
                            exceptions.Add(new AvInvalidDataException(field));
                        }
                    }
                }

                // The length check applies to every string field, nullable or not, and is skipped
                // when MaxLength is -1. For example, SupplierCode has MaxLength 8, so a
                // nine-character code adds AvDataOverflowException. SysNotes is nullable but is
                // still held to 255.
                if (field.DataType == typeof(string))
                    if (field.MaxLength != -1 && Convert.ToString(field.CurrentValue).Length > field.MaxLength)
                    {
                        hasError = true;
                        exceptions.Add(new AvDataOverflowException(field));
                    }
            }

            if (hasError)
                throw new AvValidationException("Update", TABLE_NAME, exceptions);
        }

        /// <summary>
        /// Each field gets a starting value copied into OriginalValue, its nullability and, for
        /// strings, a maximum length. ValidateField reads Nullable and MaxLength, so changing them
        /// here changes what Update accepts.
        /// </summary>
        private void SetDefaults()
        {
            _invoiceCreditID.CurrentValue = Convert.ToInt32(0);
            _invoiceCreditID.OriginalValue = _invoiceCreditID.CurrentValue;
            // The key starts at 0 until Update stores the identity after an insert. As an int it
            // is not checked by ValidateField.
            _invoiceCreditID.Nullable = true;
            _invoiceCreditID.IsIdentity = false;

            _supplierInvoiceID.CurrentValue = Convert.ToInt32(0);
            _supplierInvoiceID.OriginalValue = _supplierInvoiceID.CurrentValue;
            _supplierInvoiceID.Nullable = false;
            _supplierInvoiceID.IsIdentity = false;

            _shopID.CurrentValue = Convert.ToInt32(0);
            _shopID.OriginalValue = _shopID.CurrentValue;
            _shopID.Nullable = false;
            _shopID.IsIdentity = false;

            _supplierCode.CurrentValue = Convert.ToString(String.Empty);
            _supplierCode.OriginalValue = _supplierCode.CurrentValue;
            _supplierCode.Nullable = false;
            _supplierCode.IsIdentity = false;
            _supplierCode.MaxLength = 8;

            _documentTypeID.CurrentValue = Convert.ToInt16(0);
            _documentTypeID.OriginalValue = _documentTypeID.CurrentValue;
            _documentTypeID.Nullable = false;
            _documentTypeID.IsIdentity = false;

            _documentNumber.CurrentValue = Convert.ToString(String.Empty);
            _documentNumber.OriginalValue = _documentNumber.CurrentValue;
            _documentNumber.Nullable = false;
            _documentNumber.IsIdentity = false;
            _documentNumber.MaxLength = 20;

            _documentDate.CurrentValue = Convert.ToDateTime(MyDateTime.MinValue);
            _documentDate.OriginalValue = _documentDate.CurrentValue;
            _documentDate.Nullable = false;
            _documentDate.IsIdentity = false;

            _totalNetValue.CurrentValue = Convert.ToDouble(0);
            _totalNetValue.OriginalValue = _totalNetValue.CurrentValue;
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
            _sysNotes.MaxLength = 255;

            _loginName.CurrentValue = Convert.ToString(String.Empty);
            _loginName.OriginalValue = _loginName.CurrentValue;
            _loginName.Nullable = false;
            _loginName.IsIdentity = false;
            _loginName.MaxLength = 30;

            // The time is taken when the object is constructed, not when it is saved, unless
            // RecordTimeStamp is set again before Update.
            _recordTimeStamp.CurrentValue = Convert.ToDateTime(DateTime.Now);
            _recordTimeStamp.OriginalValue = _recordTimeStamp.CurrentValue;
            _recordTimeStamp.Nullable = false;
            _recordTimeStamp.IsIdentity = false;

            _supplierInvoicePostingID.CurrentValue = Convert.ToInt32(0);
            _supplierInvoicePostingID.OriginalValue = _supplierInvoicePostingID.CurrentValue;
            _supplierInvoicePostingID.Nullable = true;
            _supplierInvoicePostingID.IsIdentity = false;
        }

        /// <summary>
        /// The column list leaves out InvoiceCreditID, so the database supplies the key that Update
        /// reads back. Values are appended in the same order as the column list, each wrapped in
        /// single quotes, numbers included. Keep both lists in step when adding a column.
        /// </summary>
        private void InitInsertCommand(OleDbCommand cmd)
        {
            string SQLString = "INSERT INTO FCPostInvoiceCredit (SupplierInvoiceID,ShopID,SupplierCode,DocumentTypeID,DocumentNumber,DocumentDate,TotalNetValue,TotalTaxValue,TotalDiscount,SysNotes,LoginName,RecordTimeStamp,SupplierInvoicePostingID) Values (";
            SQLString = string.Format("{0}'{1}'", SQLString, _supplierInvoiceID.CurrentValue.ToString());
            SQLString = string.Format("{0},'{1}'", SQLString, _shopID.CurrentValue.ToString());
            // String values go through FormatSQLString, which doubles single quotes, so AB'C
            // becomes AB''C inside the quoted literal.
            SQLString = string.Format("{0},'{1}'", SQLString, FormatSQLString(_supplierCode.CurrentValue));
            SQLString = string.Format("{0},'{1}'", SQLString, _documentTypeID.CurrentValue.ToString());
            SQLString = string.Format("{0},'{1}'", SQLString, FormatSQLString(_documentNumber.CurrentValue));
            SQLString = string.Format("{0},'{1}'", SQLString, FormatSQLDate(_documentDate.CurrentValue));
            SQLString = string.Format("{0},'{1}'", SQLString, _totalNetValue.CurrentValue.ToString());
            SQLString = string.Format("{0},'{1}'", SQLString, _totalTaxValue.CurrentValue.ToString());
            SQLString = string.Format("{0},'{1}'", SQLString, _totalDiscount.CurrentValue.ToString());
            SQLString = string.Format("{0},'{1}'", SQLString, FormatSQLString(_sysNotes.CurrentValue));
            SQLString = string.Format("{0},'{1}'", SQLString, FormatSQLString(_loginName.CurrentValue));
            SQLString = string.Format("{0},'{1}'", SQLString, FormatSQLDate(_recordTimeStamp.CurrentValue));
            SQLString = string.Format("{0},'{1}'", SQLString, _supplierInvoicePostingID.CurrentValue.ToString());
            SQLString = SQLString + ")";
            cmd.CommandText = SQLString;
        }

        /// <summary>
        /// Writes every non-key column whether or not its IsDirty flag is set. The row is found by
        /// the current InvoiceCreditID, which is left unquoted in the WHERE clause.
        /// </summary>
        private void InitUpdateCommand(OleDbCommand cmd)
        {
            string SQLString = "UPDATE FCPostInvoiceCredit";
            SQLString = string.Format("{0} Set SupplierInvoiceID='{1}'", SQLString, _supplierInvoiceID.CurrentValue.ToString());
            SQLString = string.Format("{0}, ShopID='{1}'", SQLString, _shopID.CurrentValue.ToString());
            SQLString = string.Format("{0}, SupplierCode='{1}'", SQLString, FormatSQLString(_supplierCode.CurrentValue));
            SQLString = string.Format("{0}, DocumentTypeID='{1}'", SQLString, _documentTypeID.CurrentValue.ToString());
            SQLString = string.Format("{0}, DocumentNumber='{1}'", SQLString, FormatSQLString(_documentNumber.CurrentValue));
            SQLString = string.Format("{0}, DocumentDate='{1}'", SQLString, FormatSQLDate(_documentDate.CurrentValue));
            SQLString = string.Format("{0}, TotalNetValue='{1}'", SQLString, _totalNetValue.CurrentValue.ToString());
            SQLString = string.Format("{0}, TotalTaxValue='{1}'", SQLString, _totalTaxValue.CurrentValue.ToString());
            SQLString = string.Format("{0}, TotalDiscount='{1}'", SQLString, _totalDiscount.CurrentValue.ToString());
            SQLString = string.Format("{0}, SysNotes='{1}'", SQLString, FormatSQLString(_sysNotes.CurrentValue));
            SQLString = string.Format("{0}, LoginName='{1}'", SQLString, FormatSQLString(_loginName.CurrentValue));
            SQLString = string.Format("{0}, RecordTimeStamp='{1}'", SQLString, FormatSQLDate(_recordTimeStamp.CurrentValue));
            SQLString = string.Format("{0}, SupplierInvoicePostingID='{1}'", SQLString, _supplierInvoicePostingID.CurrentValue.ToString());
            SQLString = string.Format("{0} where InvoiceCreditID={1}", SQLString, _invoiceCreditID.CurrentValue.ToString());
            cmd.CommandText = SQLString;
        }

        /// <summary>
        /// Uses the bracketed TABLE_NAME and only the key, so no other field needs a valid value
        /// for a delete.
        /// </summary>
        private void InitDeleteCommand(OleDbCommand cmd)
        {
            string SQLString = "Delete from {0} where {1}={2}";
            SQLString = string.Format(SQLString,
                TABLE_NAME, FIELD_INVOICECREDITID, _invoiceCreditID.CurrentValue.ToString());
            cmd.CommandText = SQLString;
        }

        private string FormatSQLDate(object date)
        {
            // Convert.ToDateTime accepts a DateTime or a parsable string. The format keeps whole
            // seconds only, so fractions of a second are lost on save.
            return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
        }

        private string FormatSQLString(object value)
        {
            // A null value becomes an empty string, so a null SysNotes is saved as '' rather than
            // NULL.
            if (value == null)
                return string.Empty;
            return FormatSQLString(value.ToString());
        }

        private string FormatSQLString(string value)
        {
            // Doubling each single quote keeps the text inside the surrounding quotes of the SQL
            // literal. This overload must not get null, since Replace would then throw.
            value = value.Replace("'", "''");
            return value;
        }

    }
}
