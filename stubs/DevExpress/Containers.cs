// Stand-in for the commercial DevExpress control library, built on Windows Forms:
// panels, group boxes, labels, buttons and the split container.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.LookAndFeel;
using DevExpress.Utils;

namespace DevExpress.XtraEditors
{
    public enum LabelAutoSizeMode { Default, None, Horizontal, Vertical }

    public class PanelControl : Panel, ISupportInitialize
    {
        public PanelControl()
        {
            Appearance = new AppearanceObject(this);
            LookAndFeel = new UserLookAndFeel();
            BorderStyle = BorderStyle.FixedSingle;
        }

        public AppearanceObject Appearance { get; private set; }
        public UserLookAndFeel LookAndFeel { get; private set; }

        /// <summary>
        /// Both are empty in this stub, so properties set between them apply at once, whereas
        /// DevExpress controls hold back layout and painting until EndInit.
        /// </summary>
        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>A panel with its caption (Text) drawn on a band at the top.</summary>
    public class GroupControl : PanelControl
    {
        public GroupControl()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true);
            Padding = new Padding(2, Font.Height + 6, 2, 2);
        }

        protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); Invalidate(); }
        protected override void OnFontChanged(EventArgs e) { base.OnFontChanged(e); Padding = new Padding(2, Font.Height + 6, 2, 2); }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Rectangle band = new Rectangle(0, 0, Width, Font.Height + 4);
            e.Graphics.FillRectangle(SystemBrushes.ControlLight, band);
            TextRenderer.DrawText(e.Graphics, Text, new Font(Font, FontStyle.Bold), band, ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.Left);
        }
    }

    public class LabelControl : Label
    {
        private LabelAutoSizeMode _autoSizeMode = LabelAutoSizeMode.Default;
        private string _toolTip;
        private ToolTip _toolTipProvider;

        public LabelControl()
        {
            Appearance = new AppearanceObject(this);
            Appearance.Changed += (s, e) => ApplyTextOptions();
            AutoSize = true;
        }

        public AppearanceObject Appearance { get; private set; }

        /// <summary>None keeps the size set; Horizontal widens to the text; Vertical wraps the text in the width and grows in height.</summary>
        public LabelAutoSizeMode AutoSizeMode
        {
            get { return _autoSizeMode; }
            set { _autoSizeMode = value; AutoSize = value == LabelAutoSizeMode.Horizontal || value == LabelAutoSizeMode.Default; FitHeight(); }
        }

        public string ToolTip
        {
            get { return _toolTip; }
            set
            {
                _toolTip = value;
                if (_toolTipProvider == null) _toolTipProvider = new ToolTip();
                _toolTipProvider.SetToolTip(this, value);
            }
        }

        private void ApplyTextOptions()
        {
            VertAlignment v = Appearance.TextOptions.VAlignment;
            bool right = TextAlign == ContentAlignment.TopRight || TextAlign == ContentAlignment.MiddleRight || TextAlign == ContentAlignment.BottomRight;
            TextAlign = v == VertAlignment.Center ? (right ? ContentAlignment.MiddleRight : ContentAlignment.MiddleLeft)
                : v == VertAlignment.Bottom ? (right ? ContentAlignment.BottomRight : ContentAlignment.BottomLeft)
                : (right ? ContentAlignment.TopRight : ContentAlignment.TopLeft);
            FitHeight();
        }

        private void FitHeight()
        {
            if (_autoSizeMode != LabelAutoSizeMode.Vertical || Width <= 0) return;
            TextFormatFlags flags = Appearance.TextOptions.WordWrap == Utils.WordWrap.NoWrap ? TextFormatFlags.SingleLine : TextFormatFlags.WordBreak;
            Height = TextRenderer.MeasureText(Text, Font, new Size(Width, int.MaxValue), flags).Height + Padding.Vertical;
        }

        protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); FitHeight(); }
        protected override void OnSizeChanged(EventArgs e) { base.OnSizeChanged(e); FitHeight(); }
    }

    public class SimpleButton : Button
    {
        public SimpleButton()
        {
            Appearance = new AppearanceObject(this);
            LookAndFeel = new UserLookAndFeel();
        }

        public new AppearanceObject Appearance { get; private set; }
        public UserLookAndFeel LookAndFeel { get; private set; }
    }

    public class SplitContainerControl : SplitContainer, ISupportInitialize
    {
        private int _position = -1;

        public SplitContainerControl() { SplitterMoved += (s, e) => _position = SplitterDistance; }

        /// <summary>Width (or height) of the first panel; kept until the control is big enough for it.</summary>
        public int SplitterPosition
        {
            get { return _position >= 0 ? _position : SplitterDistance; }
            set { _position = value; ApplyPosition(); }
        }

        private void ApplyPosition()
        {
            int size = Orientation == Orientation.Vertical ? Width : Height;
            if (_position >= Panel1MinSize && _position <= size - Panel2MinSize - SplitterWidth && SplitterDistance != _position)
                SplitterDistance = _position;
        }

        protected override void OnSizeChanged(EventArgs e) { base.OnSizeChanged(e); if (_position >= 0) ApplyPosition(); }

        public new void BeginInit() { }
        public new void EndInit() { }
    }
}
