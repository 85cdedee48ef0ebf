// Stands in for the SDO COM library of Sage 50 Accounts v28 (SageDataObject280): the engine, its
// workspace and the enumerations the add-on uses. The company data is the PostgreSQL database of
// stubs/Sage/start-company.sh, reached through the ODBC driver name of stubs/Sage/odbcinst.ini.
using System;
using System.Data.Odbc;

namespace SageDataObject280
{
    /// <summary>Modes of <see cref="AccessData.Open"/>.</summary>
    public enum OpenMode
    {
        sdoRead = 1
    }

    /// <summary>Values of the BUDGETING_TYPE field of <see cref="SetupData"/>.</summary>
    public enum BudgetingType
    {
        sdoDepartmentAndNominal = 1
    }

    /// <summary>The last error the engine met.</summary>
    public class SDOError
    {
        private readonly string _text;

        internal SDOError(string text)
        {
            _text = text;
        }

        public string Text
        {
            get { return _text; }
        }
    }

    /// <summary>The engine: hands out workspaces and keeps the last error of any of them.</summary>
    public class SDOEngine
    {
        private SDOError _lastError = new SDOError(string.Empty);

        public SDOError LastError
        {
            get { return _lastError; }
        }

        /// <summary>Creates a workspace, not yet connected to a company.</summary>
        public WorkSpace CreateWorkSpace()
        {
            return new WorkSpace(this);
        }

        internal void SetLastError(string text)
        {
            _lastError = new SDOError(text);
        }
    }

    /// <summary>A login to one company; creates the data objects that read and post its ledgers.</summary>
    public class WorkSpace
    {
        #region Fields
        private readonly SDOEngine _engine;
        private OdbcConnection _connection;
        #endregion

        internal WorkSpace(SDOEngine engine)
        {
            _engine = engine;
        }

        internal SDOEngine Engine
        {
            get { return _engine; }
        }

        internal OdbcConnection Connection
        {
            get
            {
                if (_connection == null)
                    throw new InvalidOperationException("The workspace is not connected to a company.");
                return _connection;
            }
        }

        #region Methods
        /// <summary>
        /// Logs into the company whose data folder is <paramref name="dataPath"/> (an ACCDATA folder).
        /// False, with the reason in the engine's LastError, when the login is refused.
        /// </summary>
        public bool Connect(string dataPath, string userName, string password)
        {
            Disconnect();
            OdbcConnection connection = new OdbcConnection(string.Format(
                "DRIVER={{Sage Line 50 v28}};DIR={0};UID={1};PWD={2};", dataPath, userName.ToLower(), password));
            try
            {
                connection.Open();
            }
            catch (OdbcException ex)
            {
                _engine.SetLastError(ex.Message);
                return false;
            }
            _connection = connection;
            return true;
        }

        public void Disconnect()
        {
            if (_connection != null)
                _connection.Close();
            _connection = null;
        }

        /// <summary>Creates the data object of the given name (NominalRecord, TransactionPost ...).</summary>
        public dynamic CreateObject(string name)
        {
            switch (name)
            {
                case "AccessData": return new AccessData(this);
                case "BankRecord": return new BankRecord(this);
                case "DepartmentData": return new DepartmentData(this);
                case "NominalRecord": return new NominalRecord(this);
                case "PurchaseRecord": return new PurchaseRecord(this);
                case "SalesRecord": return new SalesRecord(this);
                case "SetupData": return new SetupData(this);
                case "TaxCodeData": return new TaxCodeData(this);
                case "TransactionPost": return new TransactionPost(this);
                default: throw new ArgumentException(string.Format("Unknown data object: {0}", name), "name");
            }
        }

        /// <summary>Reads the budgets and actuals by nominal code, department, year and period.</summary>
        public FinBudgets CreateFinancialBudgets()
        {
            return new FinBudgets(this);
        }

        /// <summary>Runs a query with ? parameters and returns its first value (null when no row).</summary>
        internal object Scalar(string sql, OdbcTransaction transaction, params object[] values)
        {
            using (OdbcCommand command = new OdbcCommand(sql, Connection, transaction))
            {
                foreach (object value in values)
                    command.Parameters.AddWithValue("?", value);
                return command.ExecuteScalar();
            }
        }
        #endregion
    }
}
