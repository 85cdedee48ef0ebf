/*
 * Holds a fixed palette as static read-only properties for callers that need shared colours. Each
 * getter returns a new opaque Color value, since the three-argument FromArgb sets alpha to 255.
 */
using System.Drawing;

namespace Obtaza.Resources.v2
{
   public class Colors
   {
      #region COLOURS
      public static Color ObtazaDarkGreen { get { return Color.FromArgb(19, 58, 32); } }
      public static Color ObtazaDarkRed { get { return Color.FromArgb(95, 15, 14); } }
      public static Color ObtazaDarkGrey { get { return Color.FromArgb(77, 77, 77); } }
      public static Color ObtazaGrey { get { return Color.FromArgb(102, 102, 102); } }
      public static Color ObtazaOrange { get { return Color.FromArgb(235, 140, 35); } }
      public static Color ObtazaRed { get { return Color.FromArgb(215, 15, 15); } }
      #endregion
   }
}
