/*
 * Lists the product categories and tax codes that still lack a nominal mapping, in two grids, and
 * saves them when OK is pressed. InitializeForm loads both collections and binds them to the
 * grids. It returns false when both are empty so the caller can skip the dialog, and it collapses
 * whichever pane has no rows. The button and closing handlers are attached only after loading, so
 * they can rely on both collections being set. A close without an OK result asks the user to
 * confirm first.
 */
using System;
using System.Windows.Forms;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.UI;
using Obtaza.PrideLia.UI.Controls;
using Obtaza.PrideLia.UI.Forms;
using Obtaza.Windows.Forms;

namespace Obtaza.PrideLia.Franchise.UI.Forms
{
    public partial class NominalMissmappingForm : FormBase
    {

        #region Private Fields

        /// <summary>
        /// Filled by LoadMissmapped in InitializeForm and saved through UpdateAll when OK is
        /// pressed.
        /// </summary>
        private FCProductCategorys _missmappedCategories;
        private FCTaxCodes _missmappedTaxCodes;

        #endregion

        #region Constructor
        public NominalMissmappingForm()
        {
            InitializeComponent();
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// Returns true only when at least one collection has rows. A false return leaves the OK
        /// and closing handlers unattached.
        /// </summary>
        public bool InitializeForm()
        {
            // Initialize the components.
            this.Size = Obtaza.PrideLia.UI.ComponentManager.GetScreenSize(Obtaza.PrideLia.UI.ComponentManager.ScreenSizeEnum.Small);
            this.Text = "Product Category Sage Miss-Mapping";
            titlePanel1.TitleImage = Icons.Mapping.ToBitmap();
            titlePanel1.Title = "Product Category Sage Miss-Mapping";
            titlePanel1.SubTitle = "The following categories have to be mapped to Sage nominal codes";

            _missmappedCategories = new FCProductCategorys();
            _missmappedCategories.LoadMissmapped();
            productCatgeoryGrid1.InitializeGrid(_missmappedCategories, false, false);

            _missmappedTaxCodes = new FCTaxCodes();
            _missmappedTaxCodes.LoadMissmapped();
            taxCodeGrid1.InitializeGrid(_missmappedTaxCodes, false, false);

            // Returning here skips the handler wiring below, so a form that got false has no save
            // logic and no close confirmation.
            if (_missmappedTaxCodes.Count == 0 && _missmappedCategories.Count == 0) return false;
            
            // Collapsing an empty pane lets the other fill the split container. Both cannot
            // collapse here, because the line above already returned when both were empty.
            splitContainer1.Panel1Collapsed = (_missmappedCategories.Count == 0);
            splitContainer1.Panel2Collapsed = (_missmappedTaxCodes.Count == 0);

            dialogButtonPanel1.ButtonClick += new ButtonClickEventHandler(dialogButtonPanel1_ButtonClick);
            this.FormClosing += new FormClosingEventHandler(NominalMissmappingForm_FormClosing);

            return true;
        }

        #endregion

        #region Form Event Handlers
        private void NominalMissmappingForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                CursorBusy();

                // Any close not marked OK, such as the window's close box, prompts. Answering no
                // cancels the close, so the form stays open.
                if (this.DialogResult != DialogResult.OK)
                {
                    if (!MyMessageBox.IsConfirmed("Are you sure you want to cancel without assigning the Sage nominal codes?" +
                                                  "\n\nNOTE: The sage posting will not be possible until all new categories or tax codes have been mapped to Sage!"))
                    {
                        e.Cancel = true;
                    }
                }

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

        #region Base Event Handlers

        private void dialogButtonPanel1_ButtonClick(object sender, DialogButtonPanelClickEventArgs e)
        {
            try
            {
                CursorBusy();
                if (e.Button == DialogButtonEnum.OK)
                {
                    // The flag lets both collections attempt their save before failing, so both
                    // grids can show their error columns in one pass.
                    var error = false;
                    productCatgeoryGrid1.EndEdits();
                    if (!_missmappedCategories.UpdateAll())
                    {
                        productCatgeoryGrid1.TriggerErrorColumn(true);
                        error = true;
                    }

                    taxCodeGrid1.EndEdits();
                    if (!_missmappedTaxCodes.UpdateAll())
                    {
                        taxCodeGrid1.TriggerErrorColumn(true);
                        error = true;
                    }

                    // The throw is caught below and reported by HandleError. DialogResult stays
                    // unset, so the form remains open for corrections.
                    if (error) throw new Exception("Some invalid data were provided, see error column for further details!");                   

                    // Reached only when both UpdateAll calls succeeded.
                    this.DialogResult = DialogResult.OK;
                }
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
    }
}
