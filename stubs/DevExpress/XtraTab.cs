// Stand-in for the commercial DevExpress tab control, built on Windows Forms: a TabControl
// whose tab headers can carry a close button ("x") that raises CloseButtonClick.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;

namespace DevExpress.XtraTab
{
    public enum TabHeaderLocation { Top, Bottom, Left, Right }
    public enum ClosePageButtonShowMode { Default, InActiveTabPageHeader, InAllTabPageHeaders, InTabControlHeader, InAllTabPagesAndTabControlHeader, InActiveTabPageAndTabControlHeader }

    public class XtraTabPage : TabPage
    {
        public XtraTabPage() { UseVisualStyleBackColor = true; }
        public DefaultBoolean ShowCloseButton { get; set; } = DefaultBoolean.Default;
    }

    public class XtraTabControl : TabControl, ISupportInitialize
    {
        private const int CloseBoxSize = 12;
        private ClosePageButtonShowMode _closeMode;

        public XtraTabControl()
        {
            DrawMode = TabDrawMode.OwnerDrawFixed;
            Padding = new Point(CloseBoxSize + 4, 3);
        }

        public XtraTabPage SelectedTabPage
        {
            get { return SelectedTab as XtraTabPage; }
            set { SelectedTab = value; }
        }

        public TabHeaderLocation HeaderLocation
        {
            get { return (TabHeaderLocation)Alignment; }
            set { Alignment = value == TabHeaderLocation.Bottom ? TabAlignment.Bottom : value == TabHeaderLocation.Left ? TabAlignment.Left : value == TabHeaderLocation.Right ? TabAlignment.Right : TabAlignment.Top; }
        }

        public ClosePageButtonShowMode ClosePageButtonShowMode { get { return _closeMode; } set { _closeMode = value; Invalidate(); } }

        public DefaultBoolean MultiLine
        {
            get { return Multiline ? DefaultBoolean.True : DefaultBoolean.False; }
            set { Multiline = value == DefaultBoolean.True; }
        }

        /// <summary>Raised when the user clicks the close button of a tab page header; the page is selected first.</summary>
        public event EventHandler CloseButtonClick;

        public void BeginInit() { }
        public void EndInit() { }

        private bool HasCloseButton(int index)
        {
            XtraTabPage page = TabPages[index] as XtraTabPage;
            // A page shows a close button only when its own ShowCloseButton is True and the mode
            // is not Default, and all non-Default modes act alike. In DevExpress,
            // InAllTabPageHeaders also gives close buttons to pages left at Default.
            return _closeMode != ClosePageButtonShowMode.Default && page != null && page.ShowCloseButton == DefaultBoolean.True;
        }

        private Rectangle CloseBox(int index)
        {
            Rectangle tab = GetTabRect(index);
            return new Rectangle(tab.Right - CloseBoxSize - 3, tab.Top + (tab.Height - CloseBoxSize) / 2, CloseBoxSize, CloseBoxSize);
        }

        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            base.OnDrawItem(e);
            if (e.Index < 0 || e.Index >= TabPages.Count) return;
            Rectangle tab = GetTabRect(e.Index);
            TextRenderer.DrawText(e.Graphics, TabPages[e.Index].Text, Font, new Rectangle(tab.X + 2, tab.Y, tab.Width - (HasCloseButton(e.Index) ? CloseBoxSize + 6 : 2), tab.Height),
                ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.EndEllipsis);
            if (HasCloseButton(e.Index))
            {
                Rectangle box = CloseBox(e.Index);
                e.Graphics.DrawLine(Pens.DimGray, box.Left + 2, box.Top + 2, box.Right - 2, box.Bottom - 2);
                e.Graphics.DrawLine(Pens.DimGray, box.Right - 2, box.Top + 2, box.Left + 2, box.Bottom - 2);
            }
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (e.Button != MouseButtons.Left) return;
            for (int i = 0; i < TabPages.Count; i++)
            {
                if (!HasCloseButton(i) || !CloseBox(i).Contains(e.Location)) continue;
                SelectedIndex = i;
                // The handler gets EventArgs.Empty in this stub and must read SelectedTabPage,
                // unlike DevExpress, which passes a ClosePageButtonEventArgs naming the page.
                if (CloseButtonClick != null) CloseButtonClick(this, EventArgs.Empty);
                return;
            }
        }
    }
}
