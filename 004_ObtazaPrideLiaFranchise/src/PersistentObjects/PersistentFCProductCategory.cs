/*
 * Maps one row of the FCProductCategory table to an object and writes it back over OLE DB with SQL
 * built as text, and supplies a generic collection that loads and deletes such rows. Each column
 * is held in a DataField. The constructor registers every DataField in _fields, then gives each
 * one its default, nullability and length limit. Typed properties read and write those fields and
 * report changes through DataStateChanged. Populate fills the fields from a reader and marks the
 * row unchanged. Update then picks insert, update or delete from the row state, validates before
 * an insert or update, and resets the state to unchanged once the command has run.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;

using Obtaza.CodeBase;
using Obtaza.CodeBase.Logging;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.Franchise.PersistentObjects
{
	public class PersistentFCProductCategory : OleDbBaseDataObject
	{
		#region datafield variable declarations
		public const string TABLE_NAME = "[FCProductCategory]";
		public const string FIELD_PRODUCTCATEGORYID = "ProductCategoryID";
		public const string FIELD_CATEGORYCODE = "CategoryCode";
		public const string FIELD_CATEGORYNAME = "CategoryName";
		public const string FIELD_SAGENOMINALCODE = "SageNominalCode";
		public const string FIELD_SAGENOMINALDESCR = "SageNominalDescr";
		public const string FIELD_LOGINNAME = "LoginName";
		public const string FIELD_RECORDTIMESTAMP = "RecordTimeStamp";

		// The names the business objects read: TableName, PK_NAME and the FIELD_ names they use.
		public const string TableName = TABLE_NAME;
		public const string PK_NAME = FIELD_PRODUCTCATEGORYID;
		public const string FIELD_CategoryCode = FIELD_CATEGORYCODE;
		public const string FIELD_SageNominalCode = FIELD_SAGENOMINALCODE;
		protected DataField _productCategoryID = new DataField("ProductCategoryID", typeof(int), true);
		protected DataField _categoryCode = new DataField("CategoryCode", typeof(string), false);
		protected DataField _categoryName = new DataField("CategoryName", typeof(string), false);
		protected DataField _sageNominalCode = new DataField("SageNominalCode", typeof(string), false);
		protected DataField _sageNominalDescr = new DataField("SageNominalDescr", typeof(string), false);
		protected DataField _loginName = new DataField("LoginName", typeof(string), false);
		protected DataField _recordTimeStamp = new DataField("RecordTimeStamp", typeof(DateTime), false);
		
		#endregion

		#region properties
		
		public int ProductCategoryID
		{
			// The stored value is converted on every read, so a key held as a string, such as the
			// identity read back after an insert, still comes back as an int.
			get { return Convert.ToInt32(_productCategoryID.CurrentValue); }
			// The change is reported only when the new value differs, but IsDirty is set on every
			// assignment, even when the same value is written again.
			set
			{
				if (Convert.ToInt32(_productCategoryID.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_PRODUCTCATEGORYID);
				}
				_productCategoryID.CurrentValue = Convert.ToInt32(value);
				_productCategoryID.IsDirty = true;
			}
		}
		
		public string CategoryCode
		{
			get { return Convert.ToString(_categoryCode.CurrentValue); }
			set
			{
				// Convert.ToString turns a null current value into an empty string, so assigning
				// an empty string to a field that still holds null counts as no change.
				if (Convert.ToString(_categoryCode.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_CATEGORYCODE);
				}
				_categoryCode.CurrentValue = Convert.ToString(value);
				_categoryCode.IsDirty = true;
			}
		}
		
		public string CategoryName
		{
			get { return Convert.ToString(_categoryName.CurrentValue); }
			set
			{
				if (Convert.ToString(_categoryName.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_CATEGORYNAME);
				}
				_categoryName.CurrentValue = Convert.ToString(value);
				_categoryName.IsDirty = true;
			}
		}
		
		public string SageNominalCode
		{
			get { return Convert.ToString(_sageNominalCode.CurrentValue); }
			set
			{
				if (Convert.ToString(_sageNominalCode.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_SAGENOMINALCODE);
				}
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
				{
					DataStateChanged(DataRowState.Modified, FIELD_SAGENOMINALDESCR);
				}
				_sageNominalDescr.CurrentValue = Convert.ToString(value);
				_sageNominalDescr.IsDirty = true;
			}
		}
		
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
				_loginName.IsDirty = true;
			}
		}
		
		public DateTime RecordTimeStamp
		{
			get {  return Convert.ToDateTime(_recordTimeStamp.CurrentValue); }
			set
			{
				if (Convert.ToDateTime(_recordTimeStamp.CurrentValue) != value)
				{
					DataStateChanged(DataRowState.Modified, FIELD_RECORDTIMESTAMP);
				}
				_recordTimeStamp.CurrentValue = Convert.ToDateTime(value);
				_recordTimeStamp.IsDirty = true;
			}
		}
		
		#endregion

		#region constructors
		/// <summary>
		/// Field initializers have already created the DataField objects. Registering them first
		/// fills _fields, which ValidateField walks. SetDefaults then sets the Nullable and
		/// MaxLength values that validation reads.
		/// </summary>
		public PersistentFCProductCategory()
		{
			this.InitializeDataFieldCollection();
			this.SetDefaults();
		}
		#endregion

		#region overridden methods
		/// <summary>
		/// Only non-null columns are copied. A DBNull column keeps its SetDefaults value, such as
		/// an empty string or MyDateTime.MinValue. CurrentValue and OriginalValue both receive the
		/// reader's value.
		/// </summary>
		protected override void Populate(OleDbDataReader reader)
		{
			if (reader[FIELD_PRODUCTCATEGORYID] != DBNull.Value)
			{
				_productCategoryID.CurrentValue = reader[FIELD_PRODUCTCATEGORYID];
				_productCategoryID.OriginalValue = reader[FIELD_PRODUCTCATEGORYID]; 
			}
			
			if (reader[FIELD_CATEGORYCODE] != DBNull.Value)
			{
				_categoryCode.CurrentValue = reader[FIELD_CATEGORYCODE];
				_categoryCode.OriginalValue = reader[FIELD_CATEGORYCODE]; 
			}
			
			if (reader[FIELD_CATEGORYNAME] != DBNull.Value)
			{
				_categoryName.CurrentValue = reader[FIELD_CATEGORYNAME];
				_categoryName.OriginalValue = reader[FIELD_CATEGORYNAME]; 
			}
			
			if (reader[FIELD_SAGENOMINALCODE] != DBNull.Value)
			{
				_sageNominalCode.CurrentValue = reader[FIELD_SAGENOMINALCODE];
				_sageNominalCode.OriginalValue = reader[FIELD_SAGENOMINALCODE]; 
			}
			
			if (reader[FIELD_SAGENOMINALDESCR] != DBNull.Value)
			{
				_sageNominalDescr.CurrentValue = reader[FIELD_SAGENOMINALDESCR];
				_sageNominalDescr.OriginalValue = reader[FIELD_SAGENOMINALDESCR]; 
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

			// This is set last so that a freshly read row counts as unchanged, and Update does
			// nothing until the state changes again.
			_dataRowState = DataRowState.Unchanged;
		}

		/// <summary>
		/// Determines which update method is most appropriate, either insert, update or delete and
		/// executes it
		/// </summary>
		public override void Update()
		{
			// An unchanged row sends nothing to the database.
			if (_dataRowState == DataRowState.Unchanged)
			{
				return;
			}

			// The command uses the server connection's active connection and transaction, so the
			// write joins whatever transaction is open there.
			using (OleDbCommand cmd = new OleDbCommand())
			{
				cmd.Connection = (OleDbConnection)_serverConnection.ActiveConnection;
				cmd.CommandType = CommandType.Text;
				cmd.Transaction = (OleDbTransaction)_serverConnection.ActiveTransaction;

				if (_dataRowState == DataRowState.Added)
				{
					// Validation runs before the command is built. A thrown AvValidationException
					// therefore leaves the database untouched and the state still Added or
					// Modified.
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
					// Deleted rows skip validation because only the key is used.
					InitDeleteCommand(cmd);
				}

				cmd.ExecuteNonQuery();

				// The same command, connection and transaction are reused for SELECT @@IDENTITY,
				// which reports the last identity value of that session, here the one from the
				// insert just run.
				if (_dataRowState == DataRowState.Added)
				{
					cmd.CommandText = "SELECT @@IDENTITY;";
					_productCategoryID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
				}
			}

			// This is reached after all three commands. A deleted object therefore also ends as
			// Unchanged, and a second Update call does nothing.
			_dataRowState = DataRowState.Unchanged;
		}

		/// <summary>
		/// Virtual hook that each field passes through when it is registered. An override that
		/// doesn't call this version leaves the field out of _fields, and so out of validation.
		/// </summary>
		protected virtual void OnAddingDataFieldToCollection(DataField field)
		{
			_fields.Add(field);
		}
		
		protected void InitializeDataFieldCollection()
		{
			OnAddingDataFieldToCollection(_productCategoryID);
			OnAddingDataFieldToCollection(_categoryCode);
			OnAddingDataFieldToCollection(_categoryName);
			OnAddingDataFieldToCollection(_sageNominalCode);
			OnAddingDataFieldToCollection(_sageNominalDescr);
			OnAddingDataFieldToCollection(_loginName);
			OnAddingDataFieldToCollection(_recordTimeStamp);
		}

		/// <summary>
		/// Gathers every failure across all fields and throws once, so the caller sees all problems
		/// together. Non-nullable strings that are empty or whitespace count as missing.
		/// Non-nullable DateTimes that MyDateTime.IsMinValue flags count as invalid. Strings longer
		/// than MaxLength count as overflow, and a MaxLength of -1 turns that check off. Int fields
		/// such as ProductCategoryID get no check here.
		/// </summary>
		protected virtual void ValidateField()
		{
			bool exceptionOccurred = false;
			List<AvDataException> exceptionList = new List<AvDataException>();
			foreach (DataField field in _fields)
			{
				if (field.Nullable == false)
				{
					if (field.DataType == typeof(string))
					{
						// Convert.ToString gives an empty string for null, so a null value is also
						// reported as missing.
						if (Convert.ToString(field.CurrentValue).Trim() == String.Empty)
						{
							exceptionOccurred = true;
							exceptionList.Add(new AvMissingDataException(field));
						}
					}
					else if (field.DataType == typeof(DateTime))
					{
						// This is an unboxing cast, so CurrentValue must already hold a DateTime,
						// as SetDefaults and Populate leave it.
						if (MyDateTime.IsMinValue((DateTime)field.CurrentValue))
						{
							exceptionOccurred = true;
							exceptionList.Add(new AvInvalidDataException(field));
						}
					}
				}

				// This also runs for nullable fields: CategoryName may be empty but not longer
				// than 100 characters. For example, a 9-character SageNominalCode exceeds its
				// MaxLength of 8 and adds an AvDataOverflowException.
				if (field.DataType == typeof(string) && field.MaxLength != -1)
				{
					if (Convert.ToString(field.CurrentValue).Length > field.MaxLength)
					{
						exceptionOccurred = true;
						exceptionList.Add(new AvDataOverflowException(field));
					}
				}
			} // for each
			if (exceptionOccurred)
			{
				throw new AvValidationException("Update", TABLE_NAME, exceptionList);
			}
		}

		#endregion

		#region private methods
		/// <summary>
		/// A new object starts with ID 0, empty strings and MyDateTime.MinValue as the timestamp,
		/// each with its original value equal to its current value. CategoryName is the only
		/// nullable field. Every other string, and a RecordTimeStamp that MyDateTime.IsMinValue
		/// does not flag, must be set before an insert or update passes ValidateField.
		/// </summary>
		private void SetDefaults()
		{
			_productCategoryID.CurrentValue = Convert.ToInt32(0);
			_productCategoryID.OriginalValue = _productCategoryID.CurrentValue;
			_productCategoryID.Nullable = false;
			_productCategoryID.IsIdentity = false;
			
			_categoryCode.CurrentValue = Convert.ToString(String.Empty);
			_categoryCode.OriginalValue = _categoryCode.CurrentValue;
			_categoryCode.Nullable = false;
			_categoryCode.IsIdentity = false;
			_categoryCode.MaxLength = 100;
			
			_categoryName.CurrentValue = Convert.ToString(String.Empty);
			_categoryName.OriginalValue = _categoryName.CurrentValue;
			_categoryName.Nullable = true;
			_categoryName.IsIdentity = false;
			_categoryName.MaxLength = 100;
			
			_sageNominalCode.CurrentValue = Convert.ToString(String.Empty);
			_sageNominalCode.OriginalValue = _sageNominalCode.CurrentValue;
			_sageNominalCode.Nullable = false;
			_sageNominalCode.IsIdentity = false;
			_sageNominalCode.MaxLength = 8;
			
			_sageNominalDescr.CurrentValue = Convert.ToString(String.Empty);
			_sageNominalDescr.OriginalValue = _sageNominalDescr.CurrentValue;
			_sageNominalDescr.Nullable = false;
			_sageNominalDescr.IsIdentity = false;
			_sageNominalDescr.MaxLength = 60;
			
			_loginName.CurrentValue = Convert.ToString(String.Empty);
			_loginName.OriginalValue = _loginName.CurrentValue;
			_loginName.Nullable = false;
			_loginName.IsIdentity = false;
			_loginName.MaxLength = 30;
			
			_recordTimeStamp.CurrentValue = Convert.ToDateTime(MyDateTime.MinValue);
			_recordTimeStamp.OriginalValue = _recordTimeStamp.CurrentValue;
			_recordTimeStamp.Nullable = false;
			_recordTimeStamp.IsIdentity = false;
			
		}
		
		private void InitInsertCommand(OleDbCommand cmd)
		{
			// The key column is left out. The values below are appended in the same column order,
			// each inside single quotes.
			string insertSql = "INSERT INTO FCProductCategory" +
				" (" +

				"CategoryCode" +
				"," +
				"CategoryName" +
				"," +
				"SageNominalCode" +
				"," +
				"SageNominalDescr" +
				"," +
				"LoginName" +
				"," +
				"RecordTimeStamp" +
				") " +
				"Values (";

			// Each value passes through FormatSQLString, or FormatSQLDate for the timestamp, so
			// that an embedded quote cannot end the literal early.
			insertSql = String.Format("{0}'{1}'", insertSql, FormatSQLString(_categoryCode.CurrentValue));
			insertSql = String.Format("{0},'{1}'", insertSql, FormatSQLString(_categoryName.CurrentValue));
			insertSql = String.Format("{0},'{1}'", insertSql, FormatSQLString(_sageNominalCode.CurrentValue));
			insertSql = String.Format("{0},'{1}'", insertSql, FormatSQLString(_sageNominalDescr.CurrentValue));
			insertSql = String.Format("{0},'{1}'", insertSql, FormatSQLString(_loginName.CurrentValue));
			insertSql = String.Format("{0},'{1}'", insertSql, FormatSQLDate(_recordTimeStamp.CurrentValue));
			insertSql += ")";

			cmd.CommandText = insertSql;
		}

		private void InitUpdateCommand(OleDbCommand cmd)
		{
			string updateSql = "UPDATE FCProductCategory";

			updateSql = String.Format("{0} Set CategoryCode='{1}'", updateSql, FormatSQLString(_categoryCode.CurrentValue));
			updateSql = String.Format("{0}, CategoryName='{1}'", updateSql, FormatSQLString(_categoryName.CurrentValue));
			updateSql = String.Format("{0}, SageNominalCode='{1}'", updateSql, FormatSQLString(_sageNominalCode.CurrentValue));
			updateSql = String.Format("{0}, SageNominalDescr='{1}'", updateSql, FormatSQLString(_sageNominalDescr.CurrentValue));
			updateSql = String.Format("{0}, LoginName='{1}'", updateSql, FormatSQLString(_loginName.CurrentValue));
			updateSql = String.Format("{0}, RecordTimeStamp='{1}'", updateSql, FormatSQLDate(_recordTimeStamp.CurrentValue));

			// Rows are matched by ProductCategoryID alone, so the object must carry the key,
			// either loaded by Populate or assigned before Update.
			updateSql = String.Format("{0} where ProductCategoryID={1}", updateSql, _productCategoryID.CurrentValue.ToString());

			cmd.CommandText = updateSql;
		}

		private void InitDeleteCommand(OleDbCommand cmd)
		{
			string deleteSql = "Delete from {0} where {1}={2}";

			// For an ID of 12 this gives "Delete from [FCProductCategory] where
			// ProductCategoryID=12".
			deleteSql = String.Format(deleteSql, TABLE_NAME, FIELD_PRODUCTCATEGORYID, _productCategoryID.CurrentValue.ToString());

			cmd.CommandText = deleteSql;
		}
		
		private string FormatSQLDate(object date)
		{
			// Produces year-month-day with a 24-hour clock, to the second. Fractions of a second
			// are dropped.
			return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
		}
		
		/// <summary>
		/// A null object gives an empty string, so a null value is written as '' rather than NULL.
		/// </summary>
		private string FormatSQLString(object value)
		{
			if (value == null)
			{
				return String.Empty;
			}
			return FormatSQLString(value.ToString());

		}

		private string FormatSQLString(string value)
		{
			// Doubles each single quote so the text stays inside one quoted literal; for example,
			// Kid's becomes Kid''s.
			value = value.Replace("'", "''");
			return value;
		}
		#endregion
	}
	
	/// <summary>
	/// Generic collection for the same table. Its items must derive from OleDbBaseDataObject,
	/// because IsDirty casts to it.
	/// </summary>
	public class PersistentFCProductCategoryCollection<T> : OleDbBaseDataObjectCollection<T>
	{
		
		#region constructors
		public PersistentFCProductCategoryCollection(OleDbServerConnection serverConnection) : base(serverConnection)
		{
			_tableName = "FCProductCategory";
		}
		#endregion

		#region properties
		
		public T First
		{
			get
			{
				// An empty collection yields default(T), which is null for reference types, rather
				// than throwing.
				if (Items.Count == 0)
				{
					return default(T);
				}
				return Items[0];
			}
		}

		public bool IsDirty
		{
			get
			{
				foreach (T item in this)
				{
					// For an item not derived from OleDbBaseDataObject, the as cast yields null
					// and reading IsDirty throws.
					if ((item as OleDbBaseDataObject).IsDirty)
					{
						return true;
					}
				}
				return false;
			}
		}
		#endregion 

		
		#region public methods

		
		public bool Load()
		{
			OleDbDataReader reader = null;

			// Reads every row, ordered by whatever _defaultOrderBy holds. Unlike Load(int), it
			// returns ProcessReader's result directly and never throws AvLoadFailedException.
			reader = (OleDbDataReader)PrepareTextCommand(String.Format("Select * From {0} {1}", _tableName, _defaultOrderBy)).ExecuteReader();

			return base.ProcessReader(reader);
		}
		
		public bool Load(int productCategoryID)
		{
			string sql = "Select * from {0} where {1}={2}";
			sql = String.Format(sql, _tableName, "ProductCategoryID", productCategoryID.ToString());
			OleDbCommand sqlComm = (OleDbCommand)base.PrepareTextCommand(sql);

			// Goes through ProcessDataReader, so an empty result throws when _throwNoDataException
			// is set.
			return ProcessDataReader(sqlComm.ExecuteReader());
		}
		
		/// <summary>
		/// Deletes directly in the database by key, without touching items already loaded into this
		/// collection.
		/// </summary>
		public void Delete(int productCategoryID)
		{
			string sql = "Delete from {0} where {1}={2}";
			sql = String.Format(sql, _tableName, "ProductCategoryID", productCategoryID.ToString());
			((OleDbCommand)base.PrepareTextCommand(sql)).ExecuteNonQuery();
		}

		#endregion

		#region private methods
		private bool ProcessDataReader(OleDbDataReader reader)
		{
			if (!base.ProcessReader(reader))
			{
				if (_throwNoDataException)
				{
					throw new AvLoadFailedException(_tableName);
				}
				else
				{
					return false;
				}
			}
			return true;
		}
		#endregion

		/// <summary>
		/// Creates a new instance of a Data Object and marks it as added
		/// </summary>
		protected override object AddNewCore()
		{
			// Giving each new item the collection's server and the Added state means its later
			// Update runs an insert.
			IOleDbPersistentObject obj = (IOleDbPersistentObject)base.AddNewCore();
			obj.DBServer = _server;
			obj.RowState = DataRowState.Added;
			return obj;
		}

	}
}
