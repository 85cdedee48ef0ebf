using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Data;
using System.ComponentModel;

using Obtaza.PrideLia.COVelmeria;
using Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects;
using Obtaza.Windows.Forms;
using Obtaza.PrideLia.PersistentObjects;

namespace Obtaza.PrideLia.COVelmeria
{
	internal class PLReportServiceHelper
	{
		// destructured from criteria to save passing across many methods
		private ReportCriteria _criteria;
		private NLReportGroupItem _reportGroupItem;
		private NLBudgetInfos _budgetInfos;
		private NLBudgetInfos _budgetInfos_OverCutOff;

		private decimal _profitAndLossValue;

		public decimal ProfitAndLossValue
		{
			get { return _profitAndLossValue; }
		}

		public PLReportServiceHelper(ReportCriteria criteria, NLBudgetInfos budgetInfos, NLBudgetInfos budgetInfos_OverCutOff)
		{
			_criteria = criteria;
			_budgetInfos = budgetInfos;
			_budgetInfos_OverCutOff = budgetInfos_OverCutOff;
			// The linked P&L report is built once here, so BuildReport runs recursively on the
			// linked criteria before the balance sheet itself is filled in.
			_profitAndLossValue = GetBSProfitAndLossValue();
		}

		/// <summary>
		/// Retrieves the 'YTD' value for the P&L report attached to a Balance Sheet Report
		/// </summary>
		/// <returns></returns>
		private decimal GetBSProfitAndLossValue()
		{
			decimal val = 0;
			try
			{
				// Only a balance sheet needs this figure; every other report type gets 0 without
				// building the linked report.
				if (_criteria.NLReport.ReportType != ReportTypeEnum.BalanceSheet)
					return 0;
				if (_criteria.NLReport.LinkedPLReport == null)
					throw new Exception("No P&L Reports are attached to this balance sheet!");

				// The copy gets the linked P&L report, whose column and group lists are then
				// changed directly. Changes made here land on that linked report unless it is a
				// copy too.
				ReportCriteria plCriteria = _criteria.Copy();
				plCriteria.NLReport = _criteria.NLReport.LinkedPLReport;

				// clear all columns
				plCriteria.NLReport.Columns.Clear();

				// insert 1 column to handle YTD P&L Value
				NLReportColumn reportColumn = plCriteria.NLReport.Columns.AddNew();
				reportColumn.PeriodNo = 1;
				reportColumn.PeriodType = PeriodTypeEnumX.PeriodToDateYear;
				reportColumn.Title = "YTD";
				reportColumn.ValueType = ValueTypeEnum.Actual;
				reportColumn.ValueYearType = ValueYearEnum.Current;

				// insert 1 group to handle YTD P&L Value Grand Total
				NLReportGroup reportGroup = plCriteria.NLReport.Groups.AddNew();
				reportGroup.GroupName = "Final Balance";
				reportGroup.IsGrandTotal = true;
				// The high sort index is set so that, if groups are ordered by it, the grand-total
				// group comes after the report's own groups and collects the full year-to-date
				// total.
				reportGroup.SortIndex = 99999;

				RunTimeReport plReport = ReportService.BuildReport(plCriteria);

				foreach (DataRow row in plReport.ReportData.Rows)
				{
					// Only the row whose source is a grand-total group is read; if several match,
					// the last one wins. If none matches, the value stays 0.
					if (row["SourceObject"] != null && row["SourceObject"].GetType() == typeof(NLReportGroup)
						&& ((NLReportGroup)row["SourceObject"]).IsGrandTotal)
					{
						// The single column added above is the only one in the report, so its
						// title names the only value column in the table.
						val = Convert.ToDecimal(row[reportColumn.Title]);
					}
				}
			}
			catch (System.Exception exc)
			{
				MyMessageBox.ErrorBox(string.Format("The Profit and Loss Value could not be retrieved:{0}{0}{1}", Environment.NewLine, exc.Message));
			}
			return val;
		}

		/// <summary>
		/// Calculates all the column values for the current ReportGroupItem by filtering on budgetInfos
		/// </summary>
		/// <param name="reportGroupItem"></param>
		/// <param name="reportGroupItemRow"></param>
		/// <returns></returns>
		public bool CalculateColumnValues(NLReportGroupItem reportGroupItem, DataRow reportGroupItemRow)
		{
			decimal columnValue;
			NLBudgetInfos filteredBudgetInfos;
			bool hasValues = false;

			_reportGroupItem = reportGroupItem;

			foreach (NLReportColumn reportColumn in _criteria.NLReport.Columns)
			{
				columnValue = 0;

				if (reportColumn.PeriodType == PeriodTypeEnumX.PeriodToDateYear)
				{
					columnValue = 0;
				}
				// Do not want to process cost of sales and stocks until revenue (including credits) and debits have been added up
				if (reportColumn.PeriodType != PeriodTypeEnumX.CostOverSalesRatio && reportGroupItem.ItemType != ReportItemType.ProfitAndLoss)
				{
					filteredBudgetInfos = _budgetInfos.Filter(_reportGroupItem, reportColumn, _criteria.Department);
					foreach (NLBudgetInfo budgetInfo in filteredBudgetInfos)
					{
						if (_criteria.NLReport.ReportType == ReportTypeEnum.ProfitAndLoss)
							columnValue = columnValue + this.GetPLColumnValue(reportColumn, budgetInfo);
						else
							columnValue = columnValue + this.GetBSColumnValue(reportColumn, budgetInfo);
					}

					// For all-periods-to-date balance sheet columns, the actual amounts posted
					// after the cut-off period are taken off revenue/asset and cost/liability
					// items. Example: a balance of 500 with 120 posted after the cut-off shows 380
					// before the sign is applied.
					if (_criteria.NLReport.ReportType == ReportTypeEnum.BalanceSheet && reportColumn.ValueYearType == ValueYearEnum.AllPeriodsToDate)
					{
						decimal overCutOffTotal= 0;

						NLBudgetInfos filteredBudgetInfos_OverCutOff = _budgetInfos_OverCutOff.Filter_OverCutOff(_reportGroupItem, reportColumn, _criteria.Department);
						foreach (NLBudgetInfo budgetInfo in filteredBudgetInfos_OverCutOff)
						{
							overCutOffTotal = overCutOffTotal+budgetInfo.CurrentActual;
						}
						
						if(_reportGroupItem.ItemType == ReportItemType.RevenueAssets || _reportGroupItem.ItemType == ReportItemType.CostLiabilities)
							columnValue = columnValue - overCutOffTotal;
					}

					// The sign is applied to the summed value after the cut-off adjustment, not to
					// each transaction.
					columnValue = GetValueSigned(columnValue, reportColumn);

					// A row counts as having values only if some calculated column is non-zero
					// after signing. Returning false lets the caller drop the row when zero values
					// are hidden.
					if (columnValue != 0)
					{
						hasValues = true;
					}
				}

				reportGroupItemRow[reportColumn.Title] = columnValue;
			}

			// PROFITANDLOSS: we don't want to display an empty profit and loss column if there are no values
			if (reportGroupItem.ItemType == ReportItemType.ProfitAndLoss)
				return true;

			return hasValues;
		}

		private decimal GetBSColumnValue(NLReportColumn reportColumn, NLBudgetInfo transaction)
		{
			decimal columnValue = 0;

			// Balance sheet columns only report actuals. Budget and variance columns always give
			// 0.
			if (reportColumn.ValueType != ValueTypeEnum.Actual)
				return 0;

			// A BudgetTypeID of 0 picks the current, previous or balance amount from the same
			// record by the column's year type. Other records are only counted when their own Year
			// is the current or the previous financial year.
			if (transaction.BudgetTypeID == 0)
			{
				if (reportColumn.ValueYearType == ValueYearEnum.Current)
				{
					columnValue = columnValue + transaction.CurrentActual;
				}
				else if (reportColumn.ValueYearType == ValueYearEnum.Previous)
				{
					columnValue = columnValue + transaction.PreviousActual;
				}
				else if (reportColumn.ValueYearType == ValueYearEnum.AllPeriodsToDate)
				{
					columnValue = columnValue + transaction.Balance;
				}
			}
			else
			{
				if (reportColumn.ValueYearType == ValueYearEnum.Current && transaction.Year == SageService.FinancialYear)
					columnValue = columnValue + transaction.CurrentActual;
				else if (reportColumn.ValueYearType == ValueYearEnum.Previous && transaction.Year == (SageService.FinancialYear - 1))
					columnValue = columnValue + transaction.CurrentActual;
			}

			return columnValue;
		}

		/// <summary>
		/// Returns an unsigned column value
		/// </summary>
		/// <param name="reportColumn"></param>
		/// <param name="transaction"></param>
		/// <returns></returns>
		private decimal GetPLColumnValue(NLReportColumn reportColumn, NLBudgetInfo transaction)
		{
			decimal columnValue = 0;

			switch (reportColumn.ValueType)
			{
				case ValueTypeEnum.Actual:
					if (transaction.BudgetTypeID == 0)
					{
						if (reportColumn.ValueYearType == ValueYearEnum.Current)
						{
							columnValue = columnValue + transaction.CurrentActual;
						}
						else
						{
							columnValue = columnValue + transaction.PreviousActual;
						}
					}
					else
					{
						columnValue = columnValue + transaction.CurrentActual;
					}
					break;
				case ValueTypeEnum.Budget:
					if (transaction.BudgetTypeID == 0)
					{
						if (reportColumn.ValueYearType == ValueYearEnum.Current)
						{
							columnValue = columnValue + transaction.CurrentBudget;
						}
						else
						{
							columnValue = columnValue + transaction.PreviousBudget;
						}
					}
					else
					{
						columnValue = columnValue + transaction.CurrentBudget;
					}
					break;
				case ValueTypeEnum.VarianceYear:
					// Revenue amounts and the comparison amount are added, not subtracted. This
					// relies on the sign rule applied later in GetValueSigned.
					if (_reportGroupItem.ItemType == ReportItemType.RevenueAssets)
					{
						columnValue = (transaction.CurrentActual + transaction.PreviousActual);
					}
					else
					{
						columnValue = (transaction.CurrentActual - transaction.PreviousActual);
					}
					break;
				case ValueTypeEnum.VarianceBudget:
					if (transaction.BudgetTypeID == 0)
					{
						if (reportColumn.ValueYearType == ValueYearEnum.Current)
						{
							if (_reportGroupItem.ItemType == ReportItemType.RevenueAssets)
							{
								columnValue = (transaction.CurrentActual + transaction.CurrentBudget);
							}
							else
							{
								columnValue = (transaction.CurrentActual - transaction.CurrentBudget);

							}
						}
						else
						{
							columnValue = (transaction.PreviousActual - transaction.PreviousBudget);
					
						}
					}
					else
					{
						columnValue = (transaction.CurrentActual - transaction.CurrentBudget);
					}
					break;
			}
			// Value types not listed in the switch give 0.
			return Convert.ToDecimal(columnValue);
		}

		/// <summary>
		/// Sets decimal sign defined based on the ReportType, ReportItemType, ReportColumnType
		/// </summary>
		/// <param name="columnValue"></param>
		/// <param name="reportColumn"></param>
		/// <returns></returns>
		private decimal GetValueSigned(decimal columnValue, NLReportColumn reportColumn)
		{ 
			// reverse sign (nominal codes are in negative)
			if (_criteria.NLReport.ReportType == ReportTypeEnum.ProfitAndLoss)
			{
				if (!_criteria.IsDepartmental)
				{
					// overall P&L reporting reverses current year revenue values other than budgets
					if (reportColumn.ValueYearType == ValueYearEnum.Current && _reportGroupItem.ItemType == ReportItemType.RevenueAssets)
					{
						if (reportColumn.ValueType != ValueTypeEnum.Budget)
							columnValue = columnValue * -1;
					}
				}
                else if (ComponentManager.ParameterInfo.ReportingDataSourceID == 0)
                {
                    if (_reportGroupItem.ItemType == ReportItemType.RevenueAssets)
                        columnValue = columnValue * -1;
                }
                else
				{
					// departmental budget reporting returns revenue values negative, so reverse sign applicable to revenue only
					if (reportColumn.ValueType == ValueTypeEnum.Budget)
					{
						if (_reportGroupItem.ItemType == ReportItemType.RevenueAssets)
							columnValue = columnValue * -1;
					}
					else
					{
						// default: revenues returned positive by ALL other report types
						if (_reportGroupItem.ItemType == ReportItemType.CostLiabilities)
							columnValue = columnValue * -1;
					}
				}
			}
			else
			{
				// Balance sheet: cost reverse applicable to liabilities only
				if (_reportGroupItem.ItemType == ReportItemType.CostLiabilities)
					columnValue = columnValue * -1;
			}

			return columnValue;
		}
	}

	internal class ReportService
	{
		#region data table constants

		public const string FIELD_SourceObject = "SourceObject";
		public const string FIELD_Description = "Description";
		public const string POSTFIX_TOTALS = "Totals";

		#endregion

		#region report generation

		/// <summary>
		/// Builds a report based on arguments
		/// </summary>
		/// <param name="criteria"></param>
		/// <returns></returns>
		public static RunTimeReport BuildReport(ReportCriteria criteria)
		{
			try
			{
				// apply currently selected year and period start period
				// determine column period numbers and date ranges
				
				criteria.NLReport.SetColumnsDynamicPeriods(criteria.StartPeriod);
				PLReportServiceHelper plReportHelper;

				// reset column totals
				foreach (NLReportColumn column in criteria.NLReport.Columns)
				{
					column.SubTotal = 0;
					column.GrandTotal = 0;
				}

				DataTable reportTable = ReportData_CreateTable(criteria.NLReport);

				// get all budget/actual transactions for the current year from DB
				 NLBudgetInfos budgetInfos = SageService.LoadBudgetInfos(criteria);
				 
				 // budgetInfos contains the values which are based on cut off period; We need to get the values which are past cut off period
				 // which are not included in budgetInfos
				 NLBudgetInfos budgetInfos_OverCutOff = SageService.LoadBudgetInfos_OverCutOff(criteria);  

				// build report based on each report group items value for each column
				decimal sign = 1;
				// The helper is made before the groups are looped over, so the linked P&L figure
				// is worked out before any balance sheet row exists.
				plReportHelper = new PLReportServiceHelper(criteria, budgetInfos, budgetInfos_OverCutOff);

				foreach (NLReportGroup reportGroup in criteria.NLReport.Groups)
				{
					ReportData_AddBlankRow(reportTable);
					DataRow reportGroupRow = ReportData_AddRow(reportTable, reportGroup.GroupName, reportGroup);

					// reset column sub totals for the group
					foreach (NLReportColumn reportColumn in criteria.NLReport.Columns)
					{
						// Subtotals are per group, while grand totals keep adding up across all
						// groups until a grand-total group writes them out.
						reportColumn.SubTotal = 0;
					}

					// B.S - CAPITAL AND RESERVE: insert profit and loss
					if(reportGroup.GroupType == BSReportGroupType.CapitalAndReserve && !reportGroup.Items.HasType(ReportItemType.ProfitAndLoss))
					{
						// This adds an item to the report's own group list the first time the report
						// is built. The inserted row takes the linked P&L value in every column.
						NLReportGroupItem newItem = reportGroup.Items.AddNew();
						newItem.ParentGroup = reportGroup;
						newItem.ItemName = "Profit & Loss";
						newItem.ItemType= ReportItemType.ProfitAndLoss;
					}
					
					// REPORT ITEMS
					foreach (NLReportGroupItem reportGroupItem in reportGroup.Items)
					{
						if(reportGroupItem.ItemName=="Non Product Sales")
						{
							reportGroupItem.ItemName="Non Product Sales";
						}

						DataRow reportGroupItemRow = ReportData_AddRow(reportTable, reportGroupItem.ItemName, reportGroupItem);

						if (reportGroupItem.ItemType == ReportItemType.ProfitAndLoss)
						{
							foreach (NLReportColumn reportColumn in criteria.NLReport.Columns)
							{
								reportGroupItemRow[reportColumn.Title] = plReportHelper.ProfitAndLossValue;
							}
						}
						else if (plReportHelper.CalculateColumnValues(reportGroupItem, reportGroupItemRow) == false)
						{
							// special bit to remove unhitted items
							if (criteria.ShowZeroValues == false)
								reportTable.Rows.Remove(reportGroupItemRow);
						}
						// A row removed from the table becomes Detached and is left out of the
						// totals.
						if (reportGroupItemRow.RowState != DataRowState.Detached)
						{
							foreach (NLReportColumn reportColumn in criteria.NLReport.Columns)
							{
								// Revenue and asset rows add to the totals, and every other row
								// type is subtracted. A subtotal is therefore revenue minus costs
								// as shown.
								if (reportGroupItem.ItemType == ReportItemType.RevenueAssets)
								{
									reportColumn.SubTotal = reportColumn.SubTotal + Convert.ToDecimal(reportGroupItemRow[reportColumn.Title]);
									reportColumn.GrandTotal = reportColumn.GrandTotal + Convert.ToDecimal(reportGroupItemRow[reportColumn.Title]);
								}
								else
								{
									reportColumn.SubTotal = reportColumn.SubTotal - Convert.ToDecimal(reportGroupItemRow[reportColumn.Title]);
									reportColumn.GrandTotal = reportColumn.GrandTotal - Convert.ToDecimal(reportGroupItemRow[reportColumn.Title]);
								}
							} // foreach column
						}
					} // foreach report item

					// SUB TOTALS
					if (reportGroup.AddSubTotal)
					{
						DataRow reportGroupItemRow = ReportData_AddRow(reportTable, string.Format("{0} {1}", reportGroup.GroupName, POSTFIX_TOTALS), reportGroup);

						// reverse group subtotal value if group contains Revenue and Assets
						sign = -1;
						if(reportGroup.Items.HasType(ReportItemType.RevenueAssets))
							sign = 1;

						foreach (NLReportColumn reportColumn in criteria.NLReport.Columns)
						{
							reportGroupItemRow[reportColumn.Title] = reportColumn.SubTotal*sign;
						}
					}

					// GRAND TOTALS
					if (reportGroup.IsGrandTotal)
					{
						foreach (NLReportColumn reportColumn in criteria.NLReport.Columns)
						{
							// The grand total goes into the group's heading row, not into a
							// separate total row, and it includes every group processed so far.
							reportGroupRow[reportColumn.Title] = reportColumn.GrandTotal;
						}
					}
				} // foreach report group

				RunTimeReport rtir = new RunTimeReport(reportTable, budgetInfos, criteria);
				return rtir;
			}
			catch (System.Exception)
			{
				throw;
			}
		}

		/// <summary>
		/// Creates a row object for specified datatable
		/// </summary>
		/// <param name="tbl"></param>
		/// <param name="description"></param>
		/// <param name="sourceObject"></param>
		/// <returns></returns>
		static DataRow ReportData_AddRow(DataTable tbl, string description, object sourceObject)
		{
			DataRow row = tbl.NewRow();
			row[FIELD_Description] = description;
			row[FIELD_SourceObject] = sourceObject;
			tbl.Rows.Add(row);

			return row;
		}

		static DataRow ReportData_AddBlankRow(DataTable tbl)
		{
			return ReportData_AddRow(tbl, string.Empty, null);
		}

		static DataTable ReportData_CreateTable(NLReport report)
		{
			DataTable table = new DataTable("NLReport");
			table.Columns.Add(FIELD_SourceObject, typeof(object));
			table.Columns.Add(FIELD_Description, typeof(string));
			foreach (NLReportColumn reportColumn in report.Columns)
			{
				// Column titles become data table column names, so they must be unique within a
				// report. A duplicate title makes the add call throw.
				table.Columns.Add(reportColumn.Title, typeof(decimal));
			}

			return table;
		}

		#endregion
	}

	#region Validation Service Exceptions

	public class ReportValidatorServiceExceptions : List<ReportValidatorServiceException>
	{
	}

	public class ReportValidatorServiceException
	{
		public const string FIELD_Category = "Category";
		public const string FIELD_CategoryItem = "CategoryItem";
		public const string FIELD_NominalCode = "NominalCode";
		public const string FIELD_NominalDescr = "NominalDescr";

		string _category;
		string _categoryItem;
		int _nominalCode;
		string _nominalDescr;

		public string Category
		{
			get { return _category; }
		}
		public string CategoryItem
		{
			get { return _categoryItem; }
		}
		public int NominalCode
		{
			get { return _nominalCode; }
		}
		public string NominalDescr
		{
			get { return _nominalDescr; }
		}

		public ReportValidatorServiceException(string category, string categoryItem, int nominalCode, string nominalDescr)
		{
			this._category = category;
			this._categoryItem = categoryItem;
			this._nominalCode = nominalCode;
			this._nominalDescr = nominalDescr;
		}
	}
	#endregion
}
