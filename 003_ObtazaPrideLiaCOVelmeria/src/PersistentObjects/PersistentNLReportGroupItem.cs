/*
 * Maps one row of the NLReportGroupItem table onto nine typed DataField values and writes it back
 * through OLE DB. The constructor registers every field in the inherited _fields collection and
 * then applies defaults, so ValidateField and the base class see all nine with their nullability
 * and length limits set. Populate fills the fields from a reader and marks the row Unchanged. The
 * property setters call DataStateChanged with Modified when a value really changes. Update then
 * chooses INSERT, UPDATE or DELETE from _dataRowState, validates before inserts and updates, and
 * returns the state to Unchanged only after the command succeeds.
 */
using Obtaza.CodeBase;
using Obtaza.Data.Core;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Linq;
namespace Obtaza.PrideLia.COVelmeria.PersistentObjects
{
    public class PersistentNLReportGroupItem : OleDbBaseDataObject
    {
		#region FieldName Constants
		
        /// <summary>
		/// Table Name 
		/// </summary>
        public const string TABLE_NAME = "[NLReportGroupItem]";
		
		/// <summary>
        /// ReportGroupItemID:		Int, Not Null
		/// </summary>
        public const string FIELD_REPORTGROUPITEMID = "ReportGroupItemID";
		
		/// <summary>
        /// ReportGroupID:		Int, Not Null
		/// </summary>
        public const string FIELD_REPORTGROUPID = "ReportGroupID";
		
		/// <summary>
        /// ItemName:		Nvarchar(60), Not Null
		/// </summary>
        public const string FIELD_ITEMNAME = "ItemName";
		
		/// <summary>
        /// ItemTypeID:		Int, Not Null
		/// </summary>
        public const string FIELD_ITEMTYPEID = "ItemTypeID";
		
		/// <summary>
        /// NominalCodeLow:		Nvarchar(8), Not Null
		/// </summary>
        public const string FIELD_NOMINALCODELOW = "NominalCodeLow";
		
		/// <summary>
        /// NominalCodeHigh:		Nvarchar(8), Not Null
		/// </summary>
        public const string FIELD_NOMINALCODEHIGH = "NominalCodeHigh";
		
		/// <summary>
        /// SortIndex:		Int, Not Null
		/// </summary>
        public const string FIELD_SORTINDEX = "SortIndex";
		
		/// <summary>
        /// LoginName:		Nvarchar(30), Not Null
		/// </summary>
        public const string FIELD_LOGINNAME = "LoginName";
		
		/// <summary>
        /// RecordTimeStamp:		Datetime, Not Null
		/// </summary>
        public const string FIELD_RECORDTIMESTAMP = "RecordTimeStamp";
		#endregion
        #region Instance Fields
		/// <summary>
		/// Row key. The database assigns it on insert, and Update then overwrites its current value
		/// with the string returned by the identity query.
		/// </summary>
		protected DataField _reportGroupItemID = new DataField(FIELD_REPORTGROUPITEMID, typeof(Int32), true);
		protected DataField _reportGroupID = new DataField(FIELD_REPORTGROUPID, typeof(Int32), false);
		protected DataField _itemName = new DataField(FIELD_ITEMNAME, typeof(String), false);
		protected DataField _itemTypeID = new DataField(FIELD_ITEMTYPEID, typeof(Int32), false);
		protected DataField _nominalCodeLow = new DataField(FIELD_NOMINALCODELOW, typeof(String), false);
		protected DataField _nominalCodeHigh = new DataField(FIELD_NOMINALCODEHIGH, typeof(String), false);
		protected DataField _sortIndex = new DataField(FIELD_SORTINDEX, typeof(Int32), false);
		protected DataField _loginName = new DataField(FIELD_LOGINNAME, typeof(String), false);
		/// <summary>
		/// Starts at MyDateTime.MinValue. ValidateField rejects a non-nullable DateTime for which
		/// MyDateTime.IsMinValue is true, so callers set this before an insert or update.
		/// </summary>
		protected DataField _recordTimeStamp = new DataField(FIELD_RECORDTIMESTAMP, typeof(DateTime), false);
		#endregion
		#region Constructors & Destructors
		/// <summary>
		/// Fields are registered before SetDefaults runs. SetDefaults marks every field
		/// non-nullable and gives the four string fields their maximum lengths, and ValidateField
		/// depends on both.
		/// </summary>
		public PersistentNLReportGroupItem() : base()
		{
			InitializeDataFieldCollection();
			SetDefaults();
		}
		#endregion

		#region Properties
		/// <summary>
        /// ReportGroupItemID : int
		/// </summary>
		public int ReportGroupItemID
		{
            get
            {
                return System.Convert.ToInt32(_reportGroupItemID.CurrentValue);
            }
            set
            {
                // The comparison goes through the getter, so DataStateChanged fires only on a real
                // change, while IsDirty is set on every assignment. For example, assigning 5 when
                // the value is already 5 marks the field dirty but leaves the row state alone.
                // Every setter below follows this pattern.
                if (this.ReportGroupItemID != value)
                {
                    DataStateChanged(DataRowState.Modified, PersistentNLReportGroupItem.FIELD_REPORTGROUPITEMID);
                }

                _reportGroupItemID.CurrentValue = Convert.ToInt32(value);
                _reportGroupItemID.IsDirty = true;
            }
		}
		
		/// <summary>
        /// ReportGroupID : int
		/// </summary>
		public int ReportGroupID
		{
            get
            {
                return System.Convert.ToInt32(_reportGroupID.CurrentValue);
            }
            set
            {
                if (this.ReportGroupID != value)
                {
                    DataStateChanged(DataRowState.Modified, PersistentNLReportGroupItem.FIELD_REPORTGROUPID);
                }

                _reportGroupID.CurrentValue = Convert.ToInt32(value);
                _reportGroupID.IsDirty = true;
            }
		}
		
		/// <summary>
        /// ItemName : string(60)
		/// </summary>
		public string ItemName
		{
            get
            {
                return System.Convert.ToString(_itemName.CurrentValue);
            }
            set
            {
                // String comparison here is ordinal equality, so a change that only alters letter
                // case still counts as a modification.
                if (this.ItemName != value)
                {
                    DataStateChanged(DataRowState.Modified, PersistentNLReportGroupItem.FIELD_ITEMNAME);
                }

                _itemName.CurrentValue = Convert.ToString(value);
                _itemName.IsDirty = true;
            }
		}
		
		/// <summary>
        /// ItemTypeID : int
		/// </summary>
		public int ItemTypeID
		{
            get
            {
                return System.Convert.ToInt32(_itemTypeID.CurrentValue);
            }
            set
            {
                if (this.ItemTypeID != value)
                {
                    DataStateChanged(DataRowState.Modified, PersistentNLReportGroupItem.FIELD_ITEMTYPEID);
                }

                _itemTypeID.CurrentValue = Convert.ToInt32(value);
                _itemTypeID.IsDirty = true;
            }
		}
		
		/// <summary>
        /// NominalCodeLow : string(8)
		/// </summary>
		public string NominalCodeLow
		{
            get
            {
                return System.Convert.ToString(_nominalCodeLow.CurrentValue);
            }
            set
            {
                if (this.NominalCodeLow != value)
                {
                    DataStateChanged(DataRowState.Modified, PersistentNLReportGroupItem.FIELD_NOMINALCODELOW);
                }

                _nominalCodeLow.CurrentValue = Convert.ToString(value);
                _nominalCodeLow.IsDirty = true;
            }
		}
		
		/// <summary>
        /// NominalCodeHigh : string(8)
		/// </summary>
		public string NominalCodeHigh
		{
            get
            {
                return System.Convert.ToString(_nominalCodeHigh.CurrentValue);
            }
            set
            {
                if (this.NominalCodeHigh != value)
                {
                    DataStateChanged(DataRowState.Modified, PersistentNLReportGroupItem.FIELD_NOMINALCODEHIGH);
                }

                _nominalCodeHigh.CurrentValue = Convert.ToString(value);
                _nominalCodeHigh.IsDirty = true;
            }
		}
		
		/// <summary>
        /// SortIndex : int
		/// </summary>
		public int SortIndex
		{
            get
            {
                return System.Convert.ToInt32(_sortIndex.CurrentValue);
            }
            set
            {
                if (this.SortIndex != value)
                {
                    DataStateChanged(DataRowState.Modified, PersistentNLReportGroupItem.FIELD_SORTINDEX);
                }

                _sortIndex.CurrentValue = Convert.ToInt32(value);
                _sortIndex.IsDirty = true;
            }
		}
		
		/// <summary>
        /// LoginName : string(30)
		/// </summary>
		public string LoginName
		{
            get
            {
                return System.Convert.ToString(_loginName.CurrentValue);
            }
            set
            {
                if (this.LoginName != value)
                {
                    DataStateChanged(DataRowState.Modified, PersistentNLReportGroupItem.FIELD_LOGINNAME);
                }

                _loginName.CurrentValue = Convert.ToString(value);
                _loginName.IsDirty = true;
            }
		}
		
		/// <summary>
        /// RecordTimeStamp : DateTime
		/// </summary>
		public DateTime RecordTimeStamp
		{
            // The stored object may be a raw provider value or a DateTime; Convert.ToDateTime
            // handles either.
            get
            {
                return System.Convert.ToDateTime(_recordTimeStamp.CurrentValue);
            }
            set
            {
                if (this.RecordTimeStamp != value)
                {
                    DataStateChanged(DataRowState.Modified, PersistentNLReportGroupItem.FIELD_RECORDTIMESTAMP);
                }

                _recordTimeStamp.CurrentValue = Convert.ToDateTime(value);
                _recordTimeStamp.IsDirty = true;
            }
		}		
		#endregion

        #region Override Methods
		/// <summary>
		/// A DBNull column keeps the default from SetDefaults, so a NULL ItemName reads back as an
		/// empty string. Each loaded field gets the same original and current value, so a freshly
		/// read object shows no differences. Looking up a column name that the reader lacks throws.
		/// </summary>
		protected override void Populate(OleDbDataReader reader)
		{
			if (reader[PersistentNLReportGroupItem.FIELD_REPORTGROUPITEMID] != DBNull.Value)
			{
				// The reader value is stored unconverted, as the provider returns it; the property
				// getters convert it on read.
				_reportGroupItemID.CurrentValue = reader[PersistentNLReportGroupItem.FIELD_REPORTGROUPITEMID];
				_reportGroupItemID.OriginalValue = _reportGroupItemID.CurrentValue;
			}
			if (reader[PersistentNLReportGroupItem.FIELD_REPORTGROUPID] != DBNull.Value)
			{
				_reportGroupID.CurrentValue = reader[PersistentNLReportGroupItem.FIELD_REPORTGROUPID];
				_reportGroupID.OriginalValue = _reportGroupID.CurrentValue;
			}
			if (reader[PersistentNLReportGroupItem.FIELD_ITEMNAME] != DBNull.Value)
			{
				_itemName.CurrentValue = reader[PersistentNLReportGroupItem.FIELD_ITEMNAME];
				_itemName.OriginalValue = _itemName.CurrentValue;
			}
			if (reader[PersistentNLReportGroupItem.FIELD_ITEMTYPEID] != DBNull.Value)
			{
				_itemTypeID.CurrentValue = reader[PersistentNLReportGroupItem.FIELD_ITEMTYPEID];
				_itemTypeID.OriginalValue = _itemTypeID.CurrentValue;
			}
			if (reader[PersistentNLReportGroupItem.FIELD_NOMINALCODELOW] != DBNull.Value)
			{
				_nominalCodeLow.CurrentValue = reader[PersistentNLReportGroupItem.FIELD_NOMINALCODELOW];
				_nominalCodeLow.OriginalValue = _nominalCodeLow.CurrentValue;
			}
			if (reader[PersistentNLReportGroupItem.FIELD_NOMINALCODEHIGH] != DBNull.Value)
			{
				_nominalCodeHigh.CurrentValue = reader[PersistentNLReportGroupItem.FIELD_NOMINALCODEHIGH];
				_nominalCodeHigh.OriginalValue = _nominalCodeHigh.CurrentValue;
			}
			if (reader[PersistentNLReportGroupItem.FIELD_SORTINDEX] != DBNull.Value)
			{
				_sortIndex.CurrentValue = reader[PersistentNLReportGroupItem.FIELD_SORTINDEX];
				_sortIndex.OriginalValue = _sortIndex.CurrentValue;
			}
			if (reader[PersistentNLReportGroupItem.FIELD_LOGINNAME] != DBNull.Value)
			{
				_loginName.CurrentValue = reader[PersistentNLReportGroupItem.FIELD_LOGINNAME];
				_loginName.OriginalValue = _loginName.CurrentValue;
			}
			if (reader[PersistentNLReportGroupItem.FIELD_RECORDTIMESTAMP] != DBNull.Value)
			{
				_recordTimeStamp.CurrentValue = reader[PersistentNLReportGroupItem.FIELD_RECORDTIMESTAMP];
				_recordTimeStamp.OriginalValue = _recordTimeStamp.CurrentValue;
			}
			
			// The state is set directly instead of through the setters, so loading never counts as
			// a modification. IsDirty flags are not touched here.
			_dataRowState = System.Data.DataRowState.Unchanged;
		}
		
		/// <summary>
		/// When the state is Unchanged, the method does nothing. The command runs on the server
		/// connection's active connection and transaction, so it joins whatever transaction the
		/// caller has open.
		/// </summary>
		public override void Update()
		{			
			if (_dataRowState == System.Data.DataRowState.Unchanged)
			{
				return;
			}

			using (OleDbCommand cmd = new OleDbCommand())
			{
				cmd.Connection = (OleDbConnection)_serverConnection.ActiveConnection; ;
                cmd.CommandType = System.Data.CommandType.Text;
                cmd.Transaction = (OleDbTransaction)_serverConnection.ActiveTransaction;

				if (_dataRowState == System.Data.DataRowState.Added)
				{				
					ValidateField();
					InitInsertCommand(cmd);
				}
				else if (_dataRowState == System.Data.DataRowState.Modified)
				{
					ValidateField();
					InitUpdateCommand(cmd);
				}
				else if (_dataRowState == System.Data.DataRowState.Deleted)
				{	
					// Deletes skip validation because only the key is used.
					InitDeleteCommand(cmd);
				}

				// If this throws, the line that resets the state is never reached. The object
				// keeps its Added, Modified or Deleted state and can be retried.
				cmd.ExecuteNonQuery();

				// The identity query reuses the same connection and transaction. Its parameters
				// are cleared because the SELECT has no placeholders. The result arrives as a
				// string, for example "42", and the ReportGroupItemID getter converts it to 42.
				// OriginalValue and IsDirty are left unchanged.
				if (_dataRowState == System.Data.DataRowState.Added)
				{				
					cmd.Parameters.Clear();
					cmd.CommandText = "SELECT @@IDENTITY;";
					_reportGroupItemID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
				}
			}
			
			_dataRowState = System.Data.DataRowState.Unchanged;
		}
		#endregion

		#region Protected Methods
        /// <summary>
        /// Every registration passes through this virtual hook, so a subclass can wrap, replace or
        /// skip fields before they enter _fields.
        /// </summary>
        protected virtual void OnAddingDataFieldToCollection(DataField field)
        {
            this._fields.Add(field);
        }

        /// <summary>
        /// The registration order here sets the order in which ValidateField visits the fields, and
        /// therefore the order of its inner exceptions.
        /// </summary>
        protected void InitializeDataFieldCollection() 
        {
            OnAddingDataFieldToCollection(_reportGroupItemID);
            OnAddingDataFieldToCollection(_reportGroupID);
            OnAddingDataFieldToCollection(_itemName);
            OnAddingDataFieldToCollection(_itemTypeID);
            OnAddingDataFieldToCollection(_nominalCodeLow);
            OnAddingDataFieldToCollection(_nominalCodeHigh);
            OnAddingDataFieldToCollection(_sortIndex);
            OnAddingDataFieldToCollection(_loginName);
            OnAddingDataFieldToCollection(_recordTimeStamp);
        }
		
		/// <summary>
		/// Collects every failure instead of stopping at the first one, then throws a single
		/// AvValidationException that carries the list. Integer fields are never checked, so a
		/// ReportGroupID of 0 passes. For example, ItemName "   " together with NominalCodeLow
		/// "123456789" produces two inner exceptions: missing data and overflow.
		/// </summary>
		protected virtual void ValidateField()
		{
            bool isValidationError = false;
            List<AvDataException> innerExceptions = new List<AvDataException>();

            foreach (DataField field in this._fields)
            {
                if (field.Nullable == false)
                {
                    //
                    // Not Null checking
                    //
                    if (field.DataType == typeof(String))
                    {
                        // Trimming means a whitespace-only string counts as missing, the same as
                        // an empty one.
                        if (field.CurrentValue.ToString().Trim() == string.Empty)
                        {
                            isValidationError = true;
                            innerExceptions.Add(new AvMissingDataException(field));
                        }
                    }
                    else if (field.DataType == typeof(DateTime))
                    {
                        if (MyDateTime.IsMinValue((DateTime)field.CurrentValue))
                        {
                            isValidationError = true;
                            innerExceptions.Add(new AvInvalidDataException(field));
                        }
                    }
                }

                if (field.DataType == typeof(String))
                {
                    //
                    // Length Checking
                    //
                    if (field.MaxLength != -1 && (field.CurrentValue.ToString().Length > field.MaxLength))
                    {
                        isValidationError = true;
                        innerExceptions.Add(new AvDataOverflowException(field));
                    }
                }
            }

            if (isValidationError)
            {
                throw new AvValidationException("Update", PersistentNLReportGroupItem.TABLE_NAME, innerExceptions);
            }
		}
		#endregion

        #region Private Methods
        /// <summary>
        /// Integers start at 0, strings at empty and the timestamp at MyDateTime.MinValue. Setting
        /// each original value equal to its current value means a new object carries no pending
        /// differences. No field is flagged as identity, including the key, which Update fills in
        /// after an insert.
        /// </summary>
        private void SetDefaults()
        {
			_reportGroupItemID.CurrentValue = Convert.ToInt32(0);
			_reportGroupItemID.OriginalValue = _reportGroupItemID.CurrentValue;
			// The key is marked non-nullable, but ValidateField only tests strings and DateTimes,
			// so this flag does not affect it.
			_reportGroupItemID.Nullable = false;
			_reportGroupItemID.IsIdentity = false;
			_reportGroupID.CurrentValue = Convert.ToInt32(0);
			_reportGroupID.OriginalValue = _reportGroupID.CurrentValue;
			_reportGroupID.Nullable = false;
			_reportGroupID.IsIdentity = false;
			_itemName.CurrentValue = Convert.ToString(string.Empty);
			_itemName.OriginalValue = _itemName.CurrentValue;
			_itemName.Nullable = false;
			_itemName.IsIdentity = false;
			// The limits 60, 8, 8 and 30 match the column widths in the constants above.
			// ValidateField reports any longer value as an overflow.
			_itemName.MaxLength = 60;
			_itemTypeID.CurrentValue = Convert.ToInt32(0);
			_itemTypeID.OriginalValue = _itemTypeID.CurrentValue;
			_itemTypeID.Nullable = false;
			_itemTypeID.IsIdentity = false;
			_nominalCodeLow.CurrentValue = Convert.ToString(string.Empty);
			_nominalCodeLow.OriginalValue = _nominalCodeLow.CurrentValue;
			_nominalCodeLow.Nullable = false;
			_nominalCodeLow.IsIdentity = false;
			_nominalCodeLow.MaxLength = 8;
			_nominalCodeHigh.CurrentValue = Convert.ToString(string.Empty);
			_nominalCodeHigh.OriginalValue = _nominalCodeHigh.CurrentValue;
			_nominalCodeHigh.Nullable = false;
			_nominalCodeHigh.IsIdentity = false;
			_nominalCodeHigh.MaxLength = 8;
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
		}
        
        /// <summary>
        /// The key column is left out because the database assigns it. OLE DB placeholders are
        /// positional and the "?" names are ignored, so the parameters must be added in the same
        /// order as the column list.
        /// </summary>
        private void InitInsertCommand(OleDbCommand cmd)
        {
            string fieldList = "INSERT INTO NLReportGroupItem (" 
                + "ReportGroupID"
                + ",ItemName"
                + ",ItemTypeID"
                + ",NominalCodeLow"
                + ",NominalCodeHigh"
                + ",SortIndex"
                + ",LoginName"
                + ",RecordTimeStamp" + ") Values (?,?,?,?,?,?,?,?)";
            cmd.CommandText = fieldList;
            cmd.Parameters.Add("?", OleDbType.Integer).Value = Convert.ToInt32(_reportGroupID.CurrentValue);
            cmd.Parameters.Add("?", OleDbType.VarWChar).Value = Convert.ToString(_itemName.CurrentValue);
            cmd.Parameters.Add("?", OleDbType.Integer).Value = Convert.ToInt32(_itemTypeID.CurrentValue);
            cmd.Parameters.Add("?", OleDbType.VarWChar).Value = Convert.ToString(_nominalCodeLow.CurrentValue);
            cmd.Parameters.Add("?", OleDbType.VarWChar).Value = Convert.ToString(_nominalCodeHigh.CurrentValue);
            cmd.Parameters.Add("?", OleDbType.Integer).Value = Convert.ToInt32(_sortIndex.CurrentValue);
            cmd.Parameters.Add("?", OleDbType.VarWChar).Value = Convert.ToString(_loginName.CurrentValue);
            // The timestamp is truncated to whole seconds before it is sent.
            cmd.Parameters.Add("?", OleDbType.Date).Value = ToSQLDateValue(_recordTimeStamp.CurrentValue);
        }
		
        
        /// <summary>
        /// Builds "UPDATE NLReportGroupItem Set ReportGroupID=?, ItemName=?, … where
        /// ReportGroupItemID=?". Every column is written whether or not it changed. The parameters
        /// follow the same positional order, with the key added last to match the where
        /// placeholder.
        /// </summary>
        private void InitUpdateCommand(OleDbCommand cmd)
        {
            string fieldList = "UPDATE NLReportGroupItem";
            fieldList = string.Format("{0} Set {1}=?", fieldList, "ReportGroupID");
            fieldList = string.Format("{0}, {1}=?", fieldList, "ItemName");
            fieldList = string.Format("{0}, {1}=?", fieldList, "ItemTypeID");
            fieldList = string.Format("{0}, {1}=?", fieldList, "NominalCodeLow");
            fieldList = string.Format("{0}, {1}=?", fieldList, "NominalCodeHigh");
            fieldList = string.Format("{0}, {1}=?", fieldList, "SortIndex");
            fieldList = string.Format("{0}, {1}=?", fieldList, "LoginName");
            fieldList = string.Format("{0}, {1}=?", fieldList, "RecordTimeStamp");
            fieldList = string.Format("{0} where {1}=?", fieldList, "ReportGroupItemID");
            cmd.CommandText = fieldList;
            cmd.Parameters.Add("?", OleDbType.Integer).Value = Convert.ToInt32(_reportGroupID.CurrentValue);
            cmd.Parameters.Add("?", OleDbType.VarWChar).Value = Convert.ToString(_itemName.CurrentValue);
            cmd.Parameters.Add("?", OleDbType.Integer).Value = Convert.ToInt32(_itemTypeID.CurrentValue);
            cmd.Parameters.Add("?", OleDbType.VarWChar).Value = Convert.ToString(_nominalCodeLow.CurrentValue);
            cmd.Parameters.Add("?", OleDbType.VarWChar).Value = Convert.ToString(_nominalCodeHigh.CurrentValue);
            cmd.Parameters.Add("?", OleDbType.Integer).Value = Convert.ToInt32(_sortIndex.CurrentValue);
            cmd.Parameters.Add("?", OleDbType.VarWChar).Value = Convert.ToString(_loginName.CurrentValue);
            cmd.Parameters.Add("?", OleDbType.Date).Value = ToSQLDateValue(_recordTimeStamp.CurrentValue);
            cmd.Parameters.Add("?", OleDbType.Integer).Value = Convert.ToInt32(_reportGroupItemID.CurrentValue);
        }
        
        private void InitDeleteCommand(OleDbCommand cmd)
        {
            // The key is placed in the text instead of a parameter. An ID of 42 gives "Delete from
            // [NLReportGroupItem] where ReportGroupItemID=42".
            string fieldList = "Delete from {0} where {1}={2}";
            fieldList = string.Format(fieldList, TABLE_NAME, FIELD_REPORTGROUPITEMID, _reportGroupItemID.CurrentValue.ToString());
            cmd.CommandText = fieldList;
		}
		
        /// <summary>
        /// Removes the part below one second. At 10:15:30.750, Ticks % 10,000,000 is 7,500,000, and
        /// subtracting that leaves 10:15:30.000.
        /// </summary>
        private DateTime ToSQLDateValue(object date)
        {
            DateTime value = Convert.ToDateTime(date);
            return value.AddTicks(-(value.Ticks % TimeSpan.TicksPerSecond));
        }

        private string FormatSQLDate(object date)
        {
            // The "HH" specifier gives a 24-hour clock, so 2:05 PM is written as 14:05:00.
            return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
        }

        /// <summary>
        /// Null becomes an empty string. Any other value is turned into a string and passed to the
        /// string overload.
        /// </summary>
        private string FormatSQLString(object value)
        {
            if (value == null)
            {
                return string.Empty;
            }

            return FormatSQLString(value.ToString());
        }
        
        private string FormatSQLString(string value)
        {
            // Doubling single quotes lets the value sit inside a '…' SQL literal, so "it's"
            // becomes "it''s".
            value = value.Replace("'", "''");
            return value;
        }
        #endregion
    }
}
