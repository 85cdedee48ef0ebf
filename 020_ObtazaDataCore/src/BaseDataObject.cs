using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;

namespace Obtaza.Data.Core
{
	/// <summary>
	/// What a collection sets on an object it creates.
	/// </summary>
	public interface IPersistentObject
	{
		ServerConnection DBServer { set; }
		DataRowState RowState { set; }
	}

	/// <summary>
	/// Base of the persistent objects kept in SQL Server. A derived class lists its DataFields in
	/// _fields, fills them in Populate and writes them in Update according to _dataRowState.
	/// </summary>
	public abstract class BaseDataObject : IPersistentObject
	{
		#region Fields
		protected List<DataField> _fields = new List<DataField>();
		/// <summary>A new object is Added, so its first Update inserts it.</summary>
		protected DataRowState _dataRowState = DataRowState.Added;
		protected ServerConnection _serverConnection;
		#endregion

		#region Properties
		public DataRowState RowState
		{
			get { return _dataRowState; }
			set { _dataRowState = value; }
		}

		public ServerConnection DBServer { set { _serverConnection = value; } }

		/// <summary>True while a change waits for Update.</summary>
		public bool IsDirty
		{
			get { return _dataRowState == DataRowState.Added || _dataRowState == DataRowState.Modified || _dataRowState == DataRowState.Deleted; }
		}

		public IEnumerable<DataField> Fields { get { return _fields; } }
		#endregion

		#region Methods
		/// <summary>
		/// Called by the setters when a value changes. Only an unchanged row takes the new state:
		/// an Added row stays Added, so it is still inserted.
		/// </summary>
		protected void DataStateChanged(DataRowState state, string fieldName)
		{
			if (_dataRowState == DataRowState.Unchanged)
				_dataRowState = state;
		}

		/// <summary>Fills the fields from the reader's current row and marks the object Unchanged.</summary>
		protected abstract void Populate(SqlDataReader reader);

		/// <summary>Writes the object as its row state says and marks it Unchanged.</summary>
		public abstract void Update();

		/// <summary>Opens a transaction on the object's server, or nests into the one open.</summary>
		protected void BeginTran() { _serverConnection.BeginTransaction(); }

		protected void CommitTran() { _serverConnection.Commit(); }

		protected void RollBackTran() { _serverConnection.Rollback(); }

		internal void PopulateFromReader(SqlDataReader reader)
		{
			Populate(reader);
		}
		#endregion
	}
}
