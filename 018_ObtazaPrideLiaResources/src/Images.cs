/*
 * Supplies logos as Image values: EnvisageLogo converts the envisage_logo icon resource with
 * ToBitmap, while EvdeViaLogo returns its resource as it is.
 */
using System.Drawing;

namespace Obtaza.PrideLia.Resources
{
    public class Images
    {
        public static Image EnvisageLogo
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.envisage_logo.ToBitmap();
            }
        }

        public static Image EvdeViaLogo
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.evdevias_logo;
            }
        }
    }

}
