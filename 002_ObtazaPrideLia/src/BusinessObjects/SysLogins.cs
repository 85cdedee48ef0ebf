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
	/// This is a collection class for SysLogin items
	///</summary>
	public class SysLogins : PersistentSysLoginCollection<SysLogin>
	{
		/// <summary>
		/// The constructor for this class
		/// </summary>
		public SysLogins() : base (Component.DataServer)
		{
		}//SysLogins

		/// <summary>
		/// Method adds a new row to the collection and sets its 
		/// default values before returning it as an object.
		/// </summary>
		/// <returns>SysLogin business object</returns>
		protected override object AddNewCore()
		{
			SysLogin newSysLogin = (SysLogin)base.AddNewCore();
			newSysLogin.RowState = DataRowState.Added;
			return newSysLogin;
		}

        /// <summary>
        /// Overload method loads a single item from the database.
        /// </summary>
        /// <param name="userName">the user of the login to load</param>
        /// <param name="hostName">the host of the login to load</param>
        /// <returns>True if successful</returns>
        public bool Load(string userName, string hostName)
        {
            // The values are sent as OLE DB positional parameters, so the two AddWithValue calls
            // must keep this order.
            string sql = "select * from {0} where {1}=? and {2}=?";
            sql = string.Format(sql, PersistentSysLogin.TABLE_NAME, PersistentSysLogin.FIELD_USERNAME,
                PersistentSysLogin.FIELD_LOGINHOST);

            OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(sql);
            // A null argument becomes an empty string, so the query never binds a null.
            cmd.Parameters.AddWithValue(PersistentSysLogin.FIELD_USERNAME, userName ?? string.Empty);
            cmd.Parameters.AddWithValue(PersistentSysLogin.FIELD_LOGINHOST, hostName ?? string.Empty);

            return base.Load(cmd);
        }
        
        /// <summary>
        /// This overload static method provides access to this single item
        /// </summary>
        /// <returns>A reference to a business object return from the database</returns>
        public static SysLogin Fetch(string userName, string hostName)
        {
            SysLogins items = new SysLogins();
            // Returns null when no row matches; otherwise returns the first matching row.
            if (items.Load(userName, hostName))
                return items.First;
            else
                return null;
        }

        /// <summary>
        /// This overload returns the first item found by the default load.
        /// </summary>
        public static SysLogin Fetch() {
            SysLogins items = new SysLogins();
            // Returns the first row in the default order, or null when the table is empty.
            if (items.Load())
                return items.First;
            else
                return null;
        }
    }// SysLogins
}
