/*
 * Shows a header strip with an icon, a title and an optional subtitle, and lets callers fill it
 * through properties or the InitializeForm overloads. The controls come from the designer-built
 * layout: the icon is docked left, the title at the top and the subtitle fills the rest. Setting
 * the subtitle through SubTitle or InitializeForm re-runs SetSubTitleVisibility, so an empty
 * subtitle frees its space. A Resize handler keeps the icon square as the panel's height changes.
 */
using System;
using System.Drawing;
using Obtaza.PrideLia.Resources;

namespace Obtaza.PrideLia.UI.Controls
{
    public partial class TitlePanel : UserControlBase
    {
        #region Public members...
        public string Title
        {
            get
            {
                return titleLabel.Text;
            }
            set
            {
                titleLabel.Text = value;
            }
        }

        public string SubTitle
        {
            get
            {
                return subTitleLabel.Text;
            }
            // Visibility is recomputed after the text changes, so clearing the subtitle here hides
            // the label.
            set
            {
                subTitleLabel.Text = value;
                SetSubTitleVisibility();
            }
        }

        public Color TitleForeColor
        {
            get
            {
                return titleLabel.ForeColor;
            }
            set
            {
                titleLabel.ForeColor = value;
            }
        }

        public Color SubTitleForeColor
        {
            get
            {
                return subTitleLabel.ForeColor;
            }
            set
            {
                subTitleLabel.ForeColor = value;
            }
        }

        public Image TitleImage
        {
            get
            {
                return titleIconPictureBox.Image;
            }
            set
            {
                titleIconPictureBox.Image = value;
            }
        }

        public TitlePanel()
        {
            InitializeComponent();

            Resize += TitlePanel_Resize;
        }

        /// <summary>
        /// Passes an empty subtitle, so the subtitle label ends up hidden.
        /// </summary>
        public void InitializeForm(string title, Image image)
        {
            InitializeForm(title, string.Empty, image);
        }

        public void InitializeForm(string title, string subTitle, Image image)
        {
            // Writes the labels directly rather than through the properties, so visibility is set
            // once by the call below.
            titleLabel.Text = title;
            subTitleLabel.Text = subTitle;
            titleIconPictureBox.Image = image;

            SetSubTitleVisibility();
        }

        /// <summary>
        /// Goes through the properties, so the long subtitle makes the subtitle label visible.
        /// </summary>
        public void SetPendingTransactionWarningLayout()
        {
            TitleImage = Icons.Symbol_Exclamation.ToBitmap();
            Title = "Warning Message";
            SubTitle = "There are pending transactions, all changes applied to the settings will be applied to all pending transactions!";
        }
        #endregion...

        #region Event handlers...
        /// <summary>
        /// The icon is docked left, so its height follows the panel; copying that height into its
        /// width keeps it square, e.g. a 58-pixel panel with 3-pixel padding gives roughly a 48x48
        /// icon area.
        /// </summary>
        private void TitlePanel_Resize(object sender, EventArgs e)
        {
            try
            {
                titleIconPictureBox.Width = titleIconPictureBox.Height;
            }
            catch (Exception)
            {
            }
        }
        #endregion...

        #region Utility...
        private void SetSubTitleVisibility()
        {
            // Trim makes a whitespace-only subtitle count as empty, e.g. "  " hides the label.
            subTitleLabel.Visible = !string.IsNullOrEmpty(subTitleLabel.Text.Trim());
        }
        #endregion...
    }
}
