/*
 * Maps one row of the RCPostedTransaction table onto a data object held as 24 DataField values,
 * and writes changes back over OleDb. A row is loaded through Populate, changed through the typed
 * properties, and saved by Update. Update picks an INSERT, UPDATE or DELETE from the inherited row
 * state, checks the values with ValidateField first for inserts and updates, and fills the
 * statement's positional parameters from AddFieldParameters. After an insert it reads the new key
 * back on the same command, and after any save it sets the row state to Unchanged.
 */
using Obtaza.Data.Core;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;

namespace Obtaza.PrideLia.Retail.PersistentObjects
{
    /// <summary>
    /// Each property reads and writes the CurrentValue of its own DataField, and the DataField
    /// objects also hold the OriginalValue and the Nullable and IsIdentity flags that the
    /// constructor sets up.
    /// </summary>
    public class PersistentRCPostedTransaction : OleDbBaseDataObject
    {
        #region Table and Field Names
		/// <summary>
		/// The bracketed form is used only in the DELETE text and in the validation exception;
		/// InitInsertCommand and InitUpdateCommand write the table name bare in their SQL.
		/// </summary>
		public const string TABLE_NAME				= "[RCPostedTransaction]";
		/// <summary>
		/// These strings are the column names passed to the reader in Populate and the names given
		/// to command parameters, so each must match the real column name exactly. That includes
		/// the IntegartionDescription spelling, which the SQL text in this class also uses.
		/// </summary>
		public const string FIELD_POSTEDTRANSACTIONID	= "PostedTransactionID";
		public const string FIELD_SHOPID				= "ShopID";
		public const string FIELD_TRANSACTIONDATE		= "TransactionDate";
		public const string FIELD_TRANSACTIONTYPEID	= "TransactionTypeID";
		public const string FIELD_INTEGRATIONVALUE	= "IntegrationValue";
		public const string FIELD_INTEGRATIONTAXVALUE	= "IntegrationTaxValue";
		public const string FIELD_INTEGRATIONCODE		= "IntegrationCode";
		public const string FIELD_INTEGRATIONCODETAX	= "IntegrationCodeTax";
		public const string FIELD_INTEGARTIONDESCRIPTION	= "IntegartionDescription";
		public const string FIELD_SALESNETVALUE		= "SalesNetValue";
		public const string FIELD_SALESTAXVALUE		= "SalesTaxValue";
		public const string FIELD_RECEIPTVALUE		= "ReceiptValue";
		public const string FIELD_SAGETAXCODE			= "SageTaxCode";
		public const string FIELD_SAGENOMINALCODE		= "SageNominalCode";
		public const string FIELD_SAGENOMINALDESCR	= "SageNominalDescr";
		public const string FIELD_SAGEDEPARTMENT		= "SageDepartment";
		public const string FIELD_SAGEBANKACCOUNTNUMBER	= "SageBankAccountNumber";
		public const string FIELD_POSTEDBY			= "PostedBy";
		public const string FIELD_POSTEDON			= "PostedOn";
		public const string FIELD_POSTEDURN			= "PostedURN";
		public const string FIELD_ISVALUEMODIFIED		= "IsValueModified";
		public const string FIELD_MODIFIEDBY			= "ModifiedBy";
		public const string FIELD_LOGINNAME			= "LoginName";
		public const string FIELD_RECORDTIMESTAMP		= "RecordTimeStamp";
		// The names the business objects read: TABLE_Name is the bare table name.
		public const string TABLE_Name = "RCPostedTransaction";
		/// <summary>
		/// Mixed-case aliases that return the same strings as FIELD_SHOPID and
		/// FIELD_TRANSACTIONDATE.
		/// </summary>
		public const string FIELD_ShopID = FIELD_SHOPID, FIELD_TransactionDate = FIELD_TRANSACTIONDATE;
        #endregion

        #region Definition of Data Object (Definition of DataField's)
        /// <summary>
        /// The first argument is the column name and the second the .NET type that ValidateField
        /// tests to pick its checks. The third argument is true only for the key field.
        /// </summary>
        protected DataField _postedTransactionID		= new DataField("PostedTransactionID", typeof(int),         true);
		protected DataField _shopID					= new DataField("ShopID",              typeof(int),         false);
		protected DataField _transactionDate			= new DataField("TransactionDate",     typeof(DateTime),    false);
		protected DataField _transactionTypeID		= new DataField("TransactionTypeID",   typeof(int),         false);
		protected DataField _integrationValue			= new DataField("IntegrationValue",    typeof(double),      false);
		protected DataField _integrationTaxValue		= new DataField("IntegrationTaxValue", typeof(double),      false);
		protected DataField _integrationCode			= new DataField("IntegrationCode",     typeof(string),      false);
		protected DataField _integrationCodeTax		= new DataField("IntegrationCodeTax",  typeof(string),      false);
		protected DataField _integartionDescription	= new DataField("IntegartionDescription",typeof(string),    false);
		protected DataField _salesNetValue			= new DataField("SalesNetValue",       typeof(double),      false);
		protected DataField _salesTaxValue			= new DataField("SalesTaxValue",       typeof(double),      false);
		protected DataField _receiptValue				= new DataField("ReceiptValue",        typeof(double),      false);
		protected DataField _sageTaxCode				= new DataField("SageTaxCode",         typeof(string),      false);
		protected DataField _sageNominalCode			= new DataField("SageNominalCode",     typeof(string),      false);
		protected DataField _sageNominalDescr			= new DataField("SageNominalDescr",    typeof(string),      false);
		protected DataField _sageDepartment			= new DataField("SageDepartment",      typeof(string),      false);
		protected DataField _sageBankAccountNumber	= new DataField("SageBankAccountNumber",typeof(string),     false);
		protected DataField _postedBy					= new DataField("PostedBy",            typeof(string),      false);
		protected DataField _postedOn					= new DataField("PostedOn",            typeof(DateTime),    false);
		protected DataField _postedURN				= new DataField("PostedURN",           typeof(int),         false);
		protected DataField _isValueModified			= new DataField("IsValueModified",     typeof(bool),        false);
		protected DataField _modifiedBy				= new DataField("ModifiedBy",          typeof(string),      false);
		protected DataField _loginName				= new DataField("LoginName",           typeof(string),      false);
		protected DataField _recordTimeStamp			= new DataField("RecordTimeStamp",     typeof(DateTime),    false);
        #endregion

        #region Constructors
        /// <summary>
        /// Registers every field in the _fields collection and then gives each one a non-null
        /// starting value. ValidateField and AddFieldParameters both call ToString or Convert on
        /// CurrentValue, so they rely on those defaults.
        /// </summary>
        public PersistentRCPostedTransaction():base()
        {
            InitializeDataFieldCollection();
            SetDefaults();
        }
        #endregion

        #region Data Object Properties
        /// <summary>
        /// After an insert, Update stores the key as the string returned by ExecuteScalarAsString,
        /// so Convert.ToInt32 is what turns it back into a number here; for example "42" becomes
        /// 42.
        /// </summary>
        public int PostedTransactionID
        {
            get { return Convert.ToInt32(_postedTransactionID.CurrentValue); }
            set
            {
                // DataStateChanged is called only when the new value differs from the current one.
                // The value is still written and IsDirty is still set on every call. For example,
                // setting 5 when the field already holds 5 skips DataStateChanged but still marks
                // the field dirty.
                if (Convert.ToInt32(_postedTransactionID.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_POSTEDTRANSACTIONID);
				_postedTransactionID.CurrentValue = Convert.ToInt32(value);
                _postedTransactionID.IsDirty = true;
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

        public DateTime TransactionDate
        {
            get { return Convert.ToDateTime(_transactionDate.CurrentValue); }
            set
            {
                if (Convert.ToDateTime(_transactionDate.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_TRANSACTIONDATE);
				_transactionDate.CurrentValue = Convert.ToDateTime(value);
                _transactionDate.IsDirty = true;
            }
        }

        public int TransactionTypeID
        {
            get { return Convert.ToInt32(_transactionTypeID.CurrentValue); }
            set
            {
                if (Convert.ToInt32(_transactionTypeID.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_TRANSACTIONTYPEID);
				_transactionTypeID.CurrentValue = Convert.ToInt32(value);
                _transactionTypeID.IsDirty = true;
            }
        }

        /// <summary>
        /// The change test compares the two doubles exactly, so a value that differs only in its
        /// last bit, such as 0.1 + 0.2 against 0.3, counts as a change.
        /// </summary>
        public double IntegrationValue
        {
            get { return Convert.ToDouble(_integrationValue.CurrentValue); }
            set
            {
                if (Convert.ToDouble(_integrationValue.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_INTEGRATIONVALUE);
				_integrationValue.CurrentValue = Convert.ToDouble(value);
                _integrationValue.IsDirty = true;
            }
        }

        public double IntegrationTaxValue
        {
            get { return Convert.ToDouble(_integrationTaxValue.CurrentValue); }
            set
            {
                if (Convert.ToDouble(_integrationTaxValue.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_INTEGRATIONTAXVALUE);
				_integrationTaxValue.CurrentValue = Convert.ToDouble(value);
                _integrationTaxValue.IsDirty = true;
            }
        }

        /// <summary>
        /// Convert.ToString on a null CurrentValue gives an empty string, so this getter returns ""
        /// instead of null. A null assigned through the setter is stored as null, though, because
        /// the string overload of Convert.ToString passes null through.
        /// </summary>
        public string IntegrationCode
        {
            get { return Convert.ToString(_integrationCode.CurrentValue); }
            set
            {
                if (Convert.ToString(_integrationCode.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_INTEGRATIONCODE);
				_integrationCode.CurrentValue = Convert.ToString(value);
                _integrationCode.IsDirty = true;
            }
        }

        public string IntegrationCodeTax
        {
            get { return Convert.ToString(_integrationCodeTax.CurrentValue); }
            set
            {
                if (Convert.ToString(_integrationCodeTax.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_INTEGRATIONCODETAX);
				_integrationCodeTax.CurrentValue = Convert.ToString(value);
                _integrationCodeTax.IsDirty = true;
            }
        }

        /// <summary>
        /// The property, constant and column all use the same spelling, and the INSERT and UPDATE
        /// text repeats it. Changing one of them without the others breaks the SQL or the reader
        /// lookup.
        /// </summary>
        public string IntegartionDescription
        {
            get { return Convert.ToString(_integartionDescription.CurrentValue); }
            set
            {
                if (Convert.ToString(_integartionDescription.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_INTEGARTIONDESCRIPTION);
				_integartionDescription.CurrentValue = Convert.ToString(value);
                _integartionDescription.IsDirty = true;
            }
        }

        public double SalesNetValue
        {
            get { return Convert.ToDouble(_salesNetValue.CurrentValue); }
            set
            {
                if (Convert.ToDouble(_salesNetValue.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_SALESNETVALUE);
				_salesNetValue.CurrentValue = Convert.ToDouble(value);
                _salesNetValue.IsDirty = true;
            }
        }

        public double SalesTaxValue
        {
            get { return Convert.ToDouble(_salesTaxValue.CurrentValue); }
            set
            {
                if (Convert.ToDouble(_salesTaxValue.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_SALESTAXVALUE);
				_salesTaxValue.CurrentValue = Convert.ToDouble(value);
                _salesTaxValue.IsDirty = true;
            }
        }

        public double ReceiptValue
        {
            get { return Convert.ToDouble(_receiptValue.CurrentValue); }
            set
            {
                if (Convert.ToDouble(_receiptValue.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_RECEIPTVALUE);
				_receiptValue.CurrentValue = Convert.ToDouble(value);
                _receiptValue.IsDirty = true;
            }
        }

        public string SageTaxCode
        {
            get { return Convert.ToString(_sageTaxCode.CurrentValue); }
            set
            {
                if (Convert.ToString(_sageTaxCode.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_SAGETAXCODE);
				_sageTaxCode.CurrentValue = Convert.ToString(value);
                _sageTaxCode.IsDirty = true;
            }
        }

        public string SageNominalCode
        {
            get { return Convert.ToString(_sageNominalCode.CurrentValue); }
            set
            {
                if (Convert.ToString(_sageNominalCode.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_SAGENOMINALCODE);
				_sageNominalCode.CurrentValue = Convert.ToString(value);
                _sageNominalCode.IsDirty = true;
            }
        }

        public string SageNominalDescr
        {
            get { return Convert.ToString(_sageNominalDescr.CurrentValue); }
            set
            {
                if (Convert.ToString(_sageNominalDescr.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_SAGENOMINALDESCR);
				_sageNominalDescr.CurrentValue = Convert.ToString(value);
                _sageNominalDescr.IsDirty = true;
            }
        }

        public string SageDepartment
        {
            get { return Convert.ToString(_sageDepartment.CurrentValue); }
            set
            {
                if (Convert.ToString(_sageDepartment.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_SAGEDEPARTMENT);
				_sageDepartment.CurrentValue = Convert.ToString(value);
                _sageDepartment.IsDirty = true;
            }
        }

        public string SageBankAccountNumber
        {
            get { return Convert.ToString(_sageBankAccountNumber.CurrentValue); }
            set
            {
                if (Convert.ToString(_sageBankAccountNumber.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_SAGEBANKACCOUNTNUMBER);
				_sageBankAccountNumber.CurrentValue = Convert.ToString(value);
                _sageBankAccountNumber.IsDirty = true;
            }
        }

        public string PostedBy
        {
            get { return Convert.ToString(_postedBy.CurrentValue); }
            set
            {
                if (Convert.ToString(_postedBy.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_POSTEDBY);
				_postedBy.CurrentValue = Convert.ToString(value);
                _postedBy.IsDirty = true;
            }
        }

        public DateTime PostedOn
        {
            get { return Convert.ToDateTime(_postedOn.CurrentValue); }
            set
            {
                if (Convert.ToDateTime(_postedOn.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_POSTEDON);
				_postedOn.CurrentValue = Convert.ToDateTime(value);
                _postedOn.IsDirty = true;
            }
        }

        public int PostedURN
        {
            get { return Convert.ToInt32(_postedURN.CurrentValue); }
            set
            {
                if (Convert.ToInt32(_postedURN.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_POSTEDURN);
				_postedURN.CurrentValue = Convert.ToInt32(value);
                _postedURN.IsDirty = true;
            }
        }

        /// <summary>
        /// Populate stores whatever object the reader returns for this column, and
        /// Convert.ToBoolean turns it into a bool when it is read here.
        /// </summary>
        public bool IsValueModified
        {
            get { return Convert.ToBoolean(_isValueModified.CurrentValue); }
            set
            {
                if (Convert.ToBoolean(_isValueModified.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_ISVALUEMODIFIED);
				_isValueModified.CurrentValue = Convert.ToBoolean(value);
                _isValueModified.IsDirty = true;
            }
        }

        public string ModifiedBy
        {
            get { return Convert.ToString(_modifiedBy.CurrentValue); }
            set
            {
                if (Convert.ToString(_modifiedBy.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_MODIFIEDBY);
				_modifiedBy.CurrentValue = Convert.ToString(value);
                _modifiedBy.IsDirty = true;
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
        /// Unless this property is set, the value saved is the time the object was constructed,
        /// taken in SetDefaults, not the time Update runs.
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
        #endregion

        #region Data Object Methods
        /// <summary>
        /// Reads each column by name, so the query behind the reader must return all 24 columns.
        /// The OleDbDataReader indexer throws IndexOutOfRangeException for a name it does not have.
        /// </summary>
        protected override void Populate(OleDbDataReader reader)
        {
            // A DBNull column is skipped, so the field keeps the default SetDefaults gave it. For
            // example, a NULL SageDepartment reads back as an empty string and a NULL
            // SalesTaxValue reads back as 0.
            if (reader[FIELD_POSTEDTRANSACTIONID] != System.DBNull.Value)
            {
                // Current and original values are set to the same value, so a freshly loaded row
                // starts with no difference between them.
                _postedTransactionID.CurrentValue = reader[FIELD_POSTEDTRANSACTIONID];
                _postedTransactionID.OriginalValue = reader[FIELD_POSTEDTRANSACTIONID];
            }
            if (reader[FIELD_SHOPID] != System.DBNull.Value)
            {
                _shopID.CurrentValue = reader[FIELD_SHOPID];
                _shopID.OriginalValue = reader[FIELD_SHOPID];
            }
            if (reader[FIELD_TRANSACTIONDATE] != System.DBNull.Value)
            {
                _transactionDate.CurrentValue = reader[FIELD_TRANSACTIONDATE];
                _transactionDate.OriginalValue = reader[FIELD_TRANSACTIONDATE];
            }
            if (reader[FIELD_TRANSACTIONTYPEID] != System.DBNull.Value)
            {
                _transactionTypeID.CurrentValue = reader[FIELD_TRANSACTIONTYPEID];
                _transactionTypeID.OriginalValue = reader[FIELD_TRANSACTIONTYPEID];
            }
            if (reader[FIELD_INTEGRATIONVALUE] != System.DBNull.Value)
            {
                _integrationValue.CurrentValue = reader[FIELD_INTEGRATIONVALUE];
                _integrationValue.OriginalValue = reader[FIELD_INTEGRATIONVALUE];
            }
            if (reader[FIELD_INTEGRATIONTAXVALUE] != System.DBNull.Value)
            {
                _integrationTaxValue.CurrentValue = reader[FIELD_INTEGRATIONTAXVALUE];
                _integrationTaxValue.OriginalValue = reader[FIELD_INTEGRATIONTAXVALUE];
            }
            if (reader[FIELD_INTEGRATIONCODE] != System.DBNull.Value)
            {
                _integrationCode.CurrentValue = reader[FIELD_INTEGRATIONCODE];
                _integrationCode.OriginalValue = reader[FIELD_INTEGRATIONCODE];
            }
            if (reader[FIELD_INTEGRATIONCODETAX] != System.DBNull.Value)
            {
                _integrationCodeTax.CurrentValue = reader[FIELD_INTEGRATIONCODETAX];
                _integrationCodeTax.OriginalValue = reader[FIELD_INTEGRATIONCODETAX];
            }
            if (reader[FIELD_INTEGARTIONDESCRIPTION] != System.DBNull.Value)
            {
                _integartionDescription.CurrentValue = reader[FIELD_INTEGARTIONDESCRIPTION];
                _integartionDescription.OriginalValue = reader[FIELD_INTEGARTIONDESCRIPTION];
            }
            if (reader[FIELD_SALESNETVALUE] != System.DBNull.Value)
            {
                _salesNetValue.CurrentValue = reader[FIELD_SALESNETVALUE];
                _salesNetValue.OriginalValue = reader[FIELD_SALESNETVALUE];
            }
            if (reader[FIELD_SALESTAXVALUE] != System.DBNull.Value)
            {
                _salesTaxValue.CurrentValue = reader[FIELD_SALESTAXVALUE];
                _salesTaxValue.OriginalValue = reader[FIELD_SALESTAXVALUE];
            }
            if (reader[FIELD_RECEIPTVALUE] != System.DBNull.Value)
            {
                _receiptValue.CurrentValue = reader[FIELD_RECEIPTVALUE];
                _receiptValue.OriginalValue = reader[FIELD_RECEIPTVALUE];
            }
            if (reader[FIELD_SAGETAXCODE] != System.DBNull.Value)
            {
                _sageTaxCode.CurrentValue = reader[FIELD_SAGETAXCODE];
                _sageTaxCode.OriginalValue = reader[FIELD_SAGETAXCODE];
            }
            if (reader[FIELD_SAGENOMINALCODE] != System.DBNull.Value)
            {
                _sageNominalCode.CurrentValue = reader[FIELD_SAGENOMINALCODE];
                _sageNominalCode.OriginalValue = reader[FIELD_SAGENOMINALCODE];
            }
            if (reader[FIELD_SAGENOMINALDESCR] != System.DBNull.Value)
            {
                _sageNominalDescr.CurrentValue = reader[FIELD_SAGENOMINALDESCR];
                _sageNominalDescr.OriginalValue = reader[FIELD_SAGENOMINALDESCR];
            }
            if (reader[FIELD_SAGEDEPARTMENT] != System.DBNull.Value)
            {
                _sageDepartment.CurrentValue = reader[FIELD_SAGEDEPARTMENT];
                _sageDepartment.OriginalValue = reader[FIELD_SAGEDEPARTMENT];
            }
            if (reader[FIELD_SAGEBANKACCOUNTNUMBER] != System.DBNull.Value)
            {
                _sageBankAccountNumber.CurrentValue = reader[FIELD_SAGEBANKACCOUNTNUMBER];
                _sageBankAccountNumber.OriginalValue = reader[FIELD_SAGEBANKACCOUNTNUMBER];
            }
            if (reader[FIELD_POSTEDBY] != System.DBNull.Value)
            {
                _postedBy.CurrentValue = reader[FIELD_POSTEDBY];
                _postedBy.OriginalValue = reader[FIELD_POSTEDBY];
            }
            if (reader[FIELD_POSTEDON] != System.DBNull.Value)
            {
                _postedOn.CurrentValue = reader[FIELD_POSTEDON];
                _postedOn.OriginalValue = reader[FIELD_POSTEDON];
            }
            if (reader[FIELD_POSTEDURN] != System.DBNull.Value)
            {
                _postedURN.CurrentValue = reader[FIELD_POSTEDURN];
                _postedURN.OriginalValue = reader[FIELD_POSTEDURN];
            }
            if (reader[FIELD_ISVALUEMODIFIED] != System.DBNull.Value)
            {
                _isValueModified.CurrentValue = reader[FIELD_ISVALUEMODIFIED];
                _isValueModified.OriginalValue = reader[FIELD_ISVALUEMODIFIED];
            }
            if (reader[FIELD_MODIFIEDBY] != System.DBNull.Value)
            {
                _modifiedBy.CurrentValue = reader[FIELD_MODIFIEDBY];
                _modifiedBy.OriginalValue = reader[FIELD_MODIFIEDBY];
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

            // Loading is not a change, so the row state is reset here, after every field has been
            // filled. Without this, the setter calls made while building the object could leave
            // the row looking modified.
            _dataRowState = DataRowState.Unchanged;
        }

        /// <summary>
        /// Saves the row according to _dataRowState. Added inserts it and reads back the new key,
        /// Modified updates it by PostedTransactionID, and Deleted deletes it by the same key. Each
        /// branch builds its SQL on one command object.
        /// </summary>
        public override void Update()
        {
            // Nothing has changed since the last load or save, so no database call is made.
            if (_dataRowState == DataRowState.Unchanged)
                return;

            using (OleDbCommand cmd = new OleDbCommand())
            {
                // The command uses the shared connection and its current transaction, so the write
                // commits or rolls back with whatever else that transaction holds. Both casts
                // assume the connection is an OleDb one.
                cmd.Connection = (OleDbConnection)_serverConnection.ActiveConnection;
                cmd.CommandType = CommandType.Text;
                cmd.Transaction = (OleDbTransaction)_serverConnection.ActiveTransaction;

                // Inserts and updates are validated before any SQL is built, so a validation
                // failure throws before the database is touched.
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
                    // A delete is not validated, so a row with blank required fields can still be
                    // deleted.
                    InitDeleteCommand(cmd);
                }

                // If this throws, the method exits before the state reset below, and the row keeps
                // its Added, Modified or Deleted state for a later retry.
                cmd.ExecuteNonQuery();

                // An insert does not send PostedTransactionID, so the key the database assigned
                // has to be read back.
                if (_dataRowState == DataRowState.Added)
                {
                    // The command is reused, not replaced, so the SELECT runs on the same
                    // connection and transaction as the INSERT. @@IDENTITY reports the last
                    // identity generated on that connection. The insert parameters are cleared
                    // first because the SELECT has no placeholders.
                    cmd.Parameters.Clear();
                    cmd.CommandText = @"SELECT @@IDENTITY;";
                    // ExecuteScalarAsString returns text, so the key field now holds a string
                    // until it is reloaded. The PostedTransactionID getter converts it when it is
                    // read.
                    _postedTransactionID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
                }
            }

            // Reached only after the SQL succeeded. A deleted row also ends up Unchanged, so
            // calling Update again does nothing.
            _dataRowState = DataRowState.Unchanged;
        }

        /// <summary>
        /// A derived class can override this to change how a field is registered. A field that is
        /// not added to _fields is skipped by ValidateField.
        /// </summary>
        protected virtual void OnAddingDataFieldToCollection(DataField field)
        {
            _fields.Add(field);
        }

        /// <summary>
        /// Adds all 24 fields in column order. ValidateField checks only what is in _fields, so a
        /// new DataField must be added here as well as to Populate, SetDefaults, AddFieldParameters
        /// and the SQL text.
        /// </summary>
        protected void InitializeDataFieldCollection()
        {
			OnAddingDataFieldToCollection(_postedTransactionID);
			OnAddingDataFieldToCollection(_shopID);
			OnAddingDataFieldToCollection(_transactionDate);
			OnAddingDataFieldToCollection(_transactionTypeID);
			OnAddingDataFieldToCollection(_integrationValue);
			OnAddingDataFieldToCollection(_integrationTaxValue);
			OnAddingDataFieldToCollection(_integrationCode);
			OnAddingDataFieldToCollection(_integrationCodeTax);
			OnAddingDataFieldToCollection(_integartionDescription);
			OnAddingDataFieldToCollection(_salesNetValue);
			OnAddingDataFieldToCollection(_salesTaxValue);
			OnAddingDataFieldToCollection(_receiptValue);
			OnAddingDataFieldToCollection(_sageTaxCode);
			OnAddingDataFieldToCollection(_sageNominalCode);
			OnAddingDataFieldToCollection(_sageNominalDescr);
			OnAddingDataFieldToCollection(_sageDepartment);
			OnAddingDataFieldToCollection(_sageBankAccountNumber);
			OnAddingDataFieldToCollection(_postedBy);
			OnAddingDataFieldToCollection(_postedOn);
			OnAddingDataFieldToCollection(_postedURN);
			OnAddingDataFieldToCollection(_isValueModified);
			OnAddingDataFieldToCollection(_modifiedBy);
			OnAddingDataFieldToCollection(_loginName);
			OnAddingDataFieldToCollection(_recordTimeStamp);
        }

        /// <summary>
        /// Collects every problem in one pass and then throws once, so the caller sees all bad
        /// fields together. Only string and DateTime fields are checked; numeric and bool fields
        /// always pass.
        /// </summary>
        protected virtual void ValidateField()
        {
            bool hasException = false;
            List<AvDataException> dataExceptions = new List<AvDataException>();
            foreach (DataField field in _fields)
            {
                if (field.Nullable == false)
                {
                    // Applies to IntegrationCode, PostedBy and LoginName, the non-nullable
                    // strings. A value of only spaces, such as "   ", trims to empty and is
                    // reported as missing.
                    if (field.DataType == typeof(string))
                    {
                        if (field.CurrentValue.ToString().Trim() == string.Empty)
                        {
                            hasException = true;
                            dataExceptions.Add(new AvMissingDataException(field));
                        }
                    }
                    else if (field.DataType == typeof(DateTime))
                    {
                        // Applies to TransactionDate, PostedOn and RecordTimeStamp. The first two
                        // start at MyDateTime.MinValue in SetDefaults, so a new row fails
                        // validation until both are set. RecordTimeStamp starts at the
                        // construction time and so passes.
                        if (Obtaza.CodeBase.MyDateTime.IsMinValue((DateTime)field.CurrentValue))
                        {
                            hasException = true;
                            dataExceptions.Add(new AvInvalidDataException(field));
                        }
                    }
                }

                // The length check runs for every string field, nullable or not, and only when
                // MaxLength is not -1. For example, with a MaxLength of 10, an 11-character value
                // is reported as an overflow.
                if (field.DataType == typeof(string))
                {
                    if ((field.MaxLength != -1) && (field.CurrentValue.ToString().Length > field.MaxLength))
                    {
                        hasException = true;
                        dataExceptions.Add(new AvDataOverflowException(field));
                    }
                }
            }

            // The exception names the operation as "Update" for both inserts and updates, and
            // carries the list of field exceptions.
            if (hasException)
                throw new AvValidationException("Update", TABLE_NAME, dataExceptions);
        }
        #endregion

        /// <summary>
        /// Sets each field's starting value and makes its OriginalValue equal, so a new object has
        /// no pending differences. The Nullable flags set here decide which fields ValidateField
        /// treats as required.
        /// </summary>
        private void SetDefaults()
        {
			// The key starts at 0. On insert it is left out of the SQL and replaced by the value
			// read back from @@IDENTITY.
			_postedTransactionID.CurrentValue = Convert.ToInt32(0);
			_postedTransactionID.OriginalValue = _postedTransactionID.CurrentValue;
            _postedTransactionID.Nullable = false;
            _postedTransactionID.IsIdentity = false;
			_shopID.CurrentValue = Convert.ToInt32(0);
			_shopID.OriginalValue = _shopID.CurrentValue;
            _shopID.Nullable = false;
            _shopID.IsIdentity = false;
			_transactionDate.CurrentValue = Convert.ToDateTime(Obtaza.CodeBase.MyDateTime.MinValue);
			_transactionDate.OriginalValue = _transactionDate.CurrentValue;
            _transactionDate.Nullable = false;
            _transactionDate.IsIdentity = false;
			_transactionTypeID.CurrentValue = Convert.ToInt32(0);
			_transactionTypeID.OriginalValue = _transactionTypeID.CurrentValue;
            _transactionTypeID.Nullable = false;
            _transactionTypeID.IsIdentity = false;
			_integrationValue.CurrentValue = Convert.ToDouble(0);
			_integrationValue.OriginalValue = _integrationValue.CurrentValue;
            _integrationValue.Nullable = false;
            _integrationValue.IsIdentity = false;
			_integrationTaxValue.CurrentValue = Convert.ToDouble(0);
			_integrationTaxValue.OriginalValue = _integrationTaxValue.CurrentValue;
            // Nullable fields such as this one still get a non-null default of 0 or an empty
            // string. The database therefore receives 0 or "" rather than NULL for values that are
            // never set.
            _integrationTaxValue.Nullable = true;
            _integrationTaxValue.IsIdentity = false;
			_integrationCode.CurrentValue = Convert.ToString(string.Empty);
			_integrationCode.OriginalValue = _integrationCode.CurrentValue;
            _integrationCode.Nullable = false;
            _integrationCode.IsIdentity = false;
			_integrationCodeTax.CurrentValue = Convert.ToString(string.Empty);
			_integrationCodeTax.OriginalValue = _integrationCodeTax.CurrentValue;
            _integrationCodeTax.Nullable = true;
            _integrationCodeTax.IsIdentity = false;
			_integartionDescription.CurrentValue = Convert.ToString(string.Empty);
			_integartionDescription.OriginalValue = _integartionDescription.CurrentValue;
            _integartionDescription.Nullable = true;
            _integartionDescription.IsIdentity = false;
			_salesNetValue.CurrentValue = Convert.ToDouble(0);
			_salesNetValue.OriginalValue = _salesNetValue.CurrentValue;
            _salesNetValue.Nullable = false;
            _salesNetValue.IsIdentity = false;
			_salesTaxValue.CurrentValue = Convert.ToDouble(0);
			_salesTaxValue.OriginalValue = _salesTaxValue.CurrentValue;
            _salesTaxValue.Nullable = true;
            _salesTaxValue.IsIdentity = false;
			_receiptValue.CurrentValue = Convert.ToDouble(0);
			_receiptValue.OriginalValue = _receiptValue.CurrentValue;
            _receiptValue.Nullable = true;
            _receiptValue.IsIdentity = false;
			_sageTaxCode.CurrentValue = Convert.ToString(string.Empty);
			_sageTaxCode.OriginalValue = _sageTaxCode.CurrentValue;
            _sageTaxCode.Nullable = true;
            _sageTaxCode.IsIdentity = false;
			_sageNominalCode.CurrentValue = Convert.ToString(string.Empty);
			_sageNominalCode.OriginalValue = _sageNominalCode.CurrentValue;
            _sageNominalCode.Nullable = true;
            _sageNominalCode.IsIdentity = false;
			_sageNominalDescr.CurrentValue = Convert.ToString(string.Empty);
			_sageNominalDescr.OriginalValue = _sageNominalDescr.CurrentValue;
            _sageNominalDescr.Nullable = true;
            _sageNominalDescr.IsIdentity = false;
			_sageDepartment.CurrentValue = Convert.ToString(string.Empty);
			_sageDepartment.OriginalValue = _sageDepartment.CurrentValue;
            _sageDepartment.Nullable = true;
            _sageDepartment.IsIdentity = false;
			_sageBankAccountNumber.CurrentValue = Convert.ToString(string.Empty);
			_sageBankAccountNumber.OriginalValue = _sageBankAccountNumber.CurrentValue;
            _sageBankAccountNumber.Nullable = true;
            _sageBankAccountNumber.IsIdentity = false;
			_postedBy.CurrentValue = Convert.ToString(string.Empty);
			_postedBy.OriginalValue = _postedBy.CurrentValue;
            _postedBy.Nullable = false;
            _postedBy.IsIdentity = false;
			_postedOn.CurrentValue = Convert.ToDateTime(Obtaza.CodeBase.MyDateTime.MinValue);
			_postedOn.OriginalValue = _postedOn.CurrentValue;
            _postedOn.Nullable = false;
            _postedOn.IsIdentity = false;
			_postedURN.CurrentValue = Convert.ToInt32(0);
			_postedURN.OriginalValue = _postedURN.CurrentValue;
            _postedURN.Nullable = false;
            _postedURN.IsIdentity = false;
			_isValueModified.CurrentValue = Convert.ToBoolean(0);
			_isValueModified.OriginalValue = _isValueModified.CurrentValue;
            _isValueModified.Nullable = false;
            _isValueModified.IsIdentity = false;
			_modifiedBy.CurrentValue = Convert.ToString(string.Empty);
			_modifiedBy.OriginalValue = _modifiedBy.CurrentValue;
            _modifiedBy.Nullable = true;
            _modifiedBy.IsIdentity = false;
			_loginName.CurrentValue = Convert.ToString(string.Empty);
			_loginName.OriginalValue = _loginName.CurrentValue;
            _loginName.Nullable = false;
            _loginName.IsIdentity = false;
			// This is taken once, when the constructor runs. A row loaded through Populate gets
			// this value replaced whenever the column is not NULL.
			_recordTimeStamp.CurrentValue = Convert.ToDateTime(DateTime.Now);
			_recordTimeStamp.OriginalValue = _recordTimeStamp.CurrentValue;
            _recordTimeStamp.Nullable = false;
            _recordTimeStamp.IsIdentity = false;
        }

        /// <summary>
        /// Builds the INSERT for every column except PostedTransactionID.
        /// </summary>
        private void InitInsertCommand(OleDbCommand cmd)
        {
            string sql = "INSERT INTO RCPostedTransaction (ShopID,TransactionDate,TransactionTypeID,IntegrationValue,IntegrationTaxValue,IntegrationCode,IntegrationCodeTax,IntegartionDescription,SalesNetValue,SalesTaxValue,ReceiptValue,SageTaxCode,SageNominalCode,SageNominalDescr,SageDepartment,SageBankAccountNumber,PostedBy,PostedOn,PostedURN,IsValueModified,ModifiedBy,LoginName,RecordTimeStamp) Values (";
            // OleDb binds ? placeholders by position, not by name. The 23 columns listed above
            // need 23 placeholders, in the same order as the parameters AddFieldParameters adds.
            sql += "?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?";
            sql += ")";
            cmd.CommandText = sql;
            AddFieldParameters(cmd);
        }

        /// <summary>
        /// Uses the same SET column order as the INSERT, so AddFieldParameters can fill both
        /// statements.
        /// </summary>
        private void InitUpdateCommand(OleDbCommand cmd)
        {
            string sql = "UPDATE RCPostedTransaction";
			sql += " Set ShopID=?";
			sql += ", TransactionDate=?";
			sql += ", TransactionTypeID=?";
			sql += ", IntegrationValue=?";
			sql += ", IntegrationTaxValue=?";
			sql += ", IntegrationCode=?";
			sql += ", IntegrationCodeTax=?";
			sql += ", IntegartionDescription=?";
			sql += ", SalesNetValue=?";
			sql += ", SalesTaxValue=?";
			sql += ", ReceiptValue=?";
			sql += ", SageTaxCode=?";
			sql += ", SageNominalCode=?";
			sql += ", SageNominalDescr=?";
			sql += ", SageDepartment=?";
			sql += ", SageBankAccountNumber=?";
			sql += ", PostedBy=?";
			sql += ", PostedOn=?";
			sql += ", PostedURN=?";
			sql += ", IsValueModified=?";
			sql += ", ModifiedBy=?";
			sql += ", LoginName=?";
			sql += ", RecordTimeStamp=?";
			// The key placeholder comes last in the text, so its parameter must be added after all
			// the SET parameters.
			sql += " where PostedTransactionID=?";
            cmd.CommandText = sql;
            AddFieldParameters(cmd);
            // Added after AddFieldParameters so that, by position, it binds to the WHERE
            // placeholder. The key is converted with Convert.ToInt32, so this also works when the
            // key is held as the string stored after an insert.
            cmd.Parameters.AddWithValue(FIELD_POSTEDTRANSACTIONID, Convert.ToInt32(_postedTransactionID.CurrentValue));
        }

        /// <summary>
        /// Deletes by key alone. The bracketed TABLE_NAME and FIELD_POSTEDTRANSACTIONID are
        /// formatted into the text, and the key value goes in as the single positional parameter.
        /// </summary>
        private void InitDeleteCommand(OleDbCommand cmd)
        {
            string sql = @"Delete from {0} where {1}=?";
			sql = string.Format(sql, TABLE_NAME, FIELD_POSTEDTRANSACTIONID);
            cmd.CommandText = sql;
            cmd.Parameters.AddWithValue(FIELD_POSTEDTRANSACTIONID, Convert.ToInt32(_postedTransactionID.CurrentValue));
        }

        /// <summary>
        /// The parameter names are labels only, since OleDb matches ? by position. The order of
        /// these 23 calls is what must line up with the INSERT column list and the UPDATE SET list.
        /// </summary>
        private void AddFieldParameters(OleDbCommand cmd)
        {
			cmd.Parameters.AddWithValue(FIELD_SHOPID, Convert.ToInt32(_shopID.CurrentValue));
			// The three DateTime fields are sent as formatted text, not as DateTime values, and
			// the database converts them back.
			cmd.Parameters.AddWithValue(FIELD_TRANSACTIONDATE, FormatSQLDate(_transactionDate.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_TRANSACTIONTYPEID, Convert.ToInt32(_transactionTypeID.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_INTEGRATIONVALUE, Convert.ToDouble(_integrationValue.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_INTEGRATIONTAXVALUE, Convert.ToDouble(_integrationTaxValue.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_INTEGRATIONCODE, Convert.ToString(_integrationCode.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_INTEGRATIONCODETAX, Convert.ToString(_integrationCodeTax.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_INTEGARTIONDESCRIPTION, Convert.ToString(_integartionDescription.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_SALESNETVALUE, Convert.ToDouble(_salesNetValue.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_SALESTAXVALUE, Convert.ToDouble(_salesTaxValue.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_RECEIPTVALUE, Convert.ToDouble(_receiptValue.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_SAGETAXCODE, Convert.ToString(_sageTaxCode.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_SAGENOMINALCODE, Convert.ToString(_sageNominalCode.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_SAGENOMINALDESCR, Convert.ToString(_sageNominalDescr.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_SAGEDEPARTMENT, Convert.ToString(_sageDepartment.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_SAGEBANKACCOUNTNUMBER, Convert.ToString(_sageBankAccountNumber.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_POSTEDBY, Convert.ToString(_postedBy.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_POSTEDON, FormatSQLDate(_postedOn.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_POSTEDURN, Convert.ToInt32(_postedURN.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_ISVALUEMODIFIED, Convert.ToBoolean(_isValueModified.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_MODIFIEDBY, Convert.ToString(_modifiedBy.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_LOGINNAME, Convert.ToString(_loginName.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_RECORDTIMESTAMP, FormatSQLDate(_recordTimeStamp.CurrentValue));
        }

        /// <summary>
        /// Converts to DateTime and writes a four-digit year, two-digit month and day, then 24-hour
        /// hours, minutes and seconds. Any fraction of a second is dropped, so a value saved and
        /// read back can differ from the original by less than one second.
        /// </summary>
        private string FormatSQLDate(object date)
        {
            return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
        }
    }
}
