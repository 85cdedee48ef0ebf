// Stands in for the SDO COM library of Sage 50 Accounts v28 (SageDataObject280): the budgets and
// actuals by nominal code, department, financial year and period.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Odbc;

namespace SageDataObject280
{
    /// <summary>The budget and actual of one nominal code and department in one period (1 = first month).</summary>
    public class FinBudget
    {
        public string NominalRefn { get; internal set; }
        public int DepartmentID { get; internal set; }
        public int Year { get; internal set; }
        public int Period { get; internal set; }
        public double Actual { get; internal set; }
        public double Budget { get; internal set; }
    }

    /// <summary>Every budget of the company, read when created.</summary>
    public class FinBudgets : IEnumerable<FinBudget>
    {
        private readonly List<FinBudget> _budgets = new List<FinBudget>();

        internal FinBudgets(WorkSpace workSpace)
        {
            DataTable rows = new DataTable();
            using (OdbcDataAdapter adapter = new OdbcDataAdapter("SELECT * FROM financial_budget ORDER BY year, period, account_ref, analysis_id", workSpace.Connection))
                adapter.Fill(rows);
            foreach (DataRow row in rows.Rows)
            {
                _budgets.Add(new FinBudget
                {
                    NominalRefn = Convert.ToString(row["account_ref"]),
                    DepartmentID = Convert.ToInt32(row["analysis_id"]),
                    Year = Convert.ToInt32(row["year"]),
                    Period = Convert.ToInt32(row["period"]),
                    Actual = Convert.ToDouble(row["actual"]),
                    Budget = Convert.ToDouble(row["budget"])
                });
            }
        }

        public IEnumerator<FinBudget> GetEnumerator()
        {
            return _budgets.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }
}
