/*
 * Collection of FCParameter rows bound to the shared DataServer. Rows added through the collection
 * are marked Added. Fetch loads the collection and returns its first row, or null when Load
 * reports failure.
 */
using System.Data;

using Obtaza.PrideLia.Franchise.BusinessObjects;
using static SageL50Shell.Core.Component;

namespace Obtaza.PrideLia.Franchise.BusinessObjects
{
	public class FCParameters : PersistentObjects.PersistentFCParameterCollection<FCParameter>
	{
		public FCParameters() : base(DataServer) { }

        protected override object AddNewCore()
        {
            FCParameter item = (FCParameter)base.AddNewCore();
            item.RowState = DataRowState.Added;
            return item;
        }

        /// <summary>
        /// Used for Set Up tasks.
        /// </summary>
        public static FCParameter Fetch()
        {
            // The settings are read as one record: only First is returned and any further rows are
            // ignored.
            FCParameters items = new FCParameters();
            if (items.Load())
                return items.First;
            else
                return null;
        }
	}
}
