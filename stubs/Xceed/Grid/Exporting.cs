// Stand-in for the commercial Xceed grid export library, built on Windows Forms:
// ExcelExporter writes a grid's visible columns and rows to an Excel XML spreadsheet file.
using System;
using System.Globalization;
using System.Linq;
using System.Xml;

namespace Xceed.Grid.Exporting
{
    public enum CellDataFormat { Value, Formula }

    public class ExcelExporter
    {
        private const string SpreadsheetNamespace = "urn:schemas-microsoft-com:office:spreadsheet";

        public CellDataFormat CellDataFormat { get; set; }
        public bool IncludeColumnHeaders { get; set; } = true;
        public bool IncludeGridStyles { get; set; }

        /// <summary>Writes the grid as one worksheet, "Sheet1": the column titles, then the rows the
        /// grid shows (data, group title and summary rows). Summary cells with a sum are written as
        /// formulas over the data rows above them when CellDataFormat is Formula.</summary>
        public void Export(GridControl grid, string fileName)
        {
            var columns = grid.Columns.InOrder.Where(c => c.Visible).ToList();
            var rows = grid.ShownRows.Where(r => !(r is InsertionRow)).ToList();
            XmlWriterSettings settings = new XmlWriterSettings { Indent = true };
            using (XmlWriter w = XmlWriter.Create(fileName, settings))
            {
                w.WriteStartDocument();
                w.WriteProcessingInstruction("mso-application", "progid=\"Excel.Sheet\"");
                w.WriteStartElement("ss", "Workbook", SpreadsheetNamespace);
                w.WriteAttributeString("xmlns", null, SpreadsheetNamespace);
                w.WriteAttributeString("xmlns", "o", null, "urn:schemas-microsoft-com:office:office");
                w.WriteAttributeString("xmlns", "x", null, "urn:schemas-microsoft-com:office:excel");

                w.WriteStartElement("", "Styles", SpreadsheetNamespace);
                WriteStyle(w, "Default", false, null);
                WriteStyle(w, "Header", true, null);
                WriteStyle(w, "Total", true, null);
                if (IncludeGridStyles)
                    for (int i = 0; i < columns.Count; i++)
                    {
                        WriteStyle(w, "c" + i, false, columns[i].FormatSpecifier);
                        WriteStyle(w, "t" + i, true, columns[i].FormatSpecifier);
                    }
                w.WriteEndElement();

                w.WriteStartElement("ss", "Worksheet", SpreadsheetNamespace);
                w.WriteAttributeString("ss", "Name", SpreadsheetNamespace, "Sheet1");
                w.WriteStartElement("ss", "Table", SpreadsheetNamespace);
                foreach (Column column in columns)
                {
                    w.WriteStartElement("ss", "Column", SpreadsheetNamespace);
                    w.WriteAttributeString("ss", "Width", SpreadsheetNamespace, (column.Width * 0.75).ToString(CultureInfo.InvariantCulture));
                    w.WriteEndElement();
                }
                if (IncludeColumnHeaders)
                {
                    w.WriteStartElement("ss", "Row", SpreadsheetNamespace);
                    foreach (Column column in columns) WriteCell(w, column.Title, "Header", null);
                    w.WriteEndElement();
                }
                int dataRowsSinceTotal = 0;
                foreach (Row row in rows)
                {
                    bool total = row is SummaryRow || row is GroupManagerRow;
                    w.WriteStartElement("ss", "Row", SpreadsheetNamespace);
                    for (int i = 0; i < columns.Count; i++)
                    {
                        Column column = columns[i];
                        string style = IncludeGridStyles ? (total ? "t" : "c") + i : total ? "Total" : "Default";
                        Cell cell = row is GroupManagerRow ? null : row.Cells[column.FieldName];
                        object value = row is GroupManagerRow ? grid.GetDisplayText(row, column) : cell == null ? null : cell.Value;
                        SummaryCell summary = cell as SummaryCell;
                        string formula = null;
                        if (CellDataFormat == CellDataFormat.Formula && summary != null && summary.StatFunction == StatFunction.Sum
                            && summary.StatFieldName == column.FieldName && dataRowsSinceTotal > 0)
                            formula = string.Format(CultureInfo.InvariantCulture, "=SUM(R[-{0}]C:R[-1]C)", dataRowsSinceTotal);
                        WriteCell(w, value, style, formula);
                    }
                    w.WriteEndElement();
                    dataRowsSinceTotal = row is DataRow ? dataRowsSinceTotal + 1 : 0;
                }
                w.WriteEndElement();
                w.WriteEndElement();
                w.WriteEndElement();
                w.WriteEndDocument();
            }
        }

        private static void WriteStyle(XmlWriter w, string id, bool bold, string format)
        {
            w.WriteStartElement("", "Style", SpreadsheetNamespace);
            w.WriteAttributeString("ss", "ID", SpreadsheetNamespace, id);
            if (bold)
            {
                w.WriteStartElement("", "Font", SpreadsheetNamespace);
                w.WriteAttributeString("ss", "Bold", SpreadsheetNamespace, "1");
                w.WriteEndElement();
            }
            string excelFormat = ExcelNumberFormat(format);
            if (excelFormat != null)
            {
                w.WriteStartElement("", "NumberFormat", SpreadsheetNamespace);
                w.WriteAttributeString("ss", "Format", SpreadsheetNamespace, excelFormat);
                w.WriteEndElement();
            }
            w.WriteEndElement();
        }

        /// <summary>The Excel number format for a .NET format such as N2, C, P1 or dd/MM/yyyy.</summary>
        private static string ExcelNumberFormat(string format)
        {
            if (string.IsNullOrEmpty(format)) return null;
            char kind = char.ToUpperInvariant(format[0]);
            int decimals;
            if (format.Length <= 3 && "NFCP".IndexOf(kind) >= 0)
            {
                if (!int.TryParse(format.Substring(1), out decimals)) decimals = 2;
                string fraction = decimals > 0 ? "." + new string('0', decimals) : string.Empty;
                switch (kind)
                {
                    case 'N': return "#,##0" + fraction;
                    case 'F': return "0" + fraction;
                    case 'C': return "\u00a3#,##0" + fraction;
                    default: return "0" + fraction + "%";
                }
            }
            return format;
        }

        private static void WriteCell(XmlWriter w, object value, string style, string formula)
        {
            w.WriteStartElement("ss", "Cell", SpreadsheetNamespace);
            w.WriteAttributeString("ss", "StyleID", SpreadsheetNamespace, style);
            if (formula != null) w.WriteAttributeString("ss", "Formula", SpreadsheetNamespace, formula);
            if (value != null && !(value is DBNull) && !(value is System.Drawing.Image) && !(value is System.Drawing.Icon))
            {
                string type = "String", text;
                if (value is DateTime) { type = "DateTime"; text = ((DateTime)value).ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture); }
                else if (value is bool) { type = "Boolean"; text = (bool)value ? "1" : "0"; }
                else if (GridControl.IsNumericType(value.GetType())) { type = "Number"; text = Convert.ToString(value, CultureInfo.InvariantCulture); }
                else text = Convert.ToString(value, CultureInfo.CurrentCulture);
                w.WriteStartElement("ss", "Data", SpreadsheetNamespace);
                w.WriteAttributeString("ss", "Type", SpreadsheetNamespace, type);
                w.WriteString(text);
                w.WriteEndElement();
            }
            w.WriteEndElement();
        }
    }
}
