/*
 * Maps one row of the RCAutoImportLogShopDay table to an object whose four DataField members each
 * hold a current and an original value. The constructor registers the fields in the base _fields
 * collection and then gives them defaults. Populate fills the fields from a reader and sets the
 * row state to Unchanged, and the property setters report Modified through DataStateChanged when a
 * value differs. Update reads the row state to build an INSERT, UPDATE or DELETE text command,
 * validates the fields first for added or modified rows, and runs the command on the connection's
 * active connection and transaction. Values go straight into the SQL text, and only
 * ResponseMessage has its single quotes doubled.
 */
using System;
using System.Collections.ObjectModel;
using System.Collections.Generic;

using System.Data;
using System.Data.OleDb;

using Obtaza.CodeBase;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.Retail.PersistentObjects
{
    #region PersistentObject Class

    /// <summary>
    /// Class: PersistentRCAutoImportLogShopDay
    /// Table: RCAutoImportLogShopDay
    ///
    ///    AutoImportLogShopDayID:Int32:AutoImportLogShopDayID
    ///   AutoImportLogShopID:Int32:AutoImportLogShopID
    ///   LogTypeID:Int16:LogTypeID
    ///   ResponseMessage:String:ResponseMessage
    ///
    ///
    /// Description: Persistent Class
    /// for accessing data in the RCAutoImportLogShopDay table.
    ///
    /// Created On: 12/9/2013 10:23:28 AM
    /// </summary>
    public class PersistentRCAutoImportLogShopDay : OleDbBaseDataObject
    {
        #region Constructors

        public PersistentRCAutoImportLogShopDay()
        {
            // Registering the fields in _fields is what lets ValidateField walk them. SetDefaults
            // then gives each field a zero or empty starting value, its nullability and, for
            // ResponseMessage, a length limit.
            InitializeDataFieldCollection();
            SetDefaults();
        }

        #endregion

        #region Constants

        /// <summary>
        /// The bracketed name is used by the delete command and the validation exception, while the
        /// insert and update commands spell the table name without brackets.
        /// </summary>
        public const string TABLE_NAME = "[RCAutoImportLogShopDay]";
        public const string FIELD_AUTOIMPORTLOGSHOPDAYID = "AutoImportLogShopDayID";
        public const string FIELD_AUTOIMPORTLOGSHOPID = "AutoImportLogShopID";
        public const string FIELD_LOGTYPEID = "LogTypeID";
        public const string FIELD_RESPONSEMESSAGE = "ResponseMessage";


        #endregion

        #region Data Fields

        protected DataField _autoImportLogShopDayID = new DataField(FIELD_AUTOIMPORTLOGSHOPDAYID, typeof (Int32), true);
        protected DataField _autoImportLogShopID = new DataField(FIELD_AUTOIMPORTLOGSHOPID, typeof (Int32), false);
        protected DataField _logTypeID = new DataField(FIELD_LOGTYPEID, typeof (Int16), false);
        protected DataField _responseMessage = new DataField(FIELD_RESPONSEMESSAGE, typeof (string), false);

        #endregion

        #region Accessors

        public int AutoImportLogShopDayID
        {
            get { return Convert.ToInt32(_autoImportLogShopDayID.CurrentValue); }
            set
            {
                // Only a value that differs reports Modified, but IsDirty is set on every
                // assignment. For example, setting 5 over an existing 5 leaves the row state alone
                // but still marks the field dirty.
                if (Convert.ToInt32(_autoImportLogShopDayID.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_AUTOIMPORTLOGSHOPDAYID);

                _autoImportLogShopDayID.CurrentValue = Convert.ToInt32(value);
                _autoImportLogShopDayID.IsDirty = true;
            }
        }

        public int AutoImportLogShopID
        {
            get { return Convert.ToInt32(_autoImportLogShopID.CurrentValue); }
            set
            {
                if (Convert.ToInt32(_autoImportLogShopID.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_AUTOIMPORTLOGSHOPID);

                _autoImportLogShopID.CurrentValue = Convert.ToInt32(value);
                _autoImportLogShopID.IsDirty = true;
            }
        }

        public short LogTypeID
        {
            get { return Convert.ToInt16(_logTypeID.CurrentValue); }
            set
            {
                if (Convert.ToInt16(_logTypeID.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_LOGTYPEID);

                _logTypeID.CurrentValue = Convert.ToInt16(value);
                _logTypeID.IsDirty = true;
            }
        }

        public string ResponseMessage
        {
            get { return Convert.ToString(_responseMessage.CurrentValue); }
            set
            {
                // The string overload of Convert.ToString returns a null argument unchanged, so
                // assigning null stores null. FormatSQLString later writes that null as an empty
                // string.
                if (Convert.ToString(_responseMessage.CurrentValue) != value)
                    DataStateChanged(DataRowState.Modified, FIELD_RESPONSEMESSAGE);

                _responseMessage.CurrentValue = Convert.ToString(value);
                _responseMessage.IsDirty = true;
            }
        }

        #endregion

        #region Populate Method

        /// <summary>
        /// A column that reads as DBNull skips its branch, so that field keeps its default from
        /// SetDefaults. Copying each value into both CurrentValue and OriginalValue makes the
        /// loaded field look unchanged.
        /// </summary>
        protected override void Populate(OleDbDataReader reader)
        {
            if (reader[FIELD_AUTOIMPORTLOGSHOPDAYID] != DBNull.Value)
            {
                _autoImportLogShopDayID.CurrentValue = reader[FIELD_AUTOIMPORTLOGSHOPDAYID];
                _autoImportLogShopDayID.OriginalValue = reader[FIELD_AUTOIMPORTLOGSHOPDAYID];
            }

            if (reader[FIELD_AUTOIMPORTLOGSHOPID] != DBNull.Value)
            {
                _autoImportLogShopID.CurrentValue = reader[FIELD_AUTOIMPORTLOGSHOPID];
                _autoImportLogShopID.OriginalValue = reader[FIELD_AUTOIMPORTLOGSHOPID];
            }

            if (reader[FIELD_LOGTYPEID] != DBNull.Value)
            {
                _logTypeID.CurrentValue = reader[FIELD_LOGTYPEID];
                _logTypeID.OriginalValue = reader[FIELD_LOGTYPEID];
            }

            if (reader[FIELD_RESPONSEMESSAGE] != DBNull.Value)
            {
                _responseMessage.CurrentValue = reader[FIELD_RESPONSEMESSAGE];
                _responseMessage.OriginalValue = reader[FIELD_RESPONSEMESSAGE];
            }
            // Once the row state is Unchanged, Update does nothing until a setter or the owning
            // collection changes the state.
            _dataRowState = DataRowState.Unchanged;
        }

        #endregion

        #region Update Method

        public override void Update()
        {
            // Returning early here means an object that was never modified sends no SQL at all.
            if (_dataRowState == DataRowState.Unchanged)
            {
                return;
            }

            using (OleDbCommand cmd = new OleDbCommand())
            {
                cmd.Connection = (OleDbConnection)_serverConnection.ActiveConnection;
                cmd.CommandType = CommandType.Text;
                // Taking the connection's active transaction makes the command join whatever
                // transaction the caller has open.
                cmd.Transaction = (OleDbTransaction)_serverConnection.ActiveTransaction;

                if (_dataRowState == DataRowState.Added)
                {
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
                    // Validation is skipped for deletes, because only the ID is used to build the
                    // command.
                    InitDeleteCommand(cmd);
                }

                cmd.ExecuteNonQuery();

                if (_dataRowState == DataRowState.Added)
                {
                    // Get Identity
                    cmd.CommandText = "SELECT @@IDENTITY;";
                    // The same command object is reused, so SELECT @@IDENTITY runs on the
                    // connection that did the insert. The result is stored as a string, and the
                    // getter converts it, so "42" reads back as 42. OriginalValue is left as it
                    // was.
                    _autoImportLogShopDayID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
                }
            }

            // The state is reset after every executed command, including a delete, so a second
            // call to Update does nothing.
            _dataRowState = DataRowState.Unchanged;
        }


        #endregion

        #region Collections Related To This Object

        #endregion

        #region Abstract Overrides

        /// <summary>
        /// Being virtual, this gives a subclass a place to act on each field as it is added to the
        /// collection.
        /// </summary>
        protected virtual void OnAddingDataFieldToCollection(DataField field)
        {
            _fields.Add(field);
        }

        protected void InitializeDataFieldCollection()
        {
            // Add Fields to Collection for Validation of Nulls and Max Column Width
            OnAddingDataFieldToCollection(_autoImportLogShopDayID);
            OnAddingDataFieldToCollection(_autoImportLogShopID);
            OnAddingDataFieldToCollection(_logTypeID);
            OnAddingDataFieldToCollection(_responseMessage);
        }

        /// <summary>
        /// All problems are gathered before a single AvValidationException is thrown. A
        /// non-nullable string that is empty or only whitespace counts as missing, a non-nullable
        /// DateTime at its minimum value counts as invalid, and any string longer than a MaxLength
        /// other than -1 counts as an overflow. With the settings from SetDefaults, the two
        /// non-nullable fields here are Int32, so neither is checked. That leaves the 255-character
        /// limit on ResponseMessage as the only check that can fail: a 300-character message adds
        /// an AvDataOverflowException.
        /// </summary>
        protected virtual void ValidateField()
        {
            bool bExceptions = false;
            List<AvDataException> dataExceptions = new List<AvDataException>();
            // loop through all data fields and check for data issues, such as Null and Data Overflow.

            foreach (DataField field in _fields)
            {
                if (field.Nullable == false)
                {
                    if (field.DataType == typeof (string))
                    {
                        // Calling Trim makes a whitespace-only value count as missing.
                        if (Convert.ToString(field.CurrentValue).Trim() == string.Empty)
                        {
                            bExceptions = true;
                            dataExceptions.Add(new AvMissingDataException(field));
                        }
                    }
                    else if (field.DataType == typeof (DateTime))
                    {
                        if (MyDateTime.IsMinValue((DateTime) field.CurrentValue) == true)
                        {
                            bExceptions = true;
                            dataExceptions.Add(new AvInvalidDataException(field));
                        }
                    }
                }

                // MaxLength Check
                if (field.DataType == typeof (string) && (field.MaxLength != -1 && Convert.ToString(field.CurrentValue).Length > field.MaxLength))
                {
                    // A MaxLength of -1 turns the length check off, and only string fields are
                    // measured.
                    bExceptions = true;
                    dataExceptions.Add(new AvDataOverflowException(field));
                }
            }

            // Throw if data Exceptions occured
            if (bExceptions)
                throw new AvValidationException("Update", TABLE_NAME, dataExceptions);
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Setting OriginalValue equal to CurrentValue makes a new object start with no difference
        /// between the two values of any field.
        /// </summary>
        private void SetDefaults()
        {
            _autoImportLogShopDayID.CurrentValue = Convert.ToInt32(0);
            _autoImportLogShopDayID.OriginalValue = _autoImportLogShopDayID.CurrentValue;
            _autoImportLogShopDayID.Nullable = false;
            // The ID field is not flagged as an identity. Instead, the insert command leaves the
            // column out by naming its columns explicitly.
            _autoImportLogShopDayID.IsIdentity = false;

            _autoImportLogShopID.CurrentValue = Convert.ToInt32(0);
            _autoImportLogShopID.OriginalValue = _autoImportLogShopID.CurrentValue;
            _autoImportLogShopID.Nullable = false;
            _autoImportLogShopID.IsIdentity = false;

            _logTypeID.CurrentValue = Convert.ToInt16(0);
            _logTypeID.OriginalValue = _logTypeID.CurrentValue;
            _logTypeID.Nullable = true;
            _logTypeID.IsIdentity = false;

            _responseMessage.CurrentValue = Convert.ToString("");
            _responseMessage.OriginalValue = _responseMessage.CurrentValue;
            _responseMessage.Nullable = true;
            _responseMessage.IsIdentity = false;
            // This is the only length limit set here, and it is the one ValidateField enforces.
            _responseMessage.MaxLength = 255;
        }

        private void InitInsertCommand(OleDbCommand cmd)
        {
            // The ID column is left out so that the database assigns it. Numbers are written
            // quoted, so AutoImportLogShopID 7, LogTypeID 2 and the message it's produce Values
            // ('7','2','it''s').
            String strCmd = "INSERT INTO RCAutoImportLogShopDay (" +
                "AutoImportLogShopID" +
                ",LogTypeID" +
                ",ResponseMessage" +
                ") Values ("
                + "'" + (_autoImportLogShopID.CurrentValue).ToString() + "'"
                + ",'" + (_logTypeID.CurrentValue).ToString() + "'"
                + ",'" + FormatSQLString(_responseMessage.CurrentValue) + "'"
                + ")";
            cmd.CommandText = strCmd;
        }

        private void InitUpdateCommand(OleDbCommand cmd)
        {
            String strCmd = "UPDATE RCAutoImportLogShopDay";
            strCmd += " Set AutoImportLogShopID='" + (_autoImportLogShopID.CurrentValue).ToString() + "'";
            strCmd += ", LogTypeID='" + (_logTypeID.CurrentValue).ToString() + "'";
            strCmd += ", ResponseMessage='" + FormatSQLString(_responseMessage.CurrentValue) + "'";
            // The key is written unquoted and comes from a load or from the identity read after an
            // insert. On a new object it is still the default of 0.
            strCmd += " where AutoImportLogShopDayID=" + (_autoImportLogShopDayID.CurrentValue).ToString();
            cmd.CommandText = strCmd;
        }

        private void InitDeleteCommand(OleDbCommand cmd)
        {
            String strCmd = "Delete from {0} where {1}={2}";
            // With ID 42 this produces: Delete from [RCAutoImportLogShopDay] where
            // AutoImportLogShopDayID=42.
            strCmd = string.Format(strCmd, TABLE_NAME, FIELD_AUTOIMPORTLOGSHOPDAYID, (_autoImportLogShopDayID.CurrentValue).ToString());
            cmd.CommandText = strCmd;
        }

        private string FormatSQLDate(object date)
        {
            return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
        }

        private string FormatSQLString(object value)
        {
            // Returning an empty string for null makes a null ResponseMessage go into the SQL as
            // ''.
            if (value == null) return String.Empty;

            return FormatSQLString(value.ToString());
        }

        private string FormatSQLString(string value)
        {
            // Doubling single quotes is the only change made to text before it is placed between
            // quotes in the SQL.
            value = value.Replace("'", "''");
            return value;
        }

        #endregion
    }

    #endregion
}
