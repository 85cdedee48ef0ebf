using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;

namespace Obtaza.Data.Core
{
	/// <summary>
	/// What a collection sets on an object it creates.
	/// </summary>
	public interface IOleDbPersistentObject
	{
		OleDbServerConnection DBServer { set; }
		DataRowState RowState { set; }
	}

	/// <summary>
	/// Base of the persistent objects kept in the Jet database. A derived class lists its
	/// DataFields in _fields, fills them in Populate and writes them in Update according to
	/// _dataRowState.
	/// </summary>
	public abstract class OleDbBaseDataObject : IOleDbPersistentObject
	{
		#region Fields
		protected List<DataField> _fields = new List<DataField>();
		/// <summary>A new object is Added, so its first Update inserts it.</summary>
		protected DataRowState _dataRowState = DataRowState.Added;
		protected OleDbServerConnection _serverConnection;
		#endregion

		#region Properties
		public DataRowState RowState
		{
			get { return _dataRowState; }
			set { _dataRowState = value; }
		}

		public OleDbServerConnection DBServer { set { _serverConnection = value; } }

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
		protected abstract void Populate(OleDbDataReader reader);

		/// <summary>Writes the object as its row state says and marks it Unchanged.</summary>
		public abstract void Update();

		internal void PopulateFromReader(OleDbDataReader reader)
		{
			Populate(reader);
		}
		#endregion
	}
}
