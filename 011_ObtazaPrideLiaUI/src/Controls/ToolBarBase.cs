/*
 * Builds tool strips for forms: a fixed-height strip with 32x32 images, helpers to add buttons,
 * labels and separators, and optional grid buttons. AddGridExtensionButton stores a grid, export
 * folder and file name in fields that the Find and Export click handlers read later, so it must be
 * called before those buttons are used. Each handler shows a wait cursor on the hosting form,
 * reports exceptions through the shared error form, and restores the cursor in a finally block.
 * The vendor buttons either open a web site or start a support query.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;
using Obtaza.CodeBase;
using Obtaza.SageLink.ObjectStore;
using Obtaza.PrideLia;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia.UI.Grids;
using Obtaza.PrideLia.UI.Forms;
using Obtaza.PrideLia.Resources;

using Adv = Obtaza.Windows.Forms.XGrid;

namespace Obtaza.PrideLia.UI.Controls
{
    public class ToolBarBase : ToolStrip
    {
        /// <summary>
        /// Set only by AddGridExtensionButton; a later call replaces the grid and export settings
        /// used by both handlers.
        /// </summary>
        XGridBase _grid;
        string _exportPath;
        string _exportFileName;

        #region Public members...
        /// <summary>
        /// AutoSize is off so the strip keeps the 46-pixel height instead of shrinking to its
        /// items.
        /// </summary>
        public ToolBarBase()
        {
            AutoSize = false;
            Height = 46;
            Padding = new Padding(3);

            ImageScalingSize = new System.Drawing.Size(32, 32);

            GripStyle = ToolStripGripStyle.Hidden;
        }

        public void AddObtazaButton()
        {
            // Items aligned Right are laid out from the right edge in the order added, so this
            // logo button sits outermost, then the separator, then the support button.
            AddButton(ToolStripItemAlignment.Right, ToolStripItemDisplayStyle.Image,
                string.Empty, "Visit Obderix Cloud web site", Resources.Images.EnvisageLogo, obtazaButton_Click);

            AddSeparator(ToolStripItemAlignment.Right);

            AddButton(ToolStripItemAlignment.Right, ToolStripItemDisplayStyle.Image,
                string.Empty, "Send a query to Obderix support...", Icons.EnvisageSupportMail.ToBitmap(), obtazaSendQueryButton_Click);
        }

        public void AddGridExtensionButton(XGridBase grid, string exportPath, string exportFileName)
        {
            // Enables both the Find and Export buttons; quickSearch is passed as true.
            AddGridExtensionButton(grid, true, true, true, exportPath, exportFileName);
        }

        public void AddGridExtensionButton(XGridBase grid, bool exportToExcel, bool findInGrid, bool quickSearch, string exportPath, string exportFileName)
        {
            // Checked before the fields are assigned, so a null grid leaves any earlier grid
            // settings in place.
            if (grid == null)
            {
                throw new Exception("Parameter 'grid' cannot be null!");
            }

            _grid = grid;
            _exportPath = exportPath;
            _exportFileName = exportFileName;

            // Find is added before Export, so with right alignment Find appears further to the
            // right.
            if (findInGrid)
            {
                AddButton(ToolStripItemAlignment.Right, ToolStripItemDisplayStyle.ImageAndText, 
                    "Find", "Find in Grid", Resources.Icons.Find.ToBitmap(), findButton_Click);
            }

            if (exportToExcel)
            {
                AddButton(ToolStripItemAlignment.Right, ToolStripItemDisplayStyle.ImageAndText,
                    "Export", "Export to Excel (Excel 2003 or higher version required)", Resources.Icons.Excel.ToBitmap(), exportButton_Click);
            }
        }

        /// <summary>
        /// Add custom button control to toolstrip...
        /// </summary>
        /// <param name="text"></param>
        /// <param name="image"></param>
        /// <param name="buttonClick"></param>
        /// <returns></returns>
        public ToolStripButton AddButton(string text, Image image, EventHandler buttonClick)
        {
            // Left-aligned with image and text and no tooltip.
            return AddButton(ToolStripItemAlignment.Left, ToolStripItemDisplayStyle.ImageAndText, 
                text, string.Empty, image, buttonClick);
        }

        /// <summary>
        /// Add custom button control to toolstrip...
        /// </summary>
        /// <param name="text"></param>
        /// <param name="toolTip"></param>
        /// <param name="image"></param>
        /// <param name="buttonClick"></param>
        /// <returns></returns>
        public ToolStripButton AddButton(string text, string toolTip, Image image, EventHandler buttonClick)
        {
            return AddButton(ToolStripItemAlignment.Left, ToolStripItemDisplayStyle.ImageAndText, 
                text, toolTip, image, buttonClick);
        }

        /// <summary>
        /// Add custom button control to toolstrip in specific location...
        /// </summary>
        /// <param name="alignment"></param>
        /// <param name="displayStyle"></param>
        /// <param name="text"></param>
        /// <param name="toolTip"></param>
        /// <param name="image"></param>
        /// <param name="buttonClick"></param>
        /// <returns></returns>
        public ToolStripButton AddButton(ToolStripItemAlignment alignment, ToolStripItemDisplayStyle displayStyle,
            string text, string toolTip, Image image, EventHandler buttonClick)
        {
            ToolStripButton button = new ToolStripButton();

            button.Alignment = alignment;
            button.DisplayStyle = displayStyle;
            button.Text = text;
            button.ToolTipText = toolTip;
            button.Image = image;

            if (buttonClick != null)
            {
                button.Click += buttonClick;
            }

            Items.Add(button);

            return button;
        }

        /// <summary>
        /// Add custom label control to toolstrip in specific location...
        /// </summary>
        /// <param name="alignment"></param>
        /// <param name="displayStyle"></param>
        /// <param name="text"></param>
        /// <param name="toolTip"></param>
        /// <param name="image"></param>
        /// <returns></returns>
        public ToolStripLabel AddLabel( ToolStripItemAlignment alignment, ToolStripItemDisplayStyle displayStyle,
            string text, string toolTip, Image image)
        {
            ToolStripLabel label = new ToolStripLabel();

            label.Alignment = alignment;
            label.DisplayStyle = displayStyle;
            label.Text = text;
            label.ToolTipText = toolTip;
            label.Image = image;

            Items.Add(label);

            return label;
        }

        /// <summary>
        /// Add custom separator control to toolstrip...
        /// </summary>
        public void AddSeparator()
        {
            // Left alignment, matching the short AddButton overloads.
            AddSeparator(ToolStripItemAlignment.Left);
        }

        /// <summary>
        /// Add custom separator control to toolstrip in specific location...
        /// </summary>
        /// <param name="alignment"></param>
        public void AddSeparator(ToolStripItemAlignment alignment)
        {
            ToolStripSeparator separator = new ToolStripSeparator();

            separator.Alignment = alignment;

            Items.Add(separator);
        }
        #endregion...

        #region Event handlers...
        private void findButton_Click(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();

                // A new non-modal find window opens on every click, each bound to the stored grid.
                Obtaza.Windows.Forms.XGrid.FindForm findForm = new Obtaza.Windows.Forms.XGrid.FindForm();

                findForm.InitializeForm(_grid);
                findForm.Show();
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

        private void exportButton_Click(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();
                // Returning inside try still runs the finally block, so the cursor is reset.
                if (_grid == null)
                {
                    return;
                }

                XLGridExporter exporter = new XLGridExporter();

                // The name becomes the joined path plus a "_yyyy.MM.dd_HH.mm.ss" timestamp and
                // ".xml", e.g. Nominals_ followed by the current time to the second.
                string fileName = MyFile.Join(_exportPath, _exportFileName);

                fileName = string.Format("{0}_{1}.xml", fileName, DateTime.Now.ToString("yyyy.MM.dd_HH.mm.ss"));

                exporter.ExportExcelXML(_grid, fileName);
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

        private void obtazaButton_Click(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();
                // Opens the address through the shell's external-application launcher rather than
                // inside the program.
                MyApplication.StartExternalAppForFile("http://www.obderixcloud.example");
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

        private void obtazaSendQueryButton_Click(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();
                ComponentManager.SendObtazaQuery();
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
        #endregion...

        #region Utility...
        /// <summary>
        /// Acts on the form that hosts the strip, so the strip must already sit on a form; it keeps
        /// its own helpers because ToolStrip does not derive from UserControlBase.
        /// </summary>
        private void CursorBusy()
        {
            FindForm().Cursor = Cursors.WaitCursor;
        }

        private void CursorDefault()
        {
            FindForm().Cursor = Cursors.Default;
        }
        /// <summary>
        /// Only the exception message is passed on; the stack trace and inner exceptions are
        /// dropped.
        /// </summary>
        private void HandleError(Exception ex)
        {
            AdvancedErrorMessageForm.HandleHerror(ex.Message);
        }
        #endregion...
    }
}
