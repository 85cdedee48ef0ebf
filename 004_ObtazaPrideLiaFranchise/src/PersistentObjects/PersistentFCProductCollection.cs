/*
 * Generic collection over the FCProduct table. Load reads every row, or one row by ProductID.
 * Delete removes a row by ProductID directly in the database. AddNewCore gives each new item the
 * collection's server and the Added state, marking it for insertion.
 */
using System;
using System.Data;
using System.Data.OleDb;

using Obtaza.CodeBase;
using Obtaza.CodeBase.Logging;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.Franchise.PersistentObjects
{
	public class PersistentFCProductCollection<T> : OleDbBaseDataObjectCollection<T>
	{
		
		#region constructors
		public PersistentFCProductCollection(OleDbServerConnection serverConnection) : base(serverConnection)
		{
			_tableName = "FCProduct";
		}
		#endregion

		#region properties
		
		public T First
		{
			get
			{
				// An empty collection yields default(T) rather than throwing.
				if (Items.Count == 0)
				{
					return default(T);
				}
				return Items[0];
			}
		}

		public bool IsDirty
		{
			get
			{
				foreach (T item in this)
				{
					// Items must derive from OleDbBaseDataObject; for any other item the as cast
					// yields null and the IsDirty read throws.
					if ((item as OleDbBaseDataObject).IsDirty)
					{
						return true;
					}
				}
				return false;
			}
		}
		#endregion 

		
		#region public methods

		
		public bool Load()
		{
			OleDbDataReader reader = null;

			reader = (OleDbDataReader)PrepareTextCommand(String.Format("Select * From {0} {1}", _tableName, _defaultOrderBy)).ExecuteReader();

			return base.ProcessReader(reader);
		}
		
		public bool Load(int productID)
		{
			string sql = "Select * from {0} where {1}={2}";
			sql = String.Format(sql, _tableName, "ProductID", productID.ToString());
			OleDbCommand sqlComm = (OleDbCommand)base.PrepareTextCommand(sql);

			// When no row matches, this throws AvLoadFailedException if _throwNoDataException is
			// set, and otherwise returns false.
			return ProcessDataReader(sqlComm.ExecuteReader());
		}
		
		public void Delete(int productID)
		{
			string sql = "Delete from {0} where {1}={2}";
			// Runs straight against the database, so items already loaded into this collection are
			// left as they are.
			sql = String.Format(sql, _tableName, "ProductID", productID.ToString());
			((OleDbCommand)base.PrepareTextCommand(sql)).ExecuteNonQuery();
		}

		#endregion

		#region private methods
		private bool ProcessDataReader(OleDbDataReader reader)
		{
			if (!base.ProcessReader(reader))
			{
				if (_throwNoDataException)
				{
					throw new AvLoadFailedException(_tableName);
				}
				else
				{
					return false;
				}
			}
			return true;
		}
		#endregion

		/// <summary>
		/// Creates a new instance of a Data Object and marks it as added
		/// </summary>
		protected override object AddNewCore()
		{
			IOleDbPersistentObject obj = (IOleDbPersistentObject)base.AddNewCore();
			obj.DBServer = _server;
			obj.RowState = DataRowState.Added;
			return obj;
		}

	}
}
