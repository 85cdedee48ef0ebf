/*
 * Maps one row of the FCProduct table onto eight DataField objects. Each one holds a current value
 * and an original value. The constructor registers the fields in _fields, which ValidateField
 * walks, and then SetDefaults gives each field a starting value and its constraints. The property
 * setters record changes through DataStateChanged. Populate loads a row and resets the state to
 * Unchanged. Update reads _dataRowState to choose an INSERT, UPDATE or DELETE, validates the field
 * values before an insert or update, and, after an insert, reads the identity that the database
 * generated back into ProductID.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;

using Obtaza.CodeBase;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.Franchise.PersistentObjects
{
	public class PersistentFCProduct : OleDbBaseDataObject  {

		#region Fields

		public const string TABLE_NAME = "[FCProduct]";
		public const string FIELD_PRODUCTID = "ProductID";
		public const string FIELD_PRODUCTCATEGORYID = "ProductCategoryID";
		public const string FIELD_PRODUCTCODE = "ProductCode";
		public const string FIELD_PRODUCTNAME = "ProductName";
		public const string FIELD_SAGENOMINALCODE = "SageNominalCode";
		public const string FIELD_SAGENOMINALDESCR = "SageNominalDescr";
		public const string FIELD_LOGINNAME = "LoginName";
		public const string FIELD_RECORDTIMESTAMP = "RecordTimeStamp";

		// The names the business objects read: TableName, PK_NAME and the FIELD_ names they use.
		public const string TableName = TABLE_NAME;
		public const string PK_NAME = FIELD_PRODUCTID;
		public const string FIELD_ProductCategoryID = FIELD_PRODUCTCATEGORYID;
		public const string FIELD_ProductCode = FIELD_PRODUCTCODE;


        /// <summary>
        /// The third DataField argument is true only for the ProductID key, and each field's CLR
        /// type here must match the Convert call its property uses.
        /// </summary>
        protected DataField _productID = new DataField(FIELD_PRODUCTID, typeof(int), true);
        protected DataField _productCategoryID = new DataField(FIELD_PRODUCTCATEGORYID, typeof(int), false);
        protected DataField _productCode = new DataField(FIELD_PRODUCTCODE, typeof(string), false);
        protected DataField _productName = new DataField(FIELD_PRODUCTNAME, typeof(string), false);
        protected DataField _sageNominalCode = new DataField(FIELD_SAGENOMINALCODE, typeof(string), false);
        protected DataField _sageNominalDescr = new DataField(FIELD_SAGENOMINALDESCR, typeof(string), false);
        protected DataField _loginName = new DataField(FIELD_LOGINNAME, typeof(string), false);
        protected DataField _recordTimeStamp = new DataField(FIELD_RECORDTIMESTAMP, typeof(DateTime), false);


		#endregion Fields

		#region Constructors

		public PersistentFCProduct() {
            // Registration comes first so that _fields holds all eight fields before anything can
            // validate them.
            InitializeDataFieldCollection();
			SetDefaults();
		}

		#endregion Constructors


		#region Public Properties
        #region ProductID Property
        public int ProductID
        {
            get { return Convert.ToInt32(_productID.CurrentValue); }
            set
            {
                // DataStateChanged is raised only when the value really differs, but IsDirty is
                // set on every assignment. For example, writing 5 over an existing 5 makes the
                // field dirty without marking the row Modified. The other setters follow the same
                // pattern.
                if (Convert.ToInt32(_productID.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_PRODUCTID);
                _productID.CurrentValue = Convert.ToInt32(value);
                _productID.IsDirty = true;
            }
        }
        #endregion

        #region ProductCategoryID Property
        public int ProductCategoryID
        {
            get { return Convert.ToInt32(_productCategoryID.CurrentValue); }
            set
            {
                if (Convert.ToInt32(_productCategoryID.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_PRODUCTCATEGORYID);
                _productCategoryID.CurrentValue = Convert.ToInt32(value);
                _productCategoryID.IsDirty = true;
            }
        }
        #endregion

        #region ProductCode Property
        public string ProductCode
        {
            get { return Convert.ToString(_productCode.CurrentValue); }
            set
            {
                if (Convert.ToString(_productCode.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_PRODUCTCODE);
                _productCode.CurrentValue = Convert.ToString(value);
                _productCode.IsDirty = true;
            }
        }
        #endregion

        #region ProductName Property
        public string ProductName
        {
            get { return Convert.ToString(_productName.CurrentValue); }
            set
            {
                if (Convert.ToString(_productName.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_PRODUCTNAME);
                _productName.CurrentValue = Convert.ToString(value);
                _productName.IsDirty = true;
            }
        }
        #endregion

        #region SageNominalCode Property
        public string SageNominalCode
        {
            get { return Convert.ToString(_sageNominalCode.CurrentValue); }
            set
            {
                if (Convert.ToString(_sageNominalCode.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_SAGENOMINALCODE);
                _sageNominalCode.CurrentValue = Convert.ToString(value);
                _sageNominalCode.IsDirty = true;
            }
        }
        #endregion

        #region SageNominalDescr Property
        public string SageNominalDescr
        {
            get { return Convert.ToString(_sageNominalDescr.CurrentValue); }
            set
            {
                if (Convert.ToString(_sageNominalDescr.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_SAGENOMINALDESCR);
                _sageNominalDescr.CurrentValue = Convert.ToString(value);
                _sageNominalDescr.IsDirty = true;
            }
        }
        #endregion

        #region LoginName Property
        public string LoginName
        {
            get { return Convert.ToString(_loginName.CurrentValue); }
            set
            {
                if (Convert.ToString(_loginName.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_LOGINNAME);
                _loginName.CurrentValue = Convert.ToString(value);
                _loginName.IsDirty = true;
            }
        }
        #endregion

        #region RecordTimeStamp Property
        public DateTime RecordTimeStamp
        {
            // Convert.ToDateTime works both on a boxed DateTime from SetDefaults and on the value
            // Populate copies from the reader.
            get { return Convert.ToDateTime(_recordTimeStamp.CurrentValue); }
            set
            {
                // A freshly constructed product starts with MyDateTime.MinValue here, and
                // ValidateField rejects a timestamp for which MyDateTime.IsMinValue is true, so
                // callers set this before an insert or update.
                if (Convert.ToDateTime(_recordTimeStamp.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_RECORDTIMESTAMP);
                _recordTimeStamp.CurrentValue = Convert.ToDateTime(value);
                _recordTimeStamp.IsDirty = true;
            }
        }
        #endregion


		#endregion Public Properties

		#region Methods

		/// <summary>
		/// A column that is DBNull is skipped and keeps its previous value, which for a new object
		/// is the default from SetDefaults. Loaded columns get the same current and original value.
		/// IsDirty flags are not touched here.
		/// </summary>
		protected override void Populate(OleDbDataReader reader) {
			if (reader[FIELD_PRODUCTID] != DBNull.Value)
			{
				_productID.CurrentValue = reader[FIELD_PRODUCTID];
			    _productID.OriginalValue = reader[FIELD_PRODUCTID];
			}
			if (reader[FIELD_PRODUCTCATEGORYID] != DBNull.Value)
			{
				_productCategoryID.CurrentValue = reader[FIELD_PRODUCTCATEGORYID];
			    _productCategoryID.OriginalValue = reader[FIELD_PRODUCTCATEGORYID];
			}
			if (reader[FIELD_PRODUCTCODE] != DBNull.Value)
			{
				_productCode.CurrentValue = reader[FIELD_PRODUCTCODE];
			    _productCode.OriginalValue = reader[FIELD_PRODUCTCODE];
			}
			if (reader[FIELD_PRODUCTNAME] != DBNull.Value)
			{
				_productName.CurrentValue = reader[FIELD_PRODUCTNAME];
			    _productName.OriginalValue = reader[FIELD_PRODUCTNAME];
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

			// Marking the row Unchanged makes a later Update do nothing until a setter calls
			// DataStateChanged.
			_dataRowState = DataRowState.Unchanged;
		}


		public override void Update() {
			// An unchanged row sends nothing to the database.
			if (_dataRowState == DataRowState.Unchanged) {
				return;
			}
			
			using (OleDbCommand cmd = new OleDbCommand()) {
				// The command joins the connection's active transaction, so the write commits or
				// rolls back with whatever else runs in that transaction.
				cmd.Connection = (OleDbConnection)_serverConnection.ActiveConnection;
				cmd.CommandType= CommandType.Text;
				cmd.Transaction = (OleDbTransaction) _serverConnection.ActiveTransaction;
				// Inserts and updates are validated before any SQL is built, so a validation
				// failure throws before the database is touched. Deletes skip validation.
				if (_dataRowState == DataRowState.Added) {
					ValidateField();
					InitInsertCommand(cmd);
				} else if (_dataRowState == DataRowState.Modified) {
					ValidateField();
					InitUpdateCommand(cmd);
				} else if (_dataRowState == DataRowState.Deleted) {
					InitDeleteCommand(cmd);
				}
				cmd.ExecuteNonQuery();
				// The insert command is reused on the same connection and transaction. Its seven
				// parameters are cleared before it asks for @@IDENTITY, the last identity value
				// generated on that connection.
				if (_dataRowState == DataRowState.Added) {
                        cmd.Parameters.Clear();
                        cmd.CommandText = "SELECT @@IDENTITY;";
                        // The identity arrives as a string, for example "42", and the ProductID
                        // getter converts it to 42 when read. OriginalValue is left unchanged.
                        _productID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
				}
			}
			// This line is reached only when the statements succeed, so an exception leaves the
			// previous state in place.
			_dataRowState = DataRowState.Unchanged;
		}

        #region Private Methods
        /// <summary>
        /// A subclass can override this hook to wrap or filter each field before it lands in
        /// _fields.
        /// </summary>
        protected virtual void OnAddingDataFieldToCollection(DataField field)
        {
            _fields.Add(field);
        }

        protected void InitializeDataFieldCollection()
        {
            OnAddingDataFieldToCollection(_productID);
            OnAddingDataFieldToCollection(_productCategoryID);
            OnAddingDataFieldToCollection(_productCode);
            OnAddingDataFieldToCollection(_productName);
            OnAddingDataFieldToCollection(_sageNominalCode);
            OnAddingDataFieldToCollection(_sageNominalDescr);
            OnAddingDataFieldToCollection(_loginName);
            OnAddingDataFieldToCollection(_recordTimeStamp);
        }

		/// <summary>
		/// Collects every failure before throwing, so a single AvValidationException lists all the
		/// bad fields at once.
		/// </summary>
		protected virtual void ValidateField() {
		
			
			bool IsInvalid = false;

			List<AvDataException> errors = new List<AvDataException>();
			foreach (DataField field in _fields) {
				// A non-nullable string fails when it is blank after trimming. With the defaults,
				// that means ProductCode and LoginName must be filled in. A non-nullable DateTime
				// fails at its minimum value. Non-nullable integers are not checked, so a
				// ProductCategoryID of 0 passes.
				if (!field.Nullable) {
					if (field.DataType == typeof(string)) {
						if (Convert.ToString(field.CurrentValue).Trim() == String.Empty) {
							IsInvalid = true;
							errors.Add(new AvMissingDataException(field));
						}
					} else if (field.DataType == typeof(DateTime)) {
						// The unboxing cast needs CurrentValue to hold a real DateTime, which both
						// SetDefaults and the setter store.
						if (MyDateTime.IsMinValue((DateTime)field.CurrentValue)) {
							IsInvalid = true;
							errors.Add(new AvInvalidDataException(field));
						}
					}
				}
				// The length check applies to nullable and non-nullable strings alike, and -1
				// turns it off. For example, a 61-character ProductCode against MaxLength 60 adds
				// an AvDataOverflowException.
				if (field.DataType == typeof(string) && field.MaxLength != -1 && Convert.ToString(field.CurrentValue).Length > field.MaxLength) {
					IsInvalid = true;
					errors.Add(new AvDataOverflowException(field));
				}
			}
			if (IsInvalid) 
				throw new AvValidationException("Update", TABLE_NAME, errors);
		}

		#endregion Private Methods
		/// <summary>
		/// Setting OriginalValue equal to CurrentValue means a new object starts with no difference
		/// between the two. ProductName, SageNominalCode and SageNominalDescr are the only nullable
		/// fields.
		/// </summary>
		private void SetDefaults() {
            _productID.CurrentValue = Convert.ToInt32(0);
		    _productID.OriginalValue = _productID.CurrentValue;
            _productID.Nullable = false;
            _productID.IsIdentity = false;
            _productCategoryID.CurrentValue = Convert.ToInt32(0);
		    _productCategoryID.OriginalValue = _productCategoryID.CurrentValue;
            _productCategoryID.Nullable = false;
            _productCategoryID.IsIdentity = false;
            _productCode.CurrentValue = Convert.ToString(string.Empty);
		    _productCode.OriginalValue = _productCode.CurrentValue;
            _productCode.Nullable = false;
            _productCode.IsIdentity = false;
            // These MaxLength values are the limits ValidateField enforces on the string fields:
            // 60, 100, 8, 60 and 30 characters.
            _productCode.MaxLength = 60;
            _productName.CurrentValue = Convert.ToString(string.Empty);
		    _productName.OriginalValue = _productName.CurrentValue;
            _productName.Nullable = true;
            _productName.IsIdentity = false;
            _productName.MaxLength = 100;
            _sageNominalCode.CurrentValue = Convert.ToString(string.Empty);
		    _sageNominalCode.OriginalValue = _sageNominalCode.CurrentValue;
            _sageNominalCode.Nullable = true;
            _sageNominalCode.IsIdentity = false;
            _sageNominalCode.MaxLength = 8;
            _sageNominalDescr.CurrentValue = Convert.ToString(string.Empty);
		    _sageNominalDescr.OriginalValue = _sageNominalDescr.CurrentValue;
            _sageNominalDescr.Nullable = true;
            _sageNominalDescr.IsIdentity = false;
            _sageNominalDescr.MaxLength = 60;
            _loginName.CurrentValue = Convert.ToString(string.Empty);
		    _loginName.OriginalValue = _loginName.CurrentValue;
            _loginName.Nullable = false;
            _loginName.IsIdentity = false;
            _loginName.MaxLength = 30;
            _recordTimeStamp.CurrentValue = Convert.ToDateTime(MyDateTime.MinValue);
		    _recordTimeStamp.OriginalValue = _recordTimeStamp.CurrentValue;
            _recordTimeStamp.Nullable = false;
            _recordTimeStamp.IsIdentity = false;
		}

		private void InitInsertCommand(OleDbCommand cmd) {
			// OleDb binds the ? placeholders by position, not by name, so the AddWithValue calls
			// must stay in the same order as the column list. ProductID is left out because Update
			// reads it back with @@IDENTITY.
			string sql = "INSERT INTO FCProduct (ProductCategoryID,ProductCode,ProductName,SageNominalCode,SageNominalDescr,LoginName,RecordTimeStamp) Values (?,?,?,?,?,?,?)";
			cmd.Parameters.AddWithValue("@ProductCategoryID", _productCategoryID.CurrentValue.ToString());
			cmd.Parameters.AddWithValue("@ProductCode", ToSQLString(_productCode.CurrentValue));
			cmd.Parameters.AddWithValue("@ProductName", ToSQLString(_productName.CurrentValue));
			cmd.Parameters.AddWithValue("@SageNominalCode", ToSQLString(_sageNominalCode.CurrentValue));
			cmd.Parameters.AddWithValue("@SageNominalDescr", ToSQLString(_sageNominalDescr.CurrentValue));
			cmd.Parameters.AddWithValue("@LoginName", ToSQLString(_loginName.CurrentValue));
			// The timestamp is sent as text in the fixed form produced by FormatSQLDate.
			cmd.Parameters.AddWithValue("@RecordTimeStamp", FormatSQLDate(_recordTimeStamp.CurrentValue));
			cmd.CommandText = sql;
		}

		private void InitUpdateCommand(OleDbCommand cmd) {
			string sql = "UPDATE FCProduct Set ProductCategoryID=?, ProductCode=?, ProductName=?, SageNominalCode=?, SageNominalDescr=?, LoginName=?, RecordTimeStamp=? where ProductID=?";
			cmd.Parameters.AddWithValue("@ProductCategoryID", _productCategoryID.CurrentValue.ToString());
			cmd.Parameters.AddWithValue("@ProductCode", ToSQLString(_productCode.CurrentValue));
			cmd.Parameters.AddWithValue("@ProductName", ToSQLString(_productName.CurrentValue));
			cmd.Parameters.AddWithValue("@SageNominalCode", ToSQLString(_sageNominalCode.CurrentValue));
			cmd.Parameters.AddWithValue("@SageNominalDescr", ToSQLString(_sageNominalDescr.CurrentValue));
			cmd.Parameters.AddWithValue("@LoginName", ToSQLString(_loginName.CurrentValue));
			cmd.Parameters.AddWithValue("@RecordTimeStamp", FormatSQLDate(_recordTimeStamp.CurrentValue));
			// The key is added last because its placeholder is the final ? in the WHERE clause.
			cmd.Parameters.AddWithValue("@ProductID", _productID.CurrentValue.ToString());
			cmd.CommandText = sql;
		}

		private void InitDeleteCommand(OleDbCommand cmd) {
			string sql = "Delete from {0} where {1}={2}";
			// The key is written straight into the SQL text with no parameters. For example,
			// ProductID 42 gives "Delete from [FCProduct] where ProductID=42".
			sql = string.Format(sql, TABLE_NAME, FIELD_PRODUCTID, _productID.CurrentValue.ToString());
			cmd.CommandText = sql;
		}

		private string FormatSQLDate(object date) {
			// Formats the value to whole seconds in 24-hour form, so any fractional seconds are
			// dropped.
			return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
		}
		
		private string ToSQLString(object value) {
			// A null value becomes an empty string rather than a database NULL.
			if (value == null) {
				return string.Empty;
			}
			return value.ToString();
		}

		#endregion Methods


	}
}
