using System;
using System.Data.OleDb;

using Obtaza.Data.Core;

namespace Obtaza.PrideLia.PersistentObjects
{
	//*****************************************************************
	/// <summary>
	/// PersistentSysParameterCollection
	/// </summary>
	public class PersistentSysParameterCollection<T> : OleDbBaseDataObjectCollection<T>
	{

		//=============================================================
		/// <summary>
		/// PersistentSysParameterCollection - This is the constructor to perform any required setup.
		/// </summary>
		public PersistentSysParameterCollection(OleDbServerConnection serverConnection) : base(serverConnection)
		//=============================================================	
		{
			// Used unbracketed in the select and delete statements below.
			_tableName = "SysParameter";
		}

		#region Properties

		//===============================================
		/// <summary>
		/// Gets the first SysParameter item in the collection.
		/// </summary>
		//===============================================
		public T First
		{
			get 
			{
				// Returns the default of T when nothing has been loaded, so callers must allow for
				// a null record.
				if (this.Items.Count == 0) return (default(T));
				return this.Items[0];
			}
		}

		//===============================================
		/// <summary>
		/// Gets a boolean value that indicates if any items within the collection are dirty.
		/// </summary>
		//===============================================
		public bool IsDirty
		{
			get
			{
				foreach (T item in this)
				{
					// Each item must derive from OleDbBaseDataObject; otherwise the cast yields
					// null and reading IsDirty throws.
					if ((item as OleDbBaseDataObject).IsDirty)
					{
						return(true);
					}
				}

				return(false);
			}
		}

		#endregion

		#region Methods

		//===============================================
		/// <summary>
		/// Retrieves an entire list of all SysParameter items within the database.
		/// </summary>
		//===============================================
		public bool Load()
		{
			OleDbDataReader reader = null;
			OleDbCommand cmd = null;
			// Loads every row, so if the table ever holds more than one record, First still
			// returns only the first in the default order.
			cmd =(OleDbCommand)PrepareTextCommand(string.Format("Select * From {0} {1}",_tableName,_defaultOrderBy)); 
			reader = cmd.ExecuteReader();
			// Unlike the keyed load, an empty table returns false here and never throws, whatever
			// _throwNoDataException says.
			return(ProcessReader(reader));
		}

		//===============================================
		/// <summary>
		/// Loads a SysParameter object from the database by the given ParameterID.
		/// </summary>
		/// <param name="parameterID">The identity key of the item wishing to be retrieved.</param>
		/// <returns>A boolean indicating whether or not the record was found, and the collection thus populated.</returns>
		//===============================================
		public bool Load(int parameterID)
		{
			string sqlString = "Select * from {0} where {1}={2}";

			sqlString = String.Format(sqlString, _tableName, PersistentSysParameter.FIELD_PARAMETERID, parameterID.ToString());
			OleDbCommand cmd = (OleDbCommand) PrepareTextCommand(sqlString);
			// Goes through ProcessDataReader so that a missing key can raise a load failure when
			// configured.
			return(ProcessDataReader(cmd.ExecuteReader()));
		}

		//===============================================
		/// <summary>
		/// Deletes a SysParameter from the database with the given parameterID.
		/// </summary>
		/// <param name="parameterID">The identity key of the item wishing to be deleted.</param>
		//===============================================
		public void Delete(int parameterID)
		{
			string sqlString = "Delete from {0} where {1}={2}";

			sqlString = String.Format(sqlString, _tableName, PersistentSysParameter.FIELD_PARAMETERID, parameterID.ToString());
			OleDbCommand cmd = (OleDbCommand) PrepareTextCommand(sqlString);
			// Deletes in the database only; an item already in this collection stays there.
			cmd.ExecuteNonQuery();
		}
		#endregion

		#region Private Methods

		//===============================================
		/// <summary>
		/// Processes the OleDbDataReader and reports whether any data was loaded, throwing a load failure when configured to do so.
		/// </summary>
		/// <param name="reader">OleDbDataReader</param>
		/// <returns>bool indicating whether object has been successfully loaded or not</returns>
		//===============================================
		private bool ProcessDataReader(OleDbDataReader reader)
		{
			if(!ProcessReader(reader))
			{
				if (_throwNoDataException)
					throw new AvLoadFailedException(_tableName);
				
				return(false);
			}

			return(true);
		}
		#endregion

		#region Overriden Internal Methods

		//===========================================================
		/// <summary>
		/// AddNewCore - ensures that the parent server object is passed on to new objects.
		/// </summary>
		/// <returns>object</returns>
		protected override object AddNewCore()
		//===========================================================
		{
			IOleDbPersistentObject item = (IOleDbPersistentObject)base.AddNewCore();

			item.DBServer = _server;
			// Marked Added so that its first Update runs an insert and reads back the new key.
			item.RowState = System.Data.DataRowState.Added;

			return (item);
		}
		#endregion

	}

}
