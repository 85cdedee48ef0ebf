/*
 * Collection of import run logs, with queries that return the most recent runs by descending
 * AutoImportID.
 */
#region Imports

using System.Data;
using Obtaza.PrideLia.Retail.PersistentObjects;

#endregion

namespace Obtaza.PrideLia.Retail.BusinessObjects
{
	public class RCAutoImportLogs : PersistentRCAutoImportLogCollection<RCAutoImportLog>
	{
		#region Construction

		public RCAutoImportLogs() : base(SageL50Shell.Core.Component.DataServer) { }

		public RCAutoImportLogs(Obtaza.Data.Core.OleDbServerConnection connection) : base(connection) { }

		#endregion

		#region Override

		protected override object AddNewCore()
		{
			var log = (RCAutoImportLog) base.AddNewCore();
			log.RowState = DataRowState.Added;
			return log;
		}

		#endregion

		#region Load

		public bool LoadLast()
		{
			return LoadLast(100);
		}

		public bool LoadLast(int top)
		{
			// Only rows with StatusID above 1 are returned, newest AutoImportID first; LoadLast()
			// applies a limit of 100.
			var sql = "select top {0} * from {1} where {2} > 1 order by {3} desc";
			return Load(PrepareTextCommand(string.Format(sql, top, _tableName, "StatusID", "AutoImportID")));
		}

		public static RCAutoImportLog GetLast()
		{
			// Uses the default shared data server, not a parallel connection; returns null when no
			// matching run exists.
			var logs = new RCAutoImportLogs();
			if (logs.LoadLast(1))
			{
				return logs.First;
			}
			return null;
		}

		#endregion
	}
}
