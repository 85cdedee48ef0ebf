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
	/// This is a collection class for SysParameter items
	///</summary>
	public class SysParameters : PersistentSysParameterCollection<SysParameter>
	{
		/// <summary>
		/// The constructor for this class
		/// </summary>
		public SysParameters() : base (Component.DataServer)
		{
		}//SysParameters

		/// <summary>
		/// Method adds a new row to the collection and sets its 
		/// default values before returning it as an object.
		/// </summary>
		/// <returns>SysParameter business object</returns>
		protected override object AddNewCore()
		{
			SysParameter newSysParameter = (SysParameter)base.AddNewCore();
			newSysParameter.RowState = DataRowState.Added;
            // Defaults are set after RowState, so the new row is already Added when they are
            // applied.
            newSysParameter.SetDefaults();
			return newSysParameter;
		}

        /// <summary>
        /// This overload static method provides access to this single item
        /// </summary>
        /// <returns>A reference to a business object return from the database</returns>
        public static SysParameter Fetch()
        {
            SysParameters items = new SysParameters();
            // Returns the first row only, or null when the table holds no parameters.
            if (items.Load())
                return items.First;
            else
                return null;
        }
    }// SysParameters
}
