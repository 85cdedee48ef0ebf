using System.Windows.Forms;
using Obtaza.PrideLia.UI.Forms;
using System.Drawing;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia.SageLink;
using Obtaza.Windows;

namespace Obtaza.PrideLia.UI
{
	public class ComponentManager
	{
        #region Public Methods
            /// <summary>
            /// Return the screen size for a predefined screen size
            /// </summary>
            /// <param name="size"></param>
            /// <returns></returns>
            public static Size GetScreenSize(ScreenSizeEnum size)
            {
                // Custom falls back to 500 x 400 through this overload, so it matches Small unless
                // the other overload is called with real dimensions.
                return GetScreenSize(size, 500, 400);
            }
            /// <summary>
            /// Return the screen size for a predefined screen size
            /// </summary>
            /// <param name="size"></param>
            /// <param name="customWidth"></param>
            /// <param name="customHeight"></param>
            /// <returns></returns>
            public static Size GetScreenSize(ScreenSizeEnum size, int customWidth, int customHeight)
            {
                //Default (Small)
                Size s = new Size(500, 400);

                // Any value outside the four cases keeps the Small default set above.
                switch (size)
                {
                    case ScreenSizeEnum.Small :
                        s = new Size(500, 400);
                        break;

                    case ScreenSizeEnum.Medium:
                        s = new Size(900, 700);
                        break;

                    case ScreenSizeEnum.Big:
                        s = new Size(1300, 900);
                        break;
                    case ScreenSizeEnum.Custom:
                        // Custom width and height are not checked, so zero or negative values are
                        // returned as given. The clamp below only tests for oversize.
                        s = new Size(customWidth, customHeight);
                        break;
                }

                // If either side is too large, both sides are replaced. Big (1300 x 900) on a 1280
                // x 1000 working area becomes 1280 x 1000, not 1280 x 900.
                if (s.Width > Screen.PrimaryScreen.WorkingArea.Width ||
                    s.Height > Screen.PrimaryScreen.WorkingArea.Height)
                {
                    //If the size is greater than the screen working area then set it to the screen working area
                    s = Screen.PrimaryScreen.WorkingArea.Size;
                }

                return s;
            }
            /// <summary>
            /// Sends a query message to the support department
            /// </summary>
            /// <returns></returns>
            public static bool SendObtazaQuery()
            {
                var frm = new TextInputForm();

                frm.InitializeForm("Send Query to Northwind support", "Enter a query message for Northwind support and click ok", 500);

                // Cancel or close returns false and nothing is sent.
                if (frm.ShowDialog() != DialogResult.OK)
                {
                    return false;
                }

                // The result is whatever the mail service reports.
                return EMailService.SendObtazaQueryMail(frm.InputText);
            }

        #endregion

        #region Enumerations
            public enum ScreenSizeEnum
            {
                Small,
                Medium,
                Big,
                Custom,
                Normal = Medium,
                Large = Big,
                FacebookSize = Big
            }
        #endregion
	}
}
