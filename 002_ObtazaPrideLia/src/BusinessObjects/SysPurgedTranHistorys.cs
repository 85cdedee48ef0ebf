using System.Windows.Forms;
using System.Data;
using System.Data.OleDb;

using Obtaza.CodeBase;
using Obtaza.Windows.Forms;
using Obtaza.Data.Core;
using Obtaza.PrideLia.PersistentObjects;
using SageL50Shell.Core;

namespace Obtaza.PrideLia.BusinessObjects
{
	///<summary>
	/// This is a collection class for SysPurgedTranHistory items
	///</summary>
	public class SysPurgedTranHistorys : PersistentSysPurgedTranHistoryCollection<SysPurgedTranHistory>
	{
		/// <summary>
		/// The constructor for this class
		/// </summary>
		public SysPurgedTranHistorys() : base (Component.DataServer)
		{
		}//SysPurgedTranHistorys

		/// <summary>
		/// Method adds a new row to the collection and sets its 
		/// default values before returning it as an object.
		/// </summary>
		/// <returns>SysPurgedTranHistory business object</returns>
		protected override object AddNewCore()
		{
			SysPurgedTranHistory newSysPurgedTranHistory = (SysPurgedTranHistory)base.AddNewCore();
			newSysPurgedTranHistory.RowState = DataRowState.Added;
			return newSysPurgedTranHistory;
		}

        /// <summary>
        /// Newest entries come first, assuming PurgedTranHistoryID grows as rows are added.
        /// </summary>
        public bool Load() {
            string sql = "select * from {0} order by {1} desc";
            sql = string.Format(sql, PersistentSysPurgedTranHistory.TABLE_NAME, "PurgedTranHistoryID");

            // This goes through the base Load(command), not the keyed Load.
            return base.Load(PrepareTextCommand(sql));
        }
    }// SysPurgedTranHistorys
}
