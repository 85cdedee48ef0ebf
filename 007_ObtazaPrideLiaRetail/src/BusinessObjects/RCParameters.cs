/*
 * Loads the settings collection over the shared DataServer or a given connection; Fetch returns
 * its first row, or null when nothing loads. A new row is marked Added, gets the VPN and cash
 * defaults, and gets a start date on the first day of the previous month.
 */
using System;
using System.Data;
using Obtaza.Data.Core;
using static SageL50Shell.Core.Component;

namespace Obtaza.PrideLia.Retail.BusinessObjects
{
    public class RCParameters : PersistentObjects.PersistentRCParameterCollection<RCParameter>
    {
        #region Constructors
        public RCParameters()
            : base(DataServer)
        {
        }

        public RCParameters(OleDbServerConnection connection)
            : base(connection)
        {
        }
        #endregion

        protected override object AddNewCore()
        {
            var parameter = (RCParameter)base.AddNewCore();
            // Setting Added makes the later Update insert this row instead of updating it.
            parameter.RowState = DataRowState.Added;

            parameter.McDVPNSetDefaults();

            DateTime date = DateTime.Today;
            // AddMonths handles the year boundary, so any day in January gives the first of
            // December of the previous year.
            date = date.AddMonths(-1);
            parameter.StartDate = new DateTime(date.Year, date.Month, 1);

            return parameter;
        }
        #region Public Methods
        public static RCParameter Fetch()
        {
            var parameters = new RCParameters();
            if (parameters.Load())
                return parameters.First;

            return null;
        }
        #endregion
    }
}
