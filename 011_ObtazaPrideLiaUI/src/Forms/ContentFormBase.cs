using System;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.UI.Controls;

namespace Obtaza.PrideLia.UI.Forms
{
    /// <summary>
    /// The base of the add-on's windows: a toolbar at the top, the content panel, and the dialog
    /// buttons at the bottom (Close until a derived form picks another layout).
    /// </summary>
    public class ContentFormBase : Form
    {
        #region Fields
        protected ToolBarBase toolBar;
        protected PanelControl mainContainerPanel;
        protected DialogButtonPanel dialogButtonPanel;
        #endregion

        #region Constructors
        public ContentFormBase()
        {
            toolBar = new ToolBarBase();
            mainContainerPanel = new PanelControl();
            dialogButtonPanel = new DialogButtonPanel();

            toolBar.Dock = DockStyle.Top;
            toolBar.Name = "toolBar";
            mainContainerPanel.Dock = DockStyle.Fill;
            mainContainerPanel.Name = "mainContainerPanel";
            dialogButtonPanel.Dock = DockStyle.Bottom;
            dialogButtonPanel.Name = "dialogButtonPanel";

            // The filling panel is added first, so it takes what the docked bars leave.
            Controls.Add(mainContainerPanel);
            Controls.Add(dialogButtonPanel);
            Controls.Add(toolBar);
            StartPosition = FormStartPosition.CenterScreen;
        }
        #endregion

        #region Public Methods
        /// <summary>Sets the title and icon and adds the support buttons to the toolbar.</summary>
        public void InitializeForm(string formTitle)
        {
            Text = formTitle;
            Icon = Icons.PrideLiaionIcon;
            toolBar.AddObtazaButton();
        }

        public void InitializeForm(string formTitle, Size size)
        {
            Size = size;
            InitializeForm(formTitle);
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
