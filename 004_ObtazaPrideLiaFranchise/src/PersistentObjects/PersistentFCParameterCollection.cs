using System;
using System.Data;
using System.Data.OleDb;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.Franchise.PersistentObjects
{
    /// <summary>
    /// Strongly-typed collection of <see cref="Obtaza.PrideLia.Franchise.PersistentObjects.PersistentFCParameter"/> objects.
    /// </summary>
	public class PersistentFCParameterCollection<T> : OleDbBaseDataObjectCollection<T>
    {
		#region Constructors
		/// <summary>
		/// Constructor of this class.
		/// </summary>
		/// <param name="serverConnection">object reference to ole db server connection</param>
		public PersistentFCParameterCollection(OleDbServerConnection serverConnection) : base(serverConnection)
        {
			_tableName="FCParameter";
		}
		#endregion
		#region Properties
		/// <summary>
		/// Return the first element inside the collection of
		/// business entity object.
		/// </summary>
		public T First
		{
			get
			{
				// An empty collection returns the default for T, which is null for a reference
				// type.
				if (Items.Count>0)
					return (T)(object)Items[0];
				else
					return default(T);
			}
		}

		/// <summary>
		/// Indicate whether any element inside the collection
		/// has been modified. Modified would include new, updated and
		/// deleted
		/// </summary>
		public bool IsDirty
		{
			get
			{
				foreach(T elem in this)
				{
					// Every element is assumed to be an OleDbBaseDataObject; any other type would
					// raise a null reference here.
					if ((elem as OleDbBaseDataObject).IsDirty)
						return true;
				}
				return false;
			}
		}
		#endregion

        #region Methods
		/// <summary>
		/// Load all data object records from the database
		/// </summary>
		/// <returns>true if we found some records.</returns>
		public bool Load()
        {
            OleDbDataReader reader=null;     
			String cmdText=String.Format("Select * From {0} {1}",_tableName,_defaultOrderBy);
			reader=((OleDbCommand)PrepareTextCommand(cmdText)).ExecuteReader();
			return base.ProcessReader(reader);
		}

		/// <summary>
		/// Load the data object record having the given unique key
		/// </summary>
		/// <returns>true if the input record is found.</returns>
		public bool Load(int parameterID)
        {
			String sql="Select * from {0} where {1}={2}";
			// The key is an integer, so formatting it into the SQL text cannot break the
			// statement.
			sql=string.Format(sql,_tableName,PersistentFCParameter.FIELD_PARAMETERID,parameterID.ToString());
			OleDbCommand cmd=(OleDbCommand)PrepareTextCommand(sql);
			return(ProcessDataReader(cmd.ExecuteReader()));
		}

		/// <summary>
		/// Delete the record, given unique key from the table <see cref="Obtaza.PrideLia.Franchise.PersistentObjects.PersistentFCParameter" />
		/// </summary>
		public void Delete(int parameterID)
        {
			String sql="Delete from {0} where {1}={2}";
			sql=String.Format(sql,_tableName,PersistentFCParameter.FIELD_PARAMETERID,parameterID.ToString());
			OleDbCommand cmd=(OleDbCommand)PrepareTextCommand(sql);
			// This deletes straight from the table, without going through any loaded element or
			// changing its state.
			cmd.ExecuteNonQuery();
		}

		private bool ProcessDataReader(OleDbDataReader reader)
		{
			// A load that finds no record either throws or returns false, chosen by the
			// collection's no-data setting.
			if (!base.ProcessReader(reader))
			{
				if (_throwNoDataException)
					throw new AvLoadFailedException(_tableName);
				else
					return false;
			}
			return true;
		}
        #endregion
		#region Overriden methods
		/// <summary>
		/// Add a new data row bound to the server and marked as added
		/// </summary>
		/// <returns>a data row instance</returns>
		protected override object AddNewCore()
		{
			// A new element shares the collection's server and is marked as added, so its Update
			// issues an insert.
			IOleDbPersistentObject obj=(IOleDbPersistentObject)base.AddNewCore();	
			obj.DBServer=_server;
			obj.RowState=DataRowState.Added;
			return obj;
		}
		#endregion
	}
}
