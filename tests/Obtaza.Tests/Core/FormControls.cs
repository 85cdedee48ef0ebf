using System.Collections.Generic;
using System.Windows.Forms;

namespace Obtaza.Tests.Core
{
    /// <summary>
    /// Finds the controls of a shown form, as the tests that drive a window look them up.
    /// </summary>
    internal static class FormControls
    {
        /// <summary>Every control under the parent, at any depth.</summary>
        internal static List<Control> All(Control parent)
        {
            List<Control> controls = new List<Control>();
            foreach (Control control in parent.Controls)
            {
                controls.Add(control);
                controls.AddRange(All(control));
            }
            return controls;
        }
    }
}
