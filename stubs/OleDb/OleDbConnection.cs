// Stand-in for the Jet OLE DB provider's System.Data.OleDb.OleDbConnection and OleDbTransaction:
// a connection to a SQLite file (Mono.Data.Sqlite) named by "Data Source=", or, with
// "Extended Properties=dBASE ...", to a folder whose .dbf files are loaded as read-only tables.
using System.Data.Common;
using System.IO;
using Mono.Data.Sqlite;

namespace System.Data.OleDb
{
    public sealed class OleDbConnection : DbConnection
    {
        #region Fields

        private string _connectionString = string.Empty;
        private SqliteConnection _sqlite;

        #endregion

        #region Constructors

        public OleDbConnection() { }

        public OleDbConnection(string connectionString) { _connectionString = connectionString ?? string.Empty; }

        #endregion

        #region Properties

        public override string ConnectionString
        {
            get { return _connectionString; }
            set { _connectionString = value ?? string.Empty; }
        }

        public override string Database { get { return string.Empty; } }

        public override string DataSource { get { return Setting("Data Source"); } }

        /// <summary>
        /// A fixed version string, returned even while closed, where the provider reports the
        /// driver's version and throws when closed.
        /// </summary>
        public override string ServerVersion { get { return "04.00.0000"; } }

        public override ConnectionState State { get { return _sqlite == null ? ConnectionState.Closed : ConnectionState.Open; } }

        /// <summary>True when the Data Source is a folder of dBase files.</summary>
        internal bool IsDbase { get { return Setting("Extended Properties").IndexOf("dBASE", StringComparison.OrdinalIgnoreCase) >= 0; } }

        internal SqliteConnection Sqlite
        {
            get
            {
                if (_sqlite == null) throw new InvalidOperationException("The connection is not open.");
                return _sqlite;
            }
        }

        #endregion

        #region Methods

        /// <summary>Returns a value of the Jet connection string (keys are case-insensitive), or "".</summary>
        private string Setting(string key)
        {
            var builder = new DbConnectionStringBuilder { ConnectionString = _connectionString };
            object value;
            return builder.TryGetValue(key, out value) ? Convert.ToString(value) : string.Empty;
        }

        /// <summary>
        /// No Provider keyword is required or read, and no StateChange event is raised on Open or
        /// Close, unlike the provider.
        /// </summary>
        public override void Open()
        {
            if (_sqlite != null) throw new InvalidOperationException("The connection is already open.");
            JetFunctions.Register();
            string source = Setting("Data Source");
            bool dbase = IsDbase;
            if (dbase ? !Directory.Exists(source) : !File.Exists(source))
                throw new OleDbException(string.Format("Could not find file '{0}'.", source));
            var sqlite = new SqliteConnection("Data Source=" + (dbase ? ":memory:" : source) + ";Version=3");
            sqlite.Open();
            try
            {
                if (dbase) DbaseFolder.Load(sqlite, source);
            }
            catch
            {
                sqlite.Dispose();
                throw;
            }
            _sqlite = sqlite;
        }

        public override void Close()
        {
            if (_sqlite == null) return;
            _sqlite.Dispose();
            _sqlite = null;
        }

        public new OleDbTransaction BeginTransaction() { return (OleDbTransaction)BeginDbTransaction(IsolationLevel.Unspecified); }

        protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel)
        {
            // The isolation level is ignored.
            return new OleDbTransaction(this, Sqlite.BeginTransaction());
        }

        protected override DbCommand CreateDbCommand() { return new OleDbCommand(null, this); }

        public override void ChangeDatabase(string databaseName) { throw new NotSupportedException(); }

        protected override void Dispose(bool disposing)
        {
            if (disposing) Close();
            base.Dispose(disposing);
        }

        #endregion
    }

    public sealed class OleDbTransaction : DbTransaction
    {
        #region Fields

        private readonly OleDbConnection _connection;
        private readonly SqliteTransaction _sqlite;

        #endregion

        internal OleDbTransaction(OleDbConnection connection, SqliteTransaction sqlite)
        {
            _connection = connection;
            _sqlite = sqlite;
        }

        #region Properties

        public new OleDbConnection Connection { get { return _connection; } }

        protected override DbConnection DbConnection { get { return _connection; } }

        public override IsolationLevel IsolationLevel { get { return _sqlite.IsolationLevel; } }

        internal SqliteTransaction Sqlite { get { return _sqlite; } }

        #endregion

        #region Methods

        public override void Commit() { _sqlite.Commit(); }

        public override void Rollback() { _sqlite.Rollback(); }

        protected override void Dispose(bool disposing)
        {
            if (disposing) _sqlite.Dispose();
            base.Dispose(disposing);
        }

        #endregion
    }

    /// <summary>Stand-in for the provider's error: the message of the failed statement.</summary>
    [Serializable]
    public sealed class OleDbException : DbException
    {
        /// <summary>
        /// Only the message and inner exception are kept; there is no Errors collection as on the
        /// provider's exception.
        /// </summary>
        internal OleDbException(string message, Exception inner = null) : base(message, inner) { }
    }
}
