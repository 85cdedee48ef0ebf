/*
 * Writes one or more Xceed grids into a single Excel XML Spreadsheet workbook, with one worksheet
 * per grid, and then passes the file to OpenXMLExcelFileService. GenerateXML sets the order of
 * work. It opens the writer and the root Workbook element and writes one shared Styles block.
 * Then, for each grid, it sets the _grid field that every Write method reads and writes column
 * widths, a title row, fixed header rows, data rows (either directly or group by group with
 * subtotal footers) and a grand-total footer. The style IDs defined in WriteStyles are the same
 * strings that GetStyleID and the total writers put on cells, so the two must change together.
 */
using System;
using System.IO;
using System.Xml;
using System.Collections.Generic;
using System.Globalization;
using System.Windows.Forms;

using Xceed.Grid;
using Xceed.Grid.Collections;

namespace Obtaza.PrideLia.UI.Grids
{
    /// <summary>
    /// Holds the state of the export in progress in its fields, so the private Write methods only
    /// work between InitializeWriter and the end of GenerateXML.
    /// </summary>
    public class XLGridExporter
    {
        /// <summary>
        /// The grid whose worksheet is being written, set once per dictionary entry in GenerateXML
        /// and read by every Write and lookup method.
        /// </summary>
        private XGridBase _grid;
        /// <summary>
        /// Reset to a new empty list by InitializeWriter at the start of each export.
        /// </summary>
        private List<string> _sheetNames;
        /// <summary>
        /// Null until InitializeWriter runs; the finally block in GenerateXML relies on that null
        /// to tell whether a file was ever opened.
        /// </summary>
        private XmlWriter _writer;

        /// <summary>
        /// Wraps a single grid in a one-entry dictionary keyed by grid.Name, so the workbook has
        /// one sheet named after the grid; a null Name makes Dictionary.Add throw before any file
        /// is created.
        /// </summary>
        public void ExportExcelXML(XGridBase grid, string fileName)
        {
            Dictionary<string, XGridBase> grids = new Dictionary<string, XGridBase>();
            grids.Add(grid.Name, grid);

            GenerateXML(grids, fileName);
        }

        /// <summary>
        /// Writes one worksheet per dictionary entry, using the key as the sheet name and the value
        /// as the grid, into the file at fileName.
        /// </summary>
        public void GenerateXML(Dictionary<string, XGridBase> grids, string fileName)
        {
            try
            {
                InitializeWriter(fileName);
                WriteStyles();

                // Each pass rebinds _grid, so the worksheet, table, title and row writers below
                // all read the grid of the current entry.
                foreach (KeyValuePair<string, XGridBase> keyVal in grids)
                {
                    _grid = keyVal.Value;

                    WriteStartWorkSheet(keyVal.Key);

                    WriteTableDefinition();
                    WriteColumnTitles();
                    WriteFixedHeaderRows();

                    // A grid with any groups is written through GenerateXMLUsingGroups, which also
                    // writes its grand total; otherwise the data rows and fixed footer rows are
                    // written here.
                    if (_grid.Groups.Count > 0)
                        GenerateXMLUsingGroups();
                    else
                    {
                        WriteDataRows(_grid.DataRows);
                        WriteSummaryTotals(_grid.FixedFooterRows, true);
                    }

                    WriteEndWorkSheet();

                }

                FinalizeWriter();
            }
            catch (Exception)
            {
                // The exception is rethrown unchanged, so the finally block still runs before the
                // caller sees it.
                throw;
            }
            finally
            {
                // This runs on failure too, once the writer exists: the file is flushed and
                // closed, and OpenFile is called even when writing stopped partway.
                if (_writer != null)
                {
                    // Flush before Close pushes any buffered XML to disk before the stream is
                    // released.
                    _writer.Flush();
                    _writer.Close();

                    // Launch excel
                    OpenXMLExcelFileService.OpenFile(fileName);
                }

            }

        }

        /// <summary>
        /// Picks a layout from the first top-level group alone. When that group has child groups,
        /// each top-level group is written as its children followed by its own footer; otherwise
        /// each top-level group is written whole by WriteGroupRows. For example, groups A(A1, A2)
        /// and B(B1) give A1 rows, A1 total, A2 rows, A2 total, A total, B1 rows, B1 total, B
        /// total, and finally the grand total.
        /// </summary>
        private void GenerateXMLUsingGroups()
        {
            // Used as the position of the current top-level group; the foreach variable itself is
            // not read, so this index is what walks _grid.Groups.
            int indexForGrantTotal = 0;

            int outerIndex = _grid.Groups[indexForGrantTotal].Groups.Count;

            if (outerIndex > 0)
            {
                foreach (Group theGroup in _grid.Groups)
                {
                    // Recomputed for each top-level group, because each one can have a different
                    // number of children.
                    outerIndex = _grid.Groups[indexForGrantTotal].Groups.Count;

                    int innerIndex = 0;

                    do
                    {
                        // WriteGroupRows recurses, so deeper levels under each child are written
                        // here as well.
                        Group childGroup = _grid.Groups[indexForGrantTotal].Groups[innerIndex];
                        WriteGroupRows(childGroup);
                        ++innerIndex;
                    }
                    while (innerIndex < outerIndex);

                    // Writes the top-level group's own footer as a subtotal after all its
                    // children, using the xSummary style.
                    WriteSummaryTotals(_grid.Groups[indexForGrantTotal].FooterRows, false);

                    ++indexForGrantTotal;

                }

                // The grid's fixed footer rows become the grand total, using the xGrandTotal style
                // and the "Grand Total:" label.
                WriteSummaryTotals(_grid.FixedFooterRows, true);
            }
            else
            {
                // Reached only when the first group has no children; the caller has already
                // checked that Groups.Count is above zero, so this do-while always has at least
                // one group to write.
                outerIndex = _grid.Groups.Count;

                int innerIndex = 0;

                do
                {
                    Group childGroup = _grid.Groups[innerIndex];
                    WriteGroupRows(childGroup);
                    ++innerIndex;
                }
                while (innerIndex < outerIndex);
                WriteSummaryTotals(_grid.FixedFooterRows, true);

            }

        }

        #region Write Data Methods

        /// <summary>
        /// Creates or overwrites the file and writes everything up to the open Workbook element;
        /// every other Write method depends on this having run first.
        /// </summary>
        private void InitializeWriter(string fileName)
        {
            // A new list is created on every export, so nothing carries over from an earlier call
            // on the same instance.
            _sheetNames = new List<string>();

            XmlWriterSettings settings = new XmlWriterSettings();

            // Indentation only affects layout; Excel reads the file either way.
            settings.Indent = true;
            _writer = XmlWriter.Create(fileName, settings);

            _writer.WriteStartDocument();
            string procInstr = "progid=\"Excel.Sheet\"";
            // The mso-application processing instruction marks the XML file as an Excel workbook
            // when it is opened.
            _writer.WriteProcessingInstruction("mso-application", procInstr);
            // Declares the spreadsheet namespace as the default, so the unprefixed elements
            // written later (Styles, Style, Worksheet, Table, Column) fall into it.
            _writer.WriteStartElement("Workbook", "urn:schemas-microsoft-com:office:spreadsheet");
            _writer.WriteAttributeString("xmlns", "o", null, "urn:schemas-microsoft-com:office:office");
            _writer.WriteAttributeString("xmlns", "x", null, "urn:schemas-microsoft-com:office:excel");
            // Later calls pass the prefix "ss" with a null namespace and depend on this
            // declaration on the root to resolve it; removing it would make those writes fail.
            _writer.WriteAttributeString("xmlns", "ss", null, "urn:schemas-microsoft-com:office:spreadsheet");
            _writer.WriteAttributeString("xmlns", "html", null, "http://www.w3.org/TR/REC-html40");

        }

        private void FinalizeWriter()
        {
            // Closes Workbook, so every Worksheet must already be closed by WriteEndWorkSheet.
            _writer.WriteEndElement();
        }

        /// <summary>
        /// Defines eight named styles: xText, xDateTime, xNum, xNumInt, xSummary, xGrandTotal,
        /// xTitle and xTitleProduct. All use Verdana at 8.25 points in black with a solid fill.
        /// They differ in alignment, boldness, fill colour and number format.
        /// </summary>
        private void WriteStyles()
        {
            _writer.WriteStartElement("Styles");

            _writer.WriteStartElement("Style");

            _writer.WriteAttributeString("ss", "ID", null, "xText");
            _writer.WriteStartElement("Alignment");

            _writer.WriteAttributeString("ss", "Horizontal", null, "Left");
            _writer.WriteAttributeString("ss", "Vertical", null, "Top");

            _writer.WriteEndElement();

            _writer.WriteStartElement("Font");

            _writer.WriteAttributeString("ss", "FontName", null, "Verdana");
            _writer.WriteAttributeString("ss", "Size", null, "8.25");
            _writer.WriteAttributeString("ss", "Color", null, "Black");

            _writer.WriteEndElement();

            _writer.WriteStartElement("Interior");

            _writer.WriteAttributeString("ss", "Color", null, "White");
            _writer.WriteAttributeString("ss", "Pattern", null, "Solid");

            _writer.WriteEndElement();

            _writer.WriteEndElement();


            _writer.WriteStartElement("Style");

            _writer.WriteAttributeString("ss", "ID", null, "xDateTime");
            _writer.WriteStartElement("Alignment");

            _writer.WriteAttributeString("ss", "Horizontal", null, "Right");
            _writer.WriteAttributeString("ss", "Vertical", null, "Top");

            _writer.WriteEndElement();

            _writer.WriteStartElement("Font");

            _writer.WriteAttributeString("ss", "FontName", null, "Verdana");
            _writer.WriteAttributeString("ss", "Size", null, "8.25");
            _writer.WriteAttributeString("ss", "Color", null, "Black");

            _writer.WriteEndElement();

            _writer.WriteStartElement("Interior");


            _writer.WriteAttributeString("ss", "Color", null, "White");
            _writer.WriteAttributeString("ss", "Pattern", null, "Solid");

            _writer.WriteEndElement();

            _writer.WriteStartElement("NumberFormat");

            // Short Date shows only the date part, although data cells carry the time as well.
            _writer.WriteAttributeString("ss", "Format", null, "Short Date");

            _writer.WriteEndElement();

            _writer.WriteEndElement();

            _writer.WriteStartElement("Style");

            _writer.WriteAttributeString("ss", "ID", null, "xNum");
            _writer.WriteStartElement("Alignment");

            _writer.WriteAttributeString("ss", "Horizontal", null, "Right");
            _writer.WriteAttributeString("ss", "Vertical", null, "Top");

            _writer.WriteEndElement();

            _writer.WriteStartElement("Font");

            _writer.WriteAttributeString("ss", "FontName", null, "Verdana");
            _writer.WriteAttributeString("ss", "Size", null, "8.25");
            _writer.WriteAttributeString("ss", "Color", null, "Black");

            _writer.WriteEndElement();

            _writer.WriteStartElement("Interior");

            _writer.WriteAttributeString("ss", "Color", null, "White");
            _writer.WriteAttributeString("ss", "Pattern", null, "Solid");

            _writer.WriteEndElement();

            _writer.WriteStartElement("NumberFormat");

            // Standard is Excel's named number format with thousands separators and two decimals,
            // used by xNum and both total styles.
            _writer.WriteAttributeString("ss", "Format", null, "Standard");

            _writer.WriteEndElement();

            _writer.WriteEndElement();

            _writer.WriteStartElement("Style");

            _writer.WriteAttributeString("ss", "ID", null, "xNumInt");
            _writer.WriteStartElement("Alignment");

            _writer.WriteAttributeString("ss", "Horizontal", null, "Right");
            _writer.WriteAttributeString("ss", "Vertical", null, "Top");

            _writer.WriteEndElement();

            _writer.WriteStartElement("Font");

            _writer.WriteAttributeString("ss", "FontName", null, "Verdana");
            _writer.WriteAttributeString("ss", "Size", null, "8.25");
            _writer.WriteAttributeString("ss", "Color", null, "Black");

            _writer.WriteEndElement();

            _writer.WriteStartElement("Interior");

            _writer.WriteAttributeString("ss", "Color", null, "White");
            _writer.WriteAttributeString("ss", "Pattern", null, "Solid");

            _writer.WriteEndElement();

            _writer.WriteStartElement("NumberFormat");
            // Format "0" shows integers without decimals; GetStyleID gives this style only to
            // Int32 columns.
            _writer.WriteAttributeString("ss", "Format", null, "0");
            _writer.WriteEndElement();

            _writer.WriteEndElement();

            _writer.WriteStartElement("Style");

            _writer.WriteAttributeString("ss", "ID", null, "xSummary");
            _writer.WriteStartElement("Alignment");

            _writer.WriteAttributeString("ss", "Horizontal", null, "Right");
            _writer.WriteAttributeString("ss", "Vertical", null, "Top");

            _writer.WriteEndElement();

            _writer.WriteStartElement("Font");

            _writer.WriteAttributeString("ss", "FontName", null, "Verdana");
            // Bold text and a light fill mark subtotal rows, while xGrandTotal below uses a darker
            // fill to set the final total apart.
            _writer.WriteAttributeString("ss", "Bold", null, "1");
            _writer.WriteAttributeString("ss", "Size", null, "8.25");
            _writer.WriteAttributeString("ss", "Color", null, "Black");

            _writer.WriteEndElement();

            _writer.WriteStartElement("Interior");

            _writer.WriteAttributeString("ss", "Color", null, "#EAF1DD");
            _writer.WriteAttributeString("ss", "Pattern", null, "Solid");


            _writer.WriteEndElement();

            _writer.WriteStartElement("NumberFormat");

            _writer.WriteAttributeString("ss", "Format", null, "Standard");

            _writer.WriteEndElement();

            _writer.WriteEndElement();

            _writer.WriteStartElement("Style");

            _writer.WriteAttributeString("ss", "ID", null, "xGrandTotal");
            _writer.WriteStartElement("Alignment");

            _writer.WriteAttributeString("ss", "Horizontal", null, "Right");
            _writer.WriteAttributeString("ss", "Vertical", null, "Top");

            _writer.WriteEndElement();

            _writer.WriteStartElement("Font");

            _writer.WriteAttributeString("ss", "FontName", null, "Verdana");
            _writer.WriteAttributeString("ss", "Bold", null, "1");
            _writer.WriteAttributeString("ss", "Size", null, "8.25");
            _writer.WriteAttributeString("ss", "Color", null, "Black");

            _writer.WriteEndElement();

            _writer.WriteStartElement("Interior");

            _writer.WriteAttributeString("ss", "Color", null, "#C2D69A");
            _writer.WriteAttributeString("ss", "Pattern", null, "Solid");


            _writer.WriteEndElement();

            _writer.WriteStartElement("NumberFormat");

            _writer.WriteAttributeString("ss", "Format", null, "Standard");

            _writer.WriteEndElement();

            _writer.WriteEndElement();

            _writer.WriteStartElement("Style");

            _writer.WriteAttributeString("ss", "ID", null, "xTitle");
            _writer.WriteStartElement("Alignment");

            _writer.WriteAttributeString("ss", "Horizontal", null, "Left");
            _writer.WriteAttributeString("ss", "Vertical", null, "Bottom");

            _writer.WriteEndElement();

            _writer.WriteStartElement("Font");

            _writer.WriteAttributeString("ss", "FontName", null, "Verdana");
            _writer.WriteAttributeString("ss", "Bold", null, "1");
            _writer.WriteAttributeString("ss", "Size", null, "8.25");
            _writer.WriteAttributeString("ss", "Color", null, "Black");

            _writer.WriteEndElement();

            _writer.WriteStartElement("Interior");

            _writer.WriteAttributeString("ss", "Color", null, "#C2D69A");
            _writer.WriteAttributeString("ss", "Pattern", null, "Solid");
            _writer.WriteEndElement();

            _writer.WriteEndElement();

            _writer.WriteStartElement("Style");
            _writer.WriteAttributeString("ss", "ID", null, "xTitleProduct");
            _writer.WriteStartElement("Alignment");
            _writer.WriteAttributeString("ss", "Horizontal", null, "Center");
            _writer.WriteAttributeString("ss", "Vertical", null, "Bottom");
            // Rotates the title text by 90 degrees; WriteColumnTitles gives this style to columns
            // that have a Tag.
            _writer.WriteAttributeString("ss", "Rotate", null, "-90");
            _writer.WriteEndElement();

            _writer.WriteStartElement("Font");

            _writer.WriteAttributeString("ss", "FontName", null, "Verdana");
            _writer.WriteAttributeString("ss", "Bold", null, "1");
            _writer.WriteAttributeString("ss", "Size", null, "8.25");
            _writer.WriteAttributeString("ss", "Color", null, "Black");
            _writer.WriteEndElement();

            _writer.WriteStartElement("Interior");

            _writer.WriteAttributeString("ss", "Color", null, "#C2D69A");
            _writer.WriteAttributeString("ss", "Pattern", null, "Solid");
            _writer.WriteEndElement();

            _writer.WriteEndElement();


            // Closes Styles, which must come before any Worksheet in the workbook.
            _writer.WriteEndElement();
        }

        private void WriteStartWorkSheet(string sheetName)
        {
            // Excel limits sheet names to 31 characters, so a 40-character key keeps only its
            // first 31.
            if (sheetName.Length > 31) sheetName = sheetName.Substring(0, 31);

            // Left open here; WriteEndWorkSheet closes it together with the Table inside it.
            _writer.WriteStartElement("Worksheet");
            _writer.WriteAttributeString("ss", "Name", null, sheetName);
        }

        private void WriteEndWorkSheet()
        {
            // The first end closes the Table opened in WriteTableDefinition, and the second closes
            // the Worksheet; the two calls must stay paired with those opens.
            _writer.WriteEndElement();
            _writer.WriteEndElement();
        }

        /// <summary>
        /// Opens the Table element, which stays open for the title, header, data and total rows,
        /// and writes one Column width for each visible column.
        /// </summary>
        private void WriteTableDefinition()
        {
            _writer.WriteStartElement("Table");

            int index = 0;
            foreach (Column col in _grid.Columns)
            {
                // Widths are written in visible order, as the titles and cells are.
                Column column = GetColumnAtVisibleIndex(index++);

                if (column.Visible)
                {
                    _writer.WriteStartElement("Column");
                    _writer.WriteAttributeString("ss", "Width", null, column.Width.ToString());
                    _writer.WriteEndElement();
                }
            }
        }

        /// <summary>
        /// Writes one title row, placing cells in visible order by asking for indices 0 to
        /// Columns.Count minus one.
        /// </summary>
        private void WriteColumnTitles()
        {
            _writer.WriteStartElement("ss", "Row", null);

            int index = 0;
            foreach (Column col in _grid.Columns)
            {
                Column column = GetColumnAtVisibleIndex(index);

                if (column.Visible)
                {
                    _writer.WriteStartElement("ss", "Cell", null);

                    // A column with any non-null Tag gets the rotated title style and shows its
                    // FieldName; other columns show their Title in the plain bold style.
                    if (column.Tag != null)
                        _writer.WriteAttributeString("ss", "StyleID", null, "xTitleProduct");
                    else
                        _writer.WriteAttributeString("ss", "StyleID", null, "xTitle");

                    _writer.WriteStartElement("ss", "Data", null);

                    _writer.WriteAttributeString("ss", "Type", null, "String");

                    if (column.Tag != null)
                        _writer.WriteString(column.FieldName);
                    else
                        _writer.WriteString(column.Title);

                    _writer.WriteEndElement();

                    _writer.WriteEndElement();
                }

                // Incremented on every pass, visible or not, so each index from 0 to Columns.Count
                // minus one is looked up once; an index that no column has makes the lookup throw.
                index++;
            }

            _writer.WriteEndElement();
        }

        /// <summary>
        /// Writes the grid's fixed header rows as text cells, keeping only rows whose exact runtime
        /// type is ValueRow.
        /// </summary>
        private void WriteFixedHeaderRows()
        {


            foreach (Row row in _grid.FixedHeaderRows)
            {
                // An exact type comparison, so a row of a type derived from ValueRow is skipped.
                if (row.GetType() == typeof(ValueRow))
                {
                    ValueRow valueRow = (ValueRow)row;

                    _writer.WriteStartElement("ss", "Row", null);

                    for (int j = 0; j < _grid.Columns.Count; j++)
                    {
                        int selector = j;
                        Column column = GetColumnAtVisibleIndex(selector);

                        // Cells are written only for visible columns that have a cell with the
                        // column's FieldName.
                        if (column.Visible && valueRow.Cells[column.FieldName] != null)
                        {

                            _writer.WriteStartElement("ss", "Cell", null);

                            object value = valueRow.Cells[column.FieldName].Value;

                            // Null becomes an empty string, so the text written below for such a
                            // cell is empty.
                            if (value == null)
                                value = string.Empty;

                            bool valueIsDateType = (value.GetType() == typeof(DateTime));

                            bool valueIsDateColumn = (column.DataType.FullName == "System.DateTime");

                            // The style follows the column's data type, but the cell itself is
                            // always typed String, so numbers in header rows stay text in Excel.
                            _writer.WriteAttributeString("ss", "StyleID", null, this.GetStyleID(column));

                            _writer.WriteStartElement("ss", "Data", null);

                            _writer.WriteAttributeString("ss", "Type", null, "String");

                            if (value == null)
                                _writer.WriteString(string.Empty);
                            else if (valueIsDateType)
                                _writer.WriteString(Convert.ToDateTime(value).ToString("yyyy-MM-dd"));
                            else
                                _writer.WriteString(value.ToString());


                            _writer.WriteEndElement();

                            _writer.WriteEndElement();
                        }

                    }

                    _writer.WriteEndElement();

                }
            }

        }


        /// <summary>
        /// Writes one group depth-first: its sorted data rows first, then each subgroup the same
        /// way, then its own footer rows as subtotals.
        /// </summary>
        private void WriteGroupRows(Group theGroup)
        {
            ReadOnlyDataRowList sortedDataRows = theGroup.GetSortedDataRows(false);

            this.WriteDataRows(sortedDataRows);

            foreach (Group subGroup in theGroup.Groups)
            {
                WriteGroupRows(subGroup);
            }

            WriteSummaryTotals(theGroup.FooterRows, false);
        }

        /// <summary>
        /// Writes each SummaryRow in footerRows as a row of cells. When grantTotal is true it uses
        /// the xGrandTotal style and the "Grand Total:" label; otherwise it uses xSummary and a
        /// label built from the row's parent group title.
        /// </summary>
        private void WriteSummaryTotals(RowList footerRows, bool grantTotal)
        {
            // Declared outside the row loop, so across all the footer rows passed in, only the
            // first cell without a statistic gets the label.
            bool descriptionWritten = false;

            foreach (Row row in footerRows)
            {
                // Matches on the full type name, so only rows whose exact type is SummaryRow are
                // written; other footer rows are skipped.
                if (row.GetType().FullName == typeof(SummaryRow).FullName)
                {
                    SummaryRow valueRow = (SummaryRow)row;

                    _writer.WriteStartElement("ss", "Row", null);

                    for (int j = 0; j < _grid.Columns.Count; j++)
                    {
                        int selector = j;
                        Column column = GetColumnAtVisibleIndex(selector);
                        // The cell is fetched and cast before the visibility check, so a hidden
                        // column still needs a SummaryCell under its FieldName.
                        SummaryCell valueCell = (SummaryCell)valueRow.Cells[column.FieldName];

                        if (column.Visible)
                        {
                            // Cells with a statistic are written as Number in invariant-culture
                            // text, or as an empty String when the statistic has no value.
                            if (valueCell.StatFunction != StatFunction.None)
                            {
                                _writer.WriteStartElement("ss", "Cell", null);
                                if (grantTotal)
                                    _writer.WriteAttributeString("ss", "StyleID", null, "xGrandTotal");
                                else
                                    _writer.WriteAttributeString("ss", "StyleID", null, "xSummary");

                                _writer.WriteStartElement("ss", "Data", null);
                                object value = valueRow.Cells[column.FieldName].Value;
                                // A statistic with no value is written as an empty String cell,
                                // because Convert.ToString of null returns an empty string, which
                                // would not be a valid Number.
                                _writer.WriteAttributeString("ss", "Type", null, value == null ? "String" : "Number");

                                // Invariant culture keeps a dot as the decimal separator whatever
                                // the machine's culture, as Excel's XML format expects.
                                _writer.WriteString(Convert.ToString(value, CultureInfo.InvariantCulture));

                                _writer.WriteEndElement();
                                _writer.WriteEndElement();
                            }
                            else
                            {
                                _writer.WriteStartElement("ss", "Cell", null);
                                if (grantTotal)
                                    _writer.WriteAttributeString("ss", "StyleID", null, "xGrandTotal");
                                else
                                    _writer.WriteAttributeString("ss", "StyleID", null, "xSummary");

                                _writer.WriteStartElement("ss", "Data", null);
                                _writer.WriteAttributeString("ss", "Type", null, "String");

                                // For example, with columns Name (no statistic), Qty (Sum) and
                                // Note (no statistic), a subtotal row reads "Total [title]:", the
                                // sum, and an empty cell.
                                if (!descriptionWritten)
                                {
                                    if (grantTotal)
                                        _writer.WriteString("Grand Total:");
                                    else
                                        _writer.WriteString(string.Format("Total [{0}]:", valueRow.ParentGroup.Title));

                                    descriptionWritten = true;
                                }

                                _writer.WriteEndElement();
                                _writer.WriteEndElement();

                            }


                        }

                    }

                    _writer.WriteEndElement();

                }


            }


        }

        /// <summary>
        /// Writes each row as a data row in visible column order. The style comes from GetStyleID,
        /// the cell type from GetExcelDataType, and the text is formatted to match that type.
        /// </summary>
        private void WriteDataRows(ReadOnlyDataRowList dataRows)
        {

            foreach (Row row in dataRows)
            {
                _writer.WriteStartElement("ss", "Row", null);

                // Every row in the list is cast to DataRow; a row of another type throws
                // InvalidCastException here.
                DataRow dataRow = (DataRow)row;

                for (int j = 0; j < _grid.Columns.Count; j++)
                {
                    int selector = j;
                    Column column = GetColumnAtVisibleIndex(selector);

                    // As with header rows, only visible columns that have a cell under the
                    // column's FieldName produce a cell.
                    if (column.Visible && dataRow.Cells[column.FieldName] != null)
                    {

                        _writer.WriteStartElement("ss", "Cell", null);

                        object value = dataRow.Cells[column.FieldName].Value;

                        if (value == null)
                            value = string.Empty;

                        bool valueIsDateType = (value.GetType() == typeof(DateTime));

                        bool valueIsDateColumn = (column.DataType.FullName == "System.DateTime");

                        // Chosen from the column's declared type, not from the value, so a value's
                        // own type matters only in the override below and in how its text is
                        // formatted.
                        string excelDataType = this.GetExcelDataType(column);

                        _writer.WriteAttributeString("ss", "StyleID", null, this.GetStyleID(column));

                        _writer.WriteStartElement("ss", "Data", null);

                        // A DateTime or Number column holding the empty string that stands in for
                        // null is typed String. A non-date text under a DateTime type, or an empty
                        // text under a Number type, would not be a valid cell.
                        if ((valueIsDateColumn && !valueIsDateType) || (excelDataType == "Number" && value is string))
                        {
                            _writer.WriteAttributeString("ss", "Type", null, "String");
                        }
                        else
                        {
                            _writer.WriteAttributeString("ss", "Type", null, excelDataType);
                        }

                        // Values are formatted in order of precedence: any DateTime value takes
                        // the ISO form even in a non-date column, then Number columns take
                        // invariant text, and all else uses ToString.
                        if (value == null)
                            _writer.WriteString(string.Empty);
                        else if (valueIsDateType)
                            _writer.WriteString(Convert.ToDateTime(value).ToString("yyyy-MM-dd'T'HH:mm:ss.fff", CultureInfo.InvariantCulture));
                        else if (excelDataType == "Number")
                            _writer.WriteString(Convert.ToString(value, CultureInfo.InvariantCulture));
                        else
                            _writer.WriteString(value.ToString());


                        _writer.WriteEndElement();

                        _writer.WriteEndElement();
                    }

                }

                _writer.WriteEndElement();

            }
        }


        #endregion

        #region Utility Methods

        /// <summary>
        /// Maps the column's declared type to a style ID from WriteStyles: String to xText, Decimal
        /// and Double to xNum, Int32 to xNumInt, DateTime to xDateTime. Any other type, including
        /// Int64 or Boolean, falls back to xText.
        /// </summary>
        private string GetStyleID(Column theColumn)
        {
            string strStyleID = string.Empty;

            if (theColumn.DataType.FullName == "System.String")
            {
                strStyleID = "xText";
            }
            else if (theColumn.DataType.FullName == "System.Decimal" || theColumn.DataType.FullName == "System.Double")
            {
                strStyleID = "xNum";
            }
            else if (theColumn.DataType.FullName == "System.Int32")
            {
                strStyleID = "xNumInt";
            }
            else if (theColumn.DataType.FullName == "System.DateTime")
            {
                strStyleID = "xDateTime";
            }
            else
            {
                strStyleID = "xText";
            }

            return strStyleID;

        }

        /// <summary>
        /// Maps the column's declared type to a SpreadsheetML cell type: Decimal, Double and Int32
        /// become Number, DateTime becomes DateTime, and everything else becomes String, including
        /// Single and Int64.
        /// </summary>
        private string GetExcelDataType(Column theColumn)
        {
            string strDataType = string.Empty;

            if (theColumn.DataType.FullName == "System.String")
            {
                strDataType = "String";
            }
            else if (theColumn.DataType.FullName == "System.Decimal" || theColumn.DataType.FullName == "System.Double" || theColumn.DataType.FullName == "System.Int32")
            {
                strDataType = "Number";
            }
            else if (theColumn.DataType.FullName == "System.DateTime")
            {
                strDataType = "DateTime";
            }
            else
            {
                strDataType = "String";
            }

            return strDataType;
        }

        /// <summary>
        /// Returns the first column whose VisibleIndex equals the argument, by a linear scan.
        /// Callers ask for every index up to Columns.Count for each row, so a grid of n columns
        /// costs up to n squared checks per row.
        /// </summary>
        private Column GetColumnAtVisibleIndex(int visibleIndex)
        {
            Column returnColumn = null;

            foreach (Column col in _grid.Columns)
            {
                if (col.VisibleIndex == visibleIndex)
                {
                    returnColumn = col;
                    break;
                }

            }

            if (returnColumn != null)
                return returnColumn;
            else
                throw new Exception("Unable to get column at visible index");
        }

        #endregion
    }
}
