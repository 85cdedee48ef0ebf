// Stand-in for the commercial TD.Eyefinder header control, built on Windows Forms: a panel
// whose Text is drawn as a heading above the controls it holds.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace TD.Eyefinder
{
    /// <summary>Standard draws the heading on a shaded band; Line draws it with a rule under it.</summary>
    public enum HeaderStyle { Standard, Line }

    public class HeaderControl : Panel
    {
        private Font _headerFont;
        private HeaderStyle _headerStyle;

        public HeaderControl()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true);
            UpdatePadding();
        }

        public Font HeaderFont
        {
            get { return _headerFont ?? new Font(Font, FontStyle.Bold); }
            set { _headerFont = value; UpdatePadding(); Invalidate(); }
        }

        public HeaderStyle HeaderStyle { get { return _headerStyle; } set { _headerStyle = value; Invalidate(); } }

        private int HeaderHeight { get { return HeaderFont.Height + 8; } }

        /// <summary>Keeps the docked children below the heading.</summary>
        private void UpdatePadding() { Padding = new Padding(3, HeaderHeight + 2, 3, 3); }

        protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); Invalidate(); }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Rectangle band = new Rectangle(0, 0, Width, HeaderHeight);
            if (_headerStyle == HeaderStyle.Standard)
                using (Brush brush = new LinearGradientBrush(band.Width > 0 ? band : new Rectangle(0, 0, 1, 1), SystemColors.ActiveCaption, SystemColors.Control, LinearGradientMode.Horizontal))
                    e.Graphics.FillRectangle(brush, band);
            TextRenderer.DrawText(e.Graphics, Text, HeaderFont, band, _headerStyle == HeaderStyle.Standard ? SystemColors.ActiveCaptionText : ForeColor,
                TextFormatFlags.Left | TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
            if (_headerStyle == HeaderStyle.Line)
                using (Pen pen = new Pen(SystemColors.ControlDark, 2)) e.Graphics.DrawLine(pen, 0, band.Bottom - 2, Width, band.Bottom - 2);
        }
    }
}
