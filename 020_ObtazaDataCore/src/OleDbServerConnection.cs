using System.Data.OleDb;

using Obtaza.Data.Core.Util;

namespace Obtaza.Data.Core
{
	/// <summary>
	/// The connection to the application's own (Jet) database that every persistent object and
	/// collection works on, with one transaction that nests: only the outermost BeginTransaction
	/// opens it and only the matching Commit commits it.
	/// </summary>
	public class OleDbServerConnection
	{
		#region Fields
		private string _connectionString;
		private OleDbConnection _activeConnection;
		private OleDbTransaction _activeTransaction;
		private int _transactionDepth;
		#endregion

		#region Properties
		public string ConnectionString
		{
			get { return _connectionString; }
			set { _connectionString = value; }
		}

		/// <summary>The open connection; null until Open is called.</summary>
		public OleDbConnection ActiveConnection { get { return _activeConnection; } }

		/// <summary>The open transaction, or null when there is none.</summary>
		public OleDbTransaction ActiveTransaction { get { return _activeTransaction; } }

		public bool IsTransactionActive { get { return _activeTransaction != null; } }
		#endregion

		#region Methods
		/// <summary>
		/// Opens the connection; calling it again while it is open does nothing.
		/// </summary>
		public void Open()
		{
			if (_activeConnection == null)
				_activeConnection = new OleDbConnection(_connectionString);
			if (_activeConnection.State != System.Data.ConnectionState.Open)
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
			OleDbTransaction transaction = _activeTransaction;
			_activeTransaction = null;
			transaction.Rollback();
		}

		/// <summary>
		/// Runs the command and gives its first value as text; null or DBNull give "".
		/// </summary>
		public string ExecuteScalarAsString(OleDbCommand cmd)
		{
			return DbValue.AsString(cmd.ExecuteScalar());
		}
		#endregion
	}
}
