/*
 * Gives derived user controls shared helpers for switching the wait cursor and showing error
 * messages.
 */
using System;
using System.Windows.Forms;

namespace Obtaza.Windows.Forms.v2.Controls
{
    public class UserControlBase : UserControl
    {
        public void CursorBusy()
        {
            try
            {
                // FindForm returns null when the control is not on a form, and the resulting
                // exception makes it fall back to setting only this control's cursor.
                FindForm().Cursor = Cursors.WaitCursor;
            }
            catch (Exception)
            {
                Cursor = Cursors.WaitCursor;
            }
        }

        public void CursorDefault()
        {
            try
            {
                FindForm().Cursor = Cursors.Default;
            }
            catch (Exception)
            {
                Cursor = Cursors.Default;
            }
        }

        public void HandleError(Exception ex)
        {
            // Shows only the exception message, not its type or stack trace.
            MyMessageBox.ErrorBox(ex.Message);
        }
    }
}
