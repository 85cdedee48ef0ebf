/*
 * Exposes embedded icons publicly under caller-facing names, each getter forwarding to one
 * property of the internal Properties.Resources class, which fetches the icon through its shared
 * ResourceManager on every access. Public names need not match resource entry names, for example
 * AddNew reads Symbol_Add and View reads Icon_ViewDetails. Renaming an entry in the resource file
 * therefore means changing only the right-hand side here.
 */
using Obtaza.Resources.v2.Properties;
using System.Drawing;

namespace Obtaza.Resources.v2
{
   using Resources = Obtaza.Resources.v2.Properties.Resources;

   public class Icons
   {
      #region ICONS
      public static Icon BlankIcon { get { return Resources.Icon_Blank; } }
      public static Icon EnvisageLogo { get { return Resources.envisage_logo; } }
      public static Icon SageL50Logo { get { return Resources.Icon_SageL50; } }
      public static Icon Sage200Logo { get { return Resources.Icon_Sage200; } }
      public static Icon Find { get { return Resources.Icon_Find; } }
      public static Icon Excel { get { return Resources.Icon_Excel; } }
      public static Icon Refresh { get { return Resources.Symbol_Refresh; } }
      public static Icon Error { get { return Resources.Symbol_Error; } }
      public static Icon Information { get { return Resources.Symbol_Information; } }
      public static Icon AddNew { get { return Resources.Symbol_Add; } }
      public static Icon Edit { get { return Resources.Icon_Edit; } }
      public static Icon Delete { get { return Resources.Symbol_Delete; } }
      public static Icon View { get { return Resources.Icon_ViewDetails; } }
      public static Icon Check { get { return Resources.Symbol_Check; } }
      public static Icon ImportFile { get { return Resources.Icon_ImportFile; } }
      public static Icon Help { get { return Resources.Symbol_Help; } }
      public static Icon Key { get { return Resources.Icon_Key; } }
      public static Icon ArrowUp { get { return Resources.Icon_ArrowUp; } }
      public static Icon ArrowDown { get { return Resources.Icon_ArrowDown; } }
      #endregion
   }
}
