using System.Data;
using System.Data.OleDb;
using Obtaza.CodeBase;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.COVelmeria.PersistentObjects
{
	/// <summary>
	/// General collection definition for use by the derived class(es).
	/// </summary>
	public class PersistentNLBudgetInfoCollection<T> : OleDbBaseDataObjectCollection<T> 
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="PersistentNLBudgetInfoCollection{T}"/> class.
		/// </summary>
		/// <param name="serverConnection">The server connection.</param>
		public PersistentNLBudgetInfoCollection(global::Obtaza.Data.Core.OleDbServerConnection serverConnection): base(serverConnection)
		{
			_tableName = "NLBudgetInfo";
		}

		/// <summary>
		/// Gets the first object in the Collection.
		/// </summary>
		/// <value><para><see langword="null"/> if there are no objects currently in the Collection.</para></value>
		public T First
		{
			get
			{
				// An empty collection returns default(T), which is null for reference types,
				// rather than throwing.
				if(base.Items.Count == 0)
					return default(T);
				return base.Items[0];
			}
		}

		/// <summary>
		/// Determines whether any of the objects within the Collection are dirty.
		/// </summary>
		/// <value><see langword="true"/> if one or more objects are dirty; otherwise <see langword="false"/>.</value>
		public bool IsDirty
		{
			get
			{				
				foreach(T o in this)
				{
					// The double cast through object is needed because T has no constraint. An
					// item that is not an OleDbBaseDataObject throws InvalidCastException here.
					if(((OleDbBaseDataObject)(object)o).IsDirty)
						return true;
				}
				return false;
			}
		}

		public bool Load()
		{
			OleDbDataReader reader = null;
			// Unlike Load(int), an empty table returns false here whatever the no-data flag says.
			reader = (OleDbDataReader)((OleDbCommand)base.PrepareTextCommand(string.Format("Select * From {0} {1}", this._tableName, this._defaultOrderBy))).ExecuteReader();
			return base.ProcessReader(reader);
		}

		public bool Load(int budgetInfoID)
		{
			string sql = "Select * from {0} where {1}={2}";
			// The id is an int, so the formatted text holds only digits and an optional minus
			// sign.
			sql = string.Format(sql, this._tableName, "BudgetInfoID", budgetInfoID.ToString());

			OleDbCommand cmd = (OleDbCommand)base.PrepareTextCommand(sql);
			return ProcessDataReader(cmd.ExecuteReader());
		}

		public void Delete(int budgetInfoID)
		{
			string sql = "Delete from {0} where {1}={2}";
			sql = string.Format(sql, this._tableName, "BudgetInfoID", budgetInfoID.ToString());

			((OleDbCommand)base.PrepareTextCommand(sql)).ExecuteNonQuery();
		}

		private bool ProcessDataReader(OleDbDataReader reader)
		{
			if(!base.ProcessReader(reader))
			{
				// With the flag off, a lookup that finds no row returns false instead of throwing.
				if (this._throwNoDataException)
					throw new AvLoadFailedException(_tableName);
				else
					return false;
			}
			return true;
		}

		protected override object AddNewCore()
		{
			IOleDbPersistentObject item = (IOleDbPersistentObject)base.AddNewCore();
			item.DBServer = this._server;
			// New items start as Added so that their Update issues an insert rather than an
			// update.
			item.RowState = DataRowState.Added;
			return item;
		}
	}
}
