/*
 * Shows one file's name, type, size, dates, attributes, location and icon in a strip held at 54
 * pixels high. Setting FilePath builds a MyFile and puts it in the binding source that the
 * designer wires to the value labels, then extracts the file's associated icon. An empty path or
 * any failure clears the panel back to a blank icon and default cursors. Clicking the name or
 * location label passes the bound file's path or location to an external app, with a busy cursor
 * around the call and errors shown in a message box.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using Obtaza.Resources.v2;

namespace Obtaza.Windows.Forms.v2.Controls
{
    public partial class FileInfoPanel : UserControlBase
    {
        #region :: Events :: Handler ::

        /// <summary>
        /// Reads the location from the bound MyFile rather than from _filePath, so after a cleared
        /// or failed load the click does nothing.
        /// </summary>
        private void fileLocationLabel_Click(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();

                if (MyFile == null)
                {
                    // The early return still runs the finally block, so the cursor is restored.
                    return;
                }

                Obtaza.CodeBase.MyApplication.StartExternalAppForFile(MyFile.FileLocation);
            }
            catch (Exception ex)
            {
                HandleError(ex);
            }
            finally
            {
                CursorDefault();
            }
        }

        private void fileNameLabel_Click(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();

                if (MyFile == null)
                {
                    return;
                }

                // Opens the file itself, whereas the location label opens its containing location.
                Obtaza.CodeBase.MyApplication.StartExternalAppForFile(MyFile.FilePath);
            }
            catch (Exception ex)
            {
                HandleError(ex);
            }
            finally
            {
                CursorDefault();
            }
        }

        #endregion

        #region :: Field ::

        private string _filePath;

        #endregion

        #region :: Properties ::

        /// <summary>
        /// Every set reloads, even when the path is unchanged; null or empty clears the panel.
        /// </summary>
        public string FilePath
        {
            get { return _filePath; }
            set
            {
                _filePath = value;
                RefershFileInfo();
            }
        }

        /// <summary>
        /// Null when nothing is bound; the cast expects only MyFile objects ever to be assigned as
        /// the data source.
        /// </summary>
        public Obtaza.CodeBase.v2.MyFile MyFile
        {
            get
            {
                if (bindingSource1.DataSource == null)
                {
                    return null;
                }

                return (Obtaza.CodeBase.v2.MyFile) bindingSource1.DataSource;
            }
        }

        #endregion

        #region :: Constructor ::

        public FileInfoPanel()
        {
            InitializeComponent();

            // The layout engine then keeps the 54 pixels as well, instead of undoing each resize.
            MinimumSize = MaximumSize = new Size(0, 54);
            Resize += FileInfoPanel_Resize;
            fileNameLabel.Click += fileNameLabel_Click;
            fileLocationLabel.Click += fileLocationLabel_Click;
        }

        #endregion

        #region :: Methods :: Private ::

        private void RefershFileInfo()
        {
            try
            {
                if (string.IsNullOrEmpty(_filePath))
                {
                    ClearControl();
                    return;
                }

                fileNameLabel.Cursor = Cursors.Hand;
                fileLocationLabel.Cursor = Cursors.Hand;

                // The bound labels then refresh from this object's FileName, SizeDisplay, FileType
                // and date properties.
                bindingSource1.DataSource = new Obtaza.CodeBase.v2.MyFile(_filePath);

                // If this throws, the catch clears everything, including the data just bound, so
                // no half-loaded details stay on screen.
                fileIconPictureBox.Image = System.Drawing.Icon.ExtractAssociatedIcon(_filePath).ToBitmap();
            }
            catch (Exception)
            {
                ClearControl();
            }
        }

        /// <summary>
        /// Swallows its own errors because it is also the fallback inside RefershFileInfo's catch
        /// block.
        /// </summary>
        private void ClearControl()
        {
            try
            {
                fileNameLabel.Cursor = Cursors.Default;
                fileLocationLabel.Cursor = Cursors.Default;
                // Empty cursors and the blank icon make the labels look unclickable while no file
                // is bound.
                fileIconPictureBox.Image = Icons.BlankIcon.ToBitmap();
                bindingSource1.DataSource = null;
            }
            catch (Exception)
            { }
        }
        
        #endregion

        #region :: Methods :: Event Handlers ::

        private void FileInfoPanel_Resize(object sender, EventArgs e)
        {
            try
            {
                // Forces the height back to 54 whenever a parent or docking tries to change it;
                // the width stays free.
                Height = 54;
            }
            catch (Exception)
            { }
        }

        public void InitializeControl()
        { }
        #endregion
    }
}
