/*
 * Maps one row of the NLReportGroup table onto an object that holds nine typed DataField values,
 * and writes changes back as text SQL commands over OLE DB. The constructor registers the fields
 * in _fields and seeds defaults. Property setters flag the field dirty and, on a real change, mark
 * the row Modified. Populate copies a reader row into both current and original values and resets
 * the state to Unchanged. Update picks INSERT, UPDATE or DELETE from that state, validating first
 * for insert and update, and after an insert reads the new key back. A generic collection loads
 * rows by table or by key, deletes by key, and marks items it creates as Added.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Collections.Generic;
using System.Windows.Forms;
using Obtaza.CodeBase;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.COVelmeria.PersistentObjects
{
    /// <summary> 
    /// Framework generated code, created on .
    /// Data Mapper object for NLReportGroup.
    /// DO NOT modify this code - to maintain it correctly, you will need to
    /// perform all maintenance using the framework design tool.
    /// ANY changes to this code will be lost once the design utility is applied.
    /// </summary> 
    public class PersistentNLReportGroup : OleDbBaseDataObject
    {
        /// <summary>
        /// The bracketed name is used by the delete command and in validation errors; the insert
        /// and update builders and the collection write the bare table name instead.
        /// </summary>
        public const string TABLE_NAME = "[NLReportGroup]";
        public const string FIELD_REPORTGROUPID = "ReportGroupID";
        public const string FIELD_REPORTID = "ReportID";
        public const string FIELD_GROUPNAME = "GroupName";
        public const string FIELD_ADDSUBTOTAL = "AddSubTotal";
        public const string FIELD_ISGRANDTOTAL = "IsGrandTotal";
        public const string FIELD_SORTINDEX = "SortIndex";
        public const string FIELD_LOGINNAME = "LoginName";
        public const string FIELD_RECORDTIMESTAMP = "RecordTimeStamp";
        public const string FIELD_GROUPTYPEID = "GroupTypeID";
               
        // Private declarations

        protected DataField _reportGroupID =new DataField(FIELD_REPORTGROUPID,typeof(int), true);
        /// <summary>
        /// SetDefaults later sets Nullable and IsIdentity to false on all nine fields, including
        /// the key, whatever the third constructor argument was.
        /// </summary>
        protected DataField _reportID =new DataField(FIELD_REPORTID,typeof(int), false);
        protected DataField _groupName =new DataField(FIELD_GROUPNAME,typeof(string), false);
        protected DataField _addSubTotal =new DataField(FIELD_ADDSUBTOTAL,typeof(bool), false);
        protected DataField _isGrandTotal =new DataField(FIELD_ISGRANDTOTAL,typeof(bool), false);
        protected DataField _sortIndex =new DataField(FIELD_SORTINDEX,typeof(int), false);
        protected DataField _loginName =new DataField(FIELD_LOGINNAME,typeof(string), false);
        protected DataField _recordTimeStamp =new DataField(FIELD_RECORDTIMESTAMP,typeof(DateTime), false);
        protected DataField _groupTypeID =new DataField(FIELD_GROUPTYPEID,typeof(int), false);

        /// <summary>
        /// Constructor
        /// A default set of values are applied to DataFields in the SetDefaults() method,
        /// which can be overridden if necessary.
        /// Private declarations are then initialized.
        /// </summary>
        public PersistentNLReportGroup() : base()
        {
            // Registration must happen here because ValidateField only walks _fields; a field left
            // out would never be checked for missing, invalid or too-long values.
            InitializeDataFieldCollection();
            // Gives every field a non-null starting value, so the ToString calls in ValidateField
            // and the SQL builders have something to work on for a fresh object.
            SetDefaults();
        }

        #region Public Properties
        /// <summary>
        /// Key of the row: the update and delete commands filter on it, the insert leaves it out,
        /// and Update overwrites it with the database-generated value after an insert.
        /// </summary>
        public int ReportGroupID
        {	
            get { return Convert.ToInt32(_reportGroupID.CurrentValue); }
            
            set 
            { 
			    // Only a real change calls DataStateChanged, but the field is marked dirty either
			    // way; setting 5 over an existing 5 leaves the row state alone yet sets IsDirty.
			    // Every setter below follows this pattern.
			    if (Convert.ToInt32(_reportGroupID.CurrentValue) != value)
			    {
				    DataStateChanged(DataRowState.Modified, FIELD_REPORTGROUPID);
			    }
                _reportGroupID.CurrentValue = Convert.ToInt32(value);
				_reportGroupID.IsDirty=true;
            }
        }
            
        /// <summary>
        /// Written as a quoted literal in both insert and update; validation never rejects it, so
        /// the default 0 is saved as is.
        /// </summary>
        public int ReportID
        {	
            get { return Convert.ToInt32(_reportID.CurrentValue); }
            
            set 
            { 
			    if (Convert.ToInt32(_reportID.CurrentValue) != value)
			    {
				    DataStateChanged(DataRowState.Modified, FIELD_REPORTID);
			    }
                _reportID.CurrentValue = Convert.ToInt32(value);
				_reportID.IsDirty=true;
            }
        }
            
        /// <summary>
        /// ValidateField rejects an empty or whitespace-only name and any name longer than 60
        /// characters.
        /// </summary>
        public string GroupName
        {	
            get { return Convert.ToString(_groupName.CurrentValue); }
            
            set 
            { 
			    if (Convert.ToString(_groupName.CurrentValue) != value)
			    {
				    DataStateChanged(DataRowState.Modified, FIELD_GROUPNAME);
			    }
                _groupName.CurrentValue = Convert.ToString(value);
				_groupName.IsDirty=true;
            }
        }
            
        /// <summary>
        /// Sent to SQL unquoted as the text of bool.ToString, that is True or False.
        /// </summary>
        public bool AddSubTotal
        {	
            get { return Convert.ToBoolean(_addSubTotal.CurrentValue); }
            
            set 
            { 
			    if (Convert.ToBoolean(_addSubTotal.CurrentValue) != value)
			    {
				    DataStateChanged(DataRowState.Modified, FIELD_ADDSUBTOTAL);
			    }
                _addSubTotal.CurrentValue = Convert.ToBoolean(value);
				_addSubTotal.IsDirty=true;
            }
        }
            
        public bool IsGrandTotal
        {	
            get { return Convert.ToBoolean(_isGrandTotal.CurrentValue); }
            
            set 
            { 
			    if (Convert.ToBoolean(_isGrandTotal.CurrentValue) != value)
			    {
				    DataStateChanged(DataRowState.Modified, FIELD_ISGRANDTOTAL);
			    }
                _isGrandTotal.CurrentValue = Convert.ToBoolean(value);
				_isGrandTotal.IsDirty=true;
            }
        }
            
        /// <summary>
        /// Not checked by validation; the default 0 is accepted on save.
        /// </summary>
        public int SortIndex
        {	
            get { return Convert.ToInt32(_sortIndex.CurrentValue); }
            
            set 
            { 
			    if (Convert.ToInt32(_sortIndex.CurrentValue) != value)
			    {
				    DataStateChanged(DataRowState.Modified, FIELD_SORTINDEX);
			    }
                _sortIndex.CurrentValue = Convert.ToInt32(value);
				_sortIndex.IsDirty=true;
            }
        }
            
        /// <summary>
        /// ValidateField rejects an empty or whitespace-only value and any value longer than 30
        /// characters.
        /// </summary>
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
				_loginName.IsDirty=true;
            }
        }
            
        /// <summary>
        /// Defaults to MyDateTime.MinValue, which ValidateField reports as invalid, so a caller has
        /// to set this before an insert or update can succeed.
        /// </summary>
        public DateTime RecordTimeStamp
        {	
            get { return Convert.ToDateTime(_recordTimeStamp.CurrentValue); }
            
            set 
            { 
			    if (Convert.ToDateTime(_recordTimeStamp.CurrentValue) != value)
			    {
				    DataStateChanged(DataRowState.Modified, FIELD_RECORDTIMESTAMP);
			    }
                _recordTimeStamp.CurrentValue = Convert.ToDateTime(value);
				_recordTimeStamp.IsDirty=true;
            }
        }
            
        /// <summary>
        /// Like the other integer fields, never validated, so 0 is saved unless a caller sets it.
        /// </summary>
        public int GroupTypeID
        {	
            get { return Convert.ToInt32(_groupTypeID.CurrentValue); }
            
            set 
            { 
			    if (Convert.ToInt32(_groupTypeID.CurrentValue) != value)
			    {
				    DataStateChanged(DataRowState.Modified, FIELD_GROUPTYPEID);
			    }
                _groupTypeID.CurrentValue = Convert.ToInt32(value);
				_groupTypeID.IsDirty=true;
            }
        }
	
        #endregion

        #region Protected Methods
        /// <summary>
        /// Overrides Populate to convert DBNulls to default values when a record is read.
        /// </summary>
        /// <param name="reader">OleDbDataReader holding the active result set.</param>
        protected override void Populate(OleDbDataReader reader)
        {
           
            // A DBNull column is skipped, leaving the field at its previous value; on a freshly
            // built object that is the SetDefaults value, for example 0 or an empty string.
            if (reader[FIELD_REPORTGROUPID] != System.DBNull.Value)
            {
                // Setting current and original to the same value makes the loaded row start with
                // no pending difference.
                _reportGroupID.CurrentValue = reader[FIELD_REPORTGROUPID];
                _reportGroupID.OriginalValue = reader[FIELD_REPORTGROUPID];
            }
            if (reader[FIELD_REPORTID] != System.DBNull.Value)
            {
                _reportID.CurrentValue = reader[FIELD_REPORTID];
                _reportID.OriginalValue = reader[FIELD_REPORTID];
            }
            if (reader[FIELD_GROUPNAME] != System.DBNull.Value)
            {
                _groupName.CurrentValue = reader[FIELD_GROUPNAME];
                _groupName.OriginalValue = reader[FIELD_GROUPNAME];
            }
            if (reader[FIELD_ADDSUBTOTAL] != System.DBNull.Value)
            {
                _addSubTotal.CurrentValue = reader[FIELD_ADDSUBTOTAL];
                _addSubTotal.OriginalValue = reader[FIELD_ADDSUBTOTAL];
            }
            if (reader[FIELD_ISGRANDTOTAL] != System.DBNull.Value)
            {
                _isGrandTotal.CurrentValue = reader[FIELD_ISGRANDTOTAL];
                _isGrandTotal.OriginalValue = reader[FIELD_ISGRANDTOTAL];
            }
            if (reader[FIELD_SORTINDEX] != System.DBNull.Value)
            {
                _sortIndex.CurrentValue = reader[FIELD_SORTINDEX];
                _sortIndex.OriginalValue = reader[FIELD_SORTINDEX];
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
            if (reader[FIELD_GROUPTYPEID] != System.DBNull.Value)
            {
                _groupTypeID.CurrentValue = reader[FIELD_GROUPTYPEID];
                _groupTypeID.OriginalValue = reader[FIELD_GROUPTYPEID];
            }
            // Marks the freshly read row as clean, so Update returns at once until a setter
            // changes something.
            _dataRowState = DataRowState.Unchanged;
        }

        /// <summary>
        /// Performs INSERT, UPDATE or DELETE operation on the data mapper in the current data state.
        /// Called as a result of calling Save.
        /// </summary>
        public override void Update()
        {
            // Returns before any command is created, so saving an unchanged row costs no database
            // round trip.
            if(_dataRowState==DataRowState.Unchanged)return; // exit if nothing has changed
            using (OleDbCommand cmd = new OleDbCommand())
            {
                // Borrows the shared connection and any active transaction, so this statement
                // commits or rolls back together with other work on the same connection.
                cmd.Connection = (OleDbConnection)_serverConnection.ActiveConnection;
                cmd.CommandType = CommandType.Text;
                cmd.Transaction = (OleDbTransaction)_serverConnection.ActiveTransaction;
			
                if(_dataRowState==DataRowState.Added) 
                {
                    // ValidateField throws AvValidationException before any SQL runs, so invalid
                    // data never reaches the database.
                    ValidateField();
                    InitInsertCommand(cmd);
                }
                else if(_dataRowState==DataRowState.Modified)
                {
                    ValidateField();
                    InitUpdateCommand(cmd);
                }
                else if(_dataRowState==DataRowState.Deleted)
                {
                    // Deletes skip validation; only the key is needed.
                    InitDeleteCommand(cmd);
                }
                cmd.ExecuteNonQuery();
                // The same command, connection and transaction are reused, so @@IDENTITY returns
                // the last identity value produced on this connection by the insert just run.
                if (_dataRowState == DataRowState.Added)
                {
                    // retrieve & assign PK for subsequent UPDATE operations
                    cmd.CommandText = "SELECT @@IDENTITY;";
                    // Stored as the scalar's string form; the ReportGroupID getter converts it
                    // back, so "42" reads as 42.
                    _reportGroupID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
                }
            }
            // Reached only when the statement succeeded; if execution throws, the state is kept
            // and a later Update issues the same operation again.
            _dataRowState=DataRowState.Unchanged;
        }
	
        /// <summary>
        /// Called as sdata fields are added to the collection in Constructor.
        /// </summary>
        /// <param name="field">DataField added</param>
        protected virtual void OnAddingDataFieldToCollection(DataField field)
        {   
            // A subclass may override this hook; an override that does not add the field removes
            // it from validation.
            _fields.Add(field);
        }

        /// <summary>
        /// Initialize the DataField collection.  Add a statement for each field in the data mapper.
        /// </summary>
        protected void InitializeDataFieldCollection()
        {
            // Registration order decides the order in which ValidateField checks fields and
            // therefore the order of exceptions in its list.
            OnAddingDataFieldToCollection(_reportGroupID);
            OnAddingDataFieldToCollection(_reportID);
            OnAddingDataFieldToCollection(_groupName);
            OnAddingDataFieldToCollection(_addSubTotal);
            OnAddingDataFieldToCollection(_isGrandTotal);
            OnAddingDataFieldToCollection(_sortIndex);
            OnAddingDataFieldToCollection(_loginName);
            OnAddingDataFieldToCollection(_recordTimeStamp);
            OnAddingDataFieldToCollection(_groupTypeID);		
        }

        /// <summary>
        /// Validates the field.
        /// Test fields flagged as Mandatory (nullable = false) or maximum length, if applicable.
        /// </summary>
        protected virtual void ValidateField()
        {
            // Gathers every failure instead of stopping at the first, so a caller sees all bad
            // fields from one save attempt.
            bool isInvalid = false;
            List<AvDataException> exceptions = new List<AvDataException>();
			
            foreach (DataField field in _fields)
            {
                // SetDefaults makes all nine fields non-nullable, but only string and DateTime
                // fields can fail this check; integers and booleans always pass.
                if (!field.Nullable)
                {
                    if (field.DataType == typeof(string))
                    {
                        // Trimmed before comparing, so "   " counts as missing just like an empty
                        // string.
                        if (field.CurrentValue.ToString().Trim() == string.Empty)
                        {
                            isInvalid = true;
                            exceptions.Add(new AvMissingDataException(field));
                        }
                    }
                    else  if (field.DataType == typeof(DateTime))
					{
						if(MyDateTime.IsMinValue((DateTime)field.CurrentValue))
						{
                            isInvalid = true;
                            exceptions.Add(new AvInvalidDataException(field));
						}
					}
                }

                // The length check runs whether or not the field is nullable, and MaxLength -1
                // means no limit; a 61-character GroupName gives an AvDataOverflowException.
                if (field.DataType == typeof(string) && field.MaxLength != -1)
                {
                    // Length is measured untrimmed, so trailing spaces count toward the limit.
                    if (field.CurrentValue.ToString().Length > field.MaxLength)
                    {
                        isInvalid = true;
                        exceptions.Add(new AvDataOverflowException(field));
                    }
                }
            }
            if(isInvalid)
            {
                // One exception carries the whole list, naming the operation and the table.
                throw new AvValidationException("Update",TABLE_NAME,exceptions);
            }
        }
	
        #endregion
	
        #region Private Methods
		
        /// <summary>
        /// Sets the default values for value semantic fields. 
        /// Called in constructor.
        /// If null semantics or string defaults need to be changed, override this and
        /// add values to individual fields, if necessary.  
        /// </summary>
        private void SetDefaults()
        {
			// Each field gets a matching original value and is marked non-nullable and not
			// identity; a subclass can't override this private method, so the constructor always
			// applies it.
			_reportGroupID.CurrentValue = Convert.ToInt32(0);
			_reportGroupID.OriginalValue = _reportGroupID.CurrentValue;
			_reportGroupID.Nullable = false;
			_reportGroupID.IsIdentity = false;
			_reportID.CurrentValue = Convert.ToInt32(0);
			_reportID.OriginalValue = _reportID.CurrentValue;
			_reportID.Nullable = false;
			_reportID.IsIdentity = false;
			_groupName.CurrentValue = Convert.ToString(string.Empty);
			_groupName.OriginalValue = _groupName.CurrentValue;
			_groupName.Nullable = false;
			_groupName.IsIdentity = false;			
            // The two MaxLength values here, 60 for GroupName and 30 for LoginName, are the only
            // length limits ValidateField enforces.
            _groupName.MaxLength = 60;
			_addSubTotal.CurrentValue = Convert.ToBoolean(false);
			_addSubTotal.OriginalValue = _addSubTotal.CurrentValue;
			_addSubTotal.Nullable = false;
			_addSubTotal.IsIdentity = false;
			_isGrandTotal.CurrentValue = Convert.ToBoolean(false);
			_isGrandTotal.OriginalValue = _isGrandTotal.CurrentValue;
			_isGrandTotal.Nullable = false;
			_isGrandTotal.IsIdentity = false;
			_sortIndex.CurrentValue = Convert.ToInt32(0);
			_sortIndex.OriginalValue = _sortIndex.CurrentValue;
			_sortIndex.Nullable = false;
			_sortIndex.IsIdentity = false;
			_loginName.CurrentValue = Convert.ToString(string.Empty);
			_loginName.OriginalValue = _loginName.CurrentValue;
			_loginName.Nullable = false;
			_loginName.IsIdentity = false;			
            _loginName.MaxLength = 30;
			_recordTimeStamp.CurrentValue = Convert.ToDateTime(MyDateTime.MinValue);
			_recordTimeStamp.OriginalValue = _recordTimeStamp.CurrentValue;
			_recordTimeStamp.Nullable = false;
			_recordTimeStamp.IsIdentity = false;
			_groupTypeID.CurrentValue = Convert.ToInt32(0);
			_groupTypeID.OriginalValue = _groupTypeID.CurrentValue;
			_groupTypeID.Nullable = false;
			_groupTypeID.IsIdentity = false;			
        }
		
        /// <summary>
        /// Called from Update - creates an OleDbCommand object for INSERT operations.
        /// </summary>
        /// <param name="cmd">OleDbCommand object to INSERT.</param>
        private void InitInsertCommand(OleDbCommand cmd)
        {
            // ReportGroupID is left out of the column list because the database supplies it, and
            // Update reads it back afterwards.
            string sql="INSERT INTO "
            + "NLReportGroup ("
            +"ReportID"
            +",GroupName"
            +",AddSubTotal"
            +",IsGrandTotal"
            +",SortIndex"
            +",LoginName"
            +",RecordTimeStamp"
            +",GroupTypeID"
            +") Values ("
            ;
            // The value order must match the column order above; integers are quoted, booleans are
            // not, and the date is a quoted formatted string.
            sql = string.Format("{0}'{1}'",sql,_reportID.CurrentValue.ToString());
            // FormatSQLString doubles single quotes, so O'Neil becomes O''Neil inside the literal.
            sql = string.Format("{0},'{1}'",sql,FormatSQLString(_groupName.CurrentValue));
            sql = string.Format("{0},{1}",sql,FormatSQLString(_addSubTotal.CurrentValue));
            sql = string.Format("{0},{1}",sql,FormatSQLString(_isGrandTotal.CurrentValue));
            sql = string.Format("{0},'{1}'",sql,_sortIndex.CurrentValue.ToString());
            sql = string.Format("{0},'{1}'",sql,FormatSQLString(_loginName.CurrentValue));
            sql = string.Format("{0},'{1}'",sql,FormatSQLDate(_recordTimeStamp.CurrentValue));
            sql = string.Format("{0},'{1}'",sql,_groupTypeID.CurrentValue.ToString());
            sql = sql +")";
            
            cmd.CommandText=sql;
        }
        /// <summary>
        /// Called from Update - creates an OleDbCommand object for UPDATE operations.
        /// </summary>
        /// <param name="cmd">OleDbCommand object to UPDATE.</param>
        private void InitUpdateCommand(OleDbCommand cmd)
        {
            // Every non-key column is rewritten, whether or not its field is dirty.
            string sql = "UPDATE "
            + "NLReportGroup";
            sql = string.Format("{0} Set {1}='{2}'",sql,FIELD_REPORTID,_reportID.CurrentValue.ToString());
            sql = string.Format("{0}, {1}='{2}'",sql,FIELD_GROUPNAME,FormatSQLString(_groupName.CurrentValue));
            sql = string.Format("{0}, {1}={2}",sql,FIELD_ADDSUBTOTAL,FormatSQLString(_addSubTotal.CurrentValue));
            sql = string.Format("{0}, {1}={2}",sql,FIELD_ISGRANDTOTAL,FormatSQLString(_isGrandTotal.CurrentValue));
            sql = string.Format("{0}, {1}='{2}'",sql,FIELD_SORTINDEX,_sortIndex.CurrentValue.ToString());
            sql = string.Format("{0}, {1}='{2}'",sql,FIELD_LOGINNAME,FormatSQLString(_loginName.CurrentValue));
            sql = string.Format("{0}, {1}='{2}'",sql,FIELD_RECORDTIMESTAMP,FormatSQLDate(_recordTimeStamp.CurrentValue));
            sql = string.Format("{0}, {1}='{2}'",sql,FIELD_GROUPTYPEID,_groupTypeID.CurrentValue.ToString());
            // The key is written unquoted, so the row matched is the one whose ReportGroupID
            // equals the current field value.
            sql = string.Format("{0} where ReportGroupID={1}",sql, _reportGroupID.CurrentValue.ToString());
            
            cmd.CommandText=sql;
        }
        /// <summary>
        /// Called from Update - creates an OleDbCommand object for DELETE operations.
        /// </summary>
        /// <param name="cmd">OleDbCommand object to DELETE.</param>
        private void InitDeleteCommand(OleDbCommand cmd)
        {
            // Uses the bracketed table name and the current key; a key of 0 from an unsaved object
            // targets ReportGroupID 0.
            string sql = "Delete from {0} where {1}={2}";
            sql = string.Format(sql, 
                TABLE_NAME,
                FIELD_REPORTGROUPID,
                this._reportGroupID.CurrentValue.ToString());
            cmd.CommandText=sql;
        }
        
        /// <summary>
        /// Converts data object to SQL Server friendly string format.
        /// </summary>
        /// <param name="date">Data date value.</param>
        /// <returns>SQL friendly string.</returns>
        private string FormatSQLDate(object date)
        {
            DateTime dt = Convert.ToDateTime(date);
            // Uses a 24-hour clock with no fractional seconds, so milliseconds are dropped on
            // save.
            return dt.ToString("yyyy-MM-dd HH:mm:ss");
        }
        /// <summary>
        /// Converts data object to SQL Server friendly string format.
        /// </summary>
        /// <param name="value">Data value.</param>
        /// <returns>SQL friendly string.</returns>
        private string FormatSQLString(object value)
        {
            // A null object yields an empty string, which the callers then wrap in quotes or write
            // as is.
            if(value==null)
            {
                return String.Empty;
            }
            else 
            {
                // Calls the string overload, because value.ToString() is typed string, so this is
                // not recursion.
                return FormatSQLString(value.ToString());
            }
        }
        private string FormatSQLString(string value)
        {
            // Doubles each single quote so the text can sit inside a quoted SQL literal.
            value=value.Replace("'","''");
            return value;
        }
        #endregion
    }
    
    /// <summary> 
    /// Framework generated code, created on .
    /// DataMapper Collection object for PersistentNLReportGroup.
    /// DO NOT modify this code - to maintain it correctly, you will need to
    /// perform all maintenance using the framework design tool.
    /// ANY changes to this code will be lost once the design utility is applied.
    /// </summary> 
    public class PersistentNLReportGroupCollection<T> : OleDbBaseDataObjectCollection<T>
    {
        // Constructor
        public PersistentNLReportGroupCollection(OleDbServerConnection serverConnection): base(serverConnection)
        {
            // The unbracketed name is used by Load and Delete below.
            _tableName = "NLReportGroup";
        }

        #region Public Properties
	
        /// <summary>
        /// Returns default(T), null for reference types, when the collection is empty rather than
        /// throwing.
        /// </summary>
        public T First
        {
            get
            {
                if(Items.Count==0)return default(T);
                return Items[0];
            }
        }
	
        #region IsDirty
        /// <summary>
        /// Stops at the first dirty element; an empty collection reports false.
        /// </summary>
        public bool IsDirty
        {
            get
            {
                foreach(T element in this)
                {
                    if((element as OleDbBaseDataObject).IsDirty) return true;
                }
                return false;
            }
        }
        #endregion
        #endregion
	
        #region Public Methods
    /// <summary>
        /// Runs a query to retrieve all records from the table.
        /// The count of records will be stored in RecordCount.
        /// </summary>
        /// <returns>false if no records found</returns>
        // Load operations
        public bool Load()
        {
            // Appends _defaultOrderBy after the table name, and goes straight to ProcessReader, so
            // an empty table returns false without the AvLoadFailedException that Load by key can
            // throw.
            OleDbDataReader reader = null;
            OleDbCommand cmd = (OleDbCommand)PrepareTextCommand("Select * From " +_tableName +" "+_defaultOrderBy);
            reader=cmd.ExecuteReader();
            return ProcessReader(reader); 
        }


        /// <summary>
        /// Runs a query to retrieve a record from the table, based on key parameters.
        /// The count of records will be stored in RecordCount.
        /// </summary>
        /// <returns>false if no records found</returns>
        public bool Load(int reportGroupID)
        {
            // The key is written as plain integer text, matching the unquoted form used by the
            // item's own update and delete.
            string sql = "Select * from {0} where {1}={2}";
            sql = string.Format(sql, _tableName, PersistentNLReportGroup.FIELD_REPORTGROUPID, reportGroupID.ToString());
            OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(sql);
            return ProcessDataReader(cmd.ExecuteReader());
        }

        /// <summary>
        /// Runs a SQL command to delete one or more records from the PersistentNLReportGroup table.
        /// </summary>
        public void Delete(int reportGroupID)
        {
            // Deletes rows straight in the database; items already loaded in this collection are
            // left untouched.
            string sql = "Delete from {0} where {1}={2}";
            sql = string.Format(sql, 
                _tableName, 
                PersistentNLReportGroup.FIELD_REPORTGROUPID, 
                reportGroupID.ToString());
            OleDbCommand cmd = (OleDbCommand) PrepareTextCommand(sql);
            cmd.ExecuteNonQuery();
        }
        #endregion

        #region Private Methods
        private bool ProcessDataReader(OleDbDataReader reader)
        {
            // When no rows were read, _throwNoDataException decides between throwing
            // AvLoadFailedException and returning false.
            if(!ProcessReader(reader))
            {
                if(_throwNoDataException)
                {
                    throw new AvLoadFailedException(_tableName);
                }
                return false;
            }
            return true;
        }
        #endregion

        #region Abstract Base Implementations
        protected override object AddNewCore()
        {

            // The base creates the item; giving it the collection's server and the Added state
            // makes its next Update run an INSERT.
            IOleDbPersistentObject item = (IOleDbPersistentObject) base.AddNewCore();
            item.DBServer = _server;
            item.RowState = DataRowState.Added;
            return item;
        }
        #endregion

	}
}
