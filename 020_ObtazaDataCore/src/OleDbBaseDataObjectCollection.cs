using System;
using System.ComponentModel;
using System.Data;
using System.Data.OleDb;

namespace Obtaza.Data.Core
{
	/// <summary>
	/// A bindable list of persistent objects of one table, loaded by the derived class's queries.
	/// T is expected to be an OleDbBaseDataObject with a parameterless constructor.
	/// </summary>
	public class OleDbBaseDataObjectCollection<T> : BindingList<T>
	{
		#region Fields
		protected string _tableName = string.Empty;
		/// <summary>Appended after the table name, so either "" or a whole ORDER BY clause.</summary>
		protected string _defaultOrderBy = string.Empty;
		protected bool _throwNoDataException = false;
		protected OleDbServerConnection _server;
		#endregion

		public OleDbBaseDataObjectCollection(OleDbServerConnection serverConnection)
		{
			_server = serverConnection;
		}

		#region Properties
		/// <summary>The column(s) the unfiltered loads sort by.</summary>
		public string OrderBy
		{
			set { _defaultOrderBy = "ORDER BY " + value; }
		}
		#endregion

		#region Methods
		/// <summary>
		/// Runs the command and fills the collection with its rows; false when there were none.
		/// </summary>
		public bool Load(OleDbCommand cmd)
		{
			return ProcessReader(cmd.ExecuteReader());
		}

		/// <summary>
		/// A text command on the connection's active connection and transaction.
		/// </summary>
		protected OleDbCommand PrepareTextCommand(string sql)
		{
			OleDbCommand cmd = new OleDbCommand(sql, _server.ActiveConnection, _server.ActiveTransaction);
			cmd.CommandType = CommandType.Text;
			return cmd;
		}

		/// <summary>
		/// Replaces the contents with one object per row, each given this collection's connection,
		/// then closes the reader. Returns false when the reader had no rows.
		/// </summary>
		protected bool ProcessReader(OleDbDataReader reader)
		{
			bool raiseEvents = RaiseListChangedEvents;
			RaiseListChangedEvents = false;
			try
			{
				Clear();
				while (reader.Read())
				{
					T item = Activator.CreateInstance<T>();
					OleDbBaseDataObject dataObject = (OleDbBaseDataObject)(object)item;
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
