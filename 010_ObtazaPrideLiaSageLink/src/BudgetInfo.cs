/*
 * Holds one nominal code's actual and budget figures for one period, with BudgetInfos as a plain
 * typed list of them. Values arrive as doubles and are stored as decimals.
 */
using System;
using System.Collections.Generic;

using Obtaza.SageLink;
using Obtaza.Data;

using Obtaza.Diagnostics;
using Obtaza.Diagnostics.Logging;

namespace Obtaza.PrideLia.SageLink
{
    public class BudgetInfos : List<BudgetInfo>
    {
        public BudgetInfos()
            : base()
        { }
    }

    public class BudgetInfo
    {
        #region Fields


        private string _nominalCode;
        private int _period;
        private decimal _actual;
        private decimal _budget;
        
        #endregion

        public string NominalCode
        {
            get { return _nominalCode; }
            set { _nominalCode = value; }
        }
        public int Period
        {
            get { return _period; }
            set { _period = value; }
        }
        public decimal Actual
        {
            get { return _actual; }
            set { _actual = value; }
        }
        public decimal Budget
        {
            get { return _budget; }
            set { _budget = value; }
        }
        #region Construtor
        /// <summary>
        /// No input is checked: nominalCode may be null and period takes any int. Convert.ToDecimal
        /// rounds a double to at most 15 significant digits, so 0.1 becomes exactly 0.1m. It throws
        /// OverflowException for NaN, infinity or values outside the decimal range.
        /// </summary>
        public BudgetInfo(string nominalCode, int period, double actual, double budget)
        {
            _nominalCode = nominalCode;
            _period = period;
            _actual = Convert.ToDecimal(actual);
            _budget = Convert.ToDecimal(budget);
        }
        #endregion
    }
}
