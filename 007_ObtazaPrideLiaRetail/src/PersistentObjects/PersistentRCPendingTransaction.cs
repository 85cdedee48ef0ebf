/*
 * Maps one row of the RCPendingTransaction table onto an object whose columns are held as
 * DataField entries, each with a current and an original value. The constructor registers every
 * field in the inherited _fields collection and gives it defaults. Populate loads a row from an
 * OleDbDataReader and marks the object Unchanged, and the property setters report Modified and
 * flag the field dirty. Update then reads _dataRowState to choose an INSERT, UPDATE or DELETE,
 * validating first for the first two, and runs SQL text with the values written inline on the
 * active connection and transaction of _serverConnection. After an insert it reads the new
 * identity back into PendingTransactionID.
 */
using System;
using System.Data;
using System.Collections.Generic;
using System.Data.OleDb;

using Obtaza.CodeBase;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.Retail.PersistentObjects
{
    /// <summary>
    /// Provides functionalities to manage the table RCPendingTransaction in database
    /// </summary>
    public class PersistentRCPendingTransaction : OleDbBaseDataObject
    {
        /// <summary>
        /// Bracketed table name; the DELETE statement and the validation exception use this form,
        /// while the INSERT and UPDATE text spell the bare name.
        /// </summary>
        public const string TABLE_NAME = "[RCPendingTransaction]";

        /// <summary>
        /// Column names, used both as reader column keys in Populate and as DataField names, so
        /// each must match the database column exactly.
        /// </summary>
        public const string FIELD_PENDINGTRANSACTIONID = "PendingTransactionID";
        public const string FIELD_SHOPID = "ShopID";
        public const string FIELD_TRANSACTIONTYPELINKID = "TransactionTypeLinkID";
        public const string FIELD_TRANSACTIONDATE = "TransactionDate";
        public const string FIELD_INTEGRATIONVALUE = "IntegrationValue";
        public const string FIELD_INTEGRATIONTAXVALUE = "IntegrationTaxValue";
        public const string FIELD_SALESNETVALUE = "SalesNetValue";
        public const string FIELD_SALESTAXVALUE = "SalesTaxValue";
        public const string FIELD_RECEIPTVALUE = "ReceiptValue";
        public const string FIELD_SAGETAXCODE = "SageTaxCode";
        public const string FIELD_SAGENOMINALCODE = "SageNominalCode";
        public const string FIELD_SAGENOMINALDESCR = "SageNominalDescr";
        public const string FIELD_SAGEDEPARTMENT = "SageDepartment";
        public const string FIELD_SAGEBANKACCOUNTNUMBER = "SageBankAccountNumber";
        public const string FIELD_ISVALUEMODIFIED = "IsValueModified";
        public const string FIELD_MODIFIEDBY = "ModifiedBy";
        public const string FIELD_LOGINNAME = "LoginName";
        public const string FIELD_RECORDTIMESTAMP = "RecordTimeStamp";
        // The names the business objects read: TABLE_Name is the bare table name.
        public const string TABLE_Name = "RCPendingTransaction";
        /// <summary>
        /// Aliases that resolve to the same strings as the upper-case constants, so either spelling
        /// names the same column.
        /// </summary>
        public const string FIELD_ShopID = FIELD_SHOPID, FIELD_TransactionDate = FIELD_TRANSACTIONDATE, FIELD_TransactionTypeLinkID = FIELD_TRANSACTIONTYPELINKID;
    
        #region Private datafields

        /// <summary>
        /// Each DataField holds a column's current and original value plus the settings SetDefaults
        /// gives it (Nullable, IsIdentity, MaxLength); ValidateField reaches them through _fields
        /// rather than by name.
        /// </summary>
        protected DataField _pendingTransactionID = new DataField(FIELD_PENDINGTRANSACTIONID, typeof(Int32), true);
        protected DataField _shopID = new DataField(FIELD_SHOPID, typeof(Int32), false);
        protected DataField _transactionTypeLinkID = new DataField(FIELD_TRANSACTIONTYPELINKID, typeof(Int32), false);
        protected DataField _transactionDate = new DataField(FIELD_TRANSACTIONDATE, typeof(DateTime), false);
        protected DataField _integrationValue = new DataField(FIELD_INTEGRATIONVALUE, typeof(Double), false);
        protected DataField _integrationTaxValue = new DataField(FIELD_INTEGRATIONTAXVALUE, typeof(Double), false);
        protected DataField _salesNetValue = new DataField(FIELD_SALESNETVALUE, typeof(Double), false);
        protected DataField _salesTaxValue = new DataField(FIELD_SALESTAXVALUE, typeof(Double), false);
        protected DataField _receiptValue = new DataField(FIELD_RECEIPTVALUE, typeof(Double), false);
        protected DataField _sageTaxCode = new DataField(FIELD_SAGETAXCODE, typeof(String), false);
        protected DataField _sageNominalCode = new DataField(FIELD_SAGENOMINALCODE, typeof(String), false);
        protected DataField _sageNominalDescr = new DataField(FIELD_SAGENOMINALDESCR, typeof(String), false);
        protected DataField _sageDepartment = new DataField(FIELD_SAGEDEPARTMENT, typeof(String), false);
        protected DataField _sageBankAccountNumber = new DataField(FIELD_SAGEBANKACCOUNTNUMBER, typeof(String), false);
        protected DataField _isValueModified = new DataField(FIELD_ISVALUEMODIFIED, typeof(bool), false);
        protected DataField _modifiedBy = new DataField(FIELD_MODIFIEDBY, typeof(String), false);
        protected DataField _loginName = new DataField(FIELD_LOGINNAME, typeof(String), false);
        protected DataField _recordTimeStamp = new DataField(FIELD_RECORDTIMESTAMP, typeof(DateTime), false);
        #endregion

        #region Construction and Finalization

        /// <summary>
        /// Field initializers have already created the DataField objects before this body runs, so
        /// they can be registered and then given defaults; after SetDefaults each field's original
        /// value equals its current value.
        /// </summary>
        public PersistentRCPendingTransaction()
            : base()
        {
            // OnAddingDataFieldToCollection is virtual, so a derived override runs here, before
            // the derived class's own constructor body.
            this.InitializeDataFieldCollection();
            // Besides values, this sets Nullable and MaxLength, which ValidateField depends on;
            // without it those settings stay as the DataField constructor leaves them.
            this.SetDefaults();
        }

        #endregion Construction and Finalization

        #region Public Properties

        /// <summary>
        /// Each setter compares the new value with the current one and only on a difference calls
        /// DataStateChanged with Modified and the column name; the value is stored and IsDirty set
        /// true either way, so assigning an equal value still flags the field dirty without
        /// reporting a change.
        /// </summary>
        public Int32 PendingTransactionID
        {
            // Convert.ToInt32 converts whatever CurrentValue holds: an Int32 from the defaults or
            // a setter, the reader's value after Populate, or the value Update stores from
            // ExecuteScalarAsString after an insert.
            get { return Convert.ToInt32(this._pendingTransactionID.CurrentValue); }
            set
            {
                if(Convert.ToInt32(this._pendingTransactionID.CurrentValue) != value) 
                {
                    this.DataStateChanged(DataRowState.Modified, FIELD_PENDINGTRANSACTIONID);
                }
                this._pendingTransactionID.CurrentValue = Convert.ToInt32(value);
                this._pendingTransactionID.IsDirty = true;
            }
        }
        /// <summary>
        /// ShopID and TransactionTypeLinkID are non-nullable, but ValidateField checks only String
        /// and DateTime fields, so the default 0 is saved as is if never set.
        /// </summary>
        public Int32 ShopID
        {
            get { return Convert.ToInt32(this._shopID.CurrentValue); }
            set
            {
                if(Convert.ToInt32(this._shopID.CurrentValue) != value) 
                {
                    this.DataStateChanged(DataRowState.Modified, FIELD_SHOPID);
                }
                this._shopID.CurrentValue = Convert.ToInt32(value);
                this._shopID.IsDirty = true;
            }
        }
        public Int32 TransactionTypeLinkID
        {
            get { return Convert.ToInt32(this._transactionTypeLinkID.CurrentValue); }
            set
            {
                if(Convert.ToInt32(this._transactionTypeLinkID.CurrentValue) != value) 
                {
                    this.DataStateChanged(DataRowState.Modified, FIELD_TRANSACTIONTYPELINKID);
                }
                this._transactionTypeLinkID.CurrentValue = Convert.ToInt32(value);
                this._transactionTypeLinkID.IsDirty = true;
            }
        }
        public DateTime TransactionDate
        {
            get { return Convert.ToDateTime(this._transactionDate.CurrentValue); }
            set
            {
                // DateTime comparison is exact to the tick, so a value differing only in
                // milliseconds still counts as a change.
                if(Convert.ToDateTime(this._transactionDate.CurrentValue) != value) 
                {
                    this.DataStateChanged(DataRowState.Modified, FIELD_TRANSACTIONDATE);
                }
                this._transactionDate.CurrentValue = Convert.ToDateTime(value);
                this._transactionDate.IsDirty = true;
            }
        }
        public Double IntegrationValue
        {
            get { return Convert.ToDouble(this._integrationValue.CurrentValue); }
            set
            {
                // Doubles are compared with exact !=, so assigning 0.1 + 0.2 (0.30000000000000004)
                // over a stored 0.3 reports a change.
                if(Convert.ToDouble(this._integrationValue.CurrentValue) != value) 
                {
                    this.DataStateChanged(DataRowState.Modified, FIELD_INTEGRATIONVALUE);
                }
                this._integrationValue.CurrentValue = Convert.ToDouble(value);
                this._integrationValue.IsDirty = true;
            }
        }
        public Double IntegrationTaxValue
        {
            get { return Convert.ToDouble(this._integrationTaxValue.CurrentValue); }
            set
            {
                if(Convert.ToDouble(this._integrationTaxValue.CurrentValue) != value) 
                {
                    this.DataStateChanged(DataRowState.Modified, FIELD_INTEGRATIONTAXVALUE);
                }
                this._integrationTaxValue.CurrentValue = Convert.ToDouble(value);
                this._integrationTaxValue.IsDirty = true;
            }
        }
        public Double SalesNetValue
        {
            get { return Convert.ToDouble(this._salesNetValue.CurrentValue); }
            set
            {
                if(Convert.ToDouble(this._salesNetValue.CurrentValue) != value) 
                {
                    this.DataStateChanged(DataRowState.Modified, FIELD_SALESNETVALUE);
                }
                this._salesNetValue.CurrentValue = Convert.ToDouble(value);
                this._salesNetValue.IsDirty = true;
            }
        }
        public Double SalesTaxValue
        {
            get { return Convert.ToDouble(this._salesTaxValue.CurrentValue); }
            set
            {
                if(Convert.ToDouble(this._salesTaxValue.CurrentValue) != value) 
                {
                    this.DataStateChanged(DataRowState.Modified, FIELD_SALESTAXVALUE);
                }
                this._salesTaxValue.CurrentValue = Convert.ToDouble(value);
                this._salesTaxValue.IsDirty = true;
            }
        }
        public Double ReceiptValue
        {
            get { return Convert.ToDouble(this._receiptValue.CurrentValue); }
            set
            {
                if(Convert.ToDouble(this._receiptValue.CurrentValue) != value) 
                {
                    this.DataStateChanged(DataRowState.Modified, FIELD_RECEIPTVALUE);
                }
                this._receiptValue.CurrentValue = Convert.ToDouble(value);
                this._receiptValue.IsDirty = true;
            }
        }
         public String SageTaxCode
        {
            get { return Convert.ToString(this._sageTaxCode.CurrentValue); }
            set
            {
                // The comparison uses the string form of the current value; assigning null
                // compares "" != null, which is true, so DataStateChanged fires even though the
                // stored value stays empty.
                if(Convert.ToString(this._sageTaxCode.CurrentValue) != value) 
                {
                    this.DataStateChanged(DataRowState.Modified, FIELD_SAGETAXCODE);
                }
                // The cast to object selects Convert.ToString(object), which turns null into
                // String.Empty; the string overload would pass null through, and ValidateField
                // calls ToString on CurrentValue for string fields.
                this._sageTaxCode.CurrentValue = Convert.ToString((object)value);
                this._sageTaxCode.IsDirty = true;
            }
        }
         public String SageNominalCode
        {
            get { return Convert.ToString(this._sageNominalCode.CurrentValue); }
            set
            {
                if(Convert.ToString(this._sageNominalCode.CurrentValue) != value) 
                {
                    this.DataStateChanged(DataRowState.Modified, FIELD_SAGENOMINALCODE);
                }
                this._sageNominalCode.CurrentValue = Convert.ToString((object)value);
                this._sageNominalCode.IsDirty = true;
            }
        }
         public String SageNominalDescr
        {
            get { return Convert.ToString(this._sageNominalDescr.CurrentValue); }
            set
            {
                if(Convert.ToString(this._sageNominalDescr.CurrentValue) != value) 
                {
                    this.DataStateChanged(DataRowState.Modified, FIELD_SAGENOMINALDESCR);
                }
                this._sageNominalDescr.CurrentValue = Convert.ToString((object)value);
                this._sageNominalDescr.IsDirty = true;
            }
        }
         public String SageDepartment
        {
            get { return Convert.ToString(this._sageDepartment.CurrentValue); }
            set
            {
                if(Convert.ToString(this._sageDepartment.CurrentValue) != value) 
                {
                    this.DataStateChanged(DataRowState.Modified, FIELD_SAGEDEPARTMENT);
                }
                this._sageDepartment.CurrentValue = Convert.ToString((object)value);
                this._sageDepartment.IsDirty = true;
            }
        }
         public String SageBankAccountNumber
        {
            get { return Convert.ToString(this._sageBankAccountNumber.CurrentValue); }
            set
            {
                if(Convert.ToString(this._sageBankAccountNumber.CurrentValue) != value) 
                {
                    this.DataStateChanged(DataRowState.Modified, FIELD_SAGEBANKACCOUNTNUMBER);
                }
                this._sageBankAccountNumber.CurrentValue = Convert.ToString((object)value);
                this._sageBankAccountNumber.IsDirty = true;
            }
        }
        public bool IsValueModified
        {
            get { return Convert.ToBoolean(this._isValueModified.CurrentValue); }
            set
            {
                if(Convert.ToBoolean(this._isValueModified.CurrentValue) != value) 
                {
                    this.DataStateChanged(DataRowState.Modified, FIELD_ISVALUEMODIFIED);
                }
                this._isValueModified.CurrentValue = Convert.ToBoolean(value);
                this._isValueModified.IsDirty = true;
            }
        }
         public String ModifiedBy
        {
            get { return Convert.ToString(this._modifiedBy.CurrentValue); }
            set
            {
                if(Convert.ToString(this._modifiedBy.CurrentValue) != value) 
                {
                    this.DataStateChanged(DataRowState.Modified, FIELD_MODIFIEDBY);
                }
                this._modifiedBy.CurrentValue = Convert.ToString((object)value);
                this._modifiedBy.IsDirty = true;
            }
        }
         /// <summary>
         /// LoginName is the one non-nullable string column, so an empty or whitespace-only value
         /// makes ValidateField fail with a missing-data entry.
         /// </summary>
         public String LoginName
        {
            get { return Convert.ToString(this._loginName.CurrentValue); }
            set
            {
                if(Convert.ToString(this._loginName.CurrentValue) != value) 
                {
                    this.DataStateChanged(DataRowState.Modified, FIELD_LOGINNAME);
                }
                this._loginName.CurrentValue = Convert.ToString((object)value);
                this._loginName.IsDirty = true;
            }
        }
        /// <summary>
        /// Update writes whatever this holds; nothing in this class refreshes it before saving, so
        /// a loaded row keeps its stored timestamp unless a caller assigns a new one.
        /// </summary>
        public DateTime RecordTimeStamp
        {
            get { return Convert.ToDateTime(this._recordTimeStamp.CurrentValue); }
            set
            {
                if(Convert.ToDateTime(this._recordTimeStamp.CurrentValue) != value) 
                {
                    this.DataStateChanged(DataRowState.Modified, FIELD_RECORDTIMESTAMP);
                }
                this._recordTimeStamp.CurrentValue = Convert.ToDateTime(value);
                this._recordTimeStamp.IsDirty = true;
            }
        }

        #endregion

        #region Base class overriding methods

        /// <summary>
        /// Columns that are DBNull are skipped, so those fields keep their earlier values, which
        /// for a fresh object are the SetDefaults values (for example 0 for IntegrationTaxValue).
        /// Each non-null column goes into both CurrentValue and OriginalValue, making the loaded
        /// row the baseline; IsDirty is not touched here. Every column is looked up by name, so a
        /// query that does not return one of them makes the reader throw IndexOutOfRangeException.
        /// </summary>
        protected override void Populate(OleDbDataReader reader)
        {
            if(reader[FIELD_PENDINGTRANSACTIONID] != System.DBNull.Value) 
            {
                this._pendingTransactionID.CurrentValue = reader[FIELD_PENDINGTRANSACTIONID];
                this._pendingTransactionID.OriginalValue = reader[FIELD_PENDINGTRANSACTIONID];
            }
            if(reader[FIELD_SHOPID] != System.DBNull.Value) 
            {
                this._shopID.CurrentValue = reader[FIELD_SHOPID];
                this._shopID.OriginalValue = reader[FIELD_SHOPID];
            }
            if(reader[FIELD_TRANSACTIONTYPELINKID] != System.DBNull.Value) 
            {
                this._transactionTypeLinkID.CurrentValue = reader[FIELD_TRANSACTIONTYPELINKID];
                this._transactionTypeLinkID.OriginalValue = reader[FIELD_TRANSACTIONTYPELINKID];
            }
            if(reader[FIELD_TRANSACTIONDATE] != System.DBNull.Value) 
            {
                this._transactionDate.CurrentValue = reader[FIELD_TRANSACTIONDATE];
                this._transactionDate.OriginalValue = reader[FIELD_TRANSACTIONDATE];
            }
            if(reader[FIELD_INTEGRATIONVALUE] != System.DBNull.Value) 
            {
                this._integrationValue.CurrentValue = reader[FIELD_INTEGRATIONVALUE];
                this._integrationValue.OriginalValue = reader[FIELD_INTEGRATIONVALUE];
            }
            if(reader[FIELD_INTEGRATIONTAXVALUE] != System.DBNull.Value) 
            {
                this._integrationTaxValue.CurrentValue = reader[FIELD_INTEGRATIONTAXVALUE];
                this._integrationTaxValue.OriginalValue = reader[FIELD_INTEGRATIONTAXVALUE];
            }
            if(reader[FIELD_SALESNETVALUE] != System.DBNull.Value) 
            {
                this._salesNetValue.CurrentValue = reader[FIELD_SALESNETVALUE];
                this._salesNetValue.OriginalValue = reader[FIELD_SALESNETVALUE];
            }
            if(reader[FIELD_SALESTAXVALUE] != System.DBNull.Value) 
            {
                this._salesTaxValue.CurrentValue = reader[FIELD_SALESTAXVALUE];
                this._salesTaxValue.OriginalValue = reader[FIELD_SALESTAXVALUE];
            }
            if(reader[FIELD_RECEIPTVALUE] != System.DBNull.Value) 
            {
                this._receiptValue.CurrentValue = reader[FIELD_RECEIPTVALUE];
                this._receiptValue.OriginalValue = reader[FIELD_RECEIPTVALUE];
            }
             if(reader[FIELD_SAGETAXCODE] != System.DBNull.Value) 
            {
                this._sageTaxCode.CurrentValue = reader[FIELD_SAGETAXCODE];
                this._sageTaxCode.OriginalValue = reader[FIELD_SAGETAXCODE];
            }
             if(reader[FIELD_SAGENOMINALCODE] != System.DBNull.Value) 
            {
                this._sageNominalCode.CurrentValue = reader[FIELD_SAGENOMINALCODE];
                this._sageNominalCode.OriginalValue = reader[FIELD_SAGENOMINALCODE];
            }
             if(reader[FIELD_SAGENOMINALDESCR] != System.DBNull.Value) 
            {
                this._sageNominalDescr.CurrentValue = reader[FIELD_SAGENOMINALDESCR];
                this._sageNominalDescr.OriginalValue = reader[FIELD_SAGENOMINALDESCR];
            }
             if(reader[FIELD_SAGEDEPARTMENT] != System.DBNull.Value) 
            {
                this._sageDepartment.CurrentValue = reader[FIELD_SAGEDEPARTMENT];
                this._sageDepartment.OriginalValue = reader[FIELD_SAGEDEPARTMENT];
            }
             if(reader[FIELD_SAGEBANKACCOUNTNUMBER] != System.DBNull.Value) 
            {
                this._sageBankAccountNumber.CurrentValue = reader[FIELD_SAGEBANKACCOUNTNUMBER];
                this._sageBankAccountNumber.OriginalValue = reader[FIELD_SAGEBANKACCOUNTNUMBER];
            }
            if(reader[FIELD_ISVALUEMODIFIED] != System.DBNull.Value) 
            {
                this._isValueModified.CurrentValue = reader[FIELD_ISVALUEMODIFIED];
                this._isValueModified.OriginalValue = reader[FIELD_ISVALUEMODIFIED];
            }
             if(reader[FIELD_MODIFIEDBY] != System.DBNull.Value) 
            {
                this._modifiedBy.CurrentValue = reader[FIELD_MODIFIEDBY];
                this._modifiedBy.OriginalValue = reader[FIELD_MODIFIEDBY];
            }
             if(reader[FIELD_LOGINNAME] != System.DBNull.Value) 
            {
                this._loginName.CurrentValue = reader[FIELD_LOGINNAME];
                this._loginName.OriginalValue = reader[FIELD_LOGINNAME];
            }
            if(reader[FIELD_RECORDTIMESTAMP] != System.DBNull.Value) 
            {
                this._recordTimeStamp.CurrentValue = reader[FIELD_RECORDTIMESTAMP];
                this._recordTimeStamp.OriginalValue = reader[FIELD_RECORDTIMESTAMP];
            }
            // Set directly rather than through DataStateChanged, so loading a row is not reported
            // as a modification and Update does nothing until the state changes again.
            this._dataRowState = DataRowState.Unchanged;
        }

        /// <summary>
        /// Only the state decides the statement; IsDirty flags are not read, so an UPDATE writes
        /// every column, not just the changed ones.
        /// </summary>
        public override void Update()
        {
            //no change
            if(this._dataRowState == DataRowState.Unchanged)
                return;

            // The using block disposes the command even when validation or execution throws.
            using (OleDbCommand cmd = new OleDbCommand())
            {
                // The command joins whatever connection and transaction _serverConnection
                // currently holds, so the statement takes part in that transaction when one is
                // active.
                cmd.Connection = (OleDbConnection) this._serverConnection.ActiveConnection;
                cmd.CommandType = CommandType.Text;
                cmd.Transaction = (OleDbTransaction) this._serverConnection.ActiveTransaction;

                if(this._dataRowState == DataRowState.Added)
                {
                    // Validation runs before any SQL is built, so a failing row throws
                    // AvValidationException and nothing is sent to the database.
                    this.ValidateField();

                    this.InitInsertCommand(cmd);
                
                }
                else if(this._dataRowState == DataRowState.Modified)
                {
                    this.ValidateField();

                    this.InitUpdateCommand(cmd);
                }
                else if(this._dataRowState == DataRowState.Deleted)
                {
                    // Deletes skip validation; only the ID is used to find the row.
                    this.InitDeleteCommand(cmd);
                }
            
                // If this throws, the exception leaves the using block and the state reset below
                // is skipped, so the object keeps its Added, Modified or Deleted state for a
                // retry.
                cmd.ExecuteNonQuery();

                //index field gets allocated imeediately
                if(this._dataRowState == DataRowState.Added)
                {
                    // The same command, connection and transaction are reused so that @@IDENTITY
                    // reads the identity generated on this connection by the INSERT just run.
                    cmd.CommandText = "SELECT @@IDENTITY;";
                    // The result is stored as ExecuteScalarAsString returns it, without conversion
                    // to Int32; the getter and the WHERE clauses convert or ToString it.
                    // OriginalValue keeps the default 0.
                    this._pendingTransactionID.CurrentValue = this._serverConnection.ExecuteScalarAsString(cmd);
                }
            }
            // Reached after any of the three statements, including Delete, so a deleted object
            // ends as Unchanged and a second Update call does nothing.
            this._dataRowState = DataRowState.Unchanged;
        }

        /// <summary>
        /// Hook for derived classes; an override that does not call this base version keeps the
        /// field out of the inherited _fields collection, which removes it from validation.
        /// </summary>
        protected virtual void OnAddingDataFieldToCollection(DataField field)
        {
            this._fields.Add(field);
        }

        /// <summary>
        /// Each field must be registered here for ValidateField to see it; adding a column means
        /// adding its DataField, a call here, defaults in SetDefaults, a block in Populate and its
        /// place in the three SQL builders.
        /// </summary>
        protected void InitializeDataFieldCollection()
        {
            //standard fields
            this.OnAddingDataFieldToCollection(this._pendingTransactionID);
            this.OnAddingDataFieldToCollection(this._shopID);
            this.OnAddingDataFieldToCollection(this._transactionTypeLinkID);
            this.OnAddingDataFieldToCollection(this._transactionDate);
            this.OnAddingDataFieldToCollection(this._integrationValue);
            this.OnAddingDataFieldToCollection(this._integrationTaxValue);
            this.OnAddingDataFieldToCollection(this._salesNetValue);
            this.OnAddingDataFieldToCollection(this._salesTaxValue);
            this.OnAddingDataFieldToCollection(this._receiptValue);
            this.OnAddingDataFieldToCollection(this._sageTaxCode);
            this.OnAddingDataFieldToCollection(this._sageNominalCode);
            this.OnAddingDataFieldToCollection(this._sageNominalDescr);
            this.OnAddingDataFieldToCollection(this._sageDepartment);
            this.OnAddingDataFieldToCollection(this._sageBankAccountNumber);
            this.OnAddingDataFieldToCollection(this._isValueModified);
            this.OnAddingDataFieldToCollection(this._modifiedBy);
            this.OnAddingDataFieldToCollection(this._loginName);
            this.OnAddingDataFieldToCollection(this._recordTimeStamp);
        }

        /// <summary>
        /// Collects every failure before throwing once, so the caller gets all problems together.
        /// For non-nullable fields only String and DateTime types are checked for emptiness; Int32,
        /// Double and bool fields pass whatever they hold. On a new object with defaults, LoginName
        /// (empty) fails, TransactionDate is tested with MyDateTime.IsMinValue, and RecordTimeStamp
        /// starts at DateTime.Now.
        /// </summary>
        protected virtual void ValidateField()
        {
            bool validationFailed = false;
            List<AvDataException> validationExceptions = new List<AvDataException>();

            foreach (DataField field in this._fields)
            {
                //if the field is not nullable, it must not be empty.
                if (!field.Nullable)
                {
                    if (field.DataType == typeof(String))
                    {
                        // Trim means a value of only spaces counts as missing; for example "   "
                        // in LoginName adds an AvMissingDataException.
                        if ((field.CurrentValue).ToString().Trim() == String.Empty)
                        {
                            validationFailed = true;
                            validationExceptions.Add(new AvMissingDataException(field));
                        }
                    }
                    else if (field.DataType == typeof(DateTime))
                    {
                        // The cast requires CurrentValue to be a DateTime; the defaults and the
                        // setters both store one for these fields.
                        if (MyDateTime.IsMinValue((DateTime)field.CurrentValue))
                        {
                            validationFailed = true;
                            validationExceptions.Add(new AvInvalidDataException(field));
                        }
                    }
                }

                //Check the field length does not exceed its maximum length
                if (field.DataType == typeof(String) && field.MaxLength != -1)
                {
                    // Length is measured untrimmed and before FormatSQLString doubles apostrophes;
                    // for example SageTaxCode "ABCD" has length 4 > MaxLength 3 and adds an
                    // AvDataOverflowException, while "AB'" passes with length 3.
                    if ((field.CurrentValue).ToString().Length > field.MaxLength)
                    {
                        validationFailed = true;
                        validationExceptions.Add(new AvDataOverflowException(field));
                    }
                }
            }

            if (validationFailed)
            {
                // The operation name passed is "Update" for both inserts and updates, with the
                // bracketed table name.
                throw new AvValidationException("Update", TABLE_NAME, validationExceptions);
            }
        }

		#endregion

        #region Private methods

        /// <summary>
        /// Each field gets a default current value copied to OriginalValue, its Nullable flag,
        /// IsIdentity false and, for strings, the MaxLength that ValidateField enforces. The
        /// nullable fields are IntegrationTaxValue, SalesTaxValue, ReceiptValue and every string
        /// column except LoginName.
        /// </summary>
        private void SetDefaults()
        {
            // The ID starts at 0, which an unsaved row carries until Update reads the identity
            // after its insert.
            this._pendingTransactionID.CurrentValue = Convert.ToInt32(0);
            this._pendingTransactionID.OriginalValue = this._pendingTransactionID.CurrentValue;
            this._pendingTransactionID.Nullable = false;
            this._pendingTransactionID.IsIdentity = false;
            this._shopID.CurrentValue = Convert.ToInt32(0);
            this._shopID.OriginalValue = this._shopID.CurrentValue;
            this._shopID.Nullable = false;
            this._shopID.IsIdentity = false;
            this._transactionTypeLinkID.CurrentValue = Convert.ToInt32(0);
            this._transactionTypeLinkID.OriginalValue = this._transactionTypeLinkID.CurrentValue;
            this._transactionTypeLinkID.Nullable = false;
            this._transactionTypeLinkID.IsIdentity = false;
            // The default comes from MyDateTime.MinValue, the same helper type whose IsMinValue
            // test ValidateField applies to this non-nullable date.
            this._transactionDate.CurrentValue = Convert.ToDateTime(MyDateTime.MinValue);
            this._transactionDate.OriginalValue = this._transactionDate.CurrentValue;
            this._transactionDate.Nullable = false;
            this._transactionDate.IsIdentity = false;
            this._integrationValue.CurrentValue = Convert.ToDouble(0);
            this._integrationValue.OriginalValue = this._integrationValue.CurrentValue;
            this._integrationValue.Nullable = false;
            this._integrationValue.IsIdentity = false;
            this._integrationTaxValue.CurrentValue = Convert.ToDouble(0);
            this._integrationTaxValue.OriginalValue = this._integrationTaxValue.CurrentValue;
            this._integrationTaxValue.Nullable = true;
            this._integrationTaxValue.IsIdentity = false;
            this._salesNetValue.CurrentValue = Convert.ToDouble(0);
            this._salesNetValue.OriginalValue = this._salesNetValue.CurrentValue;
            this._salesNetValue.Nullable = false;
            this._salesNetValue.IsIdentity = false;
            this._salesTaxValue.CurrentValue = Convert.ToDouble(0);
            this._salesTaxValue.OriginalValue = this._salesTaxValue.CurrentValue;
            this._salesTaxValue.Nullable = true;
            this._salesTaxValue.IsIdentity = false;
            this._receiptValue.CurrentValue = Convert.ToDouble(0);
            this._receiptValue.OriginalValue = this._receiptValue.CurrentValue;
            this._receiptValue.Nullable = true;
            this._receiptValue.IsIdentity = false;
            this._sageTaxCode.CurrentValue = Convert.ToString(String.Empty);
            this._sageTaxCode.OriginalValue = this._sageTaxCode.CurrentValue;
            this._sageTaxCode.Nullable = true;
            this._sageTaxCode.IsIdentity = false;
            // Limits that ValidateField enforces: 3 here and for SageDepartment, 8 for the nominal
            // code and bank account number, 60 for the description, 30 for ModifiedBy and
            // LoginName.
            this._sageTaxCode.MaxLength = 3;
            this._sageNominalCode.CurrentValue = Convert.ToString(String.Empty);
            this._sageNominalCode.OriginalValue = this._sageNominalCode.CurrentValue;
            this._sageNominalCode.Nullable = true;
            this._sageNominalCode.IsIdentity = false;
            this._sageNominalCode.MaxLength = 8;
            this._sageNominalDescr.CurrentValue = Convert.ToString(String.Empty);
            this._sageNominalDescr.OriginalValue = this._sageNominalDescr.CurrentValue;
            this._sageNominalDescr.Nullable = true;
            this._sageNominalDescr.IsIdentity = false;
            this._sageNominalDescr.MaxLength = 60;
            this._sageDepartment.CurrentValue = Convert.ToString(String.Empty);
            this._sageDepartment.OriginalValue = this._sageDepartment.CurrentValue;
            this._sageDepartment.Nullable = true;
            this._sageDepartment.IsIdentity = false;
            this._sageDepartment.MaxLength = 3;
            this._sageBankAccountNumber.CurrentValue = Convert.ToString(String.Empty);
            this._sageBankAccountNumber.OriginalValue = this._sageBankAccountNumber.CurrentValue;
            this._sageBankAccountNumber.Nullable = true;
            this._sageBankAccountNumber.IsIdentity = false;
            this._sageBankAccountNumber.MaxLength = 8;
            // Convert.ToBoolean(0) gives false.
            this._isValueModified.CurrentValue = Convert.ToBoolean(0);
            this._isValueModified.OriginalValue = this._isValueModified.CurrentValue;
            this._isValueModified.Nullable = false;
            this._isValueModified.IsIdentity = false;
            this._modifiedBy.CurrentValue = Convert.ToString(String.Empty);
            this._modifiedBy.OriginalValue = this._modifiedBy.CurrentValue;
            this._modifiedBy.Nullable = true;
            this._modifiedBy.IsIdentity = false;
            this._modifiedBy.MaxLength = 30;
            this._loginName.CurrentValue = Convert.ToString(String.Empty);
            this._loginName.OriginalValue = this._loginName.CurrentValue;
            this._loginName.Nullable = false;
            this._loginName.IsIdentity = false;
            this._loginName.MaxLength = 30;
            // Stamped with the construction time, so a new object passes the non-nullable date
            // check; Populate replaces it when the column is not null.
            this._recordTimeStamp.CurrentValue = Convert.ToDateTime(DateTime.Now);
            this._recordTimeStamp.OriginalValue = this._recordTimeStamp.CurrentValue;
            this._recordTimeStamp.Nullable = false;
            this._recordTimeStamp.IsIdentity = false;
        }

        private void InitInsertCommand(OleDbCommand cmd)
        {
            string commandText = "INSERT INTO RCPendingTransaction " +
                                 "(ShopID," +
                                 "TransactionTypeLinkID," +
                                 "TransactionDate," +
                                 "IntegrationValue," +
                                 "IntegrationTaxValue," +
                                 "SalesNetValue," +
                                 "SalesTaxValue," +
                                 "ReceiptValue," +
                                 "SageTaxCode," +
                                 "SageNominalCode," +
                                 "SageNominalDescr," +
                                 "SageDepartment," +
                                 "SageBankAccountNumber," +
                                 "IsValueModified," +
                                 "ModifiedBy," +
                                 "LoginName," +
                                 "RecordTimeStamp" +
                                 ") " +
                                 " Values (" ;

            //Start to add the values
            commandText = string.Format("{0}'{1}'", commandText, this._shopID.CurrentValue.ToString());
            commandText = string.Format("{0},'{1}'", commandText, this._transactionTypeLinkID.CurrentValue.ToString());
            // Dates are written inside quotes with the yyyy-MM-dd HH:mm:ss pattern from
            // FormatSQLDate.
            commandText = string.Format("{0},'{1}'", commandText, FormatSQLDate(this._transactionDate.CurrentValue));
            // Numbers use the value's default ToString, which follows the current culture's number
            // format.
            commandText = string.Format("{0},'{1}'", commandText, this._integrationValue.CurrentValue.ToString());
            commandText = string.Format("{0},'{1}'", commandText, this._integrationTaxValue.CurrentValue.ToString());
            commandText = string.Format("{0},'{1}'", commandText, this._salesNetValue.CurrentValue.ToString());
            commandText = string.Format("{0},'{1}'", commandText, this._salesTaxValue.CurrentValue.ToString());
            commandText = string.Format("{0},'{1}'", commandText, this._receiptValue.CurrentValue.ToString());
            commandText = string.Format("{0},'{1}'", commandText, FormatSQLString(this._sageTaxCode.CurrentValue));
            commandText = string.Format("{0},'{1}'", commandText, FormatSQLString(this._sageNominalCode.CurrentValue));
            commandText = string.Format("{0},'{1}'", commandText, FormatSQLString(this._sageNominalDescr.CurrentValue));
            commandText = string.Format("{0},'{1}'", commandText, FormatSQLString(this._sageDepartment.CurrentValue));
            commandText = string.Format("{0},'{1}'", commandText, FormatSQLString(this._sageBankAccountNumber.CurrentValue));
            // A bool's ToString gives True or False, placed bare in the statement; the object
            // overload of FormatSQLString is chosen because CurrentValue is typed object.
            commandText = string.Format("{0},{1}", commandText, FormatSQLString(this._isValueModified.CurrentValue));
            commandText = string.Format("{0},'{1}'", commandText, FormatSQLString(this._modifiedBy.CurrentValue));
            commandText = string.Format("{0},'{1}'", commandText, FormatSQLString(this._loginName.CurrentValue));
            commandText = string.Format("{0},'{1}'", commandText, FormatSQLDate(this._recordTimeStamp.CurrentValue));
            // Closes the value list; values are matched to columns by position, so both lists must
            // keep the same length and order.
            commandText += ")";

            cmd.CommandText = commandText;
        }

        /// <summary>
        /// Sets every column except the ID from its current value, regardless of IsDirty, and
        /// targets the row by PendingTransactionID.
        /// </summary>
        private void InitUpdateCommand(OleDbCommand cmd)
        {

            string commandText = "UPDATE RCPendingTransaction";
            // Integer values are quoted as text, for example ShopID='7', as in the INSERT.
            commandText = string.Format("{0} Set ShopID='{1}'", commandText, this._shopID.CurrentValue.ToString());
            commandText = string.Format("{0}, TransactionTypeLinkID='{1}'", commandText, this._transactionTypeLinkID.CurrentValue.ToString());
            commandText = string.Format("{0}, TransactionDate='{1}'", commandText, FormatSQLDate(this._transactionDate.CurrentValue));
            commandText = string.Format("{0}, IntegrationValue='{1}'", commandText, this._integrationValue.CurrentValue.ToString());
            commandText = string.Format("{0}, IntegrationTaxValue='{1}'", commandText, this._integrationTaxValue.CurrentValue.ToString());
            commandText = string.Format("{0}, SalesNetValue='{1}'", commandText, this._salesNetValue.CurrentValue.ToString());
            commandText = string.Format("{0}, SalesTaxValue='{1}'", commandText, this._salesTaxValue.CurrentValue.ToString());
            commandText = string.Format("{0}, ReceiptValue='{1}'", commandText, this._receiptValue.CurrentValue.ToString());
            commandText = string.Format("{0}, SageTaxCode='{1}'", commandText, FormatSQLString(this._sageTaxCode.CurrentValue));
            commandText = string.Format("{0}, SageNominalCode='{1}'", commandText, FormatSQLString(this._sageNominalCode.CurrentValue));
            commandText = string.Format("{0}, SageNominalDescr='{1}'", commandText, FormatSQLString(this._sageNominalDescr.CurrentValue));
            commandText = string.Format("{0}, SageDepartment='{1}'", commandText, FormatSQLString(this._sageDepartment.CurrentValue));
            commandText = string.Format("{0}, SageBankAccountNumber='{1}'", commandText, FormatSQLString(this._sageBankAccountNumber.CurrentValue));
            commandText = string.Format("{0}, IsValueModified={1}", commandText, FormatSQLString(this._isValueModified.CurrentValue));
            commandText = string.Format("{0}, ModifiedBy='{1}'", commandText, FormatSQLString(this._modifiedBy.CurrentValue));
            commandText = string.Format("{0}, LoginName='{1}'", commandText, FormatSQLString(this._loginName.CurrentValue));
            commandText = string.Format("{0}, RecordTimeStamp='{1}'", commandText, FormatSQLDate(this._recordTimeStamp.CurrentValue));

            // The ID is written unquoted, for example where PendingTransactionID=42; after an
            // insert it is the value stored from @@IDENTITY, whose ToString gives its digits.
            commandText = string.Format("{0} where {1}={2}", commandText, FIELD_PENDINGTRANSACTIONID, this._pendingTransactionID.CurrentValue.ToString());


            cmd.CommandText = commandText;
        }

        private void InitDeleteCommand(OleDbCommand cmd)
        {
            string commandText = "Delete from {0} where {1}={2}";

            // With ID 42 this gives Delete from [RCPendingTransaction] where
            // PendingTransactionID=42.
            commandText = string.Format(commandText, TABLE_NAME, FIELD_PENDINGTRANSACTIONID, this._pendingTransactionID.CurrentValue.ToString());
           
            cmd.CommandText = commandText;
        }

        private string FormatSQLDate(object date)
        {
            // Convert.ToDateTime accepts a DateTime or a parseable string; HH is the 24-hour
            // clock, so 2:05 pm becomes 14:05:00.
            return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
        }

        /// <summary>
        /// Chosen when the argument is typed object; null becomes an empty string, and anything
        /// else goes through ToString to the string overload below, which is selected because the
        /// argument is now typed string, so this method does not call itself again.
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
        /// For example O'Neil becomes O''Neil, which the surrounding quotes in the built SQL read
        /// back as O'Neil; a null string here would throw on Replace, which is why the object
        /// overload handles null first.
        /// </summary>
        private string FormatSQLString(string value)
        {
            //double up single apostrophe to give access the correct behaviour when saving strings containing apostophes
            value = value.Replace("'","''");
            return value;
        }

        #endregion Private methods
    }
}
