/*
 * Collection of shop log rows for one import run, loaded by AutoImportID in ConnectionStarted
 * order, with HasFailures telling whether any row it holds is in Failure status.
 */
#region Imports

using System.Data;
using Obtaza.PrideLia.Retail.DTS;
using Obtaza.PrideLia.Retail.PersistentObjects;

#endregion

namespace Obtaza.PrideLia.Retail.BusinessObjects
{
	public class RCAutoImportLogShops : PersistentRCAutoImportLogShopCollection<RCAutoImportLogShop>
	{
		#region Construction

		public RCAutoImportLogShops() : base(SageL50Shell.Core.Component.DataServer) { }

		public RCAutoImportLogShops(Obtaza.Data.Core.OleDbServerConnection connection) : base(connection) { }

		#endregion

		#region Override

		protected override object AddNewCore()
		{
			var log = (RCAutoImportLogShop)base.AddNewCore();
			log.RowState = DataRowState.Added;
			return log;
		}

		#endregion

		#region Load

		public bool LoadByLogID(int autoImportLogID)
		{
			// Ordering by ConnectionStarted lists shops in the order they were processed.
			string sql = string.Format("select * from {0} where {1}={2} order by {3}", _tableName, "AutoImportID", autoImportLogID, "ConnectionStarted");
			return Load(PrepareTextCommand(sql));
		}

		#endregion

		/// <summary>
		/// Scans only the items in memory; an empty collection reports false.
		/// </summary>
		public bool HasFailures
		{
			get
			{
				foreach (var item in this)
				{
					if (item.Status == AutoImportLogStatusEnum.Failure) return true;
				}
				return false;
			}
		}
	}
}
