/*
 * Maps rows of the SysShop table to objects and writes changes back through OLE DB.
 * PersistentSysShop keeps each column in a DataField that holds a current value and an original
 * value. Populate fills these fields from a reader and marks the row Unchanged. The property
 * setters mark the row Modified when a value changes. Update then turns the row state into an
 * INSERT, UPDATE or DELETE, built as literal SQL text, and validates the object first for inserts
 * and updates. PersistentSysShopCollection loads rows by query, deletes rows by key, and creates
 * new objects already in the Added state, so their first Update inserts them.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Collections.Generic;
using Obtaza.CodeBase;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.PersistentObjects
{
    /// <summary>
    /// One SysShop row. Its state lives in the twelve DataField members and the inherited
    /// _dataRowState, which decides what Update sends to the database.
    /// </summary>
    public class PersistentSysShop : OleDbBaseDataObject
    {
        #region Constants

        /// <summary>
        /// Bracketed table name, used in this class only by InitDeleteCommand and in the validation
        /// exception. The INSERT and UPDATE text and the collection use the bare name SysShop.
        /// </summary>
        public const string TABLE_NAME="[SysShop]";
	    /// <summary>
	    /// Column names used to read columns from the reader in Populate, to name the key in delete
	    /// and load statements, and in DataStateChanged calls. Each must match a column the reader
	    /// returns, or the name lookup in Populate throws.
	    /// </summary>
	    public const string FIELD_SHOPID="ShopID";
	    public const string FIELD_SHOPCODE="ShopCode";
	    public const string FIELD_SHOPNAME="ShopName";
	    public const string FIELD_SAGEDEPARTMENT="SageDepartment";
	    public const string FIELD_MCDVPNIPADDRESS="McDVPNIPAddress";
	    public const string FIELD_MCDVPNDATAFOLDER="McDVPNDataFolder";
	    public const string FIELD_MCDVPNSALESFILENAME="McDVPNSalesFileName";
	    public const string FIELD_MCDVPNCASHFILENAME="McDVPNCashFileName";
	    public const string FIELD_LOGINNAME="LoginName";
	    public const string FIELD_RECORDTIMESTAMP="RecordTimeStamp";
	    public const string FIELD_MCDVPNUSERNAME="McDVPNUserName";
	    public const string FIELD_MCDVPNUSERPASSWORD="McDVPNUserPassword";
        #endregion

        #region Protected Members

        /// <summary>
        /// Each field carries a column name, a CLR type, current and original values, and the
        /// Nullable and MaxLength rules that ValidateField reads. SetDefaults sets those rules
        /// after construction.
        /// </summary>
        protected DataField _shopID  = new DataField("ShopID", typeof(System.Int32), true);
        protected DataField _shopCode  = new DataField("ShopCode", typeof(System.String), false);
        protected DataField _shopName  = new DataField("ShopName", typeof(System.String), false);
        protected DataField _sageDepartment  = new DataField("SageDepartment", typeof(System.String), false);
        protected DataField _mcDVPNIPAddress  = new DataField("McDVPNIPAddress", typeof(System.String), false);
        protected DataField _mcDVPNDataFolder  = new DataField("McDVPNDataFolder", typeof(System.String), false);
        protected DataField _mcDVPNSalesFileName  = new DataField("McDVPNSalesFileName", typeof(System.String), false);
        protected DataField _mcDVPNCashFileName  = new DataField("McDVPNCashFileName", typeof(System.String), false);
        protected DataField _loginName  = new DataField("LoginName", typeof(System.String), false);
        protected DataField _recordTimeStamp  = new DataField("RecordTimeStamp", typeof(System.DateTime), false);
        protected DataField _mcDVPNUserName  = new DataField("McDVPNUserName", typeof(System.String), false);
        protected DataField _mcDVPNUserPassword  = new DataField("McDVPNUserPassword", typeof(System.String), false);


        #endregion

        #region Constructor

        /// <summary>
        /// Registers every field in _fields so ValidateField's loop can see all twelve. SetDefaults
        /// then gives each field a starting value equal to its original value, so a new object
        /// reads as empty strings, ShopID 0 and RecordTimeStamp at construction time.
        /// </summary>
        public PersistentSysShop():base()
        {
            InitializeDataFieldCollection();
            SetDefaults();
        }

        #endregion

        #region Properties

        public Int32 ShopID 
        {
            get
            {
                // Convert.ToInt32 also accepts the string that Update stores here after an insert.
                return Convert.ToInt32(_shopID.CurrentValue);
            }
            set
            {
                // The row is flagged Modified only when the new value differs, but the field is
                // marked dirty on every assignment. Each property below follows the same pattern.
                if (Convert.ToInt32(_shopID.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_SHOPID);

                _shopID.CurrentValue = Convert.ToInt32(value);
            	_shopID.IsDirty=true;
            }
        }

        public String ShopCode 
        {
            get
            {
                return Convert.ToString(_shopCode.CurrentValue);
            }
            set
            {
                if (Convert.ToString(_shopCode.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_SHOPCODE);

                _shopCode.CurrentValue = Convert.ToString(value);
            	_shopCode.IsDirty=true;
            }
        }

        public String ShopName 
        {
            get
            {
                return Convert.ToString(_shopName.CurrentValue);
            }
            set
            {
                if (Convert.ToString(_shopName.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_SHOPNAME);

                _shopName.CurrentValue = Convert.ToString(value);
            	_shopName.IsDirty=true;
            }
        }

        public String SageDepartment 
        {
            get
            {
                return Convert.ToString(_sageDepartment.CurrentValue);
            }
            set
            {
                if (Convert.ToString(_sageDepartment.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_SAGEDEPARTMENT);

                _sageDepartment.CurrentValue = Convert.ToString(value);
            	_sageDepartment.IsDirty=true;
            }
        }

        public String McDVPNIPAddress 
        {
            get
            {
                return Convert.ToString(_mcDVPNIPAddress.CurrentValue);
            }
            set
            {
                if (Convert.ToString(_mcDVPNIPAddress.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_MCDVPNIPADDRESS);

                _mcDVPNIPAddress.CurrentValue = Convert.ToString(value);
            	_mcDVPNIPAddress.IsDirty=true;
            }
        }

        public String McDVPNDataFolder 
        {
            get
            {
                return Convert.ToString(_mcDVPNDataFolder.CurrentValue);
            }
            set
            {
                if (Convert.ToString(_mcDVPNDataFolder.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_MCDVPNDATAFOLDER);

                _mcDVPNDataFolder.CurrentValue = Convert.ToString(value);
            	_mcDVPNDataFolder.IsDirty=true;
            }
        }

        public String McDVPNSalesFileName 
        {
            get
            {
                return Convert.ToString(_mcDVPNSalesFileName.CurrentValue);
            }
            set
            {
                if (Convert.ToString(_mcDVPNSalesFileName.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_MCDVPNSALESFILENAME);

                _mcDVPNSalesFileName.CurrentValue = Convert.ToString(value);
            	_mcDVPNSalesFileName.IsDirty=true;
            }
        }

        public String McDVPNCashFileName 
        {
            get
            {
                return Convert.ToString(_mcDVPNCashFileName.CurrentValue);
            }
            set
            {
                if (Convert.ToString(_mcDVPNCashFileName.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_MCDVPNCASHFILENAME);

                _mcDVPNCashFileName.CurrentValue = Convert.ToString(value);
            	_mcDVPNCashFileName.IsDirty=true;
            }
        }

        public String LoginName 
        {
            get
            {
                return Convert.ToString(_loginName.CurrentValue);
            }
            set
            {
                if (Convert.ToString(_loginName.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_LOGINNAME);

                _loginName.CurrentValue = Convert.ToString(value);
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
                // The comparison is exact to the tick, so a freshly taken DateTime.Now counts as a
                // change unless its ticks match the stored value.
                if (Convert.ToDateTime(_recordTimeStamp.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_RECORDTIMESTAMP);

                _recordTimeStamp.CurrentValue = Convert.ToDateTime(value);
            	_recordTimeStamp.IsDirty=true;
            }
        }

        public String McDVPNUserName 
        {
            get
            {
                return Convert.ToString(_mcDVPNUserName.CurrentValue);
            }
            set
            {
                if (Convert.ToString(_mcDVPNUserName.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_MCDVPNUSERNAME);

                _mcDVPNUserName.CurrentValue = Convert.ToString(value);
            	_mcDVPNUserName.IsDirty=true;
            }
        }

        public String McDVPNUserPassword 
        {
            get
            {
                return Convert.ToString(_mcDVPNUserPassword.CurrentValue);
            }
            set
            {
                if (Convert.ToString(_mcDVPNUserPassword.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_MCDVPNUSERPASSWORD);

                _mcDVPNUserPassword.CurrentValue = Convert.ToString(value);
            	_mcDVPNUserPassword.IsDirty=true;
            }
        }
        #endregion

        #region Methods

        /// <summary>
        /// Copies each non-null column into both the current and the original value. A DBNull
        /// column is skipped, so its field keeps what SetDefaults gave it (empty string, 0 or the
        /// construction time) rather than null.
        /// </summary>
        protected override void Populate(System.Data.OleDb.OleDbDataReader reader)
        {
            // Values are assigned to the fields directly, not through the properties, so loading
            // raises no Modified state and no dirty flag from the setters.
            if (reader[FIELD_SHOPID] != System.DBNull.Value)
            {
                _shopID.CurrentValue = reader[FIELD_SHOPID];
                _shopID.OriginalValue = reader[FIELD_SHOPID];
            }
            if (reader[FIELD_SHOPCODE] != System.DBNull.Value)
            {
                _shopCode.CurrentValue = reader[FIELD_SHOPCODE];
                _shopCode.OriginalValue = reader[FIELD_SHOPCODE];
            }
            if (reader[FIELD_SHOPNAME] != System.DBNull.Value)
            {
                _shopName.CurrentValue = reader[FIELD_SHOPNAME];
                _shopName.OriginalValue = reader[FIELD_SHOPNAME];
            }
            if (reader[FIELD_SAGEDEPARTMENT] != System.DBNull.Value)
            {
                _sageDepartment.CurrentValue = reader[FIELD_SAGEDEPARTMENT];
                _sageDepartment.OriginalValue = reader[FIELD_SAGEDEPARTMENT];
            }
            if (reader[FIELD_MCDVPNIPADDRESS] != System.DBNull.Value)
            {
                _mcDVPNIPAddress.CurrentValue = reader[FIELD_MCDVPNIPADDRESS];
                _mcDVPNIPAddress.OriginalValue = reader[FIELD_MCDVPNIPADDRESS];
            }
            if (reader[FIELD_MCDVPNDATAFOLDER] != System.DBNull.Value)
            {
                _mcDVPNDataFolder.CurrentValue = reader[FIELD_MCDVPNDATAFOLDER];
                _mcDVPNDataFolder.OriginalValue = reader[FIELD_MCDVPNDATAFOLDER];
            }
            if (reader[FIELD_MCDVPNSALESFILENAME] != System.DBNull.Value)
            {
                _mcDVPNSalesFileName.CurrentValue = reader[FIELD_MCDVPNSALESFILENAME];
                _mcDVPNSalesFileName.OriginalValue = reader[FIELD_MCDVPNSALESFILENAME];
            }
            if (reader[FIELD_MCDVPNCASHFILENAME] != System.DBNull.Value)
            {
                _mcDVPNCashFileName.CurrentValue = reader[FIELD_MCDVPNCASHFILENAME];
                _mcDVPNCashFileName.OriginalValue = reader[FIELD_MCDVPNCASHFILENAME];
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
            if (reader[FIELD_MCDVPNUSERNAME] != System.DBNull.Value)
            {
                _mcDVPNUserName.CurrentValue = reader[FIELD_MCDVPNUSERNAME];
                _mcDVPNUserName.OriginalValue = reader[FIELD_MCDVPNUSERNAME];
            }
            if (reader[FIELD_MCDVPNUSERPASSWORD] != System.DBNull.Value)
            {
                _mcDVPNUserPassword.CurrentValue = reader[FIELD_MCDVPNUSERPASSWORD];
                _mcDVPNUserPassword.OriginalValue = reader[FIELD_MCDVPNUSERPASSWORD];
            }

            // Set last, so a freshly loaded object counts as unchanged and a following Update
            // sends nothing until a property setter changes it.
            _dataRowState=DataRowState.Unchanged;
        }

        /// <summary>
        /// Saves according to the row state. Added inserts, Modified updates by ShopID, Deleted
        /// deletes by ShopID, and Unchanged returns before any command is created.
        /// </summary>
        public override void Update()
        {
            // no need to update if the data row is unchanged
            if (_dataRowState==DataRowState.Unchanged)
                return;

            using (OleDbCommand cmd = new OleDbCommand())
            {
                // The command is bound to the server connection's active connection and
                // transaction, so the write takes part in whatever transaction is open there.
                cmd.Connection = (OleDbConnection)_serverConnection.ActiveConnection;
                cmd.CommandType = CommandType.Text;
                cmd.Transaction = (OleDbTransaction)_serverConnection.ActiveTransaction;            

                if (_dataRowState==DataRowState.Added)
                {
                    // Validation runs before any SQL is built, so an invalid object throws
                    // AvValidationException and nothing reaches the database. Deletes skip
                    // validation.
                    ValidateField();
                    InitInsertCommand(cmd);
                }
                else if(_dataRowState==DataRowState.Modified)
                {
                    ValidateField();
                    InitUpdateCommand(cmd);
                }
                else if (_dataRowState==DataRowState.Deleted)
                    InitDeleteCommand(cmd);

                // If this throws, the reset at the end is never reached, and the row state stays
                // as it was.
                cmd.ExecuteNonQuery();


		        // set the primary key if the object was newly added
                if (_dataRowState==DataRowState.Added)
                {	
                    // Reuses the same command, and so the same connection and transaction, so
                    // @@IDENTITY returns the key generated by the insert just run. The INSERT
                    // lists no ShopID, so the key comes only from here.
                    cmd.CommandText = "SELECT @@IDENTITY;";	
                    // Stored as a string, which the ShopID getter converts with Convert.ToInt32.
                    // For example, a returned "42" reads back as 42, and a later Update or delete
                    // targets ShopID=42.
                    _shopID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);		
                }
            }

            // A delete also ends in Unchanged, so calling Update again on the same object sends
            // nothing.
            _dataRowState=DataRowState.Unchanged;
        }

        /// <summary>
        /// Hook through which InitializeDataFieldCollection adds each field. An override that skips
        /// a field also removes it from ValidateField's checks.
        /// </summary>
        protected virtual void OnAddingDataFieldToCollection(DataField field)
        {
            _fields.Add(field);
        }

        protected void InitializeDataFieldCollection()
        {
            OnAddingDataFieldToCollection(_shopID);
            OnAddingDataFieldToCollection(_shopCode);
            OnAddingDataFieldToCollection(_shopName);
            OnAddingDataFieldToCollection(_sageDepartment);
            OnAddingDataFieldToCollection(_mcDVPNIPAddress);
            OnAddingDataFieldToCollection(_mcDVPNDataFolder);
            OnAddingDataFieldToCollection(_mcDVPNSalesFileName);
            OnAddingDataFieldToCollection(_mcDVPNCashFileName);
            OnAddingDataFieldToCollection(_loginName);
            OnAddingDataFieldToCollection(_recordTimeStamp);
            OnAddingDataFieldToCollection(_mcDVPNUserName);
            OnAddingDataFieldToCollection(_mcDVPNUserPassword);

        }

        /// <summary>
        /// Collects every failure before throwing, so a single AvValidationException lists all the
        /// bad fields. Non-nullable strings must be non-blank after trimming, non-nullable
        /// DateTimes must not be the minimum value, and any string whose MaxLength is not -1 must
        /// fit within it. Non-nullable fields of other types, such as ShopID, are not checked.
        /// </summary>
        protected virtual void ValidateField()
        {
            bool throwDataException = false;

            List<AvDataException> exceptions = new List<AvDataException>();       
			
            // field required validation
            //
            foreach (DataField obj in _fields)
            {
                if (!obj.Nullable)
                {            
                    if (obj.DataType == typeof(String))
                    {
                        // For example, a SageDepartment of three spaces trims to empty and adds an
                        // AvMissingDataException.
                        if (obj.CurrentValue.ToString().Trim() ==string.Empty)
                        {
                            throwDataException = true;
                            exceptions.Add(new AvMissingDataException(obj));
                        }
                    }
                    else if (obj.DataType == typeof(DateTime))
                    {
                        // MyDateTime.IsMinValue decides what counts as an unset date.
                        // RecordTimeStamp starts at construction time, so it passes unless a
                        // caller assigns such a value.
                        if (MyDateTime.IsMinValue((DateTime)obj.CurrentValue))
                        {
                            throwDataException = true;
                            exceptions.Add(new AvInvalidDataException(obj));
                        }
                    }
                }            

         		// max length validation
                //
                if ( (obj.DataType == typeof(String)) && (obj.MaxLength!=-1) )
                {
                    // The check applies to nullable strings as well. For example, a
                    // seven-character ShopCode exceeds its MaxLength of 6 and adds an
                    // AvDataOverflowException, while a 60-character McDVPNIPAddress still fits its
                    // limit of 60.
                    if (obj.CurrentValue.ToString().Length > obj.MaxLength)
                    {
                        throwDataException = true; 
                        exceptions.Add(new AvDataOverflowException(obj));                    
                    }
                }                
            }

            //throw the validation exception
            //
            if (throwDataException)
                throw new AvValidationException("Update", TABLE_NAME, exceptions);	                
        }

        /// <summary>
        /// Gives each field its starting value (0, empty string or the current time), copies it to
        /// OriginalValue, and sets the rules. ShopID, ShopCode, SageDepartment, LoginName and
        /// RecordTimeStamp are non-nullable, and the string length limits range from 3 for
        /// SageDepartment to 255.
        /// </summary>
        private void SetDefaults()
        {
            _shopID.CurrentValue = Convert.ToInt32(0);
            _shopID.OriginalValue = _shopID.CurrentValue;
            _shopID.Nullable = false;
            _shopID.IsIdentity = false;

            _shopCode.CurrentValue = Convert.ToString(string.Empty);
            _shopCode.OriginalValue = _shopCode.CurrentValue;
            _shopCode.Nullable = false;
            _shopCode.IsIdentity = false;
            // Because ShopCode is required and limited to 6, it must contain at least one
            // non-space character and at most six characters in all.
            _shopCode.MaxLength = 6;

            _shopName.CurrentValue = Convert.ToString(string.Empty);
            _shopName.OriginalValue = _shopName.CurrentValue;
            _shopName.Nullable = true;
            _shopName.IsIdentity = false;
            _shopName.MaxLength = 255;

            _sageDepartment.CurrentValue = Convert.ToString(string.Empty);
            _sageDepartment.OriginalValue = _sageDepartment.CurrentValue;
            _sageDepartment.Nullable = false;
            _sageDepartment.IsIdentity = false;
            _sageDepartment.MaxLength = 3;

            _mcDVPNIPAddress.CurrentValue = Convert.ToString(string.Empty);
            _mcDVPNIPAddress.OriginalValue = _mcDVPNIPAddress.CurrentValue;
            _mcDVPNIPAddress.Nullable = true;
            _mcDVPNIPAddress.IsIdentity = false;
            _mcDVPNIPAddress.MaxLength = 60;

            _mcDVPNDataFolder.CurrentValue = Convert.ToString(string.Empty);
            _mcDVPNDataFolder.OriginalValue = _mcDVPNDataFolder.CurrentValue;
            _mcDVPNDataFolder.Nullable = true;
            _mcDVPNDataFolder.IsIdentity = false;
            _mcDVPNDataFolder.MaxLength = 255;

            _mcDVPNSalesFileName.CurrentValue = Convert.ToString(string.Empty);
            _mcDVPNSalesFileName.OriginalValue = _mcDVPNSalesFileName.CurrentValue;
            _mcDVPNSalesFileName.Nullable = true;
            _mcDVPNSalesFileName.IsIdentity = false;
            _mcDVPNSalesFileName.MaxLength = 60;

            _mcDVPNCashFileName.CurrentValue = Convert.ToString(string.Empty);
            _mcDVPNCashFileName.OriginalValue = _mcDVPNCashFileName.CurrentValue;
            _mcDVPNCashFileName.Nullable = true;
            _mcDVPNCashFileName.IsIdentity = false;
            _mcDVPNCashFileName.MaxLength = 60;

            _loginName.CurrentValue = Convert.ToString(string.Empty);
            _loginName.OriginalValue = _loginName.CurrentValue;
            _loginName.Nullable = false;
            _loginName.IsIdentity = false;
            _loginName.MaxLength = 30;

            // Taken when the object is constructed, so a new object carries its creation time
            // until a caller or Populate replaces it.
            _recordTimeStamp.CurrentValue = Convert.ToDateTime(DateTime.Now);
            _recordTimeStamp.OriginalValue = _recordTimeStamp.CurrentValue;
            _recordTimeStamp.Nullable = false;
            _recordTimeStamp.IsIdentity = false;

            _mcDVPNUserName.CurrentValue = Convert.ToString(string.Empty);
            _mcDVPNUserName.OriginalValue = _mcDVPNUserName.CurrentValue;
            _mcDVPNUserName.Nullable = true;
            _mcDVPNUserName.IsIdentity = false;
            _mcDVPNUserName.MaxLength = 255;

            _mcDVPNUserPassword.CurrentValue = Convert.ToString(string.Empty);
            _mcDVPNUserPassword.OriginalValue = _mcDVPNUserPassword.CurrentValue;
            _mcDVPNUserPassword.Nullable = true;
            _mcDVPNUserPassword.IsIdentity = false;
            _mcDVPNUserPassword.MaxLength = 255;

        }

        /// <summary>
        /// Builds the INSERT as literal text. Each value is wrapped in single quotes after
        /// FormatSQLString doubles any embedded quote, and RecordTimeStamp goes through
        /// FormatSQLDate. The value order below must match the column list. For example, a ShopName
        /// of Joe's appears as 'Joe''s'.
        /// </summary>
        private void InitInsertCommand(OleDbCommand cmd)
        {
            string str="INSERT INTO SysShop (ShopCode,ShopName,SageDepartment,McDVPNIPAddress,McDVPNDataFolder,McDVPNSalesFileName,McDVPNCashFileName,LoginName,RecordTimeStamp,McDVPNUserName,McDVPNUserPassword) Values (";
            str=string.Format("{0}'{1}'",str,FormatSQLString(_shopCode.CurrentValue));
            str=string.Format("{0},'{1}'",str,FormatSQLString(_shopName.CurrentValue));
            str=string.Format("{0},'{1}'",str,FormatSQLString(_sageDepartment.CurrentValue));
            str=string.Format("{0},'{1}'",str,FormatSQLString(_mcDVPNIPAddress.CurrentValue));
            str=string.Format("{0},'{1}'",str,FormatSQLString(_mcDVPNDataFolder.CurrentValue));
            str=string.Format("{0},'{1}'",str,FormatSQLString(_mcDVPNSalesFileName.CurrentValue));
            str=string.Format("{0},'{1}'",str,FormatSQLString(_mcDVPNCashFileName.CurrentValue));
            str=string.Format("{0},'{1}'",str,FormatSQLString(_loginName.CurrentValue));
            str=string.Format("{0},'{1}'",str,FormatSQLDate(_recordTimeStamp.CurrentValue));
            str=string.Format("{0},'{1}'",str,FormatSQLString(_mcDVPNUserName.CurrentValue));
            str=string.Format("{0},'{1}'",str,FormatSQLString(_mcDVPNUserPassword.CurrentValue));
            str+=")";
            cmd.CommandText = str;
        }

        private void InitUpdateCommand(OleDbCommand cmd)
        {
            // Writes every column, whether or not it changed, and picks the row by the current
            // ShopID written as a bare number. With ShopID 17 the statement ends in where
            // ShopID=17.
            string str = "UPDATE SysShop";
            str=string.Format("{0} Set ShopCode='{1}'",str,FormatSQLString(_shopCode.CurrentValue));
            str=string.Format("{0}, ShopName='{1}'",str,FormatSQLString(_shopName.CurrentValue));
            str=string.Format("{0}, SageDepartment='{1}'",str,FormatSQLString(_sageDepartment.CurrentValue));
            str=string.Format("{0}, McDVPNIPAddress='{1}'",str,FormatSQLString(_mcDVPNIPAddress.CurrentValue));
            str=string.Format("{0}, McDVPNDataFolder='{1}'",str,FormatSQLString(_mcDVPNDataFolder.CurrentValue));
            str=string.Format("{0}, McDVPNSalesFileName='{1}'",str,FormatSQLString(_mcDVPNSalesFileName.CurrentValue));
            str=string.Format("{0}, McDVPNCashFileName='{1}'",str,FormatSQLString(_mcDVPNCashFileName.CurrentValue));
            str=string.Format("{0}, LoginName='{1}'",str,FormatSQLString(_loginName.CurrentValue));
            str=string.Format("{0}, RecordTimeStamp='{1}'",str,FormatSQLDate(_recordTimeStamp.CurrentValue));
            str=string.Format("{0}, McDVPNUserName='{1}'",str,FormatSQLString(_mcDVPNUserName.CurrentValue));
            str=string.Format("{0}, McDVPNUserPassword='{1}'",str,FormatSQLString(_mcDVPNUserPassword.CurrentValue));
            str=string.Format("{0} where ShopID={1}",str,_shopID.CurrentValue.ToString());
            cmd.CommandText = str;
        }

        private void InitDeleteCommand(OleDbCommand cmd)
        {
            // With ShopID 17 this produces Delete from [SysShop] where ShopID=17.
            string str = "Delete from {0} where {1}={2}";
            str = string.Format(str, TABLE_NAME, FIELD_SHOPID,_shopID.CurrentValue.ToString());
            cmd.CommandText = str;
        }

        /// <summary>
        /// Formats the date as a four-digit year, month and day, then a 24-hour time to the second.
        /// Fractions of a second are dropped, so a stored timestamp can be up to a second behind
        /// the value held in memory.
        /// </summary>
        private string FormatSQLDate(object date)
        {
            return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
        }

        /// <summary>
        /// A null value becomes an empty string, so the statement stores '' rather than SQL NULL.
        /// Any other value goes through ToString and then quote doubling.
        /// </summary>
        private string FormatSQLString(object value)
        {
            if(value == null)
                return string.Empty;
            else
                return FormatSQLString(value.ToString());
        }

        /// <summary>
        /// Doubles each single quote so the value stays inside its quoted SQL literal. The object
        /// overload screens out null before calling this one.
        /// </summary>
        private string FormatSQLString(string value)
        {
            value = value.Replace("'", "''");
            return value;
        }

        #endregion

    }


    /// <summary>
    /// A list of SysShop objects bound to one server connection. T is unconstrained, but IsDirty
    /// casts items to OleDbBaseDataObject and AddNewCore to IOleDbPersistentObject, so the items
    /// used here must be both.
    /// </summary>
    public class PersistentSysShopCollection<T> : OleDbBaseDataObjectCollection<T>  
    {
        #region Constructor
        
        public PersistentSysShopCollection(OleDbServerConnection serverConnection) : base(serverConnection) 
        {
            // The bare table name, used in every query built below.
            _tableName = "SysShop";
        }

        #endregion

        #region Properties

        public T First 
        {             
            get 
            {
                // Returns default(T), which is null for reference types, when the list is empty,
                // instead of throwing.
                if (Items.Count == 0)
                    return default(T); else return Items[0];           
            } 
        }

        public bool IsDirty 
        {
            get 
            {
                // True as soon as any item reports IsDirty. An empty collection is not dirty.
                foreach (var item in this) 
                {
                    if ((item as OleDbBaseDataObject).IsDirty)                        
                        return true;
                }
                return false;
            }        
        }

        #endregion

        #region Methods

        public bool Load()
        {
            OleDbDataReader reader = null;
            // Loads every row, with _defaultOrderBy appended as raw text after the table name. The
            // ProcessReader result is returned as is, so this overload never raises the no-data
            // exception that Load(shopID) can.
            reader = ((OleDbCommand)PrepareTextCommand(string.Format("Select * From {0} {1}", _tableName, _defaultOrderBy))).ExecuteReader();
            return ProcessReader(reader);
        }

        public bool Load(Int32 shopID)
        {
            string strSql = "Select * from {0} where {1}={2}";
            // The key is written into the text as a bare number, for example Select * from SysShop
            // where ShopID=17.
            strSql = string.Format(strSql, _tableName, PersistentSysShop.FIELD_SHOPID, shopID.ToString());
            OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(strSql);
            // Goes through ProcessDataReader, which can throw AvLoadFailedException when nothing
            // is read and _throwNoDataException is set.
            return ProcessDataReader(cmd.ExecuteReader());
        }

        /// <summary>
        /// Deletes directly in the database without loading objects and without removing any
        /// matching item already held in this collection.
        /// </summary>
        public void Delete(Int32 shopID)
        {
            string strSql = "Delete from {0} where {1}={2}";
            strSql = string.Format(strSql, _tableName, PersistentSysShop.FIELD_SHOPID, shopID.ToString());
            OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(strSql);
            cmd.ExecuteNonQuery();
        }

        #endregion

        #region Protected Members

        /// <summary>
        /// Turns a false result from ProcessReader into AvLoadFailedException when
        /// _throwNoDataException is set, and otherwise returns false.
        /// </summary>
        private bool ProcessDataReader(OleDbDataReader reader)
        {
            if (! ProcessReader(reader))
            {
                if (_throwNoDataException)
                    throw new AvLoadFailedException(_tableName);
                return false;
            }
            return true;
        }

        protected override object AddNewCore()
        {
            // Each new item gets the collection's _server and the Added state, which
            // PersistentSysShop.Update handles with an INSERT, so its first save creates a row.
            var obj = (IOleDbPersistentObject)base.AddNewCore();
            obj.DBServer = this._server;
            obj.RowState = DataRowState.Added;
            return obj;
        }

        #endregion
    }
}
