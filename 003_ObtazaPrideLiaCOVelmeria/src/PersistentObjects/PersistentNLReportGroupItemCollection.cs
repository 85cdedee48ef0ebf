/*
 * Loads and deletes NLReportGroupItem rows as a generic collection built on
 * OleDbBaseDataObjectCollection. Reading goes through the base's PrepareTextCommand and
 * ProcessReader. Deleting by key also removes the matching NLReportGroupItemRange rows. Items
 * created through AddNewCore are tied to the collection's server and marked Added, so their own
 * Update inserts them.
 */
using Obtaza.Data.Core;
using System;
using System.Data;
using System.Data.OleDb;
using System.Linq;
using Obtaza.CodeBase.ExtensionMethods;

namespace Obtaza.PrideLia.COVelmeria.PersistentObjects
{
    public class PersistentNLReportGroupItemCollection<T> : OleDbBaseDataObjectCollection<T>
    {
        #region Constructors & Destructors
        public PersistentNLReportGroupItemCollection(OleDbServerConnection serverConnection) : base(serverConnection)
        {
            _tableName = "NLReportGroupItem";
        }
        #endregion

		#region Properties
        /// <summary>
        /// First (Will return null) if collection is empty
        /// </summary>
        public T First
        {
            get
            {
                if (Items.Count == 0)
                {
                    return default(T);
                }
                else
                {
                    return Items[0];
                }
            }
        }
		/// <summary>
		/// Returns true at the first element that reports itself dirty. An empty collection returns
		/// false.
		/// </summary>
		public bool IsDirty
		{
			get
			{
                foreach (T obj in this)
				{
                    OleDbBaseDataObject persistentObj = (object)obj as OleDbBaseDataObject;
                    if (persistentObj.IsDirty)
					{
						return true;
					}
				}

				return false;
			}
		}		
		#endregion

		#region Public Methods
		/// <summary>
		/// Loads every row in _defaultOrderBy order. It returns ProcessReader's result directly, so
		/// an empty table gives false and never raises AvLoadFailedException.
		/// </summary>
		public bool Load()
		{
			OleDbDataReader reader = null;
			reader = ((OleDbCommand)this.PrepareTextCommand(string.Format("Select * From {0} {1}", _tableName, _defaultOrderBy))).ExecuteReader();
			return ProcessReader(reader);
		}
		
		
		/// <summary>
		/// The key is formatted into the SQL text. Unlike Load(), a failed read can throw when
		/// _throwNoDataException is set.
		/// </summary>
		public bool Load(int reportGroupItemID)
		{
			string sql = "Select * from {0} where {1}={2}";
			sql = String.Format(sql, this._tableName, PersistentNLReportGroupItem.FIELD_REPORTGROUPITEMID, reportGroupItemID.ToString());
			OleDbCommand cmd = (OleDbCommand)this.PrepareTextCommand(sql);
			return ProcessDataReader(cmd.ExecuteReader());
		}
		
		public void Delete(int reportGroupItemID)
		{
			// The NLReportGroupItemRange rows that join to the item are deleted first, then the
			// item itself. Both commands go through PrepareTextCommand separately.
			string sql = "delete b.* from {0} a, {1} b where\ta.{2} = b.{3} and a.{4} = {5}";
			sql = String.Format(sql, "[NLReportGroupItem]", "[NLReportGroupItemRange]", "ReportGroupItemID", "ReportGroupItemID", "ReportGroupItemID", reportGroupItemID );
			OleDbCommand cmd = (OleDbCommand)this.PrepareTextCommand(sql);
			cmd.ExecuteNonQuery();

			sql = "Delete from {0} where {1}={2}";
			sql = String.Format(sql, this._tableName, PersistentNLReportGroupItem.FIELD_REPORTGROUPITEMID, reportGroupItemID.ToString());
			cmd = (OleDbCommand)this.PrepareTextCommand(sql);
			cmd.ExecuteNonQuery();
		}

		#endregion

		#region Private Methods
		private bool ProcessDataReader(OleDbDataReader reader)
		{
			// When ProcessReader reports no data, this either throws AvLoadFailedException or
			// returns false, depending on _throwNoDataException.
			if (!ProcessReader(reader))
			{
				if (_throwNoDataException)
				{
					throw new AvLoadFailedException(_tableName);
				}

				return false;
			}

			return true;
		}
		#endregion

		/// <summary>
		/// New items receive the collection's server and the Added state, so their first Update
		/// takes the INSERT path.
		/// </summary>
		protected override Object AddNewCore() 
		{
			IOleDbPersistentObject obj = (IOleDbPersistentObject)base.AddNewCore();

			obj.DBServer = _server;
			obj.RowState = System.Data.DataRowState.Added;

			return obj;
		}
    }
}
