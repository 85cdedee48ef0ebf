// Stand-in for the Jet OLE DB provider's System.Data.OleDb command classes (OleDbCommand, OleDbParameter,
// OleDbParameterCollection, OleDbType, OleDbDataAdapter): the Jet SQL is turned into SQLite SQL and its
// positional parameters ("?" or "@name", bound in order) run on the connection's SQLite database.
using System.Collections;
using System.Collections.Generic;
using System.Data.Common;
using System.Globalization;
using Mono.Data.Sqlite;

namespace System.Data.OleDb
{
    public sealed class OleDbCommand : DbCommand
    {
        #region Fields

        private string _commandText = string.Empty;
        private OleDbConnection _connection;
        private OleDbTransaction _transaction;
        private readonly OleDbParameterCollection _parameters = new OleDbParameterCollection();

        #endregion

        #region Constructors

        public OleDbCommand() { }

        public OleDbCommand(string cmdText, OleDbConnection connection) : this(cmdText, connection, null) { }

        public OleDbCommand(string cmdText, OleDbConnection connection, OleDbTransaction transaction)
        {
            CommandText = cmdText;
            _connection = connection;
            _transaction = transaction;
        }

        #endregion

        #region Properties

        public override string CommandText
        {
            get { return _commandText; }
            set { _commandText = value ?? string.Empty; }
        }

        public override int CommandTimeout { get; set; } = 30;

        /// <summary>
        /// CommandType is never read, so StoredProcedure and TableDirect text runs as plain SQL,
        /// unlike the provider.
        /// </summary>
        public override CommandType CommandType { get; set; } = CommandType.Text;

        public new OleDbConnection Connection
        {
            get { return _connection; }
            set { _connection = value; }
        }

        protected override DbConnection DbConnection
        {
            get { return _connection; }
            set { _connection = (OleDbConnection)value; }
        }

        public new OleDbParameterCollection Parameters { get { return _parameters; } }

        protected override DbParameterCollection DbParameterCollection { get { return _parameters; } }

        public new OleDbTransaction Transaction
        {
            get { return _transaction; }
            set { _transaction = value; }
        }

        protected override DbTransaction DbTransaction
        {
            get { return _transaction; }
            set { _transaction = (OleDbTransaction)value; }
        }

        public override bool DesignTimeVisible { get; set; }

        public override UpdateRowSource UpdatedRowSource { get; set; }

        #endregion

        #region Methods

        /// <summary>Makes the SQLite command for this Jet command: translated text, parameters in order.</summary>
        private SqliteCommand CreateSqliteCommand()
        {
            // The message names ExecuteReader for every execute method, where the provider names
            // the method that was called.
            if (_connection == null) throw new InvalidOperationException("ExecuteReader: Connection property has not been initialized.");
            List<string> names;
            string sql = JetSql.Translate(_commandText, _connection.IsDbase, out names);
            if (names.Count > _parameters.Count) throw new OleDbException("No value given for one or more required parameters.");
            var command = new SqliteCommand(sql, _connection.Sqlite);
            if (_transaction != null) command.Transaction = _transaction.Sqlite;
            command.CommandTimeout = CommandTimeout;
            for (int i = 0; i < names.Count; i++)
                command.Parameters.Add(new SqliteParameter(names[i], JetSql.ToSqlite(_parameters[i].Value)));
            return command;
        }

        public override int ExecuteNonQuery()
        {
            using (SqliteCommand command = CreateSqliteCommand())
            {
                try { return command.ExecuteNonQuery(); }
                catch (SqliteException ex) { throw new OleDbException(ex.Message, ex); }
            }
        }

        public new OleDbDataReader ExecuteReader() { return ExecuteReader(CommandBehavior.Default); }

        public new OleDbDataReader ExecuteReader(CommandBehavior behavior)
        {
            SqliteCommand command = CreateSqliteCommand();
            try { return new OleDbDataReader(command, command.ExecuteReader(behavior & ~CommandBehavior.CloseConnection), (behavior & CommandBehavior.CloseConnection) != 0 ? _connection : null); }
            catch (SqliteException ex)
            {
                command.Dispose();
                throw new OleDbException(ex.Message, ex);
            }
        }

        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior) { return ExecuteReader(behavior); }

        public override object ExecuteScalar()
        {
            using (OleDbDataReader reader = ExecuteReader())
                return reader.Read() ? reader.GetValue(0) : null;
        }

        protected override DbParameter CreateDbParameter() { return new OleDbParameter(); }

        /// <summary>
        /// Prepare and Cancel do nothing here, unlike the provider, which prepares the statement or
        /// tries to stop a running one.
        /// </summary>
        public override void Prepare() { }

        public override void Cancel() { }

        #endregion
    }

    /// <summary>
    /// Only five of the provider's OleDbType members are defined.
    /// </summary>
    public enum OleDbType
    {
        Boolean = 11,
        Date = 7,
        Decimal = 14,
        Integer = 3,
        VarWChar = 202
    }

    public sealed class OleDbParameter : DbParameter
    {
        #region Fields

        private string _parameterName = string.Empty;
        private string _sourceColumn = string.Empty;

        #endregion

        #region Constructors

        public OleDbParameter() { }

        public OleDbParameter(string name, object value)
        {
            ParameterName = name;
            Value = value;
        }

        public OleDbParameter(string name, OleDbType dataType)
        {
            ParameterName = name;
            OleDbType = dataType;
        }

        #endregion

        #region Properties

        /// <summary>
        /// OleDbType and DbType are set independently and neither is read when binding, so values
        /// keep their own type; the provider keeps the two in step and converts the value to the
        /// given type.
        /// </summary>
        public OleDbType OleDbType { get; set; } = OleDbType.VarWChar;

        public override DbType DbType { get; set; } = DbType.String;

        /// <summary>
        /// Direction is never read, and output values are never copied back into Value.
        /// </summary>
        public override ParameterDirection Direction { get; set; } = ParameterDirection.Input;

        public override bool IsNullable { get; set; }

        public override string ParameterName
        {
            get { return _parameterName; }
            set { _parameterName = value ?? string.Empty; }
        }

        public override int Size { get; set; }

        public override string SourceColumn
        {
            get { return _sourceColumn; }
            set { _sourceColumn = value ?? string.Empty; }
        }

        public override bool SourceColumnNullMapping { get; set; }

        public override DataRowVersion SourceVersion { get; set; } = DataRowVersion.Current;

        public override object Value { get; set; }

        #endregion

        public override void ResetDbType() { DbType = DbType.String; }
    }

    public sealed class OleDbParameterCollection : DbParameterCollection
    {
        private readonly List<OleDbParameter> _items = new List<OleDbParameter>();

        #region Properties

        public override int Count { get { return _items.Count; } }

        public override object SyncRoot { get { return ((ICollection)_items).SyncRoot; } }

        #endregion

        #region Methods

        public OleDbParameter Add(OleDbParameter value)
        {
            _items.Add(value);
            return value;
        }

        public OleDbParameter Add(string parameterName, OleDbType oleDbType) { return Add(new OleDbParameter(parameterName, oleDbType)); }

        public OleDbParameter AddWithValue(string parameterName, object value) { return Add(new OleDbParameter(parameterName, value)); }

        public override int Add(object value)
        {
            Add((OleDbParameter)value);
            return _items.Count - 1;
        }

        public override void AddRange(Array values)
        {
            foreach (object value in values) Add(value);
        }

        public override void Clear() { _items.Clear(); }

        public override bool Contains(object value) { return _items.Contains((OleDbParameter)value); }

        public override bool Contains(string value) { return IndexOf(value) >= 0; }

        public override void CopyTo(Array array, int index) { ((ICollection)_items).CopyTo(array, index); }

        public override IEnumerator GetEnumerator() { return _items.GetEnumerator(); }

        public override int IndexOf(object value) { return _items.IndexOf((OleDbParameter)value); }

        public override int IndexOf(string parameterName)
        {
            return _items.FindIndex(p => string.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase));
        }

        public override void Insert(int index, object value) { _items.Insert(index, (OleDbParameter)value); }

        public override void Remove(object value) { _items.Remove((OleDbParameter)value); }

        public override void RemoveAt(int index) { _items.RemoveAt(index); }

        public override void RemoveAt(string parameterName) { _items.RemoveAt(IndexOf(parameterName)); }

        protected override DbParameter GetParameter(int index) { return _items[index]; }

        /// <summary>
        /// An unknown name gives IndexOf -1 and so an ArgumentOutOfRangeException from the list,
        /// where the provider throws IndexOutOfRangeException.
        /// </summary>
        protected override DbParameter GetParameter(string parameterName) { return _items[IndexOf(parameterName)]; }

        protected override void SetParameter(int index, DbParameter value) { _items[index] = (OleDbParameter)value; }

        protected override void SetParameter(string parameterName, DbParameter value) { _items[IndexOf(parameterName)] = (OleDbParameter)value; }

        #endregion
    }

    public sealed class OleDbDataAdapter : DbDataAdapter
    {
        /// <summary>
        /// Only this constructor exists; the provider's adapter also has a parameterless one and
        /// one taking a query and a connection.
        /// </summary>
        public OleDbDataAdapter(OleDbCommand selectCommand) { SelectCommand = selectCommand; }
    }
}
