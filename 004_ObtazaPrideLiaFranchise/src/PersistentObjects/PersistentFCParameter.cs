/*
 * Keeps one row of the FCParameter table as a set of DataField objects, each holding a current and
 * an original value plus rules (nullable, maximum length) that validation reads. The constructor
 * must register the fields before SetDefaults fills them, because validation walks the registered
 * collection. Property setters write the current value and report a Modified change only when the
 * value differs; Populate loads a row and resets the state to Unchanged. Update then picks insert,
 * update or delete from the row state, validating first for insert and update, and runs plain SQL
 * text inside the connection's active transaction.
 */
using System;
using System.Data;
using System.Collections.Generic;
using System.Data.OleDb;
using Obtaza.Data.Core;
using Obtaza.CodeBase;

namespace Obtaza.PrideLia.Franchise.PersistentObjects
{
	/// <summary>
	/// This object based upon the FCParameter table object.
	/// </summary>
	public class PersistentFCParameter : OleDbBaseDataObject
	{
		#region Members
		/// <summary>
		/// Carries square brackets, so it only appears where a bracketed name is accepted: the
		/// delete statement and the validation exception; insert and update write the bare name
		/// FCParameter.
		/// </summary>
		public const String TABLE_NAME="[FCParameter]";
		public const String FIELD_PARAMETERID="ParameterID";
		public const String FIELD_IMPORTPATH="ImportPath";
		public const String FIELD_EXPORTPATH="ExportPath";
		public const String FIELD_ARCHIVEPATH="ArchivePath";
		public const String FIELD_LOGPATH="LogPath";
		public const String FIELD_CENTRALBILLINGSUPPLIERCODE="CentralBillingSupplierCode";
		public const String FIELD_NARRATIVEPREFIX="NarrativePrefix";
		public const String FIELD_LOGINNAME="LoginName";
		public const String FIELD_RECORDTIMESTAMP="RecordTimeStamp";
		protected DataField _parameterID=new DataField(FIELD_PARAMETERID,typeof(int),true);
		protected DataField _importPath=new DataField(FIELD_IMPORTPATH,typeof(string),false);
		protected DataField _exportPath=new DataField(FIELD_EXPORTPATH,typeof(string),false);
		protected DataField _archivePath=new DataField(FIELD_ARCHIVEPATH,typeof(string),false);
		protected DataField _logPath=new DataField(FIELD_LOGPATH,typeof(string),false);
		protected DataField _centralBillingSupplierCode=new DataField(FIELD_CENTRALBILLINGSUPPLIERCODE,typeof(string),false);
		protected DataField _narrativePrefix=new DataField(FIELD_NARRATIVEPREFIX,typeof(string),false);
		protected DataField _loginName=new DataField(FIELD_LOGINNAME,typeof(string),false);
		protected DataField _recordTimeStamp=new DataField(FIELD_RECORDTIMESTAMP,typeof(DateTime),false);
		#endregion
		#region Constructors
		public PersistentFCParameter()
		{
			InitializeDataFieldCollection();
			SetDefaults();
		}
		#endregion
		#region Properties

		public Int32 ParameterID
		{
			get
			{
				return Convert.ToInt32(_parameterID.CurrentValue);
			}
			set
			{
				// The Modified change is reported only when the value differs, but IsDirty is set
				// on every assignment, so assigning the same value still marks the field dirty.
				if(Convert.ToInt32(_parameterID.CurrentValue)!=value)
				{
					DataStateChanged(DataRowState.Modified,FIELD_PARAMETERID);
				}
				_parameterID.CurrentValue=Convert.ToInt32(value);
				_parameterID.IsDirty=true;
			}
		}

		public String ImportPath
		{
			get
			{
				return Convert.ToString(_importPath.CurrentValue);
			}
			set
			{
				// String setters compare before storing; a null assignment is stored, but
				// validation and SQL formatting both turn it into an empty string.
				if(Convert.ToString(_importPath.CurrentValue)!=value)
				{
					DataStateChanged(DataRowState.Modified,FIELD_IMPORTPATH);
				}
				_importPath.CurrentValue=Convert.ToString(value);
				_importPath.IsDirty=true;
			}
		}

		public String ExportPath
		{
			get
			{
				return Convert.ToString(_exportPath.CurrentValue);
			}
			set
			{
				if(Convert.ToString(_exportPath.CurrentValue)!=value)
				{
					DataStateChanged(DataRowState.Modified,FIELD_EXPORTPATH);
				}
				_exportPath.CurrentValue=Convert.ToString(value);
				_exportPath.IsDirty=true;
			}
		}

		public String ArchivePath
		{
			get
			{
				return Convert.ToString(_archivePath.CurrentValue);
			}
			set
			{
				if(Convert.ToString(_archivePath.CurrentValue)!=value)
				{
					DataStateChanged(DataRowState.Modified,FIELD_ARCHIVEPATH);
				}
				_archivePath.CurrentValue=Convert.ToString(value);
				_archivePath.IsDirty=true;
			}
		}

		public String LogPath
		{
			get
			{
				return Convert.ToString(_logPath.CurrentValue);
			}
			set
			{
				if(Convert.ToString(_logPath.CurrentValue)!=value)
				{
					DataStateChanged(DataRowState.Modified,FIELD_LOGPATH);
				}
				_logPath.CurrentValue=Convert.ToString(value);
				_logPath.IsDirty=true;
			}
		}

		public String CentralBillingSupplierCode
		{
			get
			{
				return Convert.ToString(_centralBillingSupplierCode.CurrentValue);
			}
			set
			{
				if(Convert.ToString(_centralBillingSupplierCode.CurrentValue)!=value)
				{
					DataStateChanged(DataRowState.Modified,FIELD_CENTRALBILLINGSUPPLIERCODE);
				}
				_centralBillingSupplierCode.CurrentValue=Convert.ToString(value);
				_centralBillingSupplierCode.IsDirty=true;
			}
		}

		public String NarrativePrefix
		{
			get
			{
				return Convert.ToString(_narrativePrefix.CurrentValue);
			}
			set
			{
				if(Convert.ToString(_narrativePrefix.CurrentValue)!=value)
				{
					DataStateChanged(DataRowState.Modified,FIELD_NARRATIVEPREFIX);
				}
				_narrativePrefix.CurrentValue=Convert.ToString(value);
				_narrativePrefix.IsDirty=true;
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
				// Compares whole DateTime values, so a difference of one tick counts as a change.
				if(Convert.ToDateTime(_recordTimeStamp.CurrentValue)!=value)
				{
					DataStateChanged(DataRowState.Modified,FIELD_RECORDTIMESTAMP);
				}
				_recordTimeStamp.CurrentValue=Convert.ToDateTime(value);
				_recordTimeStamp.IsDirty=true;
			}
		}

		#endregion
		#region Methods

		#region Data Persistence Methods
		/// <summary>
		/// Populate the object from an OleDbDataReader
		/// </summary>
		/// <param name="reader">the data reader object</param>
		protected override void Populate(OleDbDataReader reader)
		{
			// A DBNull column is skipped, so that field keeps the default SetDefaults gave it
			// rather than becoming null; current and original are set together so the field starts
			// with no pending difference.
			if(reader[FIELD_PARAMETERID]!=DBNull.Value)
			{
				_parameterID.CurrentValue=reader[FIELD_PARAMETERID];
				_parameterID.OriginalValue=reader[FIELD_PARAMETERID];
			}
			if(reader[FIELD_IMPORTPATH]!=DBNull.Value)
			{
				_importPath.CurrentValue=reader[FIELD_IMPORTPATH];
				_importPath.OriginalValue=reader[FIELD_IMPORTPATH];
			}
			if(reader[FIELD_EXPORTPATH]!=DBNull.Value)
			{
				_exportPath.CurrentValue=reader[FIELD_EXPORTPATH];
				_exportPath.OriginalValue=reader[FIELD_EXPORTPATH];
			}
			if(reader[FIELD_ARCHIVEPATH]!=DBNull.Value)
			{
				_archivePath.CurrentValue=reader[FIELD_ARCHIVEPATH];
				_archivePath.OriginalValue=reader[FIELD_ARCHIVEPATH];
			}
			if(reader[FIELD_LOGPATH]!=DBNull.Value)
			{
				_logPath.CurrentValue=reader[FIELD_LOGPATH];
				_logPath.OriginalValue=reader[FIELD_LOGPATH];
			}
			if(reader[FIELD_CENTRALBILLINGSUPPLIERCODE]!=DBNull.Value)
			{
				_centralBillingSupplierCode.CurrentValue=reader[FIELD_CENTRALBILLINGSUPPLIERCODE];
				_centralBillingSupplierCode.OriginalValue=reader[FIELD_CENTRALBILLINGSUPPLIERCODE];
			}
			if(reader[FIELD_NARRATIVEPREFIX]!=DBNull.Value)
			{
				_narrativePrefix.CurrentValue=reader[FIELD_NARRATIVEPREFIX];
				_narrativePrefix.OriginalValue=reader[FIELD_NARRATIVEPREFIX];
			}
			if(reader[FIELD_LOGINNAME]!=DBNull.Value)
			{
				_loginName.CurrentValue=reader[FIELD_LOGINNAME];
				_loginName.OriginalValue=reader[FIELD_LOGINNAME];
			}
			if(reader[FIELD_RECORDTIMESTAMP]!=DBNull.Value)
			{
				_recordTimeStamp.CurrentValue=reader[FIELD_RECORDTIMESTAMP];
				_recordTimeStamp.OriginalValue=reader[FIELD_RECORDTIMESTAMP];
			}
			// Without this reset the Modified changes raised while loading could make the next
			// Update write back a row that nobody edited.
			_dataRowState=DataRowState.Unchanged;
		}

		/// <summary>
		/// Update the changed members of the object model
		/// </summary>
		public override void Update()
		{
			// save this object only 
			if (_dataRowState==DataRowState.Unchanged) return;

			// The command is disposed at the end of the block, after both the main statement and
			// the identity query have run on it.
			using (OleDbCommand cmd=new OleDbCommand())
			{
				// Connection and transaction both come from _serverConnection, so this statement
				// commits or rolls back with the caller's other work in that transaction.
				cmd.Connection=(OleDbConnection)_serverConnection.ActiveConnection;
				cmd.CommandType=System.Data.CommandType.Text;
				cmd.Transaction=(OleDbTransaction)_serverConnection.ActiveTransaction;

				// Insert and update are validated before any SQL is built, so an
				// AvValidationException leaves the database and the row state untouched.
				if (_dataRowState==DataRowState.Added)
				{
					ValidateField();
					InitInsertCommand(cmd);
				}
				else if (_dataRowState==DataRowState.Modified)
				{
					ValidateField();
					InitUpdateCommand(cmd);
				}
				else if (_dataRowState==DataRowState.Deleted)
				{
					// Deletes skip validation because only ParameterID is used.
					InitDeleteCommand(cmd);
				}
				cmd.ExecuteNonQuery();
				if (_dataRowState==DataRowState.Added)
				{
					// The same command, and therefore the same connection, is reused because
					// @@IDENTITY returns the last identity generated on that connection;
					// ParameterID is left out of the INSERT so the database assigns it.
					cmd.CommandText="SELECT @@IDENTITY;";
					// The new key is stored as a string; the ParameterID getter converts it back
					// with Convert.ToInt32 and InitUpdateCommand uses its ToString.
					_parameterID.CurrentValue=_serverConnection.ExecuteScalarAsString(cmd);
				}
			}
			// Reached only after both statements succeed; if ExecuteNonQuery throws, the state
			// stays Added, Modified or Deleted so the call can be retried.
			_dataRowState=DataRowState.Unchanged;
		}
		#endregion

		/// <summary>
		/// Add a data field to the collection
		/// </summary>
		/// <param name="field">data field instance</param>
		protected virtual void OnAddingDataFieldToCollection(DataField field)
		{
			// Base hook adds the field to _fields; an override that does not add it hides that
			// field from ValidateField.
			_fields.Add(field);
		}


		/// <summary>
		/// Initialize the data field collection holding all the data field object
		/// </summary>
		protected void InitializeDataFieldCollection()
		{
			// Registration order is the order ValidateField walks the fields, so it sets the order
			// of errors in the thrown exception.
			OnAddingDataFieldToCollection(_parameterID);
			OnAddingDataFieldToCollection(_importPath);
			OnAddingDataFieldToCollection(_exportPath);
			OnAddingDataFieldToCollection(_archivePath);
			OnAddingDataFieldToCollection(_logPath);
			OnAddingDataFieldToCollection(_centralBillingSupplierCode);
			OnAddingDataFieldToCollection(_narrativePrefix);
			OnAddingDataFieldToCollection(_loginName);
			OnAddingDataFieldToCollection(_recordTimeStamp);
		}

		protected virtual void ValidateField()
		{
			// Every field is checked and all errors are collected, so one exception reports every
			// problem at once instead of stopping at the first.
			bool res=false;
			List<AvDataException> listErrs=new List<AvDataException>();
			foreach(DataField field in _fields)
			{
				if(!field.Nullable)
				{
					// Only strings and DateTimes are checked for presence; a non-nullable int such
					// as ParameterID passes whatever its value.
					if(field.DataType==typeof(string))
					{
						// Blank means empty after trimming, so a value of three spaces fails just
						// as an empty one does.
						if(Convert.ToString(field.CurrentValue).Trim()==string.Empty)
						{
							res=true;
							listErrs.Add(new AvMissingDataException(field));
						}
					}
					else if(field.DataType==typeof(DateTime))
					{
						// A non-nullable date counts as missing when MyDateTime.IsMinValue reports
						// it; the default of the construction time passes.
						if(MyDateTime.IsMinValue((DateTime)field.CurrentValue))
						{
							res=true;
							listErrs.Add(new AvInvalidDataException(field));
						}
					}
				}
				// The length check runs for nullable strings too, and measures the value before
				// quotes are doubled for SQL; e.g. a nine-character CentralBillingSupplierCode
				// against its limit of 8 adds an AvDataOverflowException.
				if(field.DataType==typeof(string) && field.MaxLength != -1)
				{
					if (Convert.ToString(field.CurrentValue).Length > field.MaxLength)
					{
						res=true;
						listErrs.Add(new AvDataOverflowException(field));
					}
				}
			}		
			if (res)
			{
				throw new AvValidationException("Update",TABLE_NAME,listErrs);
			}
		}
		/// <summary>
		/// Initialize the constructor default:if there's one
		/// </summary>
		private void SetDefaults()
		{
			// Original is set equal to Current so a fresh object starts with no difference between
			// them; its row state is left to the base class or the owning collection.
			_parameterID.CurrentValue=System.Convert.ToInt32(0);
			_parameterID.OriginalValue=_parameterID.CurrentValue;
			_parameterID.Nullable=false;
			_parameterID.IsIdentity=false;
			
			_importPath.CurrentValue=System.Convert.ToString("");
			_importPath.OriginalValue=_importPath.CurrentValue;
			_importPath.Nullable=false;
			_importPath.IsIdentity=false;
			_importPath.MaxLength=255;

			_exportPath.CurrentValue=System.Convert.ToString("");
			_exportPath.OriginalValue=_exportPath.CurrentValue;
			_exportPath.Nullable=false;
			_exportPath.IsIdentity=false;
			_exportPath.MaxLength=255;

			_archivePath.CurrentValue=System.Convert.ToString("");
			_archivePath.OriginalValue=_archivePath.CurrentValue;
			_archivePath.Nullable=false;
			_archivePath.IsIdentity=false;
			_archivePath.MaxLength=255;

			_logPath.CurrentValue=System.Convert.ToString("");
			_logPath.OriginalValue=_logPath.CurrentValue;
			_logPath.Nullable=false;
			_logPath.IsIdentity=false;
			_logPath.MaxLength=255;

			_centralBillingSupplierCode.CurrentValue=System.Convert.ToString("");
			_centralBillingSupplierCode.OriginalValue=_centralBillingSupplierCode.CurrentValue;
			// Nullable here only exempts the field from the blank check; an empty value is still
			// written to the database as ''.
			_centralBillingSupplierCode.Nullable=true;
			_centralBillingSupplierCode.IsIdentity=false;
			_centralBillingSupplierCode.MaxLength=8;
	
			_narrativePrefix.CurrentValue=System.Convert.ToString("");
			_narrativePrefix.OriginalValue=_narrativePrefix.CurrentValue;
			_narrativePrefix.Nullable=true;
			_narrativePrefix.IsIdentity=false;
			_narrativePrefix.MaxLength=20;
	
			_loginName.CurrentValue=System.Convert.ToString("");
			_loginName.OriginalValue=_loginName.CurrentValue;
			_loginName.Nullable=false;
			_loginName.IsIdentity=false;
			_loginName.MaxLength=30;
	
			// Defaults to the moment the object is constructed, which is kept until a caller sets
			// it or a loaded row replaces it.
			_recordTimeStamp.CurrentValue=System.Convert.ToDateTime(DateTime.Now);
			_recordTimeStamp.OriginalValue=_recordTimeStamp.CurrentValue;
			_recordTimeStamp.Nullable=false;
			_recordTimeStamp.IsIdentity=false;
		}

		/// <summary>
		/// Initialize the insert command object 
		/// </summary>
		/// <param name="cmd">the data command object to initialize</param>
		private void InitInsertCommand(OleDbCommand cmd)
		{
			// Every value is placed between single quotes after FormatSQLString doubles any quote
			// inside it, so the text stays a single literal.
			String sql="INSERT INTO FCParameter (ImportPath,ExportPath,ArchivePath,LogPath,CentralBillingSupplierCode,NarrativePrefix,LoginName,RecordTimeStamp) Values (";
			sql=String.Format("{0}'{1}'",sql,FormatSQLString(_importPath.CurrentValue));
			sql=String.Format("{0},'{1}'",sql,FormatSQLString(_exportPath.CurrentValue));
			sql=String.Format("{0},'{1}'",sql,FormatSQLString(_archivePath.CurrentValue));
			sql=String.Format("{0},'{1}'",sql,FormatSQLString(_logPath.CurrentValue));
			sql=String.Format("{0},'{1}'",sql,FormatSQLString(_centralBillingSupplierCode.CurrentValue));
			sql=String.Format("{0},'{1}'",sql,FormatSQLString(_narrativePrefix.CurrentValue));
			sql=String.Format("{0},'{1}'",sql,FormatSQLString(_loginName.CurrentValue));
			// The timestamp goes through FormatSQLDate and not FormatSQLString, giving the
			// yyyy-MM-dd HH:mm:ss text inside quotes.
			sql=String.Format("{0},'{1}'",sql,FormatSQLDate(_recordTimeStamp.CurrentValue));
			sql=sql+")";
			cmd.CommandText=sql;
		}

		/// <summary>
		/// Initialize the update command object 
		/// </summary>
		/// <param name="cmd">the data command object to initialize</param>
		private void InitUpdateCommand(OleDbCommand cmd)
		{
			// Every column is rewritten, not only the dirty ones, so the row ends up matching the
			// object's current values in full.
			String sql="UPDATE FCParameter";
			sql=String.Format("{0} Set ImportPath='{1}'",sql,FormatSQLString(_importPath.CurrentValue));
			sql=String.Format("{0}, ExportPath='{1}'",sql,FormatSQLString(_exportPath.CurrentValue));
			sql=String.Format("{0}, ArchivePath='{1}'",sql,FormatSQLString(_archivePath.CurrentValue));
			sql=String.Format("{0}, LogPath='{1}'",sql,FormatSQLString(_logPath.CurrentValue));
			sql=String.Format("{0}, CentralBillingSupplierCode='{1}'",sql,FormatSQLString(_centralBillingSupplierCode.CurrentValue));
			sql=String.Format("{0}, NarrativePrefix='{1}'",sql,FormatSQLString(_narrativePrefix.CurrentValue));
			sql=String.Format("{0}, LoginName='{1}'",sql,FormatSQLString(_loginName.CurrentValue));
			sql=String.Format("{0}, RecordTimeStamp='{1}'",sql,FormatSQLDate(_recordTimeStamp.CurrentValue));
			// The key is written unquoted, which relies on ParameterID holding a number, whether
			// stored as int or as the string read back after an insert.
			sql=String.Format("{0} where ParameterID={1}",sql,_parameterID.CurrentValue.ToString());
			cmd.CommandText=sql;
		}

		/// <summary>
		/// Initialize the delete command object
		/// </summary>
		/// <param name="cmd">the data command object to initialize</param>
		private void InitDeleteCommand(OleDbCommand cmd)
		{
			String sql="Delete from {0} where {1}={2}";
			sql=String.Format(sql,TABLE_NAME,FIELD_PARAMETERID,_parameterID.CurrentValue.ToString());
			cmd.CommandText=sql;
		}

		private string FormatSQLDate(object date)
		{
			// Milliseconds are dropped by this format, so a stored timestamp can differ from the
			// object's value below one second.
			return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
		}

		private string FormatSQLString(object value)
		{
			// A null value becomes an empty string, so the SQL gets '' instead of failing on
			// ToString.
			if (value==null) return String.Empty;
			return FormatSQLString(value.ToString());
		}

		private string FormatSQLString(string value)
		{
			// Doubling each single quote keeps the value inside its quoted literal; for example
			// it's becomes it''s.
			value=value.Replace("'","''");
			return value;
		}

		#endregion
	}
}
