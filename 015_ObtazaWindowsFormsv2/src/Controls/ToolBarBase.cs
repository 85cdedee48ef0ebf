/*
 * A ToolStrip with a fixed 38-pixel height and 32-pixel images that builds itself through helper
 * methods. Short overloads supply defaults and forward to one full overload per item kind; that
 * overload creates the item, sets its alignment and appends it to Items, so call order sets item
 * order. AddGridExtensionButton stores a grid, export path and file name in fields that the Find
 * and Export click handlers read later. The Hide* flags must be set before AddManagementButtons is
 * called.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Obtaza.Windows.Forms.XGrid;
using Obtaza.CodeBase.Extensions;
using Obtaza.Resources.v2;
using Obtaza.CodeBase;

namespace Obtaza.Windows.Forms.v2.Controls {
	/// <summary>
	/// ToolBarBase Class
	/// </summary>
	public class ToolBarBase : ToolStrip {

		/// <summary>
		/// Width used by every AddTextBox overload that takes no width argument.
		/// </summary>
		public const int DEFAULT_TEXTBOXWIDTH = 150;

		/// <summary>
		/// Set only by AddGridExtensionButton and read by the Find and Export handlers; it stays
		/// null until that method is called.
		/// </summary>
		private XGridBase _grid;
		private string _exportPath;
		private string _exportFileName;
		/// <summary>
		/// These flags are read only inside AddManagementButtons, so setting one afterwards does
		/// not remove a button that was already added.
		/// </summary>
		private bool _hideAddNewButton = false;
		private bool _hideEditButton = false;
		private bool _hideDeleteButton = false;



		public bool HideAddNewButton {
			get { return _hideAddNewButton; }
			set { _hideAddNewButton = value; }
		}

		public bool HideEditButton {
			get { return _hideEditButton; }
			set { _hideEditButton = value; }
		}

		public bool HideDeleteButton {
			get { return _hideDeleteButton; }
			set { _hideDeleteButton = value; }
		}

		public ToolBarBase()
			: base() {
			this.AutoSize = false; // allow the toolbar to have a custom height, for larger buttons
			// With AutoSize turned off, this height stays fixed instead of following the contents.
			this.Height = 38;
			this.Padding = new Padding(3, 0, 1, 0);
			this.ImageScalingSize = new System.Drawing.Size(32, 32); // larger buttons in the toolbar
			this.GripStyle = ToolStripGripStyle.Hidden;
		}

		/// <summary>
		/// Right-aligned, image-only logo button with no text; its click handler opens an external
		/// web address.
		/// </summary>
		public void AddObtazaButton() {
			this.AddButton(
				ToolStripItemAlignment.Right,
				ToolStripItemDisplayStyle.Image,
				string.Empty,
				"Visit Fabrikam web site",
				Images.EnvisageLogo,
				new EventHandler(obtazaButton_Click)
			);
		}

		/// <summary>
		/// Defaults the export folder to the user's Personal (Documents) folder and turns on all
		/// three features.
		/// </summary>
		public void AddGridExtensionButton(XGridBase grid, string exportFileName) {
			this.AddGridExtensionButton(grid, true, true, true, Environment.GetFolderPath(Environment.SpecialFolder.Personal), exportFileName);
		}

		public void AddGridExtensionButton(XGridBase grid, string exportPath, string exportFileName) {
			this.AddGridExtensionButton(grid, true, true, true, exportPath, exportFileName);
		}

		/// <summary>
		/// Every call overwrites the stored grid, path and file name, so with repeated calls the
		/// handlers use the values from the last one. When both flags are false, no button is
		/// added, but the grid is still stored.
		/// </summary>
		public void AddGridExtensionButton(XGridBase grid, bool exportToExcel, bool findInGrid, bool quickSearch, string exportPath, string exportFileName) {

			// each button has its default action

			if (grid == null) { throw new Exception("Parameter 'grid' cannot be null!"); }

			// store the parameters
			_grid = grid;
			_exportPath = exportPath;
			_exportFileName = exportFileName;

			#region find button
			if (findInGrid) {
				this.AddButton(
					ToolStripItemAlignment.Right,
					ToolStripItemDisplayStyle.ImageAndText,
					"Find",
					"Find in Grid",
					Icons.Find.ToBitmap(),
					new EventHandler(findButton_Click)
				);
			}
			#endregion

			#region export button
			if (exportToExcel) {
				this.AddButton(
					ToolStripItemAlignment.Right,
					ToolStripItemDisplayStyle.ImageAndText,
					"Export",
					"Export to Excel (Excel 2003 or higher version required)",
					Icons.Excel.ToBitmap(),
					new EventHandler(exportButton_Click)
				);
			}
			#endregion

		}

		#region management and navigation buttons
		/// <summary>
		/// Adds buttons in the order New, Edit, Delete, each skipped when its Hide flag is set; a
		/// null handler is allowed because AddButton leaves the button without a click handler.
		/// </summary>
		public void AddManagementButtons(EventHandler addNewButtonClick, EventHandler editButtonClick,	EventHandler deleteButtonClick) {
			if (!this.HideAddNewButton) { AddManagementButtonNew(addNewButtonClick); }
			if (!this.HideEditButton) { AddManagementButtonEdit(editButtonClick); }
			if (!this.HideDeleteButton) { AddManagementButtonDelete(deleteButtonClick); }
		}

		// add a standard Delete button
		public ToolStripButton AddManagementButtonDelete(EventHandler buttonClick) {
			return this.AddButton(
				"Delete",
				"Delete Selected Item(s)",
				Icons.Delete.ToBitmap(),
				buttonClick
			);
		}

		// add a standard Edit button
		public ToolStripButton AddManagementButtonEdit(EventHandler buttonClick) {
			return this.AddButton(
				"Edit",
				"Edit Selected Item...",
				Icons.Edit.ToBitmap(),
				buttonClick
			);
		}

		// add a standard New button
		public ToolStripButton AddManagementButtonNew(EventHandler buttonClick) {

			return this.AddButton(
				"New",
				"Add New Item...",
				Icons.AddNew.ToBitmap(),
				buttonClick
			);
		}

		// add a standard View button
		public ToolStripButton AddManagementButtonView(EventHandler buttonClick) {
			// Not covered by any Hide flag or by AddManagementButtons, so callers add it on their
			// own.
			return this.AddButton(
				"View",
				"View Item Details...",
				Icons.View.ToBitmap(),
				buttonClick
			);
		}
		#endregion

		#region standard event handlers

		private void findButton_Click(object sender, EventArgs e) {
			// look for a string in the grid
			try {
				CursorBusy();

				// A new find form is created on every click and shown modelessly, so several can
				// be open at once, each bound to the grid stored at the time of the click.
				Obtaza.Windows.Forms.XGrid.FindForm findForm = new Obtaza.Windows.Forms.XGrid.FindForm();
				findForm.InitializeForm(_grid);
				findForm.Show(); // allow them to search as long as they want to

			} catch (Exception ex) {
				HandleError(ex);
			} finally {
				CursorDefault();
			}
		}

		private void exportButton_Click(object sender, EventArgs e) {
			// export current print settings to excel

			try {
				CursorBusy();

				// Returns early when no grid has been stored; the finally block still resets the
				// cursor.
				if (_grid == null) { return; }

				XLExporter xlExporter = new XLExporter(_grid);
				// The export file is the stored path joined with the stored name, then an
				// underscore, a timestamp in year.month.day_hour.minute.second form and an .xml
				// extension. Exports made in different seconds therefore get distinct names.
				string exportFile = MyFile.Join(_exportPath, _exportFileName);
				string s = string.Empty;
				s = DateTime.Now.ToString("yyyy.MM.dd_HH.mm.ss");
				exportFile = string.Format("{0}_{1}.xml", exportFile, s);
				xlExporter.Export(exportFile);

			} catch (Exception ex) {
				HandleError(ex);
			} finally {
				CursorDefault();
			}
		}

		#endregion

		#region AddButton methods
		/// <summary>
		/// Left-aligned and image-only; the "Refresh" text is assigned but is not drawn in Image
		/// display style.
		/// </summary>
		public ToolStripButton AddRefreshButton(EventHandler buttonClick) {
			return this.AddRefreshButton(ToolStripItemAlignment.Left, buttonClick);
		}

		public ToolStripButton AddRefreshButton(ToolStripItemAlignment alignment, EventHandler buttonClick) {
			return this.AddRefreshButton(
				alignment,
				ToolStripItemDisplayStyle.Image,
				"Refresh",
				"Refresh the screen",
				buttonClick
			);
		}

		public ToolStripButton AddRefreshButton(
			ToolStripItemAlignment alignment,
			ToolStripItemDisplayStyle displayStyle,
			string text,
			string toolTip,
			EventHandler buttonClick
		) {
			return this.AddButton(
				alignment,
				displayStyle,
				text,
				toolTip,
				Icons.Refresh.ToBitmap(),
				buttonClick
			);
		}

		// Add a general Tool Button to the toolbar
		public ToolStripButton AddButton(
			string text,
			Image image,
			EventHandler buttonClick
		) {
			// Left-aligned, with image and text shown and an empty tooltip.
			return this.AddButton(
				ToolStripItemAlignment.Left,
				ToolStripItemDisplayStyle.ImageAndText,
				text,
				string.Empty,
				image,
				buttonClick
			);
		}

		public ToolStripButton AddButton(
				string text,
				string toolTip,
				Image image,
				EventHandler buttonClick
		) {
			return this.AddButton(
				ToolStripItemAlignment.Left,	// alignment
				ToolStripItemDisplayStyle.ImageAndText,	// displayStyle
				text,							// text
				toolTip,						// toolTip
				image,							// image
				buttonClick						// buttonClick
			);
		}

		/// <summary>
		/// The overload that every AddButton, AddRefreshButton and management variant ends in. A
		/// null handler leaves the button without a click handler, and the button is returned so
		/// callers can keep adjusting it.
		/// </summary>
		public ToolStripButton AddButton(
			ToolStripItemAlignment alignment,
			ToolStripItemDisplayStyle displayStyle,
			string text,
			string toolTip,
			Image image,
			EventHandler buttonClick
		) {
			ToolStripButton button = new ToolStripButton();

			button.Alignment = alignment;
			button.DisplayStyle = displayStyle;
			button.Text = text;
			button.ToolTipText = toolTip;
			button.Image = image;
			if (buttonClick != null) { button.Click += buttonClick; }
			this.Items.Add(button);
			return button;
		}
		#endregion

		#region AddSeparator methods
		public void AddSeparator() {
			this.AddSeparator(ToolStripItemAlignment.Left);
		}

		/// <summary>
		/// The separator is appended at the current end of Items, so it falls between the items
		/// added before and after it on the same side.
		/// </summary>
		public void AddSeparator(ToolStripItemAlignment alignment) {
			ToolStripSeparator sep = new ToolStripSeparator();
			sep.Alignment = alignment;
			this.Items.Add(sep);
		}
		#endregion

		#region AddTextBox methods
		public ToolStripTextBox AddTextBox() {
			return this.AddTextBox(
				ToolStripItemAlignment.Left,
				DEFAULT_TEXTBOXWIDTH,
				string.Empty
			);
		}

		public ToolStripTextBox AddTextBox(int width) {
			return this.AddTextBox(
				ToolStripItemAlignment.Left,
				width,
				string.Empty
			);
		}

		public ToolStripTextBox AddTextBox(string toolTip) {
			return this.AddTextBox(
				ToolStripItemAlignment.Left,
				DEFAULT_TEXTBOXWIDTH,
				toolTip
			);
		}


		public ToolStripTextBox AddTextBox(ToolStripItemAlignment alignment) {
			return this.AddTextBox(
				alignment,
				DEFAULT_TEXTBOXWIDTH,
				string.Empty
			);
		}

		public ToolStripTextBox AddTextBox(int width, string toolTip) {
			return this.AddTextBox(
				ToolStripItemAlignment.Left,
				width,
				toolTip
			);
		}

		public ToolStripTextBox AddTextBox(ToolStripItemAlignment alignment, int width) {
			return this.AddTextBox(
				alignment,
				width,
				string.Empty
			);
		}

		/// <summary>
		/// Core text box overload; a requested width below 30 is raised to 30, so a width of 10
		/// produces a 30-pixel box.
		/// </summary>
		public ToolStripTextBox AddTextBox(
			ToolStripItemAlignment alignment,
			int width,
			string toolTip
		) {
			// the tolbar DOES NOT allow a width less than 30pixels!!
			if (width < 30) { width = 30; }

			ToolStripTextBox tBox = new ToolStripTextBox();
			tBox.Alignment = alignment;
			// Turning off AutoSize is what lets the Width set next take effect.
			tBox.AutoSize = false;
			tBox.Width = width;
			tBox.ToolTipText = toolTip;
			this.Items.Add(tBox);
			return tBox;
		}
		#endregion
		public ToolStripLabel AddLabel(string text) {
			return this.AddLabel(ToolStripItemAlignment.Left, text);
		}

		/// <summary>
		/// Appends a text label with the given alignment and returns it so callers can update its
		/// text later.
		/// </summary>
		public ToolStripLabel AddLabel(ToolStripItemAlignment alignment, string text) {
			ToolStripLabel label = new ToolStripLabel();
			label.Alignment = alignment;
			label.Text = text;
			this.Items.Add(label);
			return label;
		}

		/// <summary>
		/// Hands the address to MyApplication.StartExternalAppForFile inside the same busy-cursor
		/// and error-box pattern as the other handlers.
		/// </summary>
		private void obtazaButton_Click(object sender, EventArgs e) {
			// open the vendor web site when the user clicks on the logo
			try {
				CursorBusy();

				MyApplication.StartExternalAppForFile("http://www.fabrikam.example");

			} catch(Exception ex) {
				HandleError(ex);
			} finally {
				CursorDefault();
			}
		}

		#region error handler and cursors
		/// <summary>
		/// Sets the containing form's cursor. Each handler calls this inside try and calls
		/// CursorDefault in finally, so the wait cursor is reset even when the action throws.
		/// </summary>
		private void CursorBusy() {
			this.FindForm().Cursor = Cursors.WaitCursor;
		}
		private void CursorDefault() {
			this.FindForm().Cursor = Cursors.Default;
		}
		/// <summary>
		/// Shows only the exception's message, not its type or stack trace.
		/// </summary>
		private void HandleError(Exception ex) {
			MyMessageBox.ErrorBox(ex.Message);
		}
		#endregion error handler and cursors
	}
}
