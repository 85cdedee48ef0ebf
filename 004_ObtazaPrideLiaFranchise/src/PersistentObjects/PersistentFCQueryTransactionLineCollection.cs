/*
 * Loads, deletes and creates FCQueryTransactionLine rows through the base collection's command and
 * reader helpers. Items are cast to OleDbBaseDataObject and IOleDbPersistentObject, so T must be
 * usable as both. AddNewCore stamps each new item with the server and the Added state, so the
 * item's own Update performs an insert.
 */
using System;
using System.Data;
using System.Data.OleDb;

using Obtaza.Data.Core;
using Obtaza.CodeBase;

namespace Obtaza.PrideLia.Franchise.PersistentObjects
{
	public class PersistentFCQueryTransactionLineCollection<T> : OleDbBaseDataObjectCollection<T>
	{
		public PersistentFCQueryTransactionLineCollection(OleDbServerConnection serverConnection)
			:base(serverConnection)
		{
			_tableName = "FCQueryTransactionLine";
		}
		public T First
		{ 
			get 
			{ 
				// An empty collection yields default(T), which is null for reference types,
				// instead of throwing.
				if ( base.Items.Count == 0 ) return default(T);
				return base.Items[0];
			} 
		}

		//********************************************************
		// Check if object is dirty and need to be updated 
		//********************************************************
		public bool IsDirty
		{
			get
			{
				// The loop stops at the first dirty item; an empty collection reports false.
				foreach ( T item in this)
				{
					if ( ((object)item as OleDbBaseDataObject).IsDirty )
					{
						return true;
					}
				}
				return false;
			}
		}

		
		
		//********************************************************
		// Load all records
		//********************************************************
		public bool Load()
		{
			OleDbDataReader reader = null;
			// The ProcessReader result is returned as is, so unlike Load(int) this overload never
			// throws AvLoadFailedException when no rows come back.
			reader = PrepareTextCommand("Select * From " +_tableName +" "+_defaultOrderBy).ExecuteReader();
			return ProcessReader(reader);
		}   

		//********************************************************
		// Load specific collections
		//********************************************************
		public bool Load(int queryTransactionLineID)
		{
		string sql = "Select * from {0} where {1}={2}";
			sql = String.Format(sql,_tableName
				,PersistentFCQueryTransactionLine.FIELD_QUERYTRANSACTIONLINEID,queryTransactionLineID.ToString());
			OleDbCommand cmd = PrepareTextCommand(sql);
			return ProcessDataReader(cmd.ExecuteReader());
		}
		
		
		//********************************************************
		// Delete Object given queryTransactionLineID.
		//********************************************************
		public void Delete(int queryTransactionLineID)
		{
			string sql = "Delete from {0} where {1}={2}";
			sql = String.Format(sql,_tableName
				,PersistentFCQueryTransactionLine.FIELD_QUERYTRANSACTIONLINEID,queryTransactionLineID.ToString());
			// The row is deleted at once, and this method does not itself remove any loaded item
			// with that key from the collection.
			PrepareTextCommand(sql).ExecuteNonQuery();
		}

		#region private methods
		private bool ProcessDataReader(OleDbDataReader reader)
		{
			if ( !ProcessReader(reader) )
			{
				// When _throwNoDataException is set, an empty result becomes an
				// AvLoadFailedException instead of a false return.
				if ( _throwNoDataException )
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

		//********************************************************
		// Add new object 
		//********************************************************
		protected override object AddNewCore()
		{
			IOleDbPersistentObject item = (IOleDbPersistentObject)base.AddNewCore();
			item.DBServer = _server;
			// The Added state sends the item's later Update down the INSERT branch.
			item.RowState = DataRowState.Added;
			return item; 
		}
	}
}
