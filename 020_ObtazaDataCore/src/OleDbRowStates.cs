using System.Collections;
using System.Collections.Generic;
using System.Data;

namespace Obtaza.Data.Core
{
	/// <summary>
	/// The row states of the persistent objects a save writes in one transaction. Update marks an
	/// object Unchanged inside the transaction and a rollback does not undo that, so the save keeps
	/// each state before the object is written and gives the states back after a rollback: a retried
	/// save then writes the objects again.
	/// </summary>
	public class OleDbRowStates
	{
		#region Fields
		private readonly List<OleDbBaseDataObject> _records = new List<OleDbBaseDataObject>();
		private readonly List<DataRowState> _states = new List<DataRowState>();
		#endregion

		#region Methods
		/// <summary>Keeps the state the object has now.</summary>
		public void Keep(OleDbBaseDataObject record)
		{
			_records.Add(record);
			_states.Add(record.RowState);
		}

		/// <summary>Keeps the state each object of the collection has now.</summary>
		public void Keep(IEnumerable records)
		{
			foreach (OleDbBaseDataObject record in records)
				Keep(record);
		}

		/// <summary>Gives each object kept the state it had when it was first kept.</summary>
		public void Restore()
		{
			for (int i = _records.Count - 1; i >= 0; i--)
				_records[i].RowState = _states[i];
		}
		#endregion
	}
}
