// Stand-in for the commercial Xceed grid report library, built on Windows Forms:
// Report prints a grid's columns and rows (with a page header) through a PrintDocument and
// shows them in a print preview window.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace Xceed.Grid.Reporting
{
    public enum RowHeightExpansion { None, ToFitExpandedContent }
    public enum ReportLineThickness { None, Thin, Medium, Thick }

    /// <summary>How a grid or a row looks when printed.</summary>
    public class ReportStyle
    {
        public Font Font { get; set; }
        public Color BackColor { get; set; } = Color.Empty;
        public Color ForeColor { get; set; } = Color.Empty;
        public bool WordWrap { get; set; }
        public bool RepeatOnEachPage { get; set; }
        public RowHeightExpansion RowHeightExpansion { get; set; }
        public HorizontalAlignment HorizontalAlignment { get; set; }
        public VerticalAlignment VerticalAlignment { get; set; }
    }

    public class ReportBorder
    {
        public ReportLineThickness Thickness { get; set; } = ReportLineThickness.None;
    }

    /// <summary>Text of one part of the page header: %Title%, %Page format=...% and %DateTime format=...% are replaced.</summary>
    public class ReportTextElement
    {
        public string TextFormat { get; set; } = string.Empty;
    }

    public class PageHeaderStyle
    {
        public ReportBorder BottomBorder { get; } = new ReportBorder();
        public int BottomMargin { get; set; }
        public Font Font { get; set; }
        public ReportTextElement LeftElement { get; } = new ReportTextElement();
        public ReportTextElement RightElement { get; } = new ReportTextElement();
    }

    public class ReportStyleSheet
    {
        public PageHeaderStyle PageHeader { get; } = new PageHeaderStyle();
    }

    public class Report
    {
        private readonly GridControl _grid;
        private List<Row> _rows;
        private int _nextRow, _page;

        public Report(GridControl grid)
        {
            _grid = grid;
            ReportStyleSheet = new ReportStyleSheet();
            Form form = grid.FindForm();
            Title = form != null ? form.Text : grid.Name;
        }

        public ReportStyleSheet ReportStyleSheet { get; private set; }
        public string Title { get; set; }

        /// <summary>Shows the report in a print preview window, laid out for the given printer settings.</summary>
        public void PrintPreview(PrinterSettings printerSettings)
        {
            using (PrintDocument document = new PrintDocument())
            using (PrintPreviewDialog dialog = new PrintPreviewDialog())
            {
                document.DocumentName = Title;
                if (printerSettings != null)
                {
                    document.PrinterSettings = printerSettings;
                    document.DefaultPageSettings.Landscape = printerSettings.DefaultPageSettings.Landscape;
                }
                document.BeginPrint += (s, e) => { _rows = _grid.ShownRows.Where(r => !(r is InsertionRow)).ToList(); _nextRow = 0; _page = 0; };
                document.PrintPage += Document_PrintPage;
                dialog.Document = document;
                dialog.WindowState = FormWindowState.Maximized;
                dialog.ShowDialog(_grid.FindForm());
            }
        }

        private void Document_PrintPage(object sender, PrintPageEventArgs e)
        {
            _page++;
            Graphics g = e.Graphics;
            Rectangle area = e.MarginBounds;
            Font rowFont = _grid.ReportStyle.Font ?? _grid.Font;
            float y = area.Top;

            PageHeaderStyle header = ReportStyleSheet.PageHeader;
            Font headerFont = header.Font ?? new Font(rowFont, FontStyle.Bold);
            string left = Expand(header.LeftElement.TextFormat), right = Expand(header.RightElement.TextFormat);
            float headerHeight = Math.Max(g.MeasureString(left, headerFont, area.Width / 2).Height, g.MeasureString(right, headerFont, area.Width / 2).Height);
            g.DrawString(left, headerFont, Brushes.Black, new RectangleF(area.Left, y, area.Width / 2f, headerHeight));
            g.DrawString(right, headerFont, Brushes.Black, new RectangleF(area.Left + area.Width / 2f, y, area.Width / 2f, headerHeight),
                new StringFormat { Alignment = StringAlignment.Far });
            y += headerHeight;
            if (header.BottomBorder.Thickness != ReportLineThickness.None)
                using (Pen pen = new Pen(Color.Black, (int)header.BottomBorder.Thickness)) g.DrawLine(pen, area.Left, y, area.Right, y);
            y += header.BottomMargin + 2;

            List<Column> columns = _grid.Columns.InOrder.Where(c => c.Visible).ToList();
            float total = Math.Max(1, columns.Sum(c => c.Width));
            float scale = area.Width / total;
            ColumnManagerRow columnRow = _grid.FixedHeaderRows.OfType<ColumnManagerRow>().FirstOrDefault();
            if (columnRow != null && (_page == 1 || columnRow.ReportStyle.RepeatOnEachPage))
            {
                ReportStyle style = columnRow.ReportStyle;
                Font font = style.Font ?? new Font(rowFont, FontStyle.Bold);
                float height = columns.Select(c => g.MeasureString(c.Title, font, (int)(c.Width * scale)).Height).DefaultIfEmpty(font.Height).Max();
                if (!style.WordWrap && style.RowHeightExpansion == RowHeightExpansion.None) height = font.Height;
                float x = area.Left;
                foreach (Column column in columns)
                {
                    RectangleF cell = new RectangleF(x, y, column.Width * scale, height + 4);
                    if (!style.BackColor.IsEmpty) using (Brush b = new SolidBrush(style.BackColor)) g.FillRectangle(b, cell);
                    using (Brush b = new SolidBrush(style.ForeColor.IsEmpty ? Color.Black : style.ForeColor))
                        g.DrawString(column.Title, font, b, cell, Format(style.HorizontalAlignment, style.VerticalAlignment, style.WordWrap));
                    x += column.Width * scale;
                }
                y += height + 4;
            }

            while (_nextRow < _rows.Count)
            {
                Row row = _rows[_nextRow];
                Font font = row is SummaryRow || row is GroupManagerRow ? new Font(rowFont, FontStyle.Bold) : rowFont;
                float height = font.Height + 4;
                if (y + height > area.Bottom && y > area.Top) break;
                float x = area.Left;
                foreach (Column column in columns)
                {
                    RectangleF cell = new RectangleF(x, y, column.Width * scale, height);
                    // This stub prints data rows in black, one line high, with the column
                    // alignment only, and it ignores the colours, wrap and alignment of the grid's
                    // and rows' report styles, which the Xceed report applies to the rows it
                    // prints.
                    g.DrawString(_grid.GetDisplayText(row, column), font, Brushes.Black, cell,
                        Format(column.HorizontalAlignment == HorizontalAlignment.Default && GridControl.IsNumericType(column.DataType)
                            ? HorizontalAlignment.Right : column.HorizontalAlignment, VerticalAlignment.Center, false));
                    x += column.Width * scale;
                }
                g.DrawLine(Pens.LightGray, area.Left, y + height, area.Right, y + height);
                y += height;
                _nextRow++;
            }
            e.HasMorePages = _nextRow < _rows.Count;
        }

        private static StringFormat Format(HorizontalAlignment horizontal, VerticalAlignment vertical, bool wrap)
        {
            StringFormat format = new StringFormat { Trimming = StringTrimming.EllipsisCharacter };
            if (!wrap) format.FormatFlags |= StringFormatFlags.NoWrap;
            format.Alignment = horizontal == HorizontalAlignment.Center ? StringAlignment.Center
                : horizontal == HorizontalAlignment.Right ? StringAlignment.Far : StringAlignment.Near;
            format.LineAlignment = vertical == VerticalAlignment.Top ? StringAlignment.Near
                : vertical == VerticalAlignment.Bottom ? StringAlignment.Far : StringAlignment.Center;
            return format;
        }

        /// <summary>Replaces the %Title%, %Page% and %DateTime% fields (each with an optional format=...).</summary>
        private string Expand(string textFormat)
        {
            return Regex.Replace(textFormat ?? string.Empty, @"%(\w+)(?:\s+format=([^%]*))?%", m =>
            {
                string format = m.Groups[2].Success ? m.Groups[2].Value : null;
                switch (m.Groups[1].Value)
                {
                    case "Title": return Title;
                    case "Page": return _page.ToString(format, CultureInfo.CurrentCulture);
                    case "DateTime": return DateTime.Now.ToString(format, CultureInfo.CurrentCulture);
                    default: return m.Value;
                }
            });
        }
    }
}
