/*
 * Maps one row of the RCPostedLodegmentSplit table onto an object whose ten columns each live in a
 * DataField held by the inherited _fields list. The constructor registers the fields and then
 * gives them defaults; Populate copies non-null reader columns into both current and original
 * values and marks the row Unchanged; the typed property setters convert, store and flag each
 * value. Update reads _dataRowState to pick insert, update or delete SQL built as text from the
 * current field values, runs it on the connection's active connection and transaction, and after
 * an insert reads back the new identity into PostedLodgementSplitID. Validation runs before insert
 * and update but not before delete.
 */
using System;
using System.Data;
using Obtaza.Data.Core;
using Obtaza.CodeBase;
using System.Data.OleDb;
using Obtaza.PrideLia.Retail.PersistentObjects;

namespace Obtaza.PrideLia.Retail.PersistentObjects
{
    /// <summary>
    /// Relies on _fields, _dataRowState and _serverConnection from OleDbBaseDataObject, and
    /// overrides its Populate and Update so the SQL for this table is built here.
    /// </summary>
    public class PersistentRCPostedLodegmentSplit : OleDbBaseDataObject
    {

        #region TABLE and FIELD declaration

        /// <summary>
        /// Constant specifying name for table RCPostedLodegmentSplit
        /// </summary>
        public const string TABLE_NAME = "[RCPostedLodegmentSplit]";
        
        /// <summary>
        /// Constant specifying name for field PostedLodgementSplitID
        /// </summary>
        public const string FIELD_POSTEDLODGEMENTSPLITID = "PostedLodgementSplitID";
        /// <summary>
        /// Constant specifying name for field ShopID
        /// </summary>
        public const string FIELD_SHOPID = "ShopID";
        /// <summary>
        /// Constant specifying name for field TransactionDate
        /// </summary>
        public const string FIELD_TRANSACTIONDATE = "TransactionDate";
        /// <summary>
        /// Constant specifying name for field IntegrationCode
        /// </summary>
        public const string FIELD_INTEGRATIONCODE = "IntegrationCode";
        /// <summary>
        /// Constant specifying name for field ReceiptValue
        /// </summary>
        public const string FIELD_RECEIPTVALUE = "ReceiptValue";
        /// <summary>
        /// Constant specifying name for field ReceiptReference
        /// </summary>
        public const string FIELD_RECEIPTREFERENCE = "ReceiptReference";
        /// <summary>
        /// Constant specifying name for field IsValueModified
        /// </summary>
        public const string FIELD_ISVALUEMODIFIED = "IsValueModified";
        /// <summary>
        /// Constant specifying name for field ModifiedBy
        /// </summary>
        public const string FIELD_MODIFIEDBY = "ModifiedBy";
        /// <summary>
        /// Constant specifying name for field LoginName
        /// </summary>
        public const string FIELD_LOGINNAME = "LoginName";
        /// <summary>
        /// Constant specifying name for field RecordTimeStamp
        /// </summary>
        public const string FIELD_RECORDTIMESTAMP = "RecordTimeStamp";
        
        #endregion
        
        #region Field declaration
        
        /// <summary>
        /// Database constraints:
        ///    Nullable: False
        ///    Indexed: Not
        /// </summary>
        protected Obtaza.Data.Core.DataField _postedLodgementSplitID = new Obtaza.Data.Core.DataField(PersistentRCPostedLodegmentSplit.FIELD_POSTEDLODGEMENTSPLITID, typeof(int), true);
        /// <summary>
        /// Database constraints:
        ///    Nullable: False
        ///    Indexed: Not
        /// </summary>
        protected Obtaza.Data.Core.DataField _shopID = new Obtaza.Data.Core.DataField(PersistentRCPostedLodegmentSplit.FIELD_SHOPID, typeof(int), false);
        /// <summary>
        /// Database constraints:
        ///    Nullable: False
        ///    Indexed: Not
        /// </summary>
        protected Obtaza.Data.Core.DataField _transactionDate = new Obtaza.Data.Core.DataField(PersistentRCPostedLodegmentSplit.FIELD_TRANSACTIONDATE, typeof(System.DateTime), false);
        /// <summary>
        /// Database constraints:
        ///    Nullable: False
        ///    Indexed: Not
        /// </summary>
        protected Obtaza.Data.Core.DataField _integrationCode = new Obtaza.Data.Core.DataField(PersistentRCPostedLodegmentSplit.FIELD_INTEGRATIONCODE, typeof(string), false);
        /// <summary>
        /// Database constraints:
        ///    Nullable: False
        ///    Indexed: Not
        /// </summary>
        protected Obtaza.Data.Core.DataField _receiptValue = new Obtaza.Data.Core.DataField(PersistentRCPostedLodegmentSplit.FIELD_RECEIPTVALUE, typeof(double), false);
        /// <summary>
        /// Database constraints:
        ///    Nullable: True
        ///    Indexed: Not
        /// </summary>
        protected Obtaza.Data.Core.DataField _receiptReference = new Obtaza.Data.Core.DataField(PersistentRCPostedLodegmentSplit.FIELD_RECEIPTREFERENCE, typeof(string), false);
        /// <summary>
        /// Database constraints:
        ///    Nullable: False
        ///    Indexed: Not
        /// </summary>
        protected Obtaza.Data.Core.DataField _isValueModified = new Obtaza.Data.Core.DataField(PersistentRCPostedLodegmentSplit.FIELD_ISVALUEMODIFIED, typeof(bool), false);
        /// <summary>
        /// Database constraints:
        ///    Nullable: True
        ///    Indexed: Not
        /// </summary>
        protected Obtaza.Data.Core.DataField _modifiedBy = new Obtaza.Data.Core.DataField(PersistentRCPostedLodegmentSplit.FIELD_MODIFIEDBY, typeof(string), false);
        /// <summary>
        /// Database constraints:
        ///    Nullable: False
        ///    Indexed: Not
        /// </summary>
        protected Obtaza.Data.Core.DataField _loginName = new Obtaza.Data.Core.DataField(PersistentRCPostedLodegmentSplit.FIELD_LOGINNAME, typeof(string), false);
        /// <summary>
        /// Database constraints:
        ///    Nullable: False
        ///    Indexed: Not
        /// </summary>
        protected Obtaza.Data.Core.DataField _recordTimeStamp = new Obtaza.Data.Core.DataField(PersistentRCPostedLodegmentSplit.FIELD_RECORDTIMESTAMP, typeof(System.DateTime), false);
        #endregion
        
        #region CTOR
        
        /// <summary>
        /// Constructor for PersistentRCPostedLodegmentSplit.
        /// </summary>
        public PersistentRCPostedLodegmentSplit()
        {
            // Adds every DataField to _fields so ValidateField can loop over them; the field
            // initializers have already run, so each object exists when it is added.
            InitializeDataFieldCollection();
            // Sets each field's starting value and copies it into OriginalValue, and sets the
            // Nullable and MaxLength rules that ValidateField later checks, so a new object starts
            // with matching current and original values.
            SetDefaults();
        }
        
        #endregion
        
        #region Public Properties
        
        /// <summary>
        /// Gets or sets the PostedLodgementSplitID.
        /// </summary>
        public int PostedLodgementSplitID
        {
            // CurrentValue is an object, so Convert.ToInt32 also reads the string stored by Update
            // after an insert, e.g. "42" becomes 42.
            get { return Convert.ToInt32(_postedLodgementSplitID.CurrentValue);}
            set
            {
                // The setter compares before storing, so DataStateChanged is only called when the
                // value really differs; setting ShopID to 5 when it already holds 5 skips the
                // call.
                if (Convert.ToInt32(_postedLodgementSplitID.CurrentValue) != value)
                    DataStateChanged(System.Data.DataRowState.Modified, PersistentRCPostedLodegmentSplit.FIELD_POSTEDLODGEMENTSPLITID);
                    
                _postedLodgementSplitID.CurrentValue = Convert.ToInt32(value);
                // IsDirty is set on every assignment, even when the comparison above found the
                // same value.
                _postedLodgementSplitID.IsDirty = true;
            }
        }
        
        /// <summary>
        /// Gets or sets the ShopID.
        /// </summary>
        public int ShopID
        {
            get { return Convert.ToInt32(_shopID.CurrentValue);}
            set
            {
                if (Convert.ToInt32(_shopID.CurrentValue) != value)
                    DataStateChanged(System.Data.DataRowState.Modified, PersistentRCPostedLodegmentSplit.FIELD_SHOPID);
                    
                _shopID.CurrentValue = Convert.ToInt32(value);
                _shopID.IsDirty = true;
            }
        }
        
        /// <summary>
        /// Gets or sets the TransactionDate.
        /// </summary>
        public System.DateTime TransactionDate
        {
            get { return Convert.ToDateTime(_transactionDate.CurrentValue);}
            set
            {
                // DateTime equality compares ticks, so a value that differs only in milliseconds
                // still counts as a change.
                if (Convert.ToDateTime(_transactionDate.CurrentValue) != value)
                    DataStateChanged(System.Data.DataRowState.Modified, PersistentRCPostedLodegmentSplit.FIELD_TRANSACTIONDATE);
                    
                _transactionDate.CurrentValue = Convert.ToDateTime(value);
                _transactionDate.IsDirty = true;
            }
        }
        
        /// <summary>
        /// Gets or sets the IntegrationCode.
        /// </summary>
        public string IntegrationCode
        {
            get { return Convert.ToString(_integrationCode.CurrentValue);}
            set
            {
                // Convert.ToString on an object turns a null CurrentValue into an empty string, so
                // assigning null when the field holds "" counts as a change.
                if (Convert.ToString(_integrationCode.CurrentValue) != value)
                    DataStateChanged(System.Data.DataRowState.Modified, PersistentRCPostedLodegmentSplit.FIELD_INTEGRATIONCODE);
                    
                // Convert.ToString on a string returns it unchanged, so null is stored as null;
                // ValidateField and FormatSQLString later read that null as an empty string.
                _integrationCode.CurrentValue = Convert.ToString(value);
                _integrationCode.IsDirty = true;
            }
        }
        
        /// <summary>
        /// Gets or sets the ReceiptValue.
        /// </summary>
        public double ReceiptValue
        {
            get { return Convert.ToDouble(_receiptValue.CurrentValue);}
            set
            {
                // Doubles are compared exactly, so 0.1 + 0.2 assigned over a stored 0.3 still
                // counts as a change.
                if (Convert.ToDouble(_receiptValue.CurrentValue) != value)
                    DataStateChanged(System.Data.DataRowState.Modified, PersistentRCPostedLodegmentSplit.FIELD_RECEIPTVALUE);
                    
                _receiptValue.CurrentValue = Convert.ToDouble(value);
                _receiptValue.IsDirty = true;
            }
        }
        
        /// <summary>
        /// Gets or sets the ReceiptReference.
        /// </summary>
        public string ReceiptReference
        {
            get { return Convert.ToString(_receiptReference.CurrentValue);}
            set
            {
                if (Convert.ToString(_receiptReference.CurrentValue) != value)
                    DataStateChanged(System.Data.DataRowState.Modified, PersistentRCPostedLodegmentSplit.FIELD_RECEIPTREFERENCE);
                    
                _receiptReference.CurrentValue = Convert.ToString(value);
                _receiptReference.IsDirty = true;
            }
        }
        
        /// <summary>
        /// Gets or sets the IsValueModified.
        /// </summary>
        public bool IsValueModified
        {
            get { return Convert.ToBoolean(_isValueModified.CurrentValue);}
            set
            {
                // Booleans compare directly; the stored value is a boxed bool, which
                // InitInsertCommand and InitUpdateCommand write out with ToString as True or
                // False.
                if (Convert.ToBoolean(_isValueModified.CurrentValue) != value)
                    DataStateChanged(System.Data.DataRowState.Modified, PersistentRCPostedLodegmentSplit.FIELD_ISVALUEMODIFIED);
                    
                _isValueModified.CurrentValue = Convert.ToBoolean(value);
                _isValueModified.IsDirty = true;
            }
        }
        
        /// <summary>
        /// Gets or sets the ModifiedBy.
        /// </summary>
        public string ModifiedBy
        {
            get { return Convert.ToString(_modifiedBy.CurrentValue);}
            set
            {
                if (Convert.ToString(_modifiedBy.CurrentValue) != value)
                    DataStateChanged(System.Data.DataRowState.Modified, PersistentRCPostedLodegmentSplit.FIELD_MODIFIEDBY);
                    
                _modifiedBy.CurrentValue = Convert.ToString(value);
                _modifiedBy.IsDirty = true;
            }
        }
        
        /// <summary>
        /// Gets or sets the LoginName.
        /// </summary>
        public string LoginName
        {
            get { return Convert.ToString(_loginName.CurrentValue);}
            set
            {
                if (Convert.ToString(_loginName.CurrentValue) != value)
                    DataStateChanged(System.Data.DataRowState.Modified, PersistentRCPostedLodegmentSplit.FIELD_LOGINNAME);
                    
                _loginName.CurrentValue = Convert.ToString(value);
                _loginName.IsDirty = true;
            }
        }
        
        /// <summary>
        /// Gets or sets the RecordTimeStamp.
        /// </summary>
        public System.DateTime RecordTimeStamp
        {
            get { return Convert.ToDateTime(_recordTimeStamp.CurrentValue);}
            set
            {
                if (Convert.ToDateTime(_recordTimeStamp.CurrentValue) != value)
                    DataStateChanged(System.Data.DataRowState.Modified, PersistentRCPostedLodegmentSplit.FIELD_RECORDTIMESTAMP);
                    
                _recordTimeStamp.CurrentValue = Convert.ToDateTime(value);
                _recordTimeStamp.IsDirty = true;
            }
        }
        
        #endregion

        #region Other Protected/Private Methods

        /// <summary>
        /// Populates the this instance with the values retrieved from the reader instance.
        /// </summary>
        /// <param name="reader">
        /// Reader will be an instance of OleDbDataReader.
        /// </param>
        protected override void Populate(System.Data.OleDb.OleDbDataReader reader)
        {
            // A column that is DBNull leaves its field as it was, so on a new object a NULL
            // ReceiptReference keeps the empty string from SetDefaults.
            if(reader[FIELD_POSTEDLODGEMENTSPLITID] != DBNull.Value)
            {
                _postedLodgementSplitID.CurrentValue = reader[FIELD_POSTEDLODGEMENTSPLITID];
                // Setting OriginalValue to the same reader value as CurrentValue makes the loaded
                // value the baseline for this field.
                _postedLodgementSplitID.OriginalValue = reader[FIELD_POSTEDLODGEMENTSPLITID];
            }
            if(reader[FIELD_SHOPID] != DBNull.Value)
            {
                _shopID.CurrentValue = reader[FIELD_SHOPID];
                _shopID.OriginalValue = reader[FIELD_SHOPID];
            }
            if(reader[FIELD_TRANSACTIONDATE] != DBNull.Value)
            {
                _transactionDate.CurrentValue = reader[FIELD_TRANSACTIONDATE];
                _transactionDate.OriginalValue = reader[FIELD_TRANSACTIONDATE];
            }
            if(reader[FIELD_INTEGRATIONCODE] != DBNull.Value)
            {
                _integrationCode.CurrentValue = reader[FIELD_INTEGRATIONCODE];
                _integrationCode.OriginalValue = reader[FIELD_INTEGRATIONCODE];
            }
            if(reader[FIELD_RECEIPTVALUE] != DBNull.Value)
            {
                _receiptValue.CurrentValue = reader[FIELD_RECEIPTVALUE];
                _receiptValue.OriginalValue = reader[FIELD_RECEIPTVALUE];
            }
            if(reader[FIELD_RECEIPTREFERENCE] != DBNull.Value)
            {
                _receiptReference.CurrentValue = reader[FIELD_RECEIPTREFERENCE];
                _receiptReference.OriginalValue = reader[FIELD_RECEIPTREFERENCE];
            }
            if(reader[FIELD_ISVALUEMODIFIED] != DBNull.Value)
            {
                _isValueModified.CurrentValue = reader[FIELD_ISVALUEMODIFIED];
                _isValueModified.OriginalValue = reader[FIELD_ISVALUEMODIFIED];
            }
            if(reader[FIELD_MODIFIEDBY] != DBNull.Value)
            {
                _modifiedBy.CurrentValue = reader[FIELD_MODIFIEDBY];
                _modifiedBy.OriginalValue = reader[FIELD_MODIFIEDBY];
            }
            if(reader[FIELD_LOGINNAME] != DBNull.Value)
            {
                _loginName.CurrentValue = reader[FIELD_LOGINNAME];
                _loginName.OriginalValue = reader[FIELD_LOGINNAME];
            }
            if(reader[FIELD_RECORDTIMESTAMP] != DBNull.Value)
            {
                _recordTimeStamp.CurrentValue = reader[FIELD_RECORDTIMESTAMP];
                _recordTimeStamp.OriginalValue = reader[FIELD_RECORDTIMESTAMP];
            }
            // Marking the row Unchanged means an Update right after loading, with no property
            // change in between, returns at once without SQL.
            _dataRowState = DataRowState.Unchanged;
        }

        /// <summary>
        /// Update the underlying row in the database.
        /// </summary>
        public override void Update()
        {
            // No command is built or run for a row whose state is Unchanged.
            if (_dataRowState == DataRowState.Unchanged) return;

            // The using block disposes the command only; the connection and transaction belong to
            // _serverConnection and are only borrowed.
            using (OleDbCommand cmd = new OleDbCommand())
            {
                cmd.Connection = (OleDbConnection)_serverConnection.ActiveConnection;
                cmd.CommandType = CommandType.Text;
                // Attaching the active transaction keeps this write inside whatever transaction
                // the caller opened on the connection.
                cmd.Transaction = (OleDbTransaction)_serverConnection.ActiveTransaction;

                if (_dataRowState == DataRowState.Added)
                {
                    // Validation runs before the command text is built, so an invalid row throws
                    // without any SQL reaching the database.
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
                    // Deletes skip ValidateField, so a row with missing or oversized values can
                    // still be removed.
                    InitDeleteCommand(cmd);
                }

                // The same command runs whichever statement was chosen above.
                cmd.ExecuteNonQuery();
             
                if (_dataRowState == DataRowState.Added)
                {
                    // The command is reused so the identity query runs on the same connection and
                    // transaction as the INSERT; @@IDENTITY returns the last identity value
                    // generated on that connection, which is the ID the database gave the new row.
                    cmd.CommandText = "SELECT @@IDENTITY;";
                    // The ID is stored as the string returned by ExecuteScalarAsString; the
                    // property getter converts it back to an int. OriginalValue and IsDirty are
                    // left as they were.
                    _postedLodgementSplitID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
                } 
            }
            // Reached after insert, update or delete alike, so a deleted object also returns to
            // Unchanged and a second Update on it does nothing.
            _dataRowState = DataRowState.Unchanged;
        }

        /// <summary>
        /// Handles the connection of DataFields.
        /// </summary>
        protected virtual void OnAddingDataFieldToCollection(Obtaza.Data.Core.DataField field)
        {
            // Subclasses may override this hook to act on each field as it is registered; an
            // override that does not add the field keeps it out of _fields and out of validation.
            _fields.Add(field);
        }

        /// <summary>
        /// Initializes the DataField container.
        /// </summary>
        protected void InitializeDataFieldCollection()
        {
            // The order of these calls fixes the order in which ValidateField visits the fields
            // and so the order of errors in the exception it throws.
            OnAddingDataFieldToCollection(_postedLodgementSplitID);
            OnAddingDataFieldToCollection(_shopID);
            OnAddingDataFieldToCollection(_transactionDate);
            OnAddingDataFieldToCollection(_integrationCode);
            OnAddingDataFieldToCollection(_receiptValue);
            OnAddingDataFieldToCollection(_receiptReference);
            OnAddingDataFieldToCollection(_isValueModified);
            OnAddingDataFieldToCollection(_modifiedBy);
            OnAddingDataFieldToCollection(_loginName);
            OnAddingDataFieldToCollection(_recordTimeStamp);
        }

        /// <summary>
        /// Verifies the required fields have values and do not exceed  the
        /// the field max.
        /// </summary>
        protected virtual void ValidateField()
        {
            // The flag and list collect every problem across all fields instead of stopping at the
            // first, so one exception reports them all.
            bool isFieldValidationError = false;

            System.Collections.Generic.List<Obtaza.Data.Core.AvDataException> errors = new System.Collections.Generic.List<AvDataException>();

            foreach (DataField field in _fields)
            {
                // Only fields marked non-nullable in SetDefaults get the missing-value checks:
                // IntegrationCode and LoginName as strings, and TransactionDate and
                // RecordTimeStamp as dates.
                if (!field.Nullable)
                {
                    if (field.DataType == typeof (System.String))
                    {
                        // Trim makes a value of only spaces count as missing; LoginName set to "
                        // " trims to "" and adds an AvMissingDataException. A null string is also
                        // read as "".
                        if (Convert.ToString(field.CurrentValue).Trim() == string.Empty)
                        {
                            isFieldValidationError = true;
                            errors.Add(new AvMissingDataException(field));
                        }

                    }
                    else if (field.DataType == typeof (System.DateTime))
                    {
                        // The cast needs CurrentValue to hold a boxed DateTime; both dates start
                        // at MyDateTime.MinValue, so they fail here until the caller sets them.
                        if (MyDateTime.IsMinValue((DateTime) field.CurrentValue))
                        {
                            isFieldValidationError = true;
                            errors.Add(new AvInvalidDataException(field));
                        }
                    }
                }

                // The length check applies to nullable strings too, while non-string fields and
                // strings with MaxLength of -1 skip it; an 11-character IntegrationCode exceeds
                // its limit of 10 and adds an AvDataOverflowException.
                if (field.DataType == typeof (System.String) && ((field.MaxLength != -1) && (Convert.ToString(field.CurrentValue).Length > field.MaxLength)))
                {
                    isFieldValidationError = true;
                    errors.Add(new AvDataOverflowException(field));
                }
            }

            if (isFieldValidationError)
            {
                // The exception carries the operation name, the bracketed table name and the full
                // list of errors found above.
                throw new AvValidationException("Update", TABLE_NAME, errors);
            }
        }

        /// <summary>
        /// Sets the defaults.
        /// </summary>
        private void SetDefaults()
        {
            // The ID starts at 0 and keeps that value until Update on an added row reads back the
            // identity.
            _postedLodgementSplitID.CurrentValue = Convert.ToInt32(0);
            _postedLodgementSplitID.OriginalValue = _postedLodgementSplitID.CurrentValue;
            _postedLodgementSplitID.Nullable = false;
            _postedLodgementSplitID.IsIdentity = false;
            _shopID.CurrentValue = Convert.ToInt32(0);
            _shopID.OriginalValue = _shopID.CurrentValue;
            _shopID.Nullable = false;
            _shopID.IsIdentity = false;
            // Both date fields start at MyDateTime.MinValue, which ValidateField rejects, so a new
            // row cannot be inserted until TransactionDate and RecordTimeStamp are given real
            // values.
            _transactionDate.CurrentValue = Convert.ToDateTime(Obtaza.CodeBase.MyDateTime.MinValue);
            _transactionDate.OriginalValue = _transactionDate.CurrentValue;
            _transactionDate.Nullable = false;
            _transactionDate.IsIdentity = false;
            _integrationCode.CurrentValue = Convert.ToString(string.Empty);
            _integrationCode.OriginalValue = _integrationCode.CurrentValue;
            _integrationCode.Nullable = false;
            _integrationCode.IsIdentity = false;
            // These MaxLength values, 10 for IntegrationCode, 20 for ReceiptReference and 30 for
            // ModifiedBy and LoginName, are the limits ValidateField compares string lengths
            // against.
            _integrationCode.MaxLength = 10;
            _receiptValue.CurrentValue = Convert.ToDouble(0);
            _receiptValue.OriginalValue = _receiptValue.CurrentValue;
            _receiptValue.Nullable = false;
            _receiptValue.IsIdentity = false;
            _receiptReference.CurrentValue = Convert.ToString(string.Empty);
            _receiptReference.OriginalValue = _receiptReference.CurrentValue;
            // ReceiptReference and ModifiedBy are the only nullable fields, so an empty value
            // passes validation for them.
            _receiptReference.Nullable = true;
            _receiptReference.IsIdentity = false;
            _receiptReference.MaxLength = 20;
            _isValueModified.CurrentValue = Convert.ToBoolean(false);
            _isValueModified.OriginalValue = _isValueModified.CurrentValue;
            _isValueModified.Nullable = false;
            _isValueModified.IsIdentity = false;
            _modifiedBy.CurrentValue = Convert.ToString(string.Empty);
            _modifiedBy.OriginalValue = _modifiedBy.CurrentValue;
            _modifiedBy.Nullable = true;
            _modifiedBy.IsIdentity = false;
            _modifiedBy.MaxLength = 30;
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

        /// <summary>
        /// The column list leaves out PostedLodgementSplitID, so the database assigns it and Update
        /// reads it back afterwards.
        /// </summary>
        private void InitInsertCommand(OleDbCommand cmd)
        {
            string sqlCmd = "INSERT INTO RCPostedLodegmentSplit (ShopID,TransactionDate,IntegrationCode,ReceiptValue,ReceiptReference,IsValueModified,ModifiedBy,LoginName,RecordTimeStamp) Values (";
            // Each value is appended as text; ShopID 7 goes in as '7', quoted like the other
            // columns.
            sqlCmd = string.Format("{0}'{1}'", sqlCmd, _shopID.CurrentValue.ToString());
            sqlCmd = string.Format("{0},'{1}'", sqlCmd, FormatSQLDate(_transactionDate.CurrentValue));
            // String values pass through FormatSQLString so embedded single quotes are doubled
            // before the value is wrapped in quotes.
            sqlCmd = string.Format("{0},'{1}'", sqlCmd, FormatSQLString(_integrationCode.CurrentValue));
            // The double is written with ToString, which uses the current culture's decimal
            // separator, so 12.5 is written as 12.5 or 12,5 depending on that culture.
            sqlCmd = string.Format("{0},'{1}'", sqlCmd, _receiptValue.CurrentValue.ToString());
            sqlCmd = string.Format("{0},'{1}'", sqlCmd, FormatSQLString(_receiptReference.CurrentValue));
            // IsValueModified is the one value written without quotes; the boxed bool becomes True
            // or False through FormatSQLString's object overload.
            sqlCmd = string.Format("{0},{1}", sqlCmd, FormatSQLString(_isValueModified.CurrentValue));
            sqlCmd = string.Format("{0},'{1}'", sqlCmd, FormatSQLString(_modifiedBy.CurrentValue));
            sqlCmd = string.Format("{0},'{1}'", sqlCmd, FormatSQLString(_loginName.CurrentValue));
            sqlCmd = string.Format("{0},'{1}'", sqlCmd, FormatSQLDate(_recordTimeStamp.CurrentValue));
            sqlCmd += ")";
            cmd.CommandText = sqlCmd;
        }

        /// <summary>
        /// Every column except the key is written on each update, not only the ones whose fields
        /// are dirty.
        /// </summary>
        private void InitUpdateCommand(OleDbCommand cmd)
        {
            string sqlCmd = "UPDATE RCPostedLodegmentSplit";
            sqlCmd = string.Format("{0} Set ShopID='{1}'", sqlCmd, _shopID.CurrentValue.ToString());
            sqlCmd = string.Format("{0}, TransactionDate='{1}'", sqlCmd, FormatSQLDate(_transactionDate.CurrentValue));
            sqlCmd = string.Format("{0}, IntegrationCode='{1}'", sqlCmd, FormatSQLString(_integrationCode.CurrentValue));
            sqlCmd = string.Format("{0}, ReceiptValue='{1}'", sqlCmd, _receiptValue.CurrentValue.ToString());
            sqlCmd = string.Format("{0}, ReceiptReference='{1}'", sqlCmd, FormatSQLString(_receiptReference.CurrentValue));
            sqlCmd = string.Format("{0}, IsValueModified={1}", sqlCmd, FormatSQLString(_isValueModified.CurrentValue));
            sqlCmd = string.Format("{0}, ModifiedBy='{1}'", sqlCmd, FormatSQLString(_modifiedBy.CurrentValue));
            sqlCmd = string.Format("{0}, LoginName='{1}'", sqlCmd, FormatSQLString(_loginName.CurrentValue));
            sqlCmd = string.Format("{0}, RecordTimeStamp='{1}'", sqlCmd, FormatSQLDate(_recordTimeStamp.CurrentValue));
            // The row is matched on the current ID, which after Populate is the value read from
            // the database.
            sqlCmd = string.Format("{0} where PostedLodgementSplitID={1}", sqlCmd, _postedLodgementSplitID.CurrentValue.ToString());
            cmd.CommandText = sqlCmd;
        }

        private void InitDeleteCommand(OleDbCommand cmd)
        {
            // Uses the bracketed TABLE_NAME constant, while the insert and update text use the
            // plain table name; both name the same table.
            string sqlCmd = "Delete from {0} where {1}={2}";
            sqlCmd = string.Format(sqlCmd
                , TABLE_NAME
                , FIELD_POSTEDLODGEMENTSPLITID
                , _postedLodgementSplitID.CurrentValue.ToString()
                );
            cmd.CommandText = sqlCmd;
        }

        private string FormatSQLDate(object date)
        {
            // Any value Convert.ToDateTime accepts is turned into year-month-day and 24-hour time
            // text in the pattern shown.
            return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
        }

        private string FormatSQLString(object value)
        {
            // A null value becomes an empty string, so the SQL receives an empty quoted literal
            // for it.
            if (value == null) return string.Empty;
            // value.ToString() has the static type string, so this call goes to the string
            // overload below and does not recurse.
            return FormatSQLString(value.ToString());
        }

        private string FormatSQLString(string value)
        {

            // Doubling each single quote lets the value sit inside a quoted SQL literal, so it's
            // becomes it''s.
            value = value.Replace("'", "''");
            return value;
        }


        #endregion
    }

}
