/*
 * Gives typed access to the icons, bitmaps and text embedded in this assembly, and it is what the
 * public Files, Icons and Images classes forward to. Every property asks one lazily created
 * ResourceManager for a named entry, passing the shared Culture, and then casts the result to its
 * expected type. Setting Culture therefore changes the culture used by every later lookup. A
 * missing entry yields null, and an entry of another type throws InvalidCastException at the cast.
 */
using System.Text;

namespace Obtaza.Resources.v2.Properties
{
   /// <summary>
   /// Marked as non-user code, so the debugger steps over these members by default.
   /// </summary>
   [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
   [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
   internal class Resources
   {
      /// <summary>
      /// Cached on the first read of ResourceManager and then reused; nothing in this class resets
      /// it.
      /// </summary>
      private static global::System.Resources.ResourceManager resourceMan;

      /// <summary>
      /// Null by default. A null culture makes ResourceManager resolve entries with the current
      /// thread's CurrentUICulture and fall back to the neutral resources.
      /// </summary>
      private static global::System.Globalization.CultureInfo resourceCulture;

      /// <summary>
      /// Every member is static, so instances carry no state. The attribute only silences an
      /// analysis warning about this uncalled constructor.
      /// </summary>
      [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
      internal Resources()
      {
      }

      /// <summary>
      /// Hidden from ordinary IntelliSense listings by the EditorBrowsable attribute.
      /// </summary>
      [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
      internal static global::System.Resources.ResourceManager ResourceManager
      {
         get
         {
            // ReferenceEquals tests for null without invoking any equality operator overload.
            if (object.ReferenceEquals(resourceMan, null))
            {
               // The base name must match the embedded .resources name in this assembly exactly.
               // If it does not, lookups throw MissingManifestResourceException.
               global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Obtaza.Resources.v2.Properties.Resources", typeof(Resources).Assembly);
               resourceMan = temp;
            }
            return resourceMan;
         }
      }

      /// <summary>
      /// Shared by every property below, so a value set here applies to all later lookups in the
      /// process.
      /// </summary>
      [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
      internal static global::System.Globalization.CultureInfo Culture
      {
         get
         {
            return resourceCulture;
         }
         set
         {
            resourceCulture = value;
         }
      }

      /// <summary>
      /// Each property follows the same pattern: fetch by exact entry name, then cast. An absent
      /// entry gives a null Icon rather than an exception.
      /// </summary>
      internal static global::System.Drawing.Icon envisage_logo
      {
         get
         {
            object obj = ResourceManager.GetObject("envisage_logo", resourceCulture);
            return ((global::System.Drawing.Icon)(obj));
         }
      }

      /// <summary>
      /// Returned as Bitmap; the public Images class exposes it as Image.
      /// </summary>
      internal static global::System.Drawing.Bitmap Envisage_Logo_v2_Small
      {
         get
         {
            object obj = ResourceManager.GetObject("Envisage_Logo_v2_Small", resourceCulture);
            return ((global::System.Drawing.Bitmap)(obj));
         }
      }

      internal static global::System.Drawing.Bitmap Envisage_LogoJUT_v2_Small
      {
         get
         {
            object obj = ResourceManager.GetObject("Envisage_LogoJUT_v2_Small", resourceCulture);
            return ((global::System.Drawing.Bitmap)(obj));
         }
      }

      internal static global::System.Drawing.Icon Icon_ArrowDown
      {
         get
         {
            object obj = ResourceManager.GetObject("Icon_ArrowDown", resourceCulture);
            return ((global::System.Drawing.Icon)(obj));
         }
      }

      internal static global::System.Drawing.Icon Icon_ArrowUp
      {
         get
         {
            object obj = ResourceManager.GetObject("Icon_ArrowUp", resourceCulture);
            return ((global::System.Drawing.Icon)(obj));
         }
      }

      /// <summary>
      /// Backs Icons.BlankIcon.
      /// </summary>
      internal static global::System.Drawing.Icon Icon_Blank
      {
         get
         {
            object obj = ResourceManager.GetObject("Icon_Blank", resourceCulture);
            return ((global::System.Drawing.Icon)(obj));
         }
      }

      internal static global::System.Drawing.Icon Icon_Edit
      {
         get
         {
            object obj = ResourceManager.GetObject("Icon_Edit", resourceCulture);
            return ((global::System.Drawing.Icon)(obj));
         }
      }

      internal static global::System.Drawing.Icon Icon_Excel
      {
         get
         {
            object obj = ResourceManager.GetObject("Icon_Excel", resourceCulture);
            return ((global::System.Drawing.Icon)(obj));
         }
      }

      internal static global::System.Drawing.Icon Icon_Find
      {
         get
         {
            object obj = ResourceManager.GetObject("Icon_Find", resourceCulture);
            return ((global::System.Drawing.Icon)(obj));
         }
      }

      /// <summary>
      /// Backs Icons.ImportFile.
      /// </summary>
      internal static global::System.Drawing.Icon Icon_ImportFile
      {
         get
         {
            object obj = ResourceManager.GetObject("Icon_ImportFile", resourceCulture);
            return ((global::System.Drawing.Icon)(obj));
         }
      }

      internal static global::System.Drawing.Icon Icon_Key
      {
         get
         {
            object obj = ResourceManager.GetObject("Icon_Key", resourceCulture);
            return ((global::System.Drawing.Icon)(obj));
         }
      }

      internal static global::System.Drawing.Icon Icon_Sage200
      {
         get
         {
            object obj = ResourceManager.GetObject("Icon_Sage200", resourceCulture);
            return ((global::System.Drawing.Icon)(obj));
         }
      }

      internal static global::System.Drawing.Icon Icon_SageL50
      {
         get
         {
            object obj = ResourceManager.GetObject("Icon_SageL50", resourceCulture);
            return ((global::System.Drawing.Icon)(obj));
         }
      }

      internal static global::System.Drawing.Icon Icon_Settings
      {
         get
         {
            object obj = ResourceManager.GetObject("Icon_Settings", resourceCulture);
            return ((global::System.Drawing.Icon)(obj));
         }
      }

      internal static global::System.Drawing.Icon Icon_ViewDetails
      {
         get
         {
            object obj = ResourceManager.GetObject("Icon_ViewDetails", resourceCulture);
            return ((global::System.Drawing.Icon)(obj));
         }
      }

      /// <summary>
      /// Backs Images.DateAndTime.
      /// </summary>
      internal static global::System.Drawing.Bitmap Image_DateTime
      {
         get
         {
            object obj = ResourceManager.GetObject("Image_DateTime", resourceCulture);
            return ((global::System.Drawing.Bitmap)(obj));
         }
      }

      /// <summary>
      /// This entry is text rather than an object, so GetString is used. It returns null if the
      /// entry is absent and throws InvalidOperationException if the entry is not a string.
      /// </summary>
      internal static string License4Development_v1
      {
         get
         {
            return ResourceManager.GetString("License4Development_v1", resourceCulture);
         }
      }

      /// <summary>
      /// Backs Icons.AddNew. The public and resource names differ, so search by the resource name
      /// when tracing usages.
      /// </summary>
      internal static global::System.Drawing.Icon Symbol_Add
      {
         get
         {
            object obj = ResourceManager.GetObject("Symbol_Add", resourceCulture);
            return ((global::System.Drawing.Icon)(obj));
         }
      }

      internal static global::System.Drawing.Icon Symbol_Check
      {
         get
         {
            object obj = ResourceManager.GetObject("Symbol_Check", resourceCulture);
            return ((global::System.Drawing.Icon)(obj));
         }
      }

      internal static global::System.Drawing.Icon Symbol_Construction
      {
         get
         {
            object obj = ResourceManager.GetObject("Symbol_Construction", resourceCulture);
            return ((global::System.Drawing.Icon)(obj));
         }
      }

      /// <summary>
      /// Backs Icons.Delete.
      /// </summary>
      internal static global::System.Drawing.Icon Symbol_Delete
      {
         get
         {
            object obj = ResourceManager.GetObject("Symbol_Delete", resourceCulture);
            return ((global::System.Drawing.Icon)(obj));
         }
      }

      internal static global::System.Drawing.Icon Symbol_Error
      {
         get
         {
            object obj = ResourceManager.GetObject("Symbol_Error", resourceCulture);
            return ((global::System.Drawing.Icon)(obj));
         }
      }

      internal static global::System.Drawing.Icon Symbol_Exclamation
      {
         get
         {
            object obj = ResourceManager.GetObject("Symbol_Exclamation", resourceCulture);
            return ((global::System.Drawing.Icon)(obj));
         }
      }

      internal static global::System.Drawing.Icon Symbol_Help
      {
         get
         {
            object obj = ResourceManager.GetObject("Symbol_Help", resourceCulture);
            return ((global::System.Drawing.Icon)(obj));
         }
      }

      internal static global::System.Drawing.Icon Symbol_Information
      {
         get
         {
            object obj = ResourceManager.GetObject("Symbol_Information", resourceCulture);
            return ((global::System.Drawing.Icon)(obj));
         }
      }

      /// <summary>
      /// Backs Icons.Refresh.
      /// </summary>
      internal static global::System.Drawing.Icon Symbol_Refresh
      {
         get
         {
            object obj = ResourceManager.GetObject("Symbol_Refresh", resourceCulture);
            return ((global::System.Drawing.Icon)(obj));
         }
      }

      internal static global::System.Drawing.Icon Symbol_Restricted
      {
         get
         {
            object obj = ResourceManager.GetObject("Symbol_Restricted", resourceCulture);
            return ((global::System.Drawing.Icon)(obj));
         }
      }

      /// <summary>
      /// Uses the same fetch-and-cast pattern as the other icons. The entry name string must match
      /// the resource file exactly, including case, because lookups are case-sensitive unless
      /// IgnoreCase is set.
      /// </summary>
      internal static global::System.Drawing.Icon Symbol_Stop
      {
         get
         {
            object obj = ResourceManager.GetObject("Symbol_Stop", resourceCulture);
            return ((global::System.Drawing.Icon)(obj));
         }
      }
   }
}
