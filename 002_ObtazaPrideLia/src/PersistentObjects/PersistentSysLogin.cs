/*
 * Maps one row of the SysLogin table to an object whose typed properties sit over DataField
 * holders, and writes it back with SQL text built by hand. Each property setter flags its field
 * dirty on every assignment. It also marks the row modified through DataStateChanged, but only
 * when the value differs. Populate copies the non-null reader columns into both current and
 * original values and marks the row unchanged. Update chooses insert, update or delete from the
 * row state and validates first for insert and update. After an insert it reads the new identity
 * back into LoginID.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Data.OleDb;
using Obtaza.Data.Core;
using Obtaza.CodeBase;
using Obtaza.PrideLia;


namespace Obtaza.PrideLia.PersistentObjects
{
    /// <summary>
    /// PersistentBaseSysLogin object
    /// </summary>
    public class PersistentSysLogin : OleDbBaseDataObject
    {
        /// <summary>
        /// Constants for table and fields
        /// </summary>
        public const string TABLE_NAME = "[SysLogin]";
        /// <summary>
        /// Column names used by Populate and the delete command; the DataField declarations below
        /// repeat the same names as literals.
        /// </summary>
        public const string FIELD_LOGINID = "LoginID";
        public const string FIELD_USERNAME = "UserName";
        public const string FIELD_LOGINDATE = "LoginDate";
        public const string FIELD_LOGINHOST = "LoginHost";

        //#n fields declaration 
        protected DataField _loginID = new DataField("LoginID", typeof(Int32), true);
        /// <summary>
        /// Each DataField gets its column name, type and a third flag here; SetDefaults then sets
        /// nullability and identity for each one.
        /// </summary>
        protected DataField _userName = new DataField("UserName", typeof(String), false);
        protected DataField _loginDate = new DataField("LoginDate", typeof(DateTime), false);
        protected DataField _loginHost = new DataField("LoginHost", typeof(String), false);
       
        /// <summary>
        /// Default constructor
        /// </summary>
        public PersistentSysLogin()
        {
            // Registering the fields lets ValidateField iterate them. SetDefaults then gives each
            // field a non-null starting value, so validation can call ToString or cast to DateTime
            // without hitting null.
            InitializeDataFieldCollection();
            SetDefaults();
        }

        /// <summary>
        /// LoginID
        /// </summary>
        public Int32 LoginID
        {
            // Reads 0 until a row is loaded or an insert stores its generated identity.
            get { return Convert.ToInt32(_loginID.CurrentValue); }
            set
            {
                // The modified state is raised only when the value actually changes, but the field
                // is marked dirty on every assignment, even when the same value is assigned; the
                // other setters follow the same pattern.
                if (Convert.ToInt32(_loginID.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_LOGINID);
                _loginID.CurrentValue = Convert.ToInt32(value);
                _loginID.IsDirty = true;
            }
        }

        /// <summary>
        /// UserName
        /// </summary>
        public string UserName
        {
            get { return Convert.ToString(_userName.CurrentValue); }
            set
            {
                if (Convert.ToString(_userName.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_USERNAME);
                _userName.CurrentValue = Convert.ToString(value);
                _userName.IsDirty = true;
            }
        }

        /// <summary>
        /// LoginDate
        /// </summary>
        public DateTime LoginDate
        {
            get { return Convert.ToDateTime(_loginDate.CurrentValue); }
            set
            {
                if (Convert.ToDateTime(_loginDate.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_LOGINDATE);
                _loginDate.CurrentValue = Convert.ToDateTime(value);
                _loginDate.IsDirty = true;
            }
        }

        /// <summary>
        /// LoginHost
        /// </summary>
        public string LoginHost
        {
            get { return Convert.ToString(_loginHost.CurrentValue); }
            set
            {
                if (Convert.ToString(_loginHost.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_LOGINHOST);
                _loginHost.CurrentValue = Convert.ToString(value);
                _loginHost.IsDirty = true;
            }
        }
        

        /// <summary>
        /// Columns that hold a database null are skipped and keep their SetDefaults values, so a
        /// null LoginHost reads back as an empty string. Setting both current and original values
        /// leaves a freshly loaded row with no pending change.
        /// </summary>
        protected override void Populate(OleDbDataReader reader)
        {
            if (reader[FIELD_LOGINID] != DBNull.Value)
            {
                _loginID.CurrentValue = reader[FIELD_LOGINID];
                _loginID.OriginalValue = reader[FIELD_LOGINID];
            }
            if (reader[FIELD_USERNAME] != DBNull.Value)
            {
                _userName.CurrentValue = reader[FIELD_USERNAME];
                _userName.OriginalValue = reader[FIELD_USERNAME];
            }
            if (reader[FIELD_LOGINDATE] != DBNull.Value)
            {
                _loginDate.CurrentValue = reader[FIELD_LOGINDATE];
                _loginDate.OriginalValue = reader[FIELD_LOGINDATE];
            }
            if (reader[FIELD_LOGINHOST] != DBNull.Value)
            {
                _loginHost.CurrentValue = reader[FIELD_LOGINHOST];
                _loginHost.OriginalValue = reader[FIELD_LOGINHOST];
            }
            // Set directly rather than through DataStateChanged, because loading is not an edit.
            _dataRowState = DataRowState.Unchanged;
        }

        /// <summary>
        /// Update() method.<br />
        /// If the DataRowState property set to "Added" then inserts a new record in the data source<br />
        /// If the DataRowState property set to "Modified" then updates the data source<br />
        /// If the DataRowState property set to "Deleted" then deletes the data in the data source<br />
        /// Re-initialize the DataRowState property after saving
        /// </summary>
        public override void Update()
        {
            // An unchanged row makes no trip to the database.
            if (_dataRowState == DataRowState.Unchanged) return;
            using (OleDbCommand cmd = new OleDbCommand())
            {
                // The command shares the connection and transaction of this object's server
                // connection, so the write commits or rolls back together with that transaction.
                cmd.Connection = (OleDbConnection)_serverConnection.ActiveConnection;
                cmd.CommandType = System.Data.CommandType.Text;
                cmd.Transaction = (OleDbTransaction)_serverConnection.ActiveTransaction;
                if (_dataRowState == DataRowState.Added)
                {
                    // Validation runs before any SQL is built, so an invalid row throws
                    // AvValidationException and no command runs. A row being deleted is not
                    // validated.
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

                // execute command
                cmd.ExecuteNonQuery();
                //# retrieve the IDENTITY value of the Auto Number field
                if (_dataRowState == DataRowState.Added)
                {
                    // @@IDENTITY on the same connection returns the last identity generated there,
                    // which is the key of the row just inserted. It is stored as the helper's
                    // string result, and the LoginID getter converts it back to an integer.
                    cmd.CommandText = "SELECT @@IDENTITY;";
                    _loginID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
                }
            }
            
            // Reached only when the command succeeded. An exception leaves the row state as it
            // was, so the same save can be tried again.
            _dataRowState = DataRowState.Unchanged;
        }


        #region private methods

        /// <summary>
        /// Virtual, so a subclass can change which fields end up in the collection that
        /// ValidateField walks.
        /// </summary>
        protected virtual void OnAddingDataFieldToCollection(DataField field)
        {
            _fields.Add(field);
        }

        protected void InitializeDataFieldCollection()
        {
                OnAddingDataFieldToCollection(_loginID);
                OnAddingDataFieldToCollection(_userName);
                OnAddingDataFieldToCollection(_loginDate);
                OnAddingDataFieldToCollection(_loginHost);
                                
        }

        /// <summary>
        /// This function will validate all the fields in the collection.
        /// Any invalid fields found will be added to a List of AvDataException
        /// which is then used to create an AvValidationException which is then
        /// thrown out.
        /// </summary>
        protected virtual void ValidateField()
        {
            // Only non-nullable fields get the missing-value checks: a string that is empty after
            // trimming, or a date equal to the library's minimum. With the defaults, a new row
            // with LoginHost empty or LoginDate unset fails, while an empty UserName passes
            // because it is nullable. LoginID is neither string nor date, so it is never checked.
            // Every string field whose MaxLength is not -1 gets the length check.
            bool throwException = false;
            List<AvDataException> VexList = new List<AvDataException>();
            foreach (DataField field in _fields)
            {
                if (!field.Nullable)
                {
                    if (field.DataType == typeof(string))
                    {
                        if (field.CurrentValue.ToString().Trim() == string.Empty)
                        {
                            throwException = true;
                            VexList.Add(new AvMissingDataException(field));
                        }
                    }
                    else if (field.DataType == typeof(DateTime))
                    {
                        if (MyDateTime.IsMinValue((DateTime)field.CurrentValue))
                        {
                            throwException = true;
                            VexList.Add(new AvInvalidDataException(field));
                        }
                    }
                }
                if (field.DataType == typeof(string))
                {
                    if (field.MaxLength != -1)
                    {
                        if (field.CurrentValue.ToString().Length > field.MaxLength)
                        {
                            throwException = true;
                            VexList.Add(new AvDataOverflowException(field));
                        }
                    }
                }
            }//end foreach

            if (throwException)
                throw new AvValidationException("Update", TABLE_NAME, VexList);

        }

        /// <summary>
        /// Gives every field a non-null initial value and a matching original value. UserName is
        /// the only nullable field, and no field is marked as identity here.
        /// </summary>
        private void SetDefaults()
        {
            //LoginID
            _loginID.CurrentValue = Convert.ToInt32(0);
            _loginID.OriginalValue = _loginID.CurrentValue;
            _loginID.Nullable = false;
            _loginID.IsIdentity = false;
            //UserName
            _userName.CurrentValue = Convert.ToString(string.Empty);
            _userName.OriginalValue = _userName.CurrentValue;
            _userName.Nullable = true;
            _userName.IsIdentity = false;
            //LoginDate
            _loginDate.CurrentValue = Convert.ToDateTime(MyDateTime.MinValue);
            _loginDate.OriginalValue = _loginDate.CurrentValue;
            _loginDate.Nullable = false;
            _loginDate.IsIdentity = false;
            //LoginHost
            _loginHost.CurrentValue = Convert.ToString(string.Empty);
            _loginHost.OriginalValue = _loginHost.CurrentValue;
            _loginHost.Nullable = false;
            _loginHost.IsIdentity = false;
        }

        /// <summary>
        /// LoginID is left out of the column list so the database generates it. Strings have their
        /// apostrophes doubled and the date uses yyyy-MM-dd HH:mm:ss, each inside single quotes;
        /// for example, the value ab'c is written as 'ab''c'.
        /// </summary>
        private void InitInsertCommand(OleDbCommand cmd)
        {
            string selList = "INSERT INTO SysLogin (UserName,LoginDate,LoginHost) Values (";
            selList = string.Format("{0}'{1}'", selList, FormatSQLString(_userName.CurrentValue));
            selList = string.Format("{0},'{1}'", selList, FormatSQLDate(_loginDate.CurrentValue));
            selList = string.Format("{0},'{1}'", selList, FormatSQLString(_loginHost.CurrentValue));
            selList = selList + ")";
            cmd.CommandText = selList;
        }

        /// <summary>
        /// Rewrites all three data columns, whether dirty or not, in the row whose LoginID equals
        /// the current value.
        /// </summary>
        private void InitUpdateCommand(OleDbCommand cmd)
        {
            string selList = "UPDATE SysLogin";
            selList = string.Format("{0} Set UserName='{1}'", selList, FormatSQLString(_userName.CurrentValue));
            selList = string.Format("{0}, LoginDate='{1}'", selList, FormatSQLDate(_loginDate.CurrentValue));
            selList = string.Format("{0}, LoginHost='{1}'", selList, FormatSQLString(_loginHost.CurrentValue));
            selList = string.Format("{0} where LoginID={1}", selList, _loginID.CurrentValue.ToString());
            cmd.CommandText = selList;
        }

        /// <summary>
        /// Uses the bracketed table name constant, whereas the insert and update text name the
        /// table directly.
        /// </summary>
        private void InitDeleteCommand(OleDbCommand cmd)
        {
            string selList = "Delete from {0} where {1}={2}";
            selList = string.Format(selList, TABLE_NAME, FIELD_LOGINID, _loginID.CurrentValue.ToString());
            cmd.CommandText = selList;
        }

        private string FormatSQLDate(object date)
        {
            // The format drops any fractional seconds; a value that cannot be converted to
            // DateTime makes this throw.
            return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
        }

        /// <summary>
        /// A null value becomes an empty string. Anything else is converted with ToString and
        /// passed to the string overload.
        /// </summary>
        private string FormatSQLString(object value)
        {
            if (value == null)
                return string.Empty;
            else
                return FormatSQLString(value.ToString());
        }

        private string FormatSQLString(string value)
        {
            value = value.Replace("'", "''"); // allow apostrophe in data
            return value;
        }
        #endregion ////private methods


    }
}
