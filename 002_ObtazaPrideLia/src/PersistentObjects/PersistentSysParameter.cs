/*
 * Maps one row of the SysParameter table to an object that tracks edits and writes them back
 * through OLE DB. Each column is a DataField registered in the shared _fields list at construction
 * and then given its default, nullability and length limit. Typed properties read and write those
 * fields and report real changes to the base class through DataStateChanged. Populate copies a
 * reader row into the fields and marks the object Unchanged. Update then chooses an INSERT, UPDATE
 * or DELETE from the row state, validates inserts and updates against _fields, builds the SQL text
 * by string formatting, and runs it on the server connection's active connection and transaction.
 */
using System;
using System.Data;
using System.Collections.Generic;
using System.Data.OleDb;

using Obtaza.CodeBase;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.PersistentObjects
{
	//*****************************************************************
	/// <summary>
	/// PersistentSysParameter
	/// </summary>

	public class PersistentSysParameter : OleDbBaseDataObject
	{
		/// <summary>
		/// Bracketed table name, used by the DELETE statement and as the table reported in
		/// validation errors; the INSERT and UPDATE text name the table without brackets.
		/// </summary>
		public const string TABLE_NAME = "[SysParameter]";
		#region Field constants
		/// <summary>
		/// Column names shared by the DataField definitions, the reader lookups in Populate and the
		/// DELETE clause; renaming a column means changing its constant and the literal names in
		/// InitInsertCommand and InitUpdateCommand together.
		/// </summary>
		public const string FIELD_PARAMETERID = "ParameterID";
		public const string FIELD_DEFAULTENQUIRYSHOWMONTHS = "DefaultEnquiryShowMonths";
		public const string FIELD_DELETEARCHIVEDFILESOLDERTHANDAYS = "DeleteArchivedFilesOlderThanDays";
		public const string FIELD_PURGETRANSACTIONSOLDERTHANMONTHS = "PurgeTransactionsOlderThanMonths";
		public const string FIELD_ENABLEMAILINTEGRATION = "EnableMailIntegration";
		public const string FIELD_REPORTINGODBCUSERNAME = "ReportingODBCUserName";
		public const string FIELD_REPORTINGODBCUSERPASSWORD = "ReportingODBCUserPassword";
		public const string FIELD_REPORTINGDATASOURCEID = "ReportingDataSourceID";
		public const string FIELD_ISDEMO = "IsDemo";
		public const string FIELD_DEMOAUTOIMPORTPATH = "DemoAutoImportPath";
		public const string FIELD_LOGINNAME = "LoginName";
		public const string FIELD_RECORDTIMESTAMP = "RecordTimeStamp";
		#endregion

		#region Fields

		/// <summary>
		/// Each DataField pairs a column name with its CLR type and holds current and original
		/// values, plus the IsDirty, Nullable, IsIdentity and MaxLength settings that SetDefaults
		/// fills in; the third constructor argument is true only for this key field.
		/// </summary>
		protected DataField _parameterID = new DataField(FIELD_PARAMETERID, typeof(int), true);
		protected DataField _defaultEnquiryShowMonths = new DataField(FIELD_DEFAULTENQUIRYSHOWMONTHS, typeof(int), false);
		protected DataField _deleteArchivedFilesOlderThanDays = new DataField(FIELD_DELETEARCHIVEDFILESOLDERTHANDAYS, typeof(int), false);
		protected DataField _purgeTransactionsOlderThanMonths = new DataField(FIELD_PURGETRANSACTIONSOLDERTHANMONTHS, typeof(int), false);
		protected DataField _enableMailIntegration = new DataField(FIELD_ENABLEMAILINTEGRATION, typeof(bool), false);
		protected DataField _reportingODBCUserName = new DataField(FIELD_REPORTINGODBCUSERNAME, typeof(string), false);
		protected DataField _reportingODBCUserPassword = new DataField(FIELD_REPORTINGODBCUSERPASSWORD, typeof(string), false);
		protected DataField _reportingDataSourceID = new DataField(FIELD_REPORTINGDATASOURCEID, typeof(int), false);
		protected DataField _isDemo = new DataField(FIELD_ISDEMO, typeof(bool), false);
		protected DataField _demoAutoImportPath = new DataField(FIELD_DEMOAUTOIMPORTPATH, typeof(string), false);
		protected DataField _loginName = new DataField(FIELD_LOGINNAME, typeof(string), false);
		/// <summary>
		/// Non-nullable and defaulting to MyDateTime.MinValue, so ValidateField rejects any insert
		/// or update until a real timestamp is assigned.
		/// </summary>
		protected DataField _recordTimeStamp = new DataField(FIELD_RECORDTIMESTAMP, typeof(DateTime), false);
		#endregion

		//=============================================================
		public PersistentSysParameter()
		//=============================================================
		{
			// Registers every field in _fields, which ValidateField iterates; SetDefaults then
			// gives each field its starting value and the Nullable and MaxLength rules that
			// validation reads.
			InitializeDataFieldCollection ();
			SetDefaults();
		}

		#region Properties

		//=================================================================
		/// <summary>
		/// ParameterID
		/// </summary>
		public int ParameterID
		//=================================================================
		{
			// Every property follows this pattern. The getter converts the stored object, which
			// after Populate is the raw reader value, so a column of another numeric type still
			// reads as int. The setter calls DataStateChanged only when the value differs, but
			// marks the field dirty on every assignment: assigning 5 when the field already holds
			// 5 skips DataStateChanged yet sets IsDirty.
			get {return(Convert.ToInt32(_parameterID.CurrentValue));}
			set
			{
				if (Convert.ToInt32(_parameterID.CurrentValue) != value)	
				{
					DataStateChanged(DataRowState.Modified, FIELD_PARAMETERID);	
				}

				_parameterID.CurrentValue = Convert.ToInt32(value);
				_parameterID.IsDirty = true; 
			}
		}

		//=================================================================
		/// <summary>
		/// DefaultEnquiryShowMonths
		/// </summary>
		public int DefaultEnquiryShowMonths
		//=================================================================
		{
			get {return(Convert.ToInt32(_defaultEnquiryShowMonths.CurrentValue));}
			set
			{
				if (Convert.ToInt32(_defaultEnquiryShowMonths.CurrentValue) != value)	
				{
					DataStateChanged(DataRowState.Modified, FIELD_DEFAULTENQUIRYSHOWMONTHS);	
				}

				_defaultEnquiryShowMonths.CurrentValue = Convert.ToInt32(value);
				_defaultEnquiryShowMonths.IsDirty = true; 
			}
		}

		//=================================================================
		/// <summary>
		/// DeleteArchivedFilesOlderThanDays
		/// </summary>
		public int DeleteArchivedFilesOlderThanDays
		//=================================================================
		{
			get {return(Convert.ToInt32(_deleteArchivedFilesOlderThanDays.CurrentValue));}
			set
			{
				if (Convert.ToInt32(_deleteArchivedFilesOlderThanDays.CurrentValue) != value)	
				{
					DataStateChanged(DataRowState.Modified, FIELD_DELETEARCHIVEDFILESOLDERTHANDAYS);	
				}

				_deleteArchivedFilesOlderThanDays.CurrentValue = Convert.ToInt32(value);
				_deleteArchivedFilesOlderThanDays.IsDirty = true; 
			}
		}

		//=================================================================
		/// <summary>
		/// PurgeTransactionsOlderThanMonths
		/// </summary>
		public int PurgeTransactionsOlderThanMonths
		//=================================================================
		{
			get {return(Convert.ToInt32(_purgeTransactionsOlderThanMonths.CurrentValue));}
			set
			{
				if (Convert.ToInt32(_purgeTransactionsOlderThanMonths.CurrentValue) != value)	
				{
					DataStateChanged(DataRowState.Modified, FIELD_PURGETRANSACTIONSOLDERTHANMONTHS);	
				}

				_purgeTransactionsOlderThanMonths.CurrentValue = Convert.ToInt32(value);
				_purgeTransactionsOlderThanMonths.IsDirty = true; 
			}
		}

		//=================================================================
		/// <summary>
		/// EnableMailIntegration
		/// </summary>
		public bool EnableMailIntegration
		//=================================================================
		{
			// Convert.ToBoolean accepts either a boolean or a numeric column value, treating any
			// nonzero number as true.
			get {return(Convert.ToBoolean(_enableMailIntegration.CurrentValue));}
			set
			{
				if (Convert.ToBoolean(_enableMailIntegration.CurrentValue) != value)	
				{
					DataStateChanged(DataRowState.Modified, FIELD_ENABLEMAILINTEGRATION);	
				}

				_enableMailIntegration.CurrentValue = Convert.ToBoolean(value);
				_enableMailIntegration.IsDirty = true; 
			}
		}

		//=================================================================
		/// <summary>
		/// ReportingODBCUserName
		/// </summary>
		public string ReportingODBCUserName
		//=================================================================
		{
			// Convert.ToString turns a null CurrentValue into an empty string, so this getter
			// never returns null.
			get {return(Convert.ToString(_reportingODBCUserName.CurrentValue));}
			set
			{
				// Comparison uses string equality, so assigning null when the field holds an empty
				// string counts as a change.
				if (Convert.ToString(_reportingODBCUserName.CurrentValue) != value)	
				{
					DataStateChanged(DataRowState.Modified, FIELD_REPORTINGODBCUSERNAME);	
				}

				_reportingODBCUserName.CurrentValue = Convert.ToString(value);
				_reportingODBCUserName.IsDirty = true; 
			}
		}

		//=================================================================
		/// <summary>
		/// ReportingODBCUserPassword
		/// </summary>
		public string ReportingODBCUserPassword
		//=================================================================
		{
			// Limited to 60 characters by SetDefaults and written into the SQL text with quotes
			// doubled, like the other text fields.
			get {return(Convert.ToString(_reportingODBCUserPassword.CurrentValue));}
			set
			{
				if (Convert.ToString(_reportingODBCUserPassword.CurrentValue) != value)	
				{
					DataStateChanged(DataRowState.Modified, FIELD_REPORTINGODBCUSERPASSWORD);	
				}

				_reportingODBCUserPassword.CurrentValue = Convert.ToString(value);
				_reportingODBCUserPassword.IsDirty = true; 
			}
		}

		//=================================================================
		/// <summary>
		/// ReportingDataSourceID
		/// </summary>
		public int ReportingDataSourceID
		//=================================================================
		{
			get {return(Convert.ToInt32(_reportingDataSourceID.CurrentValue));}
			set
			{
				if (Convert.ToInt32(_reportingDataSourceID.CurrentValue) != value)	
				{
					DataStateChanged(DataRowState.Modified, FIELD_REPORTINGDATASOURCEID);	
				}

				_reportingDataSourceID.CurrentValue = Convert.ToInt32(value);
				_reportingDataSourceID.IsDirty = true; 
			}
		}

		//=================================================================
		/// <summary>
		/// IsDemo
		/// </summary>
		public bool IsDemo
		//=================================================================
		{
			get {return(Convert.ToBoolean(_isDemo.CurrentValue));}
			set
			{
				if (Convert.ToBoolean(_isDemo.CurrentValue) != value)	
				{
					DataStateChanged(DataRowState.Modified, FIELD_ISDEMO);	
				}

				_isDemo.CurrentValue = Convert.ToBoolean(value);
				_isDemo.IsDirty = true; 
			}
		}

		//=================================================================
		/// <summary>
		/// DemoAutoImportPath
		/// </summary>
		public string DemoAutoImportPath
		//=================================================================
		{
			// Nullable with a 255-character limit, so it may stay empty but a longer path fails
			// validation.
			get {return(Convert.ToString(_demoAutoImportPath.CurrentValue));}
			set
			{
				if (Convert.ToString(_demoAutoImportPath.CurrentValue) != value)	
				{
					DataStateChanged(DataRowState.Modified, FIELD_DEMOAUTOIMPORTPATH);	
				}

				_demoAutoImportPath.CurrentValue = Convert.ToString(value);
				_demoAutoImportPath.IsDirty = true; 
			}
		}

		//=================================================================
		/// <summary>
		/// LoginName
		/// </summary>
		public string LoginName
		//=================================================================
		{
			get {return(Convert.ToString(_loginName.CurrentValue));}
			set
			{
				// LoginName is the only non-nullable text field, so an empty or all-whitespace
				// value fails validation.
				if (Convert.ToString(_loginName.CurrentValue) != value)	
				{
					DataStateChanged(DataRowState.Modified, FIELD_LOGINNAME);	
				}

				_loginName.CurrentValue = Convert.ToString(value);
				_loginName.IsDirty = true; 
			}
		}

		//=================================================================
		/// <summary>
		/// RecordTimeStamp
		/// </summary>
		public DateTime RecordTimeStamp
		//=================================================================
		{
			get {return(Convert.ToDateTime(_recordTimeStamp.CurrentValue));}
			set
			{
				// DateTime equality compares ticks, so a value differing only in milliseconds
				// counts as a change even though FormatSQLDate later drops the milliseconds.
				if (Convert.ToDateTime(_recordTimeStamp.CurrentValue) != value)	
				{
					DataStateChanged(DataRowState.Modified, FIELD_RECORDTIMESTAMP);	
				}

				_recordTimeStamp.CurrentValue = Convert.ToDateTime(value);
				_recordTimeStamp.IsDirty = true; 
			}
		}
		#endregion

		#region Methods

		//=============================================================
		/// <summary>
		/// Populate - this method populates the data fields with the values from current row of data reader
		/// </summary>
		/// <param name="reader">The data reader interating through the query results.</param>
		protected override void Populate(OleDbDataReader reader)
		//=============================================================
		{					
			//fill the data fields	
			if (reader[FIELD_PARAMETERID] != DBNull.Value)
			{
				// A DBNull column leaves both values untouched, so the field keeps its SetDefaults
				// value or whatever an earlier load put there; setting Original as well as Current
				// makes the loaded value the baseline.
				_parameterID.CurrentValue = reader[FIELD_PARAMETERID];
				_parameterID.OriginalValue = reader[FIELD_PARAMETERID];
			} 
			if (reader[FIELD_DEFAULTENQUIRYSHOWMONTHS] != DBNull.Value)
			{
				_defaultEnquiryShowMonths.CurrentValue = reader[FIELD_DEFAULTENQUIRYSHOWMONTHS];
				_defaultEnquiryShowMonths.OriginalValue = reader[FIELD_DEFAULTENQUIRYSHOWMONTHS];
			} 
			if (reader[FIELD_DELETEARCHIVEDFILESOLDERTHANDAYS] != DBNull.Value)
			{
				_deleteArchivedFilesOlderThanDays.CurrentValue = reader[FIELD_DELETEARCHIVEDFILESOLDERTHANDAYS];
				_deleteArchivedFilesOlderThanDays.OriginalValue = reader[FIELD_DELETEARCHIVEDFILESOLDERTHANDAYS];
			} 
			if (reader[FIELD_PURGETRANSACTIONSOLDERTHANMONTHS] != DBNull.Value)
			{
				_purgeTransactionsOlderThanMonths.CurrentValue = reader[FIELD_PURGETRANSACTIONSOLDERTHANMONTHS];
				_purgeTransactionsOlderThanMonths.OriginalValue = reader[FIELD_PURGETRANSACTIONSOLDERTHANMONTHS];
			} 
			if (reader[FIELD_ENABLEMAILINTEGRATION] != DBNull.Value)
			{
				_enableMailIntegration.CurrentValue = reader[FIELD_ENABLEMAILINTEGRATION];
				_enableMailIntegration.OriginalValue = reader[FIELD_ENABLEMAILINTEGRATION];
			} 
			if (reader[FIELD_REPORTINGODBCUSERNAME] != DBNull.Value)
			{
				_reportingODBCUserName.CurrentValue = reader[FIELD_REPORTINGODBCUSERNAME];
				_reportingODBCUserName.OriginalValue = reader[FIELD_REPORTINGODBCUSERNAME];
			} 
			if (reader[FIELD_REPORTINGODBCUSERPASSWORD] != DBNull.Value)
			{
				_reportingODBCUserPassword.CurrentValue = reader[FIELD_REPORTINGODBCUSERPASSWORD];
				_reportingODBCUserPassword.OriginalValue = reader[FIELD_REPORTINGODBCUSERPASSWORD];
			} 
			if (reader[FIELD_REPORTINGDATASOURCEID] != DBNull.Value)
			{
				_reportingDataSourceID.CurrentValue = reader[FIELD_REPORTINGDATASOURCEID];
				_reportingDataSourceID.OriginalValue = reader[FIELD_REPORTINGDATASOURCEID];
			} 
			if (reader[FIELD_ISDEMO] != DBNull.Value)
			{
				_isDemo.CurrentValue = reader[FIELD_ISDEMO];
				_isDemo.OriginalValue = reader[FIELD_ISDEMO];
			} 
			if (reader[FIELD_DEMOAUTOIMPORTPATH] != DBNull.Value)
			{
				_demoAutoImportPath.CurrentValue = reader[FIELD_DEMOAUTOIMPORTPATH];
				_demoAutoImportPath.OriginalValue = reader[FIELD_DEMOAUTOIMPORTPATH];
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
			// Assigned directly rather than through DataStateChanged, so a freshly loaded object
			// counts as unchanged and an immediate Update issues no SQL.
			_dataRowState = DataRowState.Unchanged;
		}
		//=============================================================
		/// <summary>
		/// Update - this method checks the state of the object in question and persists or deletes the object accordingly
		/// </summary>
		public override void Update()
		//=============================================================

		{
			// Nothing was added, changed or deleted since the last load or save, so no command is
			// built or run.
			if(_dataRowState == DataRowState.Unchanged)
			{
				return;
			}

			using (OleDbCommand cmd = new OleDbCommand())
			{
				// Using the server connection's active connection and transaction ties this
				// statement to whatever else runs in that transaction, committing or rolling back
				// with it.
				cmd.Connection = (OleDbConnection)_serverConnection.ActiveConnection;
				cmd.CommandType = CommandType.Text;
				cmd.Transaction = (OleDbTransaction)_serverConnection.ActiveTransaction;
				switch(_dataRowState)
				{
					case DataRowState.Added:
						// Added and Modified are validated before any SQL is built, so a
						// validation failure throws AvValidationException without touching the
						// database; Deleted skips validation because only the key is used.
						ValidateField();
						InitInsertCommand(cmd);
						break;
					case DataRowState.Modified:
						ValidateField();
						InitUpdateCommand(cmd);
						break;
					case DataRowState.Deleted:
						InitDeleteCommand(cmd);
						break;
				}
				// If execution throws, control leaves before the state reset below, so
				// _dataRowState keeps its value.
				cmd.ExecuteNonQuery();

				/*	We should only call this SELECT @@IDENTITY; for new records...	*/
				if(_dataRowState == DataRowState.Added)
				{
					// The same command, still on the same connection and transaction, is reused to
					// read @@IDENTITY, the last identity value generated in that session; the
					// result becomes the key used by later UPDATE and DELETE statements. This must
					// run before the state reset, because the check above depends on the state
					// still being Added. The ParameterID getter converts whatever
					// ExecuteScalarAsString returns with Convert.ToInt32.
					cmd.CommandText = "SELECT @@IDENTITY;";
					_parameterID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
				}
			}

			/*	Always return to Unchanged no matter what type of Update prevails at the moment...	*/
			_dataRowState = DataRowState.Unchanged;
		}

		//=============================================================
		/// <summary>
		/// OnAddDataFieldToCollection
		/// </summary>
		/// <param name="field"></param>
		protected virtual void OnAddingDataFieldToCollection(DataField field)
		//=============================================================
		{
			// Virtual, so a derived class can inspect or replace each field as it is registered;
			// this version just appends, keeping registration order.
			_fields.Add(field);
		}

		//=============================================================
		/// <summary>
		/// InitializeDataFieldCollection
		/// </summary>
		protected void InitializeDataFieldCollection()
		//=============================================================
		{
			// Registration order is the order ValidateField checks fields, and so the order of the
			// exceptions it collects; each field is added once per construction.
			OnAddingDataFieldToCollection(_parameterID);
			OnAddingDataFieldToCollection(_defaultEnquiryShowMonths);
			OnAddingDataFieldToCollection(_deleteArchivedFilesOlderThanDays);
			OnAddingDataFieldToCollection(_purgeTransactionsOlderThanMonths);
			OnAddingDataFieldToCollection(_enableMailIntegration);
			OnAddingDataFieldToCollection(_reportingODBCUserName);
			OnAddingDataFieldToCollection(_reportingODBCUserPassword);
			OnAddingDataFieldToCollection(_reportingDataSourceID);
			OnAddingDataFieldToCollection(_isDemo);
			OnAddingDataFieldToCollection(_demoAutoImportPath);
			OnAddingDataFieldToCollection(_loginName);
			OnAddingDataFieldToCollection(_recordTimeStamp);
		}

		//=============================================================
		/// <summary>
		/// ValidateField
		/// </summary>
		protected virtual void ValidateField()
		//=============================================================
		{
			// Every field is checked before anything is thrown, so one AvValidationException
			// carries all the problems found rather than just the first.
			bool hasValidationError = false;
			List<AvDataException> exceptions = new List<AvDataException>();

			foreach (DataField field in _fields)
			{
				//check nullable
				if (!field.Nullable)
				{
					// Only string and DateTime fields have a not-null check; non-nullable int and
					// bool fields pass here whatever their value, with defaults of 0 and false.
					if (field.DataType == typeof(string))
					{
						// Whitespace-only text counts as missing: a LoginName of three spaces
						// trims to empty and adds an AvMissingDataException.
						if (field.CurrentValue.ToString().Trim() == string.Empty)
						{
							hasValidationError = true;
							exceptions.Add(new AvMissingDataException(field));
						}
					}
					else if (field.DataType == typeof(DateTime))
					{
						// MyDateTime.IsMinValue detects the unset default from SetDefaults, so a
						// timestamp never assigned is reported as invalid data rather than
						// missing.
						if (MyDateTime.IsMinValue((DateTime)field.CurrentValue))
						{
							hasValidationError = true;
							exceptions.Add(new AvInvalidDataException(field));
						}
					}
				} //end of if not nullable

				//check max length
				//if the field data type is string and the field has a max length
				if (field.DataType == typeof(string) && field.MaxLength != -1 && (field.CurrentValue.ToString().Length > field.MaxLength))
				{
					// The length check runs for nullable and non-nullable strings alike and counts
					// untrimmed characters; a MaxLength of -1 skips it. For example, a
					// 31-character LoginName against its limit of 30 adds an
					// AvDataOverflowException.
					hasValidationError = true;
					exceptions.Add(new AvDataOverflowException(field));
				}
			}	//enf of foreach

			// For a new object with only the integer and boolean fields set, this throws with two
			// entries: LoginName missing and RecordTimeStamp invalid.
			if (hasValidationError)
				throw new AvValidationException("Update", TABLE_NAME, exceptions);
		}

		/// <summary>
		/// set the default values 
		/// </summary>
		private void SetDefaults()
		{
			// Setting OriginalValue equal to CurrentValue makes each default its own baseline, so
			// a new object starts with no field differing from its original.
			_parameterID.CurrentValue = Convert.ToInt32(0);
			_parameterID.OriginalValue = _parameterID.CurrentValue;
			_parameterID.Nullable = false; 
			_parameterID.IsIdentity = false; 



			_defaultEnquiryShowMonths.CurrentValue = Convert.ToInt32(0);
			_defaultEnquiryShowMonths.OriginalValue = _defaultEnquiryShowMonths.CurrentValue;
			_defaultEnquiryShowMonths.Nullable = false; 
			_defaultEnquiryShowMonths.IsIdentity = false; 



			_deleteArchivedFilesOlderThanDays.CurrentValue = Convert.ToInt32(0);
			_deleteArchivedFilesOlderThanDays.OriginalValue = _deleteArchivedFilesOlderThanDays.CurrentValue;
			_deleteArchivedFilesOlderThanDays.Nullable = false; 
			_deleteArchivedFilesOlderThanDays.IsIdentity = false; 



			_purgeTransactionsOlderThanMonths.CurrentValue = Convert.ToInt32(0);
			_purgeTransactionsOlderThanMonths.OriginalValue = _purgeTransactionsOlderThanMonths.CurrentValue;
			_purgeTransactionsOlderThanMonths.Nullable = false; 
			_purgeTransactionsOlderThanMonths.IsIdentity = false; 



			_enableMailIntegration.CurrentValue = Convert.ToBoolean(false);
			_enableMailIntegration.OriginalValue = _enableMailIntegration.CurrentValue;
			_enableMailIntegration.Nullable = false; 
			_enableMailIntegration.IsIdentity = false; 



			// The three nullable fields are text fields that may stay empty; they still get length
			// limits of 30, 60 and 255 characters, which ValidateField enforces.
			_reportingODBCUserName.CurrentValue = Convert.ToString(string.Empty);
			_reportingODBCUserName.OriginalValue = _reportingODBCUserName.CurrentValue;
			_reportingODBCUserName.Nullable = true; 
			_reportingODBCUserName.IsIdentity = false; 
			_reportingODBCUserName.MaxLength = 30;



			_reportingODBCUserPassword.CurrentValue = Convert.ToString(string.Empty);
			_reportingODBCUserPassword.OriginalValue = _reportingODBCUserPassword.CurrentValue;
			_reportingODBCUserPassword.Nullable = true; 
			_reportingODBCUserPassword.IsIdentity = false; 
			_reportingODBCUserPassword.MaxLength = 60;



			_reportingDataSourceID.CurrentValue = Convert.ToInt32(0);
			_reportingDataSourceID.OriginalValue = _reportingDataSourceID.CurrentValue;
			_reportingDataSourceID.Nullable = false; 
			_reportingDataSourceID.IsIdentity = false; 



			_isDemo.CurrentValue = Convert.ToBoolean(false);
			_isDemo.OriginalValue = _isDemo.CurrentValue;
			_isDemo.Nullable = false; 
			_isDemo.IsIdentity = false; 



			_demoAutoImportPath.CurrentValue = Convert.ToString(string.Empty);
			_demoAutoImportPath.OriginalValue = _demoAutoImportPath.CurrentValue;
			_demoAutoImportPath.Nullable = true; 
			_demoAutoImportPath.IsIdentity = false; 
			_demoAutoImportPath.MaxLength = 255;



			// Defaults to empty but is non-nullable, so it must be assigned before any insert or
			// update passes validation.
			_loginName.CurrentValue = Convert.ToString(string.Empty);
			_loginName.OriginalValue = _loginName.CurrentValue;
			_loginName.Nullable = false; 
			_loginName.IsIdentity = false; 
			_loginName.MaxLength = 30;



			// MyDateTime.MinValue is the value ValidateField tests for with MyDateTime.IsMinValue.
			_recordTimeStamp.CurrentValue = Convert.ToDateTime(MyDateTime.MinValue);
			_recordTimeStamp.OriginalValue = _recordTimeStamp.CurrentValue;
			_recordTimeStamp.Nullable = false; 
			_recordTimeStamp.IsIdentity = false; 


		}

		//=============================================================
		/// <summary>
		/// InitInsertCommand - this method sets command's commandtext property to the SQL syntax statement of an INSERT command
		/// </summary>
		/// <param name="cmd">The object of the OleDbCommand class</param>
		private void InitInsertCommand(OleDbCommand cmd)
		//=============================================================
		{
			// ParameterID is left out of the column list, and the values appended below must
			// follow the same column order exactly. Integer columns go in as quoted text, boolean
			// columns unquoted, text columns quoted with embedded quotes doubled, and the
			// timestamp as a quoted yyyy-MM-dd HH:mm:ss string.
			string sqlString = "INSERT INTO SysParameter (DefaultEnquiryShowMonths,DeleteArchivedFilesOlderThanDays,PurgeTransactionsOlderThanMonths,EnableMailIntegration,ReportingODBCUserName,ReportingODBCUserPassword,ReportingDataSourceID,IsDemo,DemoAutoImportPath,LoginName,RecordTimeStamp) Values (";
			sqlString = String.Format("{0}'{1}'",sqlString,_defaultEnquiryShowMonths.CurrentValue.ToString());
			sqlString = String.Format("{0},'{1}'",sqlString,_deleteArchivedFilesOlderThanDays.CurrentValue.ToString());
			sqlString = String.Format("{0},'{1}'",sqlString,_purgeTransactionsOlderThanMonths.CurrentValue.ToString());
			// A bool goes through the object overload of FormatSQLString, whose ToString gives
			// True or False, written without quotes.
			sqlString = String.Format("{0},{1}",sqlString,this.FormatSQLString(_enableMailIntegration.CurrentValue));
			sqlString = String.Format("{0},'{1}'",sqlString,this.FormatSQLString(_reportingODBCUserName.CurrentValue));
			sqlString = String.Format("{0},'{1}'",sqlString,this.FormatSQLString(_reportingODBCUserPassword.CurrentValue));
			sqlString = String.Format("{0},'{1}'",sqlString,_reportingDataSourceID.CurrentValue.ToString());
			sqlString = String.Format("{0},{1}",sqlString,this.FormatSQLString(_isDemo.CurrentValue));
			sqlString = String.Format("{0},'{1}'",sqlString,this.FormatSQLString(_demoAutoImportPath.CurrentValue));
			// Quote doubling keeps the value inside its literal: a value of it's becomes 'it''s'.
			sqlString = String.Format("{0},'{1}'",sqlString,this.FormatSQLString(_loginName.CurrentValue));
			sqlString = String.Format("{0},'{1}'",sqlString,this.FormatSQLDate(_recordTimeStamp.CurrentValue));

			sqlString += ")";
			cmd.CommandText = sqlString;
		}

		//=============================================================
		/// <summary>
		/// InitUpdateCommand - this method sets command's commandtext property to the SQL syntax statement of an UPDATE command
		/// </summary>
		/// <param name="cmd">The object of the OleDbCommand class</param>
		private void InitUpdateCommand(OleDbCommand cmd)
		//=============================================================
		{
			string sqlString = "UPDATE SysParameter";
			// Sets every column on each save, not just the dirty ones, using the same formatting
			// as the INSERT.
			sqlString = String.Format("{0} Set DefaultEnquiryShowMonths='{1}'",sqlString, _defaultEnquiryShowMonths.CurrentValue.ToString());
			sqlString = String.Format("{0}, DeleteArchivedFilesOlderThanDays='{1}'",sqlString, _deleteArchivedFilesOlderThanDays.CurrentValue.ToString());
			sqlString = String.Format("{0}, PurgeTransactionsOlderThanMonths='{1}'",sqlString, _purgeTransactionsOlderThanMonths.CurrentValue.ToString());
			sqlString = String.Format("{0}, EnableMailIntegration={1}",sqlString, this.FormatSQLString(_enableMailIntegration.CurrentValue));
			sqlString = String.Format("{0}, ReportingODBCUserName='{1}'",sqlString, this.FormatSQLString(_reportingODBCUserName.CurrentValue));
			sqlString = String.Format("{0}, ReportingODBCUserPassword='{1}'",sqlString, this.FormatSQLString(_reportingODBCUserPassword.CurrentValue));
			sqlString = String.Format("{0}, ReportingDataSourceID='{1}'",sqlString, _reportingDataSourceID.CurrentValue.ToString());
			sqlString = String.Format("{0}, IsDemo={1}",sqlString, this.FormatSQLString(_isDemo.CurrentValue));
			sqlString = String.Format("{0}, DemoAutoImportPath='{1}'",sqlString, this.FormatSQLString(_demoAutoImportPath.CurrentValue));
			sqlString = String.Format("{0}, LoginName='{1}'",sqlString, this.FormatSQLString(_loginName.CurrentValue));
			sqlString = String.Format("{0}, RecordTimeStamp='{1}'",sqlString, this.FormatSQLDate(_recordTimeStamp.CurrentValue));


			// The WHERE clause uses the current ParameterID, so the key must hold the loaded or
			// identity-read value for the intended row to change.
			sqlString = String.Format("{0} where ParameterID={1}",sqlString,_parameterID.CurrentValue.ToString());

			cmd.CommandText = sqlString;


		}

		//=============================================================
		///  <summary>
		///  InitDeleteCommand - this method sets command's commandtext property to the SQL syntax statement of a DELETE command
		///  </summary>
		/// <param name="cmd">The object of the OleDbCommand class</param>
		private void InitDeleteCommand(OleDbCommand cmd)
		//=============================================================
		{
			string sqlString = "Delete from {0} where {1}={2}";

			// Deletes by key alone, using the bracketed TABLE_NAME.
			sqlString = String.Format(sqlString, TABLE_NAME, FIELD_PARAMETERID, _parameterID.CurrentValue.ToString());
			cmd.CommandText = sqlString;
		}



		/// <summary>
		/// This method converts the date to (yyyy-MM-dd HH:mm:ss) format
		/// </summary>
		/// <param name="date">date to be converted into SQL Server Readable Format</param>
		/// <returns>Date in yyyy-MM-dd HH:mm:ss</returns>
		private string FormatSQLDate(object date)
		{
			// HH gives 24-hour time, so 2:05:09 PM becomes 14:05:09, and milliseconds are dropped.
			return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
		}
        
		private string FormatSQLString(object value)
		{
			// A null value becomes an empty string; anything else goes through ToString, so
			// booleans and numbers arrive as their text.
			if(value == null) return string.Empty;
			return this.FormatSQLString(value.ToString());
		}
		private string FormatSQLString(string value)
		{
			// Doubling each single quote is how SQL writes a quote inside a quoted literal; no
			// other character is changed.
			value = value.Replace("'","''");
			return value;
		}


		#endregion 
	}


}
