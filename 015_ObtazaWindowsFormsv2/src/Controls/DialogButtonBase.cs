/*
 * Event arguments carrying a read-only DialogResult, plus the matching delegate for dialog button
 * click handlers.
 */
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace Obtaza.Windows.Forms.v2.Controls {
	public class DialogButtonPanelEventArgs: EventArgs {
		private DialogResult _result;
		public DialogResult Result {
			get { return _result; }
		}

		public DialogButtonPanelEventArgs(DialogResult result) {
			_result = result;
		}
	}

	public delegate void DialogButtonClickEventHandler(object sender, DialogButtonPanelEventArgs e);
}
