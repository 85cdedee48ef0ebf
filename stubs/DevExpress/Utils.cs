// Stand-in for the commercial DevExpress control library, built on Windows Forms:
// the look (appearance, look-and-feel) settings the editors and containers carry.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.Utils
{
    public enum DefaultBoolean { True, False, Default }
    public enum VertAlignment { Default, Top, Center, Bottom }
    public enum HorzAlignment { Default, Near, Center, Far }
    public enum WordWrap { Default, Wrap, NoWrap }

    public class AppearanceOptions
    {
        private readonly AppearanceObject _owner;
        private bool _useFont, _useForeColor, _useBackColor, _useTextOptions;
        internal AppearanceOptions(AppearanceObject owner) { _owner = owner; }
        /// <summary>
        /// Setting Font, ForeColor or BackColor leaves these flags as they are in this stub.
        /// DevExpress turns on UseFont, UseForeColor or UseBackColor when the matching property is
        /// assigned.
        /// </summary>
        public bool UseFont { get { return _useFont; } set { _useFont = value; _owner.OnChanged(); } }
        public bool UseForeColor { get { return _useForeColor; } set { _useForeColor = value; _owner.OnChanged(); } }
        public bool UseBackColor { get { return _useBackColor; } set { _useBackColor = value; _owner.OnChanged(); } }
        public bool UseTextOptions { get { return _useTextOptions; } set { _useTextOptions = value; _owner.OnChanged(); } }
    }

    public class TextOptions
    {
        private readonly AppearanceObject _owner;
        private VertAlignment _vAlignment;
        private HorzAlignment _hAlignment;
        private WordWrap _wordWrap;
        internal TextOptions(AppearanceObject owner) { _owner = owner; }
        /// <summary>
        /// Alignment and word wrap are only stored and raise Changed; OnChanged applies none of
        /// them to the control, unlike DevExpress, which aligns the text when UseTextOptions is
        /// set.
        /// </summary>
        public VertAlignment VAlignment { get { return _vAlignment; } set { _vAlignment = value; _owner.OnChanged(); } }
        public HorzAlignment HAlignment { get { return _hAlignment; } set { _hAlignment = value; _owner.OnChanged(); } }
        public WordWrap WordWrap { get { return _wordWrap; } set { _wordWrap = value; _owner.OnChanged(); } }
    }

    /// <summary>Font and colours of a control; each applies when its Options.UseXxx flag is set
    /// (setting Font or a colour sets its flag, as the designer code also does).</summary>
    public class AppearanceObject
    {
        private readonly Control _control;
        private Font _font;
        private Color _foreColor = Color.Empty, _backColor = Color.Empty;

        public AppearanceObject(Control control)
        {
            _control = control;
            Options = new AppearanceOptions(this);
            TextOptions = new TextOptions(this);
        }

        public AppearanceOptions Options { get; private set; }
        public TextOptions TextOptions { get; private set; }
        public Font Font { get { return _font ?? _control.Font; } set { _font = value; OnChanged(); } }
        public Color ForeColor { get { return _foreColor.IsEmpty ? _control.ForeColor : _foreColor; } set { _foreColor = value; OnChanged(); } }
        public Color BackColor { get { return _backColor.IsEmpty ? _control.BackColor : _backColor; } set { _backColor = value; OnChanged(); } }

        public event EventHandler Changed;

        internal void OnChanged()
        {
            if (Options == null || TextOptions == null) return;
            if (Options.UseFont && _font != null) _control.Font = _font;
            if (Options.UseForeColor && !_foreColor.IsEmpty) _control.ForeColor = _foreColor;
            if (Options.UseBackColor && !_backColor.IsEmpty) _control.BackColor = _backColor;
            if (Changed != null) Changed(this, EventArgs.Empty);
        }
    }
}

namespace DevExpress.LookAndFeel
{
    public enum LookAndFeelStyle { Flat, UltraFlat, Style3D, Office2003, Skin }

    /// <summary>The painting style a control asks for; the stand-in draws every style as Windows Forms does.</summary>
    public class UserLookAndFeel
    {
        public LookAndFeelStyle Style { get; set; } = LookAndFeelStyle.Skin;
        public bool UseDefaultLookAndFeel { get; set; } = true;
        public bool UseWindowsXPTheme { get; set; }
    }
}
