using System;
using System.Data;
using System.Data.OleDb;
using System.Data.SqlClient;
using System.Collections.Generic;
using Obtaza.CodeBase;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.PersistentObjects
{
	/// <summary>
	/// Maps one row of the SysUILabel table; each column is a DataField that tracks current and
	/// original value, nullability and maximum length.
	/// </summary>
	public class PersistentSysUILabel : OleDbBaseDataObject
	{
		#region Constants
		public const string TABLE_NAME = "[SysUILabel]";
		public const string FIELD_UILABELID = "UILabelID";
		public const string FIELD_UINAME = "UIName";
		public const string FIELD_UICONTAINER = "UIContainer";
		public const string FIELD_UILABEL = "UILabel";
		#endregion

		#region Instance variables
		/// <summary>
		/// The third argument is true only for the key column, the identity that the database
		/// assigns on insert.
		/// </summary>
		protected DataField _uILabelID = new DataField(FIELD_UILABELID, typeof(Int32), true);
		protected DataField _uIName = new DataField(FIELD_UINAME, typeof(String), false);
		protected DataField _uIContainer = new DataField(FIELD_UICONTAINER, typeof(String), false);
		protected DataField _uILabel = new DataField(FIELD_UILABEL, typeof(String), false);
		#endregion

		#region Constructors
		public PersistentSysUILabel ()
		{			
			InitializeDataFieldCollection();
			SetDefaults();
		}

		#endregion

		#region Public Properties
		public Int32 UILabelID
		{
			get{return Convert.ToInt32 (_uILabelID.CurrentValue);}
			set
			{
				// The row is marked Modified only when the value really differs, but the field is
				// flagged dirty on every assignment, even when the value is the same.
				if (Convert.ToInt32 (_uILabelID.CurrentValue) != value)
				{DataStateChanged (DataRowState.Modified, FIELD_UILABELID);}
				_uILabelID.CurrentValue = Convert.ToInt32 (value);
				_uILabelID.IsDirty = true;
			}
		}
		public String UIName
		{
			get{return Convert.ToString (_uIName.CurrentValue);}
			set
			{
				if (Convert.ToString (_uIName.CurrentValue) != value)
				{DataStateChanged (DataRowState.Modified, FIELD_UINAME);}
				_uIName.CurrentValue = Convert.ToString (value);
				_uIName.IsDirty = true;
			}
		}
		public String UIContainer
		{
			get{return Convert.ToString (_uIContainer.CurrentValue);}
			set
			{
				if (Convert.ToString (_uIContainer.CurrentValue) != value)
				{DataStateChanged (DataRowState.Modified, FIELD_UICONTAINER);}
				_uIContainer.CurrentValue = Convert.ToString (value);
				_uIContainer.IsDirty = true;
			}
		}
		public String UILabel
		{
			get{return Convert.ToString (_uILabel.CurrentValue);}
			set
			{
				if (Convert.ToString (_uILabel.CurrentValue) != value)
				{DataStateChanged (DataRowState.Modified, FIELD_UILABEL);}
				_uILabel.CurrentValue = Convert.ToString (value);
				_uILabel.IsDirty = true;
			}
		}
	
		#endregion

		#region Public Methods
		/// <summary>
		/// Columns that read as DBNull keep the defaults from SetDefaults, so a null string column
		/// reads back as an empty string.
		/// </summary>
		protected override void Populate(OleDbDataReader reader)
		{
			if (reader[FIELD_UILABELID] != DBNull.Value)
			{
				_uILabelID.CurrentValue = reader[FIELD_UILABELID];
				_uILabelID.OriginalValue = reader[FIELD_UILABELID];
			}
			if (reader[FIELD_UINAME] != DBNull.Value)
			{
				_uIName.CurrentValue = reader[FIELD_UINAME];
				_uIName.OriginalValue = reader[FIELD_UINAME];
			}
			if (reader[FIELD_UICONTAINER] != DBNull.Value)
			{
				_uIContainer.CurrentValue = reader[FIELD_UICONTAINER];
				_uIContainer.OriginalValue = reader[FIELD_UICONTAINER];
			}
			if (reader[FIELD_UILABEL] != DBNull.Value)
			{
				_uILabel.CurrentValue = reader[FIELD_UILABEL];
				_uILabel.OriginalValue = reader[FIELD_UILABEL];
			}
			// A freshly loaded row counts as unchanged, so Update does nothing until a property
			// value differs.
			_dataRowState = DataRowState.Unchanged;
		}// Populate

		/// <summary>
		/// Update method may throw 
		/// AvValidationException.  This is thrown
		/// if the user attempts to save an invalid 
		/// or missing value. Its list of exceptions
		/// identifies the field and the error.
		/// </summary>
		public override void Update()
		{
			// No SQL is sent for an unchanged row; for Added and Modified rows validation runs
			// before the command is built.
			if(_dataRowState == DataRowState.Unchanged)
				return;

			// prepare SQL command Insert, Update, or Delete
			using (OleDbCommand cmd = new OleDbCommand())
			{
				cmd.Connection = (System.Data.OleDb.OleDbConnection)_serverConnection.ActiveConnection;
				cmd.CommandType = CommandType.Text;
				cmd.Transaction = (System.Data.OleDb.OleDbTransaction)_serverConnection.ActiveTransaction;
				if(_dataRowState == DataRowState.Added)
				{
					ValidateField();
					InitInsertCommand(cmd);
				}
				else if(_dataRowState == DataRowState.Modified)
				{
					ValidateField();
					InitUpdateCommand(cmd);
				}
				else if(_dataRowState == DataRowState.Deleted)
				{
					InitDeleteCommand(cmd);
				}
				// The command runs on the active connection and transaction of the server connection,
				// so a failed statement falls under that transaction.
				cmd.ExecuteNonQuery();

				// Retrieve the newly assigned key if new row was just inserted
				if(_dataRowState == DataRowState.Added)
				{
				   // The same command object is reused on the same connection, so @@IDENTITY returns
				   // the key created by the insert just above.
				   cmd.CommandText = "SELECT @@IDENTITY;";
				   // The key is stored as a string here; the UILabelID getter converts it back to an
				   // integer.
				   this._uILabelID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
				}
			}
		
			// reset the data row state
			_dataRowState = DataRowState.Unchanged;
		}// Update
		#endregion

		#region Event Handlers

		protected virtual void OnAddingDataFieldToCollection(DataField field)
		{
			_fields.Add(field);
		}

		#endregion

		#region Private Methods

		/// <summary>
		/// Note: this method invokes the virtual method OnAddingDataFieldToCollection
		/// It's never a good idea to invoke a vitual method from within the constructor
		/// CodeAnalysis would complain and we would see a CA2214 warning
		/// http://msdn.microsoft.com/library/ms182331.aspx
		/// However, I must have a failure point to know I forgot to add the data field
		/// to the collection i.e. the code analysis is a good rule.
		/// </summary>
		protected void InitializeDataFieldCollection()
		{
			// Any field that is not added here is skipped by ValidateField, which only walks
			// _fields.
			OnAddingDataFieldToCollection(_uILabelID);
			OnAddingDataFieldToCollection(_uIName);
			OnAddingDataFieldToCollection(_uIContainer);
			OnAddingDataFieldToCollection(_uILabel);
		}

		/// <summary>
		/// This virtual method could be overridden to add control specific validation
		/// During development of V2.0, I have decided to performance test a single
		/// virtual method call rather than emit huge amounts of machine code for 
		/// each control flow condition (i.e. control is specific to each class)
		/// Please note, this method is called repeatedly for each row created
		/// during large data load operations it will add time.
		/// </summary>
		protected virtual void ValidateField()
		{
			// Every failing field is gathered before the throw, so a single AvValidationException
			// lists all the errors together.
			bool isError = false;
			List<AvDataException> exceptions = new List<AvDataException>();
			foreach (DataField field in _fields)
			{
			    // Only string and DateTime fields are checked for missing values; a non-nullable
			    // integer is never rejected here.
			    if (!field.Nullable)
				{
					if (field.DataType == typeof(string))
					{
						// A string made only of blanks counts as missing, so a value of "   "
						// fails the same way as an empty string.
						if (Convert.ToString(field.CurrentValue).Trim() == string.Empty)
						{
							isError = true;
						    exceptions.Add(new AvMissingDataException(field));
						}
					}
					else if (field.DataType == typeof(DateTime))
					{
						// if current value is min value then we have cleared the date time
						if (MyDateTime.IsMinValue((DateTime)field.CurrentValue))  
						{
							isError = true;
							exceptions.Add(new AvInvalidDataException(field));
						}
					}
				}
				// string lengths must be validated to prevent SQL update failures
				if(field.DataType == typeof(string) && field.MaxLength != -1)
				{
					// maxlength is defined in the database and will be checked against the current data values
					if(Convert.ToString(field.CurrentValue).Length > field.MaxLength)
					{
						isError = true;
						exceptions.Add(new AvDataOverflowException(field));
					}
				}
			}
			if(isError == true)
			{
				throw new AvValidationException("Update", TABLE_NAME, exceptions);
			}
					
		}// ValidateField

		/// <summary>
		/// When a new instance is created we set the defaults in a consistent place.
		/// Constructor overloads also call this method. The _stable variables
		/// are set for optimal string handling performance.  Do not use string literals
		/// in the setdefaults method.
		/// </summary>
		private void SetDefaults()
		{
			// The key starts at 0; it is replaced after an insert and is used in the WHERE clause
			// of updates and deletes.
			_uILabelID.CurrentValue = Convert.ToInt32(0);
			_uILabelID.OriginalValue = _uILabelID.CurrentValue;
			_uILabelID.Nullable = false;
			_uILabelID.IsIdentity = false;
			_uIName.CurrentValue = Convert.ToString(string.Empty);
			_uIName.OriginalValue = _uIName.CurrentValue;
			_uIName.Nullable = false;
			_uIName.IsIdentity = false;
			_uIName.MaxLength = 255;
			_uIContainer.CurrentValue = Convert.ToString(string.Empty);
			_uIContainer.OriginalValue = _uIContainer.CurrentValue;
			// UIContainer is the only optional column, so ValidateField lets it be empty.
			_uIContainer.Nullable = true;
			_uIContainer.IsIdentity = false;
			_uIContainer.MaxLength = 255;
			_uILabel.CurrentValue = Convert.ToString(string.Empty);
			_uILabel.OriginalValue = _uILabel.CurrentValue;
			_uILabel.Nullable = false;
			_uILabel.IsIdentity = false;
			_uILabel.MaxLength = 255;
		}

		private void InitInsertCommand(OleDbCommand cmd)
		{
			// The key column is left out of the insert because the database assigns it.
			string sql = "INSERT INTO SysUILabel (UIName,UIContainer,UILabel) Values (";
		          
		   sql = string.Format("{0}'{1}'",sql, FormatSQLString(_uIName.CurrentValue));
		   sql = string.Format("{0},'{1}'",sql,FormatSQLString(_uIContainer.CurrentValue));
		   sql = string.Format("{0},'{1}'",sql,FormatSQLString(_uILabel.CurrentValue));
		   sql += ")";
		   cmd.CommandText = sql;
		}

		private void InitUpdateCommand(OleDbCommand cmd)
		{
			string sql = "UPDATE SysUILabel";
		          
		   sql = string.Format("{0} Set UIName='{1}'",sql, FormatSQLString(this._uIName.CurrentValue));
		   sql = string.Format("{0}, UIContainer='{1}'",sql,FormatSQLString(this._uIContainer.CurrentValue));
		   sql = string.Format("{0}, UILabel='{1}'",sql,FormatSQLString(this._uILabel.CurrentValue));
		   // Every row is matched on UILabelID, so the key must be loaded before an update or
		   // delete.
		   sql = string.Format("{0} where UILabelID={1}",sql, this._uILabelID.CurrentValue.ToString());
		   cmd.CommandText = sql;
		}	

		private void InitDeleteCommand(OleDbCommand cmd)
		{
 		   string sql = "Delete from {0} where {1}={2}";
		   sql = string.Format(sql, TABLE_NAME, FIELD_UILABELID, this._uILabelID.CurrentValue.ToString());

		   cmd.CommandText = sql;			
   	
		}

		private string FormatSQLDate(object date)
		{
			return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
		}

		private string FormatSQLString(object value)
		{
			if (value == null)
			{
				return string.Empty;
			}
			return FormatSQLString(value.ToString());
		}

		/// <summary>
		/// Single quotes are doubled, so a value such as O'Neil stays inside the quoted SQL literal
		/// as O''Neil.
		/// </summary>
		private string FormatSQLString(string value)
		{
			value = value.Replace("'","''");
			return value;
		}
		#endregion
	}
}
