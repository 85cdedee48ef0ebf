/*
 * Maps one row of the NLReport table onto eight DataField objects and moves it to and from the
 * database as plain-text SQL. The constructor registers the fields in the inherited _fields
 * collection and gives each one a default. Populate fills the fields from a reader and marks the
 * row Unchanged. The property setters report changes to the base class through DataStateChanged.
 * Update then chooses an INSERT, UPDATE or DELETE from the row state, runs it on the connection's
 * active connection and transaction, and returns the row to Unchanged.
 */
using System;
using System.Data;
using System.Data.OleDb;
using Obtaza.CodeBase;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.COVelmeria.PersistentObjects
{
	/// <summary>
	/// Persistent object for the NLReport definition table.
	/// </summary>
	public class PersistentNLReport : OleDbBaseDataObject
{
		#region Data Member
		protected DataField _reportID = new DataField(PersistentNLReport.FIELD_REPORTID, typeof(int), true);
		protected DataField _name = new DataField(PersistentNLReport.FIELD_NAME, typeof(string), false);
		protected DataField _description = new DataField(PersistentNLReport.FIELD_DESCRIPTION, typeof(string), false);
		protected DataField _reportTypeID = new DataField(PersistentNLReport.FIELD_REPORTTYPEID, typeof(int), false);
		protected DataField _pLReportID = new DataField(PersistentNLReport.FIELD_PLREPORTID, typeof(int), false);
		protected DataField _loginName = new DataField(PersistentNLReport.FIELD_LOGINNAME, typeof(string), false);
		protected DataField _recordTimeStamp = new DataField(PersistentNLReport.FIELD_RECORDTIMESTAMP, typeof(DateTime), false);
		protected DataField _isMcStandard = new DataField(PersistentNLReport.FIELD_ISMCSTANDARD, typeof(bool), false);
		#endregion

		#region Constants
		/// <summary>Table name as found in database</summary>
		public const string TABLE_NAME = "[NLReport]";
		/// <summary>Fields name constants</summary>
		public const string FIELD_REPORTID = "ReportID";
		public const string FIELD_NAME = "Name";
		public const string FIELD_DESCRIPTION = "Description";
		public const string FIELD_REPORTTYPEID = "ReportTypeID";
		public const string FIELD_PLREPORTID = "PLReportID";
		public const string FIELD_LOGINNAME = "LoginName";
		public const string FIELD_RECORDTIMESTAMP = "RecordTimeStamp";
		public const string FIELD_ISMCSTANDARD = "IsMcStandard";
		#endregion

			/// <summary>
			/// Constructor
			/// </summary>
		public PersistentNLReport(): base()
		{
			// Registration comes first so that ValidateField can walk _fields. SetDefaults then
			// gives every field a non-null value, so the ToString and Convert calls in validation
			// and in the accessors have a value even before any load.
			InitializeDataFieldCollection();
			SetDefaults();
		}

		#region Event Method
		protected override void Populate(OleDbDataReader reader)
		{
			// A DBNull column is skipped and keeps its SetDefaults value, so a NULL Description
			// reads back as an empty string and a NULL PLReportID reads back as 0.
			if(reader[FIELD_REPORTID] != DBNull.Value)
			{
				// Writing both the current and the original value makes the loaded data the
				// baseline against which later edits are compared.
				this._reportID.CurrentValue = reader[FIELD_REPORTID];
				this._reportID.OriginalValue = reader[FIELD_REPORTID];
			}

			if(reader[FIELD_NAME] != DBNull.Value)
			{
				this._name.CurrentValue = reader[FIELD_NAME];
				this._name.OriginalValue = reader[FIELD_NAME];
			}

			if(reader[FIELD_DESCRIPTION] != DBNull.Value)
			{
				this._description.CurrentValue = reader[FIELD_DESCRIPTION];
				this._description.OriginalValue = reader[FIELD_DESCRIPTION];
			}

			if(reader[FIELD_REPORTTYPEID] != DBNull.Value)
			{
				this._reportTypeID.CurrentValue = reader[FIELD_REPORTTYPEID];
				this._reportTypeID.OriginalValue = reader[FIELD_REPORTTYPEID];
			}

			if(reader[FIELD_PLREPORTID] != DBNull.Value)
			{
				this._pLReportID.CurrentValue = reader[FIELD_PLREPORTID];
				this._pLReportID.OriginalValue = reader[FIELD_PLREPORTID];
			}

			if(reader[FIELD_LOGINNAME] != DBNull.Value)
			{
				this._loginName.CurrentValue = reader[FIELD_LOGINNAME];
				this._loginName.OriginalValue = reader[FIELD_LOGINNAME];
			}

			if(reader[FIELD_RECORDTIMESTAMP] != DBNull.Value)
			{
				this._recordTimeStamp.CurrentValue = reader[FIELD_RECORDTIMESTAMP];
				this._recordTimeStamp.OriginalValue = reader[FIELD_RECORDTIMESTAMP];
			}

			if(reader[FIELD_ISMCSTANDARD] != DBNull.Value)
			{
				this._isMcStandard.CurrentValue = reader[FIELD_ISMCSTANDARD];
				this._isMcStandard.OriginalValue = reader[FIELD_ISMCSTANDARD];
			}

			// Set last, so that a freshly loaded object that is never edited makes Update return
			// without sending anything.
			_dataRowState = DataRowState.Unchanged;
		}
		#endregion

		#region Method
		public override void Update()
		{
			// Update does nothing for an unchanged row, which also covers any object that has
			// already been saved.
			if(_dataRowState == DataRowState.Unchanged)
				return;

			using (OleDbCommand cmd = new OleDbCommand())
			{
				cmd.Connection = (OleDbConnection)this._serverConnection.ActiveConnection;
				cmd.CommandType = CommandType.Text;
				// The command joins whatever transaction the shared connection currently holds, so
				// the caller decides whether to commit or roll back.
				cmd.Transaction = (OleDbTransaction)this._serverConnection.ActiveTransaction;

				if(_dataRowState == DataRowState.Added)
				{
					// Validation runs before the command is built. A validation exception
					// therefore stops the save before any SQL is executed, and a delete is never
					// validated.
					this.ValidateField();
					InitInsertCommand(cmd);
				}
				else if(_dataRowState == DataRowState.Modified)
				{
					this.ValidateField();
					InitUpdateCommand(cmd);
				}
				else if(_dataRowState == DataRowState.Deleted)
				{
					this.InitDeleteCommand(cmd);
				}

				cmd.ExecuteNonQuery();

				// The same command, on the same connection and transaction, is reused to read
				// @@IDENTITY, which returns the key the insert just generated.
				if(_dataRowState == DataRowState.Added)
				{
					// Retrieved the newly created id
					cmd.CommandText = "SELECT @@IDENTITY;";
					// The key is stored as a string here. The ReportID getter converts it back
					// with Convert.ToInt32.
					this._reportID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
				}
			}

			// After a delete the state also returns to Unchanged, so a second call to Update does
			// not send the delete again.
			_dataRowState = DataRowState.Unchanged;
		}

		/// <summary>
		/// Virtual hook that a derived class can override to change which fields are registered.
		/// The base version adds every field it is given.
		/// </summary>
		protected virtual void OnAddingDataFieldToCollection(DataField field)
		{
			this._fields.Add(field);
		}

		protected void InitializeDataFieldCollection()
		{
			OnAddingDataFieldToCollection(_reportID);
			OnAddingDataFieldToCollection(_name);
			OnAddingDataFieldToCollection(_description);
			OnAddingDataFieldToCollection(_reportTypeID);
			OnAddingDataFieldToCollection(_pLReportID);
			OnAddingDataFieldToCollection(_loginName);
			OnAddingDataFieldToCollection(_recordTimeStamp);
			OnAddingDataFieldToCollection(_isMcStandard);
		}

		/// <summary>
		/// Every problem is collected before one AvValidationException is thrown, so the caller
		/// sees all failing fields at once. For example, an empty Name together with a 31-character
		/// LoginName gives two entries: a missing-data error and an overflow error.
		/// </summary>
		protected virtual void ValidateField()
		{
			bool foundProblem = false;
			System.Collections.Generic.List<AvDataException> Exceptions = new System.Collections.Generic.List<AvDataException>();

			// Validate fields.
			foreach(DataField field in this._fields)
			{
				// Check for Mandatory fields
				if(field.Nullable == false)
				{
					// Only string and DateTime fields are checked for mandatory values. The
					// non-nullable int and bool fields are never rejected here.
					if(field.DataType == typeof(string))
					{
						if(field.CurrentValue.ToString().Trim() == string.Empty)
						{
							foundProblem = true;
							Exceptions.Add(new AvMissingDataException(field));
						}
					}
					else if(field.DataType == typeof(DateTime))
					{
						// RecordTimeStamp defaults to MyDateTime.MinValue, so a new record fails
						// validation unless the timestamp is set before Update.
						if (MyDateTime.IsMinValue((DateTime) field.CurrentValue))
						{
							foundProblem = true;
							Exceptions.Add(new AvInvalidDataException(field));
						}
					}
				}

				// Check for data overflow
				if(field.DataType == typeof(string))
				{
					// A MaxLength of -1 turns off the length check. The limits set in SetDefaults
					// are Name 60, Description 255 and LoginName 30.
					if(field.MaxLength != -1)
					{
						if(field.CurrentValue.ToString().Length > field.MaxLength)
						{
							foundProblem = true;
							Exceptions.Add(new AvDataOverflowException(field));
						}
					}
				}
			}

			// Output Exceptions if any
			if(foundProblem)
			{
				throw new AvValidationException("Update", PersistentNLReport.TABLE_NAME, Exceptions);
			}
		}

		private void SetDefaults()
		{
            // Defaults match what Populate leaves in place when a column is DBNull. ReportID
            // starts at 0 and is only replaced by the identity value after an insert.
            this._reportID.CurrentValue = Convert.ToInt32(0);
            this._reportID.OriginalValue = this._reportID.CurrentValue;
            this._reportID.Nullable = false;
            this._reportID.IsIdentity = false;

            this._name.CurrentValue = Convert.ToString("");
            this._name.OriginalValue = this._name.CurrentValue;
            this._name.Nullable = false;
            this._name.IsIdentity = false;
            this._name.MaxLength = 60;

            this._description.CurrentValue = Convert.ToString("");
            this._description.OriginalValue = this._description.CurrentValue;
            // Description is nullable, so an empty description passes the mandatory check but is
            // still limited to 255 characters.
            this._description.Nullable = true;
            this._description.IsIdentity = false;
            this._description.MaxLength = 255;

            this._reportTypeID.CurrentValue = Convert.ToInt32(0);
            this._reportTypeID.OriginalValue = this._reportTypeID.CurrentValue;
            this._reportTypeID.Nullable = false;
            this._reportTypeID.IsIdentity = false;

            this._pLReportID.CurrentValue = Convert.ToInt32(0);
            this._pLReportID.OriginalValue = this._pLReportID.CurrentValue;
            this._pLReportID.Nullable = true;
            this._pLReportID.IsIdentity = false;

            this._loginName.CurrentValue = Convert.ToString("");
            this._loginName.OriginalValue = this._loginName.CurrentValue;
            this._loginName.Nullable = false;
            this._loginName.IsIdentity = false;
            this._loginName.MaxLength = 30;

            // The minimum date doubles as "not set", which is what the DateTime check in
            // ValidateField looks for.
            this._recordTimeStamp.CurrentValue = Convert.ToDateTime(MyDateTime.MinValue);
            this._recordTimeStamp.OriginalValue = this._recordTimeStamp.CurrentValue;
            this._recordTimeStamp.Nullable = false;
            this._recordTimeStamp.IsIdentity = false;

            this._isMcStandard.CurrentValue = Convert.ToBoolean(false);
            this._isMcStandard.OriginalValue = this._isMcStandard.CurrentValue;
            this._isMcStandard.Nullable = false;
            this._isMcStandard.IsIdentity = false;
		}

		private void InitInsertCommand(OleDbCommand cmd)
		{
			// ReportID is left out of the column list because the database generates it. The
			// values are appended in the same order as the columns listed.
			string sql = "INSERT INTO NLReport (Name,Description,ReportTypeID,PLReportID,LoginName,RecordTimeStamp,IsMcStandard) Values (";
			// Text values are wrapped in single quotes after FormatSQLString has doubled any
			// quotes inside them.
			sql = string.Format("{0}'{1}'",sql, this.FormatSQLString(this._name.CurrentValue));
			sql = string.Format("{0},'{1}'",sql, this.FormatSQLString(this._description.CurrentValue));
			// The numeric IDs are written inside quotes as well, as their ToString text.
			sql = string.Format("{0},'{1}'",sql, this._reportTypeID.CurrentValue.ToString());
			sql = string.Format("{0},'{1}'",sql, this._pLReportID.CurrentValue.ToString());
			sql = string.Format("{0},'{1}'",sql, this.FormatSQLString(this._loginName.CurrentValue));
			// Dates are written in yyyy-MM-dd HH:mm:ss form, inside quotes.
			sql = string.Format("{0},'{1}'",sql, this.FormatSQLDate(this._recordTimeStamp.CurrentValue));
			// The bool is written without quotes, as the True or False text that ToString
			// produces.
			sql = string.Format("{0},{1}",sql, this.FormatSQLString(this._isMcStandard.CurrentValue));
			sql = sql + ")";
			cmd.CommandText = sql;
		}

		private void InitUpdateCommand(OleDbCommand cmd)
		{
			string sql = "UPDATE NLReport";
			// Every column is rewritten on each update, not only the ones whose IsDirty flag is
			// set.
			sql = string.Format("{0} Set Name='{1}'",sql, this.FormatSQLString(this._name.CurrentValue));
			sql = string.Format("{0}, Description='{1}'",sql, this.FormatSQLString(this._description.CurrentValue));
			sql = string.Format("{0}, ReportTypeID='{1}'",sql, this._reportTypeID.CurrentValue);
			sql = string.Format("{0}, PLReportID='{1}'",sql, this._pLReportID.CurrentValue);
			sql = string.Format("{0}, LoginName='{1}'",sql, this.FormatSQLString(this._loginName.CurrentValue));
			sql = string.Format("{0}, RecordTimeStamp='{1}'",sql, this.FormatSQLDate(this._recordTimeStamp.CurrentValue));
			sql = string.Format("{0}, IsMcStandard={1}",sql, this.FormatSQLString(this._isMcStandard.CurrentValue));
			// The row is found by the current ReportID, so changing ReportID before Update makes
			// the update apply to a different row.
			sql = string.Format("{0} where ReportID={1}",sql, this._reportID.CurrentValue);
			cmd.CommandText = sql;
		}

		private void InitDeleteCommand(OleDbCommand cmd)
		{
			string sql = "Delete from {0} where {1}={2}";
			// TABLE_NAME includes the square brackets, which gives Delete from [NLReport] where
			// ReportID=n.
			sql = string.Format(sql, PersistentNLReport.TABLE_NAME, PersistentNLReport.FIELD_REPORTID, this._reportID.CurrentValue);

			cmd.CommandText = sql;
		}

		private string FormatSQLDate(object date)
		{
			return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
		}

		private string FormatSQLString(object value)
		{
			// A null value becomes an empty string. Any other value goes through ToString and then
			// the string overload.
			if(value == null)
				return string.Empty;
			else
				return FormatSQLString(value.ToString());
		}

		private string FormatSQLString(string value)
		{
			// Doubling each single quote keeps the text inside a quoted literal, so it's becomes
			// it''s.
			value = value.Replace("'", "''");
			return value;
		}
		#endregion

		#region Accessors
		public int ReportID
		{
			get { return Convert.ToInt32(this._reportID.CurrentValue); }
			set 
			{
				// DataStateChanged is called only when the value actually differs, but IsDirty is
				// set even when the same value is assigned again.
				if(Convert.ToInt32(this._reportID.CurrentValue) != value)
					base.DataStateChanged(DataRowState.Modified, PersistentNLReport.FIELD_REPORTID);

				// The Convert call is redundant for an int, but it keeps the stored value in the
				// same form that the getter converts back.
				this._reportID.CurrentValue = Convert.ToInt32(value);
				this._reportID.IsDirty = true;
			}
		}

		public string Name
		{
			get { return Convert.ToString(this._name.CurrentValue); }
			set 
			{
				// The comparison uses Convert.ToString of the current value, so a null current
				// value compares as an empty string.
				if(Convert.ToString(this._name.CurrentValue) != value)
					base.DataStateChanged(DataRowState.Modified, PersistentNLReport.FIELD_NAME);

				this._name.CurrentValue = Convert.ToString(value);
				this._name.IsDirty = true;
			}
		}

		public string Description
		{
			get { return Convert.ToString(this._description.CurrentValue); }
			set 
			{
				if(Convert.ToString(this._description.CurrentValue) != value)
					base.DataStateChanged(DataRowState.Modified, PersistentNLReport.FIELD_DESCRIPTION);

				this._description.CurrentValue = Convert.ToString(value);
				this._description.IsDirty = true;
			}
		}

		public int ReportTypeID
		{
			get { return Convert.ToInt32(this._reportTypeID.CurrentValue); }
			set 
			{
				if(Convert.ToInt32(this._reportTypeID.CurrentValue) != value)
					base.DataStateChanged(DataRowState.Modified, PersistentNLReport.FIELD_REPORTTYPEID);

				this._reportTypeID.CurrentValue = Convert.ToInt32(value);
				this._reportTypeID.IsDirty = true;
			}
		}

		public int PLReportID
		{
			get { return Convert.ToInt32(this._pLReportID.CurrentValue); }
			set 
			{
				if(Convert.ToInt32(this._pLReportID.CurrentValue) != value)
					base.DataStateChanged(DataRowState.Modified, PersistentNLReport.FIELD_PLREPORTID);

				this._pLReportID.CurrentValue = Convert.ToInt32(value);
				this._pLReportID.IsDirty = true;
			}
		}

		public string LoginName
		{
			get { return Convert.ToString(this._loginName.CurrentValue); }
			set 
			{
				if(Convert.ToString(this._loginName.CurrentValue) != value)
					base.DataStateChanged(DataRowState.Modified, PersistentNLReport.FIELD_LOGINNAME);

				this._loginName.CurrentValue = Convert.ToString(value);
				this._loginName.IsDirty = true;
			}
		}

		public DateTime RecordTimeStamp
		{
			get { return Convert.ToDateTime(this._recordTimeStamp.CurrentValue); }
			set 
			{
				// Values that differ only in fractional seconds still count as a change here, even
				// though FormatSQLDate writes only whole seconds.
				if(Convert.ToDateTime(this._recordTimeStamp.CurrentValue) != value)
					base.DataStateChanged(DataRowState.Modified, PersistentNLReport.FIELD_RECORDTIMESTAMP);

				this._recordTimeStamp.CurrentValue = Convert.ToDateTime(value);
				this._recordTimeStamp.IsDirty = true;
			}
		}

		public bool IsMcStandard
		{
			get { return Convert.ToBoolean(this._isMcStandard.CurrentValue); }
			set 
			{
				// Unlike the other setters, this one stores a bool that InitInsertCommand and
				// InitUpdateCommand write out unquoted.
				if(Convert.ToBoolean(this._isMcStandard.CurrentValue) != value)
					base.DataStateChanged(DataRowState.Modified, PersistentNLReport.FIELD_ISMCSTANDARD);

				this._isMcStandard.CurrentValue = Convert.ToBoolean(value);
				this._isMcStandard.IsDirty = true;
			}
		}
		#endregion
	}
}
