/*
 * Maps one row of the RCTransactionTypeLinkShop table onto DataField objects, each of which keeps
 * a current value and an original value. Property setters report a modified row state through
 * DataStateChanged, and Populate copies a reader row in and marks the row Unchanged. Update turns
 * the row state into an INSERT, UPDATE or DELETE, run on the shared connection's active
 * transaction. Added and modified rows are first checked by ValidateField, and an insert reads its
 * new key back with @@IDENTITY on the same command.
 */
using System;
using System.Data;
using System.Data.OleDb;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.Retail.PersistentObjects
{
    public class PersistentRCTransactionTypeLinkShop : OleDbBaseDataObject
    {
        /// <summary>
        /// The DELETE and the validation error use this bracketed name; the INSERT and UPDATE text
        /// names the table without brackets.
        /// </summary>
        public const string TABLE_NAME="[RCTransactionTypeLinkShop]";
        
        public const string FIELD_TRANSACTIONTYPELINKSHOPID="TransactionTypeLinkShopID";
        public const string FIELD_TRANSACTIONTYPELINKID="TransactionTypeLinkID";
        public const string FIELD_SHOPID="ShopID";
        public const string FIELD_BANKACCOUNTNUMBER="BankAccountNumber";
        public const string FIELD_SAGENOMINALCODE="SageNominalCode";
        public const string FIELD_SAGENOMINALDESCR="SageNominalDescr";
        public const string FIELD_LOGINNAME="LoginName";
        public const string FIELD_RECORDTIMESTAMP="RecordTimeStamp";
        
        
        /// <summary>
        /// Row key. It is 0 from SetDefaults until Populate loads it or an insert reads it back,
        /// and it is the WHERE value for UPDATE and DELETE.
        /// </summary>
        protected DataField _transactionTypeLinkShopID=new DataField(FIELD_TRANSACTIONTYPELINKSHOPID,typeof(int),true);
        protected DataField _transactionTypeLinkID=new DataField(FIELD_TRANSACTIONTYPELINKID,typeof(int),false);
        protected DataField _shopID=new DataField(FIELD_SHOPID,typeof(int),false);
        protected DataField _bankAccountNumber=new DataField(FIELD_BANKACCOUNTNUMBER,typeof(string),false);
        protected DataField _sageNominalCode=new DataField(FIELD_SAGENOMINALCODE,typeof(string),false);
        protected DataField _sageNominalDescr=new DataField(FIELD_SAGENOMINALDESCR,typeof(string),false);
        protected DataField _loginName=new DataField(FIELD_LOGINNAME,typeof(string),false);
        protected DataField _recordTimeStamp=new DataField(FIELD_RECORDTIMESTAMP,typeof(DateTime),false);
        
        /// <summary>
        /// Registration puts each field into _fields, which ValidateField walks. SetDefaults then
        /// gives every field its starting value, flags and length limits.
        /// </summary>
        public PersistentRCTransactionTypeLinkShop()
        {
            InitializeDataFieldCollection();
            SetDefaults();   
        }
	    
        public int TransactionTypeLinkShopID
        {
            get
            {
                return Convert.ToInt32(_transactionTypeLinkShopID.CurrentValue);
            }
            set
            {
                // DataStateChanged runs only when the value differs, but IsDirty is set on every
                // assignment, so setting 5 over 5 marks the field dirty without a state change.
                // The other setters follow the same pattern.
                if(Convert.ToInt32(_transactionTypeLinkShopID.CurrentValue)!=value)
                {
                    DataStateChanged(DataRowState.Modified,FIELD_TRANSACTIONTYPELINKSHOPID);
                }
                _transactionTypeLinkShopID.CurrentValue=Convert.ToInt32(value);
                _transactionTypeLinkShopID.IsDirty=true;
            }
        }

        public int TransactionTypeLinkID
        {
            get
            {
                return Convert.ToInt32(_transactionTypeLinkID.CurrentValue);
            }
            set
            {
                if(Convert.ToInt32(_transactionTypeLinkID.CurrentValue)!=value)
                {
                    DataStateChanged(DataRowState.Modified,FIELD_TRANSACTIONTYPELINKID);
                }
                _transactionTypeLinkID.CurrentValue=Convert.ToInt32(value);
                _transactionTypeLinkID.IsDirty=true;
            }
        }

        public int ShopID
        {
            get
            {
                return Convert.ToInt32(_shopID.CurrentValue);
            }
            set
            {
                if(Convert.ToInt32(_shopID.CurrentValue)!=value)
                {
                    DataStateChanged(DataRowState.Modified,FIELD_SHOPID);
                }
                _shopID.CurrentValue=Convert.ToInt32(value);
                _shopID.IsDirty=true;
            }
        }

        public string BankAccountNumber
        {
            get
            {
                return Convert.ToString(_bankAccountNumber.CurrentValue);
            }
            set
            {
                // Assigning null compares unequal to the stored empty string, so it raises a state
                // change and stores null. The getter and FormatSQLString both turn that null back
                // into an empty string.
                if(Convert.ToString(_bankAccountNumber.CurrentValue)!=value)
                {
                    DataStateChanged(DataRowState.Modified,FIELD_BANKACCOUNTNUMBER);
                }
                _bankAccountNumber.CurrentValue=Convert.ToString(value);
                _bankAccountNumber.IsDirty=true;
            }
        }

        public string SageNominalCode
        {
            get
            {
                return Convert.ToString(_sageNominalCode.CurrentValue);
            }
            set
            {
                if(Convert.ToString(_sageNominalCode.CurrentValue)!=value)
                {
                    DataStateChanged(DataRowState.Modified,FIELD_SAGENOMINALCODE);
                }
                _sageNominalCode.CurrentValue=Convert.ToString(value);
                _sageNominalCode.IsDirty=true;
            }
        }

        public string SageNominalDescr
        {
            get
            {
                return Convert.ToString(_sageNominalDescr.CurrentValue);
            }
            set
            {
                if(Convert.ToString(_sageNominalDescr.CurrentValue)!=value)
                {
                    DataStateChanged(DataRowState.Modified,FIELD_SAGENOMINALDESCR);
                }
                _sageNominalDescr.CurrentValue=Convert.ToString(value);
                _sageNominalDescr.IsDirty=true;
            }
        }

        public string LoginName
        {
            get
            {
                return Convert.ToString(_loginName.CurrentValue);
            }
            set
            {
                if(Convert.ToString(_loginName.CurrentValue)!=value)
                {
                    DataStateChanged(DataRowState.Modified,FIELD_LOGINNAME);
                }
                _loginName.CurrentValue=Convert.ToString(value);
                _loginName.IsDirty=true;
            }
        }

        public DateTime RecordTimeStamp
        {
            get
            {
                return Convert.ToDateTime(_recordTimeStamp.CurrentValue);
            }
            set
            {
                // DateTime != compares ticks only, so a value that differs only in Kind counts as
                // unchanged.
                if(Convert.ToDateTime(_recordTimeStamp.CurrentValue)!=value)
                {
                    DataStateChanged(DataRowState.Modified,FIELD_RECORDTIMESTAMP);
                }
                _recordTimeStamp.CurrentValue=Convert.ToDateTime(value);
                _recordTimeStamp.IsDirty=true;
            }
        }

	    /// <summary>
	    /// Columns holding DBNull are skipped, so those fields keep their defaults. Loaded values
	    /// go into both the current and the original value.
	    /// </summary>
	    protected override void Populate(OleDbDataReader reader)
        {
            if (reader[FIELD_TRANSACTIONTYPELINKSHOPID] != DBNull.Value)
            {
                _transactionTypeLinkShopID.CurrentValue=reader[FIELD_TRANSACTIONTYPELINKSHOPID];
                _transactionTypeLinkShopID.OriginalValue=reader[FIELD_TRANSACTIONTYPELINKSHOPID];
            }
            if (reader[FIELD_TRANSACTIONTYPELINKID] != DBNull.Value)
            {
                _transactionTypeLinkID.CurrentValue=reader[FIELD_TRANSACTIONTYPELINKID];
                _transactionTypeLinkID.OriginalValue=reader[FIELD_TRANSACTIONTYPELINKID];
            }
            if (reader[FIELD_SHOPID] != DBNull.Value)
            {
                _shopID.CurrentValue=reader[FIELD_SHOPID];
                _shopID.OriginalValue=reader[FIELD_SHOPID];
            }
            if (reader[FIELD_BANKACCOUNTNUMBER] != DBNull.Value)
            {
                _bankAccountNumber.CurrentValue=reader[FIELD_BANKACCOUNTNUMBER];
                _bankAccountNumber.OriginalValue=reader[FIELD_BANKACCOUNTNUMBER];
            }
            if (reader[FIELD_SAGENOMINALCODE] != DBNull.Value)
            {
                _sageNominalCode.CurrentValue=reader[FIELD_SAGENOMINALCODE];
                _sageNominalCode.OriginalValue=reader[FIELD_SAGENOMINALCODE];
            }
            if (reader[FIELD_SAGENOMINALDESCR] != DBNull.Value)
            {
                _sageNominalDescr.CurrentValue=reader[FIELD_SAGENOMINALDESCR];
                _sageNominalDescr.OriginalValue=reader[FIELD_SAGENOMINALDESCR];
            }
            if (reader[FIELD_LOGINNAME] != DBNull.Value)
            {
                _loginName.CurrentValue=reader[FIELD_LOGINNAME];
                _loginName.OriginalValue=reader[FIELD_LOGINNAME];
            }
            if (reader[FIELD_RECORDTIMESTAMP] != DBNull.Value)
            {
                _recordTimeStamp.CurrentValue=reader[FIELD_RECORDTIMESTAMP];
                _recordTimeStamp.OriginalValue=reader[FIELD_RECORDTIMESTAMP];
            }
            // Marks the row as just loaded, so Update does nothing until a setter or another state
            // change follows.
            _dataRowState=DataRowState.Unchanged;
        }
        
        public override void Update()
        {
			// Unchanged rows issue no SQL and never touch the connection.
			if(_dataRowState == DataRowState.Unchanged)
				return;
			
            using (OleDbCommand cmd = new OleDbCommand())
            {
                // The command joins whatever connection and transaction _serverConnection
                // currently holds, so the statement commits or rolls back with that transaction.
                cmd.Connection = (OleDbConnection)_serverConnection.ActiveConnection;
                cmd.CommandType = CommandType.Text;
                cmd.Transaction = (OleDbTransaction)_serverConnection.ActiveTransaction;
                // Inserts and updates are validated before any SQL is built. A failing check
                // throws AvValidationException and leaves the row state as it was. Deletes skip
                // validation.
                if (_dataRowState == DataRowState.Added)
                {
                    //Validate the Object
                    ValidateField();
                    InitInsertCommand(cmd);
                }
                else if (_dataRowState == DataRowState.Modified)
                {
                    //Validate the Object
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
                    // Reusing the same command keeps the identity query on the insert's connection
                    // and transaction. The result arrives as a string, and the ID getter converts
                    // it with Convert.ToInt32.
                    cmd.CommandText = "SELECT @@IDENTITY;";
                    _transactionTypeLinkShopID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
                }
            }
            // Reached only if the statements succeed. After an exception the row keeps its state,
            // so a later Update repeats the same statement.
            _dataRowState=DataRowState.Unchanged; 		
        }
	
        /// <summary>
        /// Overridable hook for registration; a field that an override does not add is left out of
        /// validation.
        /// </summary>
        protected virtual void OnAddingDataFieldToCollection(DataField field)
        {
            _fields.Add(field);
        }

        protected void InitializeDataFieldCollection()
        {
            OnAddingDataFieldToCollection(_transactionTypeLinkShopID);
            OnAddingDataFieldToCollection(_transactionTypeLinkID);
            OnAddingDataFieldToCollection(_shopID);
            OnAddingDataFieldToCollection(_bankAccountNumber);
            OnAddingDataFieldToCollection(_sageNominalCode);
            OnAddingDataFieldToCollection(_sageNominalDescr);
            OnAddingDataFieldToCollection(_loginName);
            OnAddingDataFieldToCollection(_recordTimeStamp);
        }

        /// <summary>
        /// Collects every problem before throwing one AvValidationException. Required strings must
        /// have non-whitespace text, and required dates must not be the minimum date. Any string
        /// with a MaxLength other than -1 must fit within it, and integer fields are not checked. A
        /// new row straight from SetDefaults fails twice, on LoginName and RecordTimeStamp, until
        /// both are set.
        /// </summary>
        protected virtual void ValidateField()
        {
            bool hasError=false;
            System.Collections.Generic.List<AvDataException> errorList=new System.Collections.Generic.List<AvDataException>();
            foreach (DataField field in _fields)
            {
                if (field.Nullable==false)
                {
                    if (field.DataType == typeof(System.String))
                    {
                        // Trim makes whitespace-only text count as missing. A null value converts
                        // to an empty string and fails the same way.
                        if (Convert.ToString(field.CurrentValue).Trim() == string.Empty)
                        {
                            hasError = true;
                             errorList.Add(new AvMissingDataException(field));

                        }
                    }
                    else if (field.DataType == typeof(System.DateTime))
                    {
                        // CodeBase.MyDateTime.IsMinValue decides what counts as a missing date,
                        // and the cast needs the field to hold a DateTime.
                        if (CodeBase.MyDateTime.IsMinValue((System.DateTime)field.CurrentValue))
                        {
                            hasError = true;
                            errorList.Add(new AvInvalidDataException(field));
                        }
                    }
                }
                // Length is checked for nullable fields too, and on the untrimmed text, so a
                // 9-character BankAccountNumber exceeds its limit of 8.
                if (field.DataType == typeof(System.String) && field.MaxLength != -1)
                {
                    if (Convert.ToString(field.CurrentValue).Length > field.MaxLength)
                    {
                        hasError = true;
                        errorList.Add(new AvDataOverflowException(field));
                    }
                }
            }
            if (hasError)
            {
                throw new AvValidationException("Update", TABLE_NAME, errorList);
            }
        }   
        
        /// <summary>
        /// Integers start at 0, strings start empty and the timestamp starts at
        /// CodeBase.MyDateTime.MinValue, with the original value equal to the current one. Only the
        /// bank account and the two nominal fields may stay empty. The limits are 8, 8, 60 and 30
        /// characters for the bank account, nominal code, nominal description and login name.
        /// </summary>
        private void SetDefaults()
        {
            _transactionTypeLinkShopID.CurrentValue=Convert.ToInt32(0);
            _transactionTypeLinkShopID.OriginalValue=_transactionTypeLinkShopID.CurrentValue;
            _transactionTypeLinkShopID.Nullable=false;
            _transactionTypeLinkShopID.IsIdentity=false;
            _transactionTypeLinkID.CurrentValue=Convert.ToInt32(0);
            _transactionTypeLinkID.OriginalValue=_transactionTypeLinkID.CurrentValue;
            _transactionTypeLinkID.Nullable=false;
            _transactionTypeLinkID.IsIdentity=false;
            _shopID.CurrentValue=Convert.ToInt32(0);
            _shopID.OriginalValue=_shopID.CurrentValue;
            _shopID.Nullable=false;
            _shopID.IsIdentity=false;
            _bankAccountNumber.CurrentValue=Convert.ToString(string.Empty);
            _bankAccountNumber.OriginalValue=_bankAccountNumber.CurrentValue;
            _bankAccountNumber.Nullable=true;
            _bankAccountNumber.IsIdentity=false;
            _bankAccountNumber.MaxLength=8;
            _sageNominalCode.CurrentValue=Convert.ToString(string.Empty);
            _sageNominalCode.OriginalValue=_sageNominalCode.CurrentValue;
            _sageNominalCode.Nullable=true;
            _sageNominalCode.IsIdentity=false;
            _sageNominalCode.MaxLength=8;
            _sageNominalDescr.CurrentValue=Convert.ToString(string.Empty);
            _sageNominalDescr.OriginalValue=_sageNominalDescr.CurrentValue;
            _sageNominalDescr.Nullable=true;
            _sageNominalDescr.IsIdentity=false;
            _sageNominalDescr.MaxLength=60;
            _loginName.CurrentValue=Convert.ToString(string.Empty);
            _loginName.OriginalValue=_loginName.CurrentValue;
            _loginName.Nullable=false;
            _loginName.IsIdentity=false;
            _loginName.MaxLength=30;
            _recordTimeStamp.CurrentValue=Convert.ToDateTime(CodeBase.MyDateTime.MinValue);
            _recordTimeStamp.OriginalValue=_recordTimeStamp.CurrentValue;
            _recordTimeStamp.Nullable=false;
            _recordTimeStamp.IsIdentity=false;
        }
        
        /// <summary>
        /// Builds the INSERT as literal text. The key column is left out and read back after
        /// execution, and the values must stay in the same order as the column list.
        /// </summary>
        private void InitInsertCommand(OleDbCommand cmd)
        {
            string sql="INSERT INTO RCTransactionTypeLinkShop (TransactionTypeLinkID,ShopID,BankAccountNumber,SageNominalCode,SageNominalDescr,LoginName,RecordTimeStamp) Values (";
			// The first value has no leading comma; integers are quoted like strings.
			sql=string.Format("{0}'{1}'",sql,_transactionTypeLinkID.CurrentValue.ToString());
			sql=string.Format("{0},'{1}'",sql,_shopID.CurrentValue.ToString());
			sql=string.Format("{0},'{1}'",sql,FormatSQLString(_bankAccountNumber.CurrentValue));
			sql=string.Format("{0},'{1}'",sql,FormatSQLString(_sageNominalCode.CurrentValue));
			sql=string.Format("{0},'{1}'",sql,FormatSQLString(_sageNominalDescr.CurrentValue));
			sql=string.Format("{0},'{1}'",sql,FormatSQLString(_loginName.CurrentValue));
			// Written as yyyy-MM-dd HH:mm:ss on a 24-hour clock, so milliseconds are dropped.
			sql=string.Format("{0},'{1}'",sql,FormatSQLDate(_recordTimeStamp.CurrentValue));
			sql=sql + ")";
            cmd.CommandText = sql;
        }
        
        private void InitUpdateCommand(OleDbCommand cmd)
        {
            string sql="UPDATE RCTransactionTypeLinkShop";
			// Uses the same values and quoting as the insert, assigned column by column.
			sql=string.Format("{0} Set TransactionTypeLinkID='{1}'",sql,_transactionTypeLinkID.CurrentValue.ToString());
			sql=string.Format("{0}, ShopID='{1}'",sql,_shopID.CurrentValue.ToString());
			sql=string.Format("{0}, BankAccountNumber='{1}'",sql,FormatSQLString(_bankAccountNumber.CurrentValue));
			sql=string.Format("{0}, SageNominalCode='{1}'",sql,FormatSQLString(_sageNominalCode.CurrentValue));
			sql=string.Format("{0}, SageNominalDescr='{1}'",sql,FormatSQLString(_sageNominalDescr.CurrentValue));
			sql=string.Format("{0}, LoginName='{1}'",sql,FormatSQLString(_loginName.CurrentValue));
			sql=string.Format("{0}, RecordTimeStamp='{1}'",sql,FormatSQLDate(_recordTimeStamp.CurrentValue));
			// The unquoted key in the WHERE clause limits the update to the row with this ID.
			sql=string.Format("{0} where TransactionTypeLinkShopID={1}",sql, _transactionTypeLinkShopID.CurrentValue.ToString());
			
			cmd.CommandText = sql;
        }        
        
        private void InitDeleteCommand(OleDbCommand cmd)
        {
            string sql="Delete from {0} where {1}={2}";
			// Removes the row by key alone; no other column is consulted.
			sql=string.Format(sql,TABLE_NAME,FIELD_TRANSACTIONTYPELINKSHOPID, _transactionTypeLinkShopID.CurrentValue.ToString());
            cmd.CommandText = sql;
        }  
        

		/// <summary>
		/// Accepts any value Convert.ToDateTime accepts; the insert and update put the result
		/// inside quotes.
		/// </summary>
		private string FormatSQLDate(object date)
		{
			return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
		}	
		
		/// <summary>
		/// Null becomes an empty string. Anything else is converted with ToString and then escaped.
		/// </summary>
		private string FormatSQLString(object value)
		{
			if (value==null)
			{
				return string.Empty;
			}
			else
			{
				return FormatSQLString(value.ToString());
			}
		}	
		
		private string FormatSQLString(string value)
		{	
			// Each single quote is doubled so the text stays one SQL literal, so it's is written
			// as it''s inside the surrounding quotes.
			value=value.Replace("'", "''");
			return value;
		}	        
    }
}
