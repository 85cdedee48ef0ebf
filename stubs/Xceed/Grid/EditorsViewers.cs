// Stand-in for the commercial Xceed grid control library, built on Windows Forms:
// a column's own editor control (placed over the cell being edited) and its own viewer
// control (drawn into each cell of the column).
using System;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

namespace Xceed.Grid.Editors
{
    /// <summary>Edits a column's cells with a control: the cell value goes into (and comes back
    /// from) the control's property of the given name.</summary>
    public class CellEditorManager
    {
        public CellEditorManager(Control templateControl, string propertyName, bool inPlace, bool handleActivationClick)
        {
            TemplateControl = templateControl;
            PropertyName = propertyName;
            InPlace = inPlace;
            HandleActivationClick = handleActivationClick;
        }

        public Control TemplateControl { get; private set; }
        public string PropertyName { get; private set; }
        public bool InPlace { get; private set; }
        public bool HandleActivationClick { get; private set; }
    }
}

namespace Xceed.Grid.Viewers
{
    /// <summary>Shows a column's cells with a control: each cell's value is put in the control's
    /// property of the given name and the control is drawn into the cell.</summary>
    public class CellViewerManager
    {
        private static readonly MethodInfo _onPaintBackground = typeof(Control).GetMethod("OnPaintBackground", BindingFlags.Instance | BindingFlags.NonPublic);
        private static readonly MethodInfo _onPaint = typeof(Control).GetMethod("OnPaint", BindingFlags.Instance | BindingFlags.NonPublic);

        public CellViewerManager(Control templateControl, string propertyName)
        {
            TemplateControl = templateControl;
            PropertyName = propertyName;
        }

        public Control TemplateControl { get; private set; }
        public string PropertyName { get; private set; }

        internal void Paint(Graphics graphics, Rectangle bounds, object value)
        {
            if (bounds.Width <= 1 || bounds.Height <= 1) return;
            PropertyDescriptor property = TypeDescriptor.GetProperties(TemplateControl)[PropertyName];
            if (property != null) property.SetValue(TemplateControl, GridControl.ConvertValue(value, property.PropertyType));
            TemplateControl.Bounds = new Rectangle(0, 0, bounds.Width - 1, bounds.Height - 1);
            TemplateControl.PerformLayout();
            using (Bitmap bitmap = new Bitmap(bounds.Width - 1, bounds.Height - 1))
            {
                using (Graphics g = Graphics.FromImage(bitmap)) PaintControl(TemplateControl, g);
                graphics.DrawImage(bitmap, bounds.Location);
            }
        }

        /// <summary>Draws a control and, over it, its visible children.</summary>
        private static void PaintControl(Control control, Graphics g)
        {
            PaintEventArgs args = new PaintEventArgs(g, new Rectangle(Point.Empty, control.Size));
            _onPaintBackground.Invoke(control, new object[] { args });
            _onPaint.Invoke(control, new object[] { args });
            for (int i = control.Controls.Count - 1; i >= 0; i--)
            {
                Control child = control.Controls[i];
                var state = g.Save();
                g.TranslateTransform(child.Left, child.Top);
                g.SetClip(new Rectangle(Point.Empty, child.Size));
                PaintControl(child, g);
                g.Restore(state);
            }
        }
    }
}
