using System;
using System.Windows.Forms;
using Obtaza.PrideLia.Resources;

namespace Obtaza.PrideLia.UI.Forms
{
    /// <summary>
    /// The base of the add-on's plain dialogs (laid out by their own designer): the title and
    /// icon, the busy cursor and the error box their handlers use.
    /// </summary>
    public class FormBase : Form
    {
        #region Public Methods
        /// <summary>Sets the title and the add-on's icon.</summary>
        public void InitializeForm(string formTitle)
        {
            Text = formTitle;
            Icon = Icons.PrideLiaionIcon;
            StartPosition = FormStartPosition.CenterScreen;
        }
        #endregion

        #region Protected Methods
        protected void CursorBusy()
        {
            Cursor = Cursors.WaitCursor;
        }

        protected void CursorDefault()
        {
            Cursor = Cursors.Default;
        }

        protected void HandleError(Exception ex)
        {
            AdvancedErrorMessageForm.HandleHerror(ex.Message);
        }
        #endregion
    }
}
