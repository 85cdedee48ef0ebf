using System.Data;
using System.Data.SqlClient;

using Obtaza.Data.Core.Util;

namespace Obtaza.Data.Core
{
	/// <summary>
	/// The connection to a SQL Server database (the security and settings tables), with one
	/// transaction that nests: only the outermost BeginTransaction opens it and only the matching
	/// Commit commits it.
	/// </summary>
	public class ServerConnection
	{
		#region Fields
		private string _connectionString;
		private SqlConnection _activeConnection;
		private SqlTransaction _activeTransaction;
		private int _transactionDepth;
		#endregion

		#region Properties
		public string ConnectionString
		{
			get { return _connectionString; }
			set { _connectionString = value; }
		}

		/// <summary>The open connection; null until Open is called.</summary>
		public SqlConnection ActiveConnection { get { return _activeConnection; } }

		/// <summary>The open transaction, or null when there is none.</summary>
		public SqlTransaction ActiveTransaction { get { return _activeTransaction; } }
		#endregion

		#region Methods
		/// <summary>
		/// Opens the connection; calling it again while it is open does nothing.
		/// </summary>
		public void Open()
		{
			if (_activeConnection == null)
				_activeConnection = new SqlConnection(_connectionString);
			if (_activeConnection.State != ConnectionState.Open)
				_activeConnection.Open();
		}

		/// <summary>
		/// Opens a transaction, or joins the one already open.
		/// </summary>
		public void BeginTransaction()
		{
			if (_transactionDepth == 0)
				_activeTransaction = _activeConnection.BeginTransaction();
			_transactionDepth++;
		}

		/// <summary>
		/// Commits when the outermost transaction ends; with no transaction open it does nothing.
		/// </summary>
		public void Commit()
		{
			if (_transactionDepth == 0) return;
			_transactionDepth--;
			if (_transactionDepth > 0) return;
			_activeTransaction.Commit();
			_activeTransaction = null;
		}

		/// <summary>
		/// Rolls back the whole transaction, however deeply nested; with none open it does nothing.
		/// </summary>
		public void Rollback()
		{
			_transactionDepth = 0;
			if (_activeTransaction == null) return;
			SqlTransaction transaction = _activeTransaction;
			_activeTransaction = null;
			transaction.Rollback();
		}

		/// <summary>
		/// Runs the stored procedure (no parameters) in the active transaction and returns its rows.
		/// </summary>
		public SqlDataReader ExecuteProcAndReturnReader(string procedureName)
		{
			SqlCommand cmd = new SqlCommand(procedureName, _activeConnection, _activeTransaction);
			cmd.CommandType = CommandType.StoredProcedure;
			return cmd.ExecuteReader();
		}
		#endregion
	}
}
