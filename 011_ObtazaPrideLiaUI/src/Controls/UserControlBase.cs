/*
 * Gives derived user controls shared helpers that report an exception's message and switch this
 * control's cursor between busy and default.
 */
using System;
using System.Windows.Forms;
using Obtaza.PrideLia.UI.Forms;

namespace Obtaza.PrideLia.UI.Controls
{
	public class UserControlBase : UserControl
	{
		protected void HandleError(Exception ex)
		{
			AdvancedErrorMessageForm.HandleHerror(ex.Message);
		}

		protected void CursorBusy()
		{
			this.Cursor = Cursors.WaitCursor;
		}

		protected void CursorDefault()
		{
			this.Cursor = Cursors.Default;
		}
	}
}
