/*
 * A DevExpress ButtonEdit whose button opens a browse dialog, writes the chosen path into the
 * editor's Text and then raises DialogFormClosed with the dialog's result. The Dialog* properties
 * are read only when the button is clicked, so changing them affects the next click. The click
 * handler sets a wait cursor, dispatches on DialogType, shows any exception in a message box and
 * restores the cursor in every case. BrowseButtonEditEventArgs carries the result to subscribers.
 */
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using Obtaza.CodeBase;

namespace Obtaza.Windows.Forms.v2.Controls {
	/// <summary>
	/// Immutable carrier for a browse dialog's DialogResult; the constructor fixes the value and
	/// there is no setter.
	/// </summary>
	public class BrowseButtonEditEventArgs: EventArgs {
		private DialogResult _result;
		public DialogResult Result {
			get { return _result; }
		}

		public BrowseButtonEditEventArgs(DialogResult result) {
			_result = result;
		}
	}

	public class BrowseButtonEdit: ButtonEdit {
		public event DialogFormClosedEventHandler DialogFormClosed;
		/// <summary>
		/// Raises DialogFormClosed only when a handler is attached, because invoking a null
		/// delegate would throw.
		/// </summary>
		protected void OnDialogFormClosed(BrowseButtonEditEventArgs e) {
			if (DialogFormClosed != null) { DialogFormClosed(this, e); }
		}

		private BrowseButtonEditTypeEnum _dialogType;
		public BrowseButtonEditTypeEnum DialogType {
			get { return _dialogType; }
			set { _dialogType = value; }
		}

		private Environment.SpecialFolder _dialogRootFolder;
		public Environment.SpecialFolder DialogRootFolder {
			get { return _dialogRootFolder; }
			set { _dialogRootFolder = value; }
		}

		private string _dialogDescription;
		public string DialogDescription {
			get { return _dialogDescription; }
			set { _dialogDescription = value; }
		}

		private bool _dialogShowNewFolderButton;
		public bool DialogShowNewFolderButton {
			get { return _dialogShowNewFolderButton; }
			set { _dialogShowNewFolderButton = value; }
		}

		private string _dialogFilter;
		public string DialogFilter {
			get { return _dialogFilter; }
			set { _dialogFilter = value; }
		}

		/// <summary>
		/// Hooks the button click to the browse logic and sets the defaults: folder browsing rooted
		/// at the desktop, a match-all filter and a visible New Folder button.
		/// </summary>
		public BrowseButtonEdit()
			: base() {

			this.ButtonClick += new ButtonPressedEventHandler(BrowseButtonEdit_ButtonClick);

			this.Properties.ReadOnly = true; // prohibit the user from editing the text but allow to paste to it

			// defaults
			this._dialogFilter = "All Files (*.*)|*.*";
			this._dialogRootFolder = Environment.SpecialFolder.Desktop;
			this._dialogType = BrowseButtonEditTypeEnum.BrowseFolder;
			this._dialogShowNewFolderButton = true;
	 	}

		private void BrowseButtonEdit_ButtonClick(object sender, ButtonPressedEventArgs e) {
			try {
				CursorBusy();

				// Starts as Cancel so that a DialogType value outside the switch still raises the
				// event, with Cancel rather than an unassigned result.
				DialogResult result = DialogResult.Cancel;

				switch (_dialogType) {
					case BrowseButtonEditTypeEnum.BrowseFolder:
						result = RunFolderBrowseDialog();
						break;
					case BrowseButtonEditTypeEnum.OpenFile:
						throw new NotSupportedException("The method or operation is not implemented.");
					case BrowseButtonEditTypeEnum.SaveFile:
						throw new NotSupportedException("The method or operation is not implemented.");
					case BrowseButtonEditTypeEnum.BrowseFont:
						throw new NotSupportedException("The method or operation is not implemented.");
					case BrowseButtonEditTypeEnum.BrowseColors:
						throw new NotSupportedException("The method or operation is not implemented.");
				}

				// Reached only after the dialog has returned; if anything in the switch throws,
				// control jumps to the catch and the event is not raised.
				OnDialogFormClosed(new BrowseButtonEditEventArgs(result));

			} catch (Exception ex) {
				HandleError(ex);
			} finally {
				CursorDefault();
			}
		}

		/// <summary>
		/// Seeds the dialog with the current Text so it opens at the existing path. Text is
		/// overwritten only on OK, so Cancel leaves the editor unchanged, and the raw result is
		/// returned for the event.
		/// </summary>
		private DialogResult RunFolderBrowseDialog() {
			FolderBrowserDialog folderBrowserDialog = new FolderBrowserDialog();
			folderBrowserDialog.Description = this.DialogDescription;
			folderBrowserDialog.RootFolder = this.DialogRootFolder;
			folderBrowserDialog.SelectedPath = this.Text;
			folderBrowserDialog.ShowNewFolderButton = this.DialogShowNewFolderButton;
			DialogResult res = folderBrowserDialog.ShowDialog();
			if (res == DialogResult.OK) { this.Text = folderBrowserDialog.SelectedPath; }
			return res;
		}

		private DialogResult RunOpenFileDialog() {
			OpenFileDialog openFileDialog = new OpenFileDialog();
			openFileDialog.FileName = this.Text;
			openFileDialog.Filter = this.DialogFilter;
			openFileDialog.InitialDirectory = Environment.GetFolderPath(this.DialogRootFolder);
			openFileDialog.Multiselect = false;
			openFileDialog.Title = this.DialogDescription;
			DialogResult res = openFileDialog.ShowDialog();
			if (res == DialogResult.OK) { this.Text = openFileDialog.FileName; }
			return res;
		}

		private DialogResult RunSaveFileDialog() {
			SaveFileDialog saveFileDialog = new SaveFileDialog();
			saveFileDialog.FileName = this.Text;
			saveFileDialog.Filter = this.DialogFilter;
			saveFileDialog.InitialDirectory = Environment.GetFolderPath(this.DialogRootFolder);
			saveFileDialog.Title = this.DialogDescription;
			DialogResult res = saveFileDialog.ShowDialog();
			if (res == DialogResult.OK) { this.Text = saveFileDialog.FileName; }
			return res;
		}

		#region local helpers
		/// <summary>
		/// Puts the wait cursor on the containing form; if that throws, for example because
		/// FindForm returns null when the control is not on a form, it falls back to the control's
		/// own cursor.
		/// </summary>
		public void CursorBusy() {
			try {
				this.FindForm().Cursor = Cursors.WaitCursor;
			} catch (Exception) {
				this.Cursor = Cursors.WaitCursor;
			}
		}

		/// <summary>
		/// Counterpart of CursorBusy with the same fallback; the click handler calls it in finally,
		/// so the cursor is reset even after an error.
		/// </summary>
		public void CursorDefault() {
			try {
				this.FindForm().Cursor = Cursors.Default;
			} catch (Exception) {
				this.Cursor = Cursors.Default;
			}

		}

		/// <summary>
		/// Shows only the exception's message, not its type or stack trace.
		/// </summary>
		public void HandleError(Exception ex) {
			MyMessageBox.ErrorBox(ex.Message);
		}
		#endregion local helpers
	}

	#region support enum and delegate
	/// <summary>
	/// Chooses which dialog the button opens; the constructor defaults it to BrowseFolder.
	/// </summary>
	public enum BrowseButtonEditTypeEnum {
		BrowseFolder,
		OpenFile,
		SaveFile,
		BrowseFont,
		BrowseColors
	}

	/// <summary>
	/// Signature of DialogFormClosed; sender is the BrowseButtonEdit that raised it.
	/// </summary>
	public delegate void DialogFormClosedEventHandler(object sender, BrowseButtonEditEventArgs e);
	#endregion support enum and delegate
}
