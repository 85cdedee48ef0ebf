using System;
using System.Data;
using System.Data.OleDb;
using System.Collections.Generic;
using Obtaza.Data.Core;
using Obtaza.CodeBase;

namespace Obtaza.PrideLia.COVelmeria.PersistentObjects
{
	///<summary>
	///This class is the persistent object for the NLReportGroupItemRange table.
	///
	///</summary>
	public class PersistentNLReportGroupItemRange : OleDbBaseDataObject 
	{


		#region Constant

		///<summary>
		///The physical name of the associated table in the database.
		///
		///</summary>
		public const string TABLE_NAME = "[NLReportGroupItemRange]";

		///<summary>
		///The physical name of the field ReportGroupItemRangeID.
		///
		///</summary>
		public const string FIELD_REPORTGROUPITEMRANGEID = "ReportGroupItemRangeID";

		///<summary>
		///The physical name of the field ReportGroupItemID.
		///
		///</summary>
		public const string FIELD_REPORTGROUPITEMID = "ReportGroupItemID";

		///<summary>
		///The physical name of the field NominalCodeLow.
		///
		///</summary>
		public const string FIELD_NOMINALCODELOW = "NominalCodeLow";

		///<summary>
		///The physical name of the field NominalCodeHigh.
		///
		///</summary>
		public const string FIELD_NOMINALCODEHIGH = "NominalCodeHigh";
		#endregion

		#region Fields

		protected DataField _reportGroupItemRangeID = new DataField(FIELD_REPORTGROUPITEMRANGEID, typeof(int), true);
		protected DataField _reportGroupItemID = new DataField(FIELD_REPORTGROUPITEMID, typeof(int), false);
		protected DataField _nominalCodeLow = new DataField(FIELD_NOMINALCODELOW, typeof(string), false);//maxlength 8
		protected DataField _nominalCodeHigh = new DataField(FIELD_NOMINALCODEHIGH, typeof(string), false);//maxlength 8

		#endregion
		#region Constructors
		///<summary>
		///Constructor.  Sets the default values.
		///
		///</summary>
		public PersistentNLReportGroupItemRange()
		{
			InitializeDataFieldCollection();
			SetDefaults();
		}
		#endregion
		#region Properties
		///<summary>
		///Get/Set on the ReportGroupItemRangeID property value.
		///
		///</summary>
		public int ReportGroupItemRangeID
		{ 
			get { return System.Convert.ToInt32(_reportGroupItemRangeID.CurrentValue); }
			set
			{
				// DataStateChanged fires only when the value really differs. IsDirty is set on
				// every assignment, even when the same value is written back.
				if (System.Convert.ToInt32(_reportGroupItemRangeID.CurrentValue) != value)
					this.DataStateChanged(DataRowState.Modified, FIELD_REPORTGROUPITEMRANGEID);

				_reportGroupItemRangeID.CurrentValue = System.Convert.ToInt32(value); 
				_reportGroupItemRangeID.IsDirty = true;
			}
		}
		///<summary>
		///Get/Set on the ReportGroupItemID property value.
		///
		///</summary>
		public int ReportGroupItemID
		{ 
			get { return System.Convert.ToInt32(_reportGroupItemID.CurrentValue); }
			set
			{
				if (System.Convert.ToInt32(_reportGroupItemID.CurrentValue) != value)
					this.DataStateChanged(DataRowState.Modified, FIELD_REPORTGROUPITEMID);

				_reportGroupItemID.CurrentValue = System.Convert.ToInt32(value); 
				_reportGroupItemID.IsDirty = true;
			}
		}
		///<summary>
		///Get/Set on the NominalCodeLow property value.
		///maxlength 8
		///</summary>
		public string NominalCodeLow
		{ 
			get { return System.Convert.ToString(_nominalCodeLow.CurrentValue); }
			set
			{
				if (System.Convert.ToString(_nominalCodeLow.CurrentValue) != value)
					this.DataStateChanged(DataRowState.Modified, FIELD_NOMINALCODELOW);

				_nominalCodeLow.CurrentValue = System.Convert.ToString(value); 
				_nominalCodeLow.IsDirty = true;
			}
		}
		///<summary>
		///Get/Set on the NominalCodeHigh property value.
		///maxlength 8
		///</summary>
		public string NominalCodeHigh
		{ 
			get { return System.Convert.ToString(_nominalCodeHigh.CurrentValue); }
			set
			{
				if (System.Convert.ToString(_nominalCodeHigh.CurrentValue) != value)
					this.DataStateChanged(DataRowState.Modified, FIELD_NOMINALCODEHIGH);

				_nominalCodeHigh.CurrentValue = System.Convert.ToString(value); 
				_nominalCodeHigh.IsDirty = true;
			}
		}
		#endregion

		#region Public Methods

		///<summary>
		///Provide a way for the PersistentObjectCollection to populate the object without firing the DataStateChanged event.
		///
		///</summary>
		protected override void Populate(OleDbDataReader reader)
		{
			// A DBNull column is skipped, so that field keeps the default from SetDefaults (0 or
			// an empty string) rather than holding DBNull.
			if(reader[FIELD_REPORTGROUPITEMRANGEID] != System.DBNull.Value)
			{
				_reportGroupItemRangeID.CurrentValue = reader[FIELD_REPORTGROUPITEMRANGEID];
				_reportGroupItemRangeID.OriginalValue = reader[FIELD_REPORTGROUPITEMRANGEID];
			}
			if(reader[FIELD_REPORTGROUPITEMID] != System.DBNull.Value)
			{
				_reportGroupItemID.CurrentValue = reader[FIELD_REPORTGROUPITEMID];
				_reportGroupItemID.OriginalValue = reader[FIELD_REPORTGROUPITEMID];
			}
			if(reader[FIELD_NOMINALCODELOW] != System.DBNull.Value)
			{
				_nominalCodeLow.CurrentValue = reader[FIELD_NOMINALCODELOW];
				_nominalCodeLow.OriginalValue = reader[FIELD_NOMINALCODELOW];
			}
			if(reader[FIELD_NOMINALCODEHIGH] != System.DBNull.Value)
			{
				_nominalCodeHigh.CurrentValue = reader[FIELD_NOMINALCODEHIGH];
				_nominalCodeHigh.OriginalValue = reader[FIELD_NOMINALCODEHIGH];
			}

			//Set row state to unchanged
			_dataRowState = DataRowState.Unchanged;
		}

		///<summary>
		///Update the database with this record based on the current DataRowState value.  The DataRowState
		///is changed when a call is made to the Get/Set method of one of the properties.
		///
		/// - Unchanged: No database action
		///
		/// - Added: Insert
		///
		/// - Modified: Update
		///
		/// - Deleted: Delete
		///
		///</summary>
		public override void Update()
		{
			// Unchanged records return before a command is built, so no connection or transaction
			// is touched for them.
			if (_dataRowState == DataRowState.Unchanged) return;
		
			using (OleDbCommand cmd = new OleDbCommand())
			{
				cmd.Connection = (OleDbConnection)_serverConnection.ActiveConnection;
				cmd.CommandType = CommandType.Text;
				cmd.Transaction = (OleDbTransaction)_serverConnection.ActiveTransaction;
			
				if (_dataRowState == DataRowState.Added)
				{
					// Only inserts and updates are validated. A delete needs only the key, so a record
					// whose codes are empty can still be deleted.
					this.ValidateField();
					this.InitInsertCommand(cmd);
				}
				else if (_dataRowState == DataRowState.Modified)
				{
					this.ValidateField();
					this.InitUpdateCommand(cmd);	
				}
				else if (_dataRowState == DataRowState.Deleted)
					this.InitDeleteCommand(cmd);

				cmd.ExecuteNonQuery();
			
				if (_dataRowState == DataRowState.Added)
				{
					string sqlstmt = "SELECT @@IDENTITY;";
					cmd.CommandText = sqlstmt;
					// The new key is read back with SELECT @@IDENTITY on the same command, so it runs
					// on the same connection and transaction as the insert. The value arrives as a
					// string, and the ReportGroupItemRangeID getter turns it back into an int.
					_reportGroupItemRangeID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
				}
			}
		
			// Reset after every executed action, including a delete, so calling Update again does
			// nothing until a property is set.
			_dataRowState = DataRowState.Unchanged;
		}
		#endregion
		
		#region Protected
		protected virtual void OnAddingDataFieldToCollection(DataField field)
		{	
			_fields.Add(field);
		}

		protected void InitializeDataFieldCollection()
		{
			// The order added here is the order ValidateField walks, and so the order of errors in
			// the exception.
			this.OnAddingDataFieldToCollection(_reportGroupItemRangeID);
			this.OnAddingDataFieldToCollection(_reportGroupItemID);
			this.OnAddingDataFieldToCollection(_nominalCodeLow);
			this.OnAddingDataFieldToCollection(_nominalCodeHigh);
		}

		///<summary>
		///Validate the fields against the data dictionary.  If the field cannot be null and it is null then
		///the AvValidationException will be thrown.  If the field value is greater than the data field length
		///then the AvValidationException will be thrown.
		///
		///</summary>
		protected virtual void ValidateField()
		{
			bool errorFound = false;
			List<AvDataException> exceptionCollection = new List<AvDataException>();
			foreach (DataField field in _fields)
			{
				//Check for nullability
				if (!field.Nullable)
				{
					//Must be a string
					if (field.DataType == typeof(System.String))
					{
						// Whitespace counts as missing. For example, "   " trims to empty and
						// fails. Int fields get no null check here, so a ReportGroupItemID of 0
						// passes.
						if (field.CurrentValue.ToString().Trim() == String.Empty)
						{
							errorFound = true;
							exceptionCollection.Add(new AvMissingDataException(field));
						}
					}
					else if (field.DataType == typeof(System.DateTime))
					{
						if (MyDateTime.IsMinValue((DateTime)field.CurrentValue))
						{
							errorFound = true;
							exceptionCollection.Add(new AvInvalidDataException(field));
						}
					}
				} //End if (!field.Nullable)
				
				// Only fields with a MaxLength are checked. Both nominal codes use 8, so
				// "123456789" (9 characters) raises an overflow while "12345678" passes.
				if ((field.DataType == typeof(System.String)) && (field.MaxLength != -1))
				{
					if (field.CurrentValue.ToString().Length > field.MaxLength)
					{
						errorFound = true;
						exceptionCollection.Add(new AvDataOverflowException(field));
					}
				}
			}//End foreach
				
			// Every failing field is collected first and reported in one exception, so the caller
			// sees all problems at once rather than only the first.
			if (errorFound)
				throw new AvValidationException("Update", TABLE_NAME, exceptionCollection);
		}
		#endregion
		#region Private

		///<summary>
		///Set the column default value
		///</summary>
		private void SetDefaults()
		{
			// A new record defaults to ids of 0 and empty codes. It fails validation until both
			// nominal codes are set.
			_reportGroupItemRangeID.CurrentValue = System.Convert.ToInt32(0);
			_reportGroupItemRangeID.OriginalValue = _reportGroupItemRangeID.CurrentValue;
			//Default to false or assign an exception if field is not nullable and is a key.
			_reportGroupItemRangeID.Nullable = false;
			_reportGroupItemRangeID.IsIdentity = false;
			_reportGroupItemID.CurrentValue = System.Convert.ToInt32(0);
			_reportGroupItemID.OriginalValue = _reportGroupItemID.CurrentValue;
			//Default to false or assign an exception if field is not nullable and is a key.
			_reportGroupItemID.Nullable = false;
			_reportGroupItemID.IsIdentity = false;
			_nominalCodeLow.CurrentValue = System.Convert.ToString(string.Empty);
			_nominalCodeLow.OriginalValue = _nominalCodeLow.CurrentValue;
			//Default to false or assign an exception if field is not nullable and is a key.
			_nominalCodeLow.Nullable = false;
			_nominalCodeLow.IsIdentity = false;
			_nominalCodeLow.MaxLength = 8;
			_nominalCodeHigh.CurrentValue = System.Convert.ToString(string.Empty);
			_nominalCodeHigh.OriginalValue = _nominalCodeHigh.CurrentValue;
			//Default to false or assign an exception if field is not nullable and is a key.
			_nominalCodeHigh.Nullable = false;
			_nominalCodeHigh.IsIdentity = false;
			_nominalCodeHigh.MaxLength = 8;
	
		}

		///<summary>
		///Setup the insert command.
		///
		///</summary>
		private void InitInsertCommand(OleDbCommand cmd)
		{
			// ReportGroupItemRangeID is left out because the database assigns it. It is read back
			// after the insert.
			string sqlstmt = "INSERT INTO NLReportGroupItemRange (ReportGroupItemID,NominalCodeLow,NominalCodeHigh) Values (";
			// ReportGroupItemID is written inside quotes as a literal, the same as the string
			// columns.
			sqlstmt = string.Format("{0}'{1}'", sqlstmt, _reportGroupItemID.CurrentValue.ToString());
			sqlstmt = string.Format("{0},'{1}'", sqlstmt, FormatSQLString(_nominalCodeLow.CurrentValue));
			sqlstmt = string.Format("{0},'{1}'", sqlstmt, FormatSQLString(_nominalCodeHigh.CurrentValue));
			sqlstmt += ")";
			
			cmd.CommandText = sqlstmt;
		}

		///<summary>
		///Setup the update command.
		///
		///</summary>
		private void InitUpdateCommand(OleDbCommand cmd)
		{
			string sqlstmt = "UPDATE NLReportGroupItemRange";
			sqlstmt = string.Format("{0} Set ReportGroupItemID='{1}'", sqlstmt, _reportGroupItemID.CurrentValue.ToString());
			sqlstmt = string.Format("{0}, NominalCodeLow='{1}'", sqlstmt, FormatSQLString(_nominalCodeLow.CurrentValue));
			sqlstmt = string.Format("{0}, NominalCodeHigh='{1}'", sqlstmt, FormatSQLString(_nominalCodeHigh.CurrentValue));
			// The update is keyed only on ReportGroupItemRangeID, so that value must be the one
			// loaded or returned by the insert.
			sqlstmt = string.Format("{0} where ReportGroupItemRangeID={1}", sqlstmt, _reportGroupItemRangeID.CurrentValue.ToString());
			cmd.CommandText = sqlstmt;
		}

		///<summary>
		///Setup the del command.
		///
		///</summary>
		private void InitDeleteCommand(OleDbCommand cmd)
		{
			string sqlstmt = "Delete from {0} where {1}={2}";
			sqlstmt = string.Format(sqlstmt, TABLE_NAME, FIELD_REPORTGROUPITEMRANGEID, _reportGroupItemRangeID.CurrentValue.ToString());
			cmd.CommandText = sqlstmt;		
		}
		///<summary>
		///Format a passed datetime value to Sybase format: yyyy-mm-dd hh:nn:ss
		///
		///</summary>
		private string FormatSQLDate(object date)
		{
			// Produces, for example, 2000-01-31 13:05:00, using a 24-hour clock.
			return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
		}

		///<summary>
		///Format a string to preserve apostrophe.
		///
		///</summary>
		private string FormatSQLString(object value)
		{
			// A null value becomes an empty string, which is written as ''.
			if (value == null)
				return string.Empty;

			return FormatSQLString(value.ToString());
		}

		///<summary>
		///Format a string to preserve apostrophe.
		///
		///</summary>
		private string FormatSQLString(string value)
		{
			// Each apostrophe is doubled so it stays inside the quoted SQL literal. For example,
			// O'Neil becomes O''Neil.
			value = value.Replace("'", "''");
			return value;
		}
		#endregion
	}//End of class


	///<summary>
	///This class is the collection persistent object for NLReportGroupItemRange.
	///Loads and deletes current NLReportGroupItemRange collection based on the Load and Delete method.
	///
	///</summary>
	public class PersistentNLReportGroupItemRangeCollection<T> : OleDbBaseDataObjectCollection<T>
	{

		#region Constructor

		///<summary>
		///Constructor.
		///
		///</summary>
		public PersistentNLReportGroupItemRangeCollection(OleDbServerConnection serverConnection): base(serverConnection)
		{
			// The table name is set without brackets here, while the record class uses the
			// bracketed TABLE_NAME.
			_tableName = "NLReportGroupItemRange";
		}
		#endregion
		#region Properties
		///<summary>
		///Returns the first object in the collection or default value.
		///
		///</summary>
		public T First
		{
			get 
			{ 
				// An empty collection returns default(T), which is null for reference types,
				// instead of throwing.
				if (Items.Count == 0)
					return default(T);

				return Items[0]; 
			}
		}

		///<summary>
		///Return true if an item in the collection is dirty; that is, has been changed without saving to the database.
		///
		///</summary>
		public bool IsDirty
		{
			get
			{
				foreach (T item in this)
				{
					// The cast goes through object because T has no constraint. An item that is
					// not an OleDbBaseDataObject becomes null here and throws.
					if (((object)item as OleDbBaseDataObject).IsDirty)
						return true;
				}
				return false;
			}
		}
		#endregion

		#region Load Methods
		///<summary>
		///Load all records in the NLReportGroupItemRange table into the NLReportGroupItemRange 
		///collection.
		///
		///</summary>
		public bool Load()
		{
			OleDbDataReader reader = null;
			reader = (OleDbDataReader)((OleDbCommand)PrepareTextCommand(string.Format("Select * From {0} {1}", _tableName, _defaultOrderBy))).ExecuteReader();
			// ProcessReader is used directly, so an empty table returns false and never raises
			// AvLoadFailedException.
			return this.ProcessReader(reader);
		}

		///<summary>
		///Return all NLReportGroupItemRange records based on a set of criteria.
		///
		///</summary>
		public bool Load(int reportGroupItemRangeID)
		{
			string sqlstmt = "Select * from {0} where {1}={2}";
			sqlstmt = string.Format(sqlstmt, _tableName, PersistentNLReportGroupItemRange.FIELD_REPORTGROUPITEMRANGEID, reportGroupItemRangeID.ToString() );
			OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(sqlstmt);
			// Unlike Load(), this overload throws AvLoadFailedException when no row matches and
			// _throwNoDataException is set.
			return this.ProcessDataReader(cmd.ExecuteReader());
		}
		#endregion

		#region Delete Methods
		///<summary>
		///Delete a NLReportGroupItemRange record from the database based on the primary key.
		///
		///</summary>
		public void Delete(int reportGroupItemRangeID)
		{
			string sqlstmt = "Delete from {0} where {1}={2}";
			sqlstmt = string.Format(sqlstmt, _tableName, PersistentNLReportGroupItemRange.FIELD_REPORTGROUPITEMRANGEID, reportGroupItemRangeID.ToString() );
			((OleDbCommand)PrepareTextCommand(sqlstmt)).ExecuteNonQuery();
		}
		#endregion

		#region Private
		///<summary>
		///Process the reader.
		///
		///</summary>
		private bool ProcessDataReader(OleDbDataReader reader)
		{
			if (!this.ProcessReader(reader))
			{
				// With the flag off, a missing row is reported only through the false return.
				if (_throwNoDataException)
					throw new AvLoadFailedException(_tableName);

				return false;
			}
			return true;
		}
		#endregion
		#region Protected Method

		protected override object AddNewCore()
		{
			// New items get the collection's server and the Added state, so their first Update
			// runs an insert.
			IOleDbPersistentObject newobject = (IOleDbPersistentObject)base.AddNewCore();
			
			newobject.DBServer = this._server;
			newobject.RowState = DataRowState.Added;
			
			return newobject;
		}

		#endregion

	}//End of class

}//End of namespace
