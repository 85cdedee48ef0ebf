using System;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;

namespace Obtaza.Data.Core
{
	/// <summary>
	/// A bindable list of persistent objects of one SQL Server table, loaded by the derived class's
	/// queries and stored procedures. T is expected to be a BaseDataObject with a parameterless
	/// constructor.
	/// </summary>
	public class BaseDataObjectCollection<T> : BindingList<T>
	{
		#region Fields
		protected string _tableName = string.Empty;
		/// <summary>Appended after the table name, so either "" or a whole ORDER BY clause.</summary>
		protected string _defaultOrderBy = string.Empty;
		protected bool _throwNoDataException = false;
		protected ServerConnection _server;
		#endregion

		public BaseDataObjectCollection()
		{
		}

		public BaseDataObjectCollection(ServerConnection serverConnection)
		{
			_server = serverConnection;
		}

		#region Properties
		/// <summary>The column(s) the unfiltered loads sort by, e.g. "Username Asc".</summary>
		public string OrderBy
		{
			set { _defaultOrderBy = "ORDER BY " + value; }
		}
		#endregion

		#region Methods
		/// <summary>
		/// Runs the command and fills the collection with its rows; false when there were none.
		/// </summary>
		public bool Load(SqlCommand cmd)
		{
			return ProcessReader(cmd.ExecuteReader());
		}

		/// <summary>
		/// A text command on the connection's active connection and transaction.
		/// </summary>
		protected SqlCommand PrepareTextCommand(string sql)
		{
			return new SqlCommand(sql, _server.ActiveConnection, _server.ActiveTransaction);
		}

		/// <summary>
		/// A stored-procedure command on the connection's active connection and transaction.
		/// </summary>
		protected SqlCommand PrepareSpCommand(string procedureName)
		{
			SqlCommand cmd = PrepareTextCommand(procedureName);
			cmd.CommandType = CommandType.StoredProcedure;
			return cmd;
		}

		/// <summary>
		/// Replaces the contents with one object per row, each given this collection's connection,
		/// then closes the reader. Returns false when the reader had no rows.
		/// </summary>
		protected bool ProcessReader(SqlDataReader reader)
		{
			bool raiseEvents = RaiseListChangedEvents;
			RaiseListChangedEvents = false;
			try
			{
				Clear();
				while (reader.Read())
				{
					T item = Activator.CreateInstance<T>();
					BaseDataObject dataObject = (BaseDataObject)(object)item;
					dataObject.DBServer = _server;
					dataObject.PopulateFromReader(reader);
					Add(item);
				}
			}
			finally
			{
				reader.Close();
				RaiseListChangedEvents = raiseEvents;
			}
			ResetBindings();
			return Count > 0;
		}
		#endregion
	}
}
