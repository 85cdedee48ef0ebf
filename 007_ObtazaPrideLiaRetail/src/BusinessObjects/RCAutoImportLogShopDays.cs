/*
 * Collection of per-day log rows for a shop log, loaded by AutoImportLogShopID and ordered by
 * AutoImportLogShopDayID, on either the shell's shared data server or a supplied connection.
 */
#region Imports

using System.Data;
using Obtaza.PrideLia.Retail.PersistentObjects;

#endregion

namespace Obtaza.PrideLia.Retail.BusinessObjects
{
	public class RCAutoImportLogShopDays : PersistentRCAutoImportLogShopDayCollection<RCAutoImportLogShopDay>
	{
		#region Construction

		public RCAutoImportLogShopDays() : base(SageL50Shell.Core.Component.DataServer) { }

		public RCAutoImportLogShopDays(Obtaza.Data.Core.OleDbServerConnection connection) : base(connection) { }

		#endregion

		#region Override

		protected override object AddNewCore()
		{
			// New items are marked Added as soon as they are created, before any field is set.
			var log = (RCAutoImportLogShopDay)base.AddNewCore();
			log.RowState = DataRowState.Added;
			return log;
		}

		#endregion

		#region Load

		public bool LoadByLogShopID(int autoImportLogShopID)
		{
			string sql = string.Format("select * from {0} where {1}={2} order by {3}", _tableName, "AutoImportLogShopID", autoImportLogShopID, "AutoImportLogShopDayID");
			return Load(PrepareTextCommand(sql));
		}

		#endregion
	}
}
