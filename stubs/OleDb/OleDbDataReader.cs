// Stand-in for the Jet OLE DB provider's System.Data.OleDb.OleDbDataReader: reads a SQLite result and
// hands each value back in the .NET type Jet gives for the column's declared type (COUNTER/LONG -> Int32,
// BIT -> Boolean, CURRENCY -> Decimal, DOUBLE -> Double, DATETIME -> DateTime, TEXT -> String).
using System.Collections;
using System.Data.Common;
using System.Globalization;
using Mono.Data.Sqlite;

namespace System.Data.OleDb
{
    public sealed class OleDbDataReader : DbDataReader
    {
        #region Fields

        private readonly SqliteCommand _command;
        private readonly SqliteDataReader _reader;
        private readonly OleDbConnection _closeConnection;

        #endregion

        internal OleDbDataReader(SqliteCommand command, SqliteDataReader reader, OleDbConnection closeConnection)
        {
            _command = command;
            _reader = reader;
            _closeConnection = closeConnection;
        }

        #region Properties

        public override object this[int ordinal] { get { return GetValue(ordinal); } }

        public override object this[string name] { get { return GetValue(GetOrdinal(name)); } }

        public override int Depth { get { return 0; } }

        public override int FieldCount { get { return _reader.FieldCount; } }

        public override bool HasRows { get { return _reader.HasRows; } }

        public override bool IsClosed { get { return _reader.IsClosed; } }

        public override int RecordsAffected { get { return _reader.RecordsAffected; } }

        #endregion

        #region Methods

        /// <summary>
        /// The Jet type of a column: from its declared SQLite type; an expression column is typed from the value
        /// of its first row, a number as Decimal so that later rows (a sum, an IIf) are not cut to the first's type.
        /// </summary>
        public override Type GetFieldType(int ordinal)
        {
            Type type = JetSql.TypeOf(_reader.GetDataTypeName(ordinal));
            if (type != null) return type;
            type = _reader.GetFieldType(ordinal);
            return type == typeof(long) || type == typeof(double) ? typeof(decimal) : type;
        }

        public override object GetValue(int ordinal)
        {
            object value = _reader.GetValue(ordinal);
            if (value == null || value is DBNull) return DBNull.Value;
            Type type = JetSql.TypeOf(_reader.GetDataTypeName(ordinal));
            if (type == null)
                return value is long && (long)value >= int.MinValue && (long)value <= int.MaxValue ? (object)(int)(long)value : value;
            if (type == typeof(DateTime) && !(value is DateTime))
                return DateTime.Parse(Convert.ToString(value, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture);
            return type == value.GetType() ? value : Convert.ChangeType(value, type, CultureInfo.InvariantCulture);
        }

        public override int GetValues(object[] values)
        {
            int count = Math.Min(values.Length, FieldCount);
            for (int i = 0; i < count; i++) values[i] = GetValue(i);
            return count;
        }

        /// <summary>
        /// Only DataType is rewritten; every other schema column comes from SQLite, not from the
        /// provider's OLE DB metadata.
        /// </summary>
        public override DataTable GetSchemaTable()
        {
            DataTable schema = _reader.GetSchemaTable();
            if (schema == null) return null;
            foreach (DataRow row in schema.Rows)
                row["DataType"] = GetFieldType(Convert.ToInt32(row["ColumnOrdinal"]));
            return schema;
        }

        public override string GetName(int ordinal) { return _reader.GetName(ordinal); }

        public override int GetOrdinal(string name) { return _reader.GetOrdinal(name); }

        /// <summary>
        /// Gives the .NET type's name, such as Int32, where the provider gives an OLE DB type name.
        /// </summary>
        public override string GetDataTypeName(int ordinal) { return GetFieldType(ordinal).Name; }

        public override bool IsDBNull(int ordinal) { return _reader.IsDBNull(ordinal); }

        /// <summary>
        /// Each typed getter converts with Convert, so reading a Double column with GetInt32 rounds
        /// instead of throwing InvalidCastException as the provider does.
        /// </summary>
        public override bool GetBoolean(int ordinal) { return Convert.ToBoolean(GetValue(ordinal)); }

        public override byte GetByte(int ordinal) { return Convert.ToByte(GetValue(ordinal)); }

        public override char GetChar(int ordinal) { return Convert.ToChar(GetValue(ordinal)); }

        public override DateTime GetDateTime(int ordinal) { return Convert.ToDateTime(GetValue(ordinal)); }

        public override decimal GetDecimal(int ordinal) { return Convert.ToDecimal(GetValue(ordinal)); }

        public override double GetDouble(int ordinal) { return Convert.ToDouble(GetValue(ordinal)); }

        public override float GetFloat(int ordinal) { return Convert.ToSingle(GetValue(ordinal)); }

        public override Guid GetGuid(int ordinal) { return _reader.GetGuid(ordinal); }

        public override short GetInt16(int ordinal) { return Convert.ToInt16(GetValue(ordinal)); }

        public override int GetInt32(int ordinal) { return Convert.ToInt32(GetValue(ordinal)); }

        public override long GetInt64(int ordinal) { return Convert.ToInt64(GetValue(ordinal)); }

        public override string GetString(int ordinal) { return Convert.ToString(GetValue(ordinal), CultureInfo.InvariantCulture); }

        public override long GetBytes(int ordinal, long dataOffset, byte[] buffer, int bufferOffset, int length)
        {
            return _reader.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length);
        }

        public override long GetChars(int ordinal, long dataOffset, char[] buffer, int bufferOffset, int length)
        {
            return _reader.GetChars(ordinal, dataOffset, buffer, bufferOffset, length);
        }

        public override IEnumerator GetEnumerator() { return new DbEnumerator(this); }

        public override bool NextResult() { return _reader.NextResult(); }

        public override bool Read() { return _reader.Read(); }

        public override void Close()
        {
            if (_reader.IsClosed) return;
            _reader.Close();
            _command.Dispose();
            if (_closeConnection != null) _closeConnection.Close();
        }

        #endregion
    }
}
