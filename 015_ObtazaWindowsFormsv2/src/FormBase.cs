using System;
using System.Windows.Forms;

namespace Obtaza.Windows.Forms.v2
{
    /// <summary>
    /// Base of the library's forms: the busy cursor and the error box their handlers use.
    /// </summary>
    public class FormBase : Form
    {
        public void CursorBusy()
        {
            Cursor = Cursors.WaitCursor;
        }

        public void CursorDefault()
        {
            Cursor = Cursors.Default;
        }

        /// <summary>
        /// Shows only the message of the error.
        /// </summary>
        public void HandleError(Exception ex)
        {
            MyMessageBox.ErrorBox(ex.Message);
        }
    }
}
