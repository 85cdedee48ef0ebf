/*
 * Exposes embedded bitmaps publicly as Image through the internal Properties.Resources class. The
 * Bitmap each resource getter returns widens to Image by an implicit reference conversion.
 */
using Obtaza.Resources.v2.Properties;
using System.Drawing;

namespace Obtaza.Resources.v2
{
   using Resources = Obtaza.Resources.v2.Properties.Resources;

   public class Images
   {
      #region IMAGES
      public static Image EnvisageLogo { get { return Resources.Envisage_Logo_v2_Small; } }
      public static Image EnvisageLogoJUT { get { return Resources.Envisage_LogoJUT_v2_Small; } }
      public static Image DateAndTime { get { return Resources.Image_DateTime; } }
      #endregion
   }
}
