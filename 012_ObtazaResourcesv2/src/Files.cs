/*
 * Publishes one embedded text entry by forwarding to the internal Properties.Resources class,
 * which performs the lookup.
 */
using Obtaza.Resources.v2.Properties;

namespace Obtaza.Resources.v2
{
   using Resources = Obtaza.Resources.v2.Properties.Resources;

   public class Files
   {
      #region FILES
      public static string License4Development_v1 { get { return Resources.License4Development_v1; } }
      #endregion
   }
}
