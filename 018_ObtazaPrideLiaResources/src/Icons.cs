/*
 * Gives the rest of the application one place to fetch shared icons. Each static read-only
 * property returns one named entry of the project's Properties.Resources class, and the property
 * name does not always match the resource name. The properties fall into families that share a
 * prefix, such as Symbol_, Sage_, File_, RCDayStatus_ and Office_, and several have _Small
 * variants. MakeGrayscale3 is the only logic here: it renders a bitmap through a GDI+ color matrix
 * to make a gray copy, and on any failure it returns the input bitmap instead.
 */
using System;
using System.Drawing;

namespace Obtaza.PrideLia.Resources
{
    /// <summary>
    /// Holds no fields, and all of its members are static and reached through the class name.
    /// </summary>
    public class Icons
    {
        /// <summary>
        /// Returns the same envisage_logo resource that Images.EnvisageLogo converts with ToBitmap,
        /// but this property keeps it as an Icon.
        /// </summary>
        public static Icon EnvisageLogo
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.envisage_logo;
            }
        }

        public static Icon PrideLiaionIcon
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.PrideLiaionIcon;
            }
        }

        public static Icon BlankIcon
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_Blank;
            }
        }

        /// <summary>
        /// From here on, most non-Symbol properties form their resource name by adding the Icon_
        /// prefix, as Excel does with Icon_Excel.
        /// </summary>
        public static Icon Excel
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_Excel;
            }

        }

        public static Icon Find
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_Find;
            }

        }

        public static Icon Edit
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_Edit;
            }

        }

        public static Icon ViewDetails
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_ViewDetails;
            }

        }

        public static Icon Settings
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_Settings;
            }
        }

        public static Icon Tools
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_Tools;
            }
        }

        public static Icon Mapping
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_Mapping;
            }
        }

        public static Icon Folder
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_Folder;
            }
        }

        /// <summary>
        /// This is the _Small counterpart of Mapping and is stored as its own resource,
        /// Icon_Mapping_Small, so replacing one image leaves the other as it was.
        /// </summary>
        public static Icon Mapping_Small
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_Mapping_Small;
            }
        }

        public static Icon Folder_Small
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_Folder_Small;
            }
        }

        /// <summary>
        /// Symbol_ properties use the resource name unchanged and carry no Icon_ prefix.
        /// </summary>
        public static Icon Symbol_Check
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Symbol_Check;
            }
        }

        public static Icon Symbol_Construction
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Symbol_Construction;
            }
        }

        public static Icon Symbol_Delete
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Symbol_Delete;
            }
        }

        public static Icon Symbol_Error
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Symbol_Error;
            }
        }

        public static Icon Symbol_Exclamation
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Symbol_Exclamation;
            }
        }

        public static Icon Symbol_Help
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Symbol_Help;
            }
        }

        public static Icon Symbol_Information
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Symbol_Information;
            }
        }

        public static Icon Symbol_Refresh
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Symbol_Refresh;
            }
        }

        public static Icon Symbol_Restricted
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Symbol_Restricted;
            }
        }

        public static Icon Symbol_Stop
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Symbol_Stop;
            }
        }

        /// <summary>
        /// Reads Icon_SageL50, so the property name and the resource name differ; search for the
        /// resource name when replacing this image.
        /// </summary>
        public static Icon Sage
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_SageL50;
            }
        }

        /// <summary>
        /// Counterpart of Sage, backed by the resource Icon_SageL50_Small; callers must use the
        /// property name exactly as it is declared.
        /// </summary>
        public static Icon Sage_Samll
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_SageL50_Small;
            }
        }

        /// <summary>
        /// Sage_ViewPending and Sage_ViewPosted read resources with matching suffixes under the
        /// Icon_Sage_ prefix.
        /// </summary>
        public static Icon Sage_ViewPending
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_Sage_ViewPending;
            }
        }

        /// <summary>
        /// Backed by Icon_Sage_PostTransaction, so the resource and property names do not match.
        /// </summary>
        public static Icon Sage_PostPending
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_Sage_PostTransaction;
            }
        }

        public static Icon Sage_ViewPosted
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_Sage_ViewPosted;
            }
        }

        /// <summary>
        /// File_ properties reorder their resource names: File_Import reads Icon_ImportFile,
        /// File_ViewImported reads Icon_ViewImportedFile, and File_DeleteImported reads
        /// Icon_DeleteImportedFile, while File_AutoImport reads Icon_FileAutoImport.
        /// </summary>
        public static Icon File_Import
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_ImportFile;
            }
        }

        public static Icon File_AutoImport
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_FileAutoImport;
            }
        }

        public static Icon File_ViewImported
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_ViewImportedFile;
            }
        }

        public static Icon File_DeleteImported
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_DeleteImportedFile;
            }
        }

        /// <summary>
        /// Each left or right arrow has an Over variant stored as a separate resource, so swapping
        /// one image leaves its pair unchanged.
        /// </summary>
        public static Icon Symbol_RightArrow
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Symbol_RightArrow;
            }
        }

        public static Icon Symbol_RightArrowOver
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Symbol_RightArrowOver;
            }
        }

        public static Icon Symbol_LeftArrow
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Symbol_LeftArrow;
            }
        }

        public static Icon Symbol_LeftArrowOver
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Symbol_LeftArrowOver;
            }
        }

        /// <summary>
        /// The _Small variants of Check, Error and Exclamation are separate resources from the
        /// full-size Symbol_ entries above.
        /// </summary>
        public static Icon Symbol_Check_Small
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Symbol_Check_Small;
            }
        }

        public static Icon Symbol_Error_Small
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Symbol_Error_Small;
            }
        }

        public static Icon Symbol_Exclamation_Small
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Symbol_Exclamation_Small;
            }
        }

        /// <summary>
        /// Like the Symbol_ entries, this reads the resource under its own name with no Icon_
        /// prefix.
        /// </summary>
        public static Icon Thumbs_Up
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Thumbs_Up;
            }
        }

        /// <summary>
        /// Report, ReportSettings and ReportPrint read Icon_Report, Icon_ReportSettings and
        /// Icon_ReportPrint in turn.
        /// </summary>
        public static Icon Report
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_Report;
            }
        }

        public static Icon ReportSettings
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_ReportSettings;
            }
        }

        public static Icon ReportPrint
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_ReportPrint;
            }
        }

        public static Icon Symbol_Add
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Symbol_Add;
            }
        }

        /// <summary>
        /// Arrow_Down and Arrow_Up are resources separate from the Symbol_ arrow pairs above, and
        /// their names carry no prefix.
        /// </summary>
        public static Icon Arrow_Down
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Arrow_Down;
            }
        }

        public static Icon Arrow_Up
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Arrow_Up;
            }
        }

        public static Icon PDF
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_PDF;
            }
        }

        public static Icon Key
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_Key;
            }
        }

        public static Icon Database
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_Database;
            }
        }

        /// <summary>
        /// Reads the resource Icon_lDrillDown; search for that exact name when replacing the image.
        /// </summary>
        public static Icon DrillDown
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_lDrillDown;
            }
        }

        /// <summary>
        /// MultiDocument and Splits each have an Edit counterpart that reads its own resource.
        /// </summary>
        public static Icon MultiDocument
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_MultiDocument;
            }
        }

        public static Icon MultiDocumentEdit
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_MultiDocumentEdit;
            }
        }

        public static Icon Splits
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_Splits;
            }
        }

        public static Icon SplitsEdit
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_SplitsEdit;
            }
        }

        public static Icon Calendar
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_Calendar;
            }
        }

        /// <summary>
        /// Each of the six RCDayStatus_ properties maps one-to-one to the Icon_RCDayStatus_
        /// resource with the same suffix.
        /// </summary>
        public static Icon RCDayStatus_Missing
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_RCDayStatus_Missing;
            }
        }

        public static Icon RCDayStatus_Partial
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_RCDayStatus_Partial;
            }
        }

        public static Icon RCDayStatus_PartialMissing
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_RCDayStatus_PartialMissing;
            }
        }

        public static Icon RCDayStatus_Pending
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_RCDayStatus_Pending;
            }
        }

        public static Icon RCDayStatus_Posted
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_RCDayStatus_Posted;
            }
        }

        public static Icon RCDayStatus_PendingMissing
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_RCDayStatus_PendingMissing;
            }
        }

        public static Icon SaveBlue
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_SaveBlue;
            }
        }

        /// <summary>
        /// Office_ properties read resources of the same name with no Icon_ prefix; the Excel
        /// property above reads a different resource, Icon_Excel.
        /// </summary>
        public static Icon Office_Excel07
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Office_Excel07;
            }
        }

        public static Icon Office_Excel07Multi
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Office_Excel07Multi;
            }
        }

        public static Icon QueryLogged
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_QueryLogged;
            }
        }
        public static Icon Mail
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.Icon_Mail;
            }
        }

        /// <summary>
        /// Backed by envisage_logo_mail, a resource separate from the envisage_logo used by
        /// EnvisageLogo.
        /// </summary>
        public static Icon EnvisageSupportMail
        {
            get
            {
                return Obtaza.PrideLia.Resources.Properties.Resources.envisage_logo_mail;
            }
        }


        /// <summary>
        /// Returns a new bitmap of the same size in which every pixel is gray and keeps its alpha,
        /// or returns the input itself if anything throws. The caller owns the result, and because
        /// it may be the very object that was passed in, code that disposes both the input and the
        /// result must first check that they differ. A null input also ends in the catch, because
        /// reading Width throws, so null is returned.
        /// </summary>
        public static Bitmap MakeGrayscale3(Bitmap original)
        {
            // GDI+ applies the matrix to row vectors, so the first three rows give red, green and
            // blue the weights .3, .59 and .11 in every output color channel, and R, G and B all
            // end up equal. The alpha row passes alpha through, and the last row adds no offset.
            // The weights sum to 1, so white stays white. Example: the pixel (200, 100, 50) gives
            // 60 + 59 + 5.5 = 124.5, so each color channel becomes roughly 124.5 and alpha is
            // unchanged.
            try
            {
                //create a blank bitmap the same size as original
                Bitmap newBitmap = new Bitmap(original.Width, original.Height);

                //get a graphics object from the new image
                Graphics g = Graphics.FromImage(newBitmap);

                //create the grayscale ColorMatrix
                System.Drawing.Imaging.ColorMatrix colorMatrix = new System.Drawing.Imaging.ColorMatrix(
                   new float[][]
                   {
             new float[] {.3f, .3f, .3f, 0, 0},
             new float[] {.59f, .59f, .59f, 0, 0},
             new float[] {.11f, .11f, .11f, 0, 0},
             new float[] {0, 0, 0, 1, 0},
             new float[] {0, 0, 0, 0, 1}
                   });

                //create some image attributes
                System.Drawing.Imaging.ImageAttributes attributes = new System.Drawing.Imaging.ImageAttributes();

                //set the color matrix attribute
                attributes.SetColorMatrix(colorMatrix);

                //draw the original image on the new image
                //using the grayscale color matrix
                g.DrawImage(original, new Rectangle(0, 0, original.Width, original.Height),
                   0, 0, original.Width, original.Height, GraphicsUnit.Pixel, attributes);

                //dispose the Graphics object
                g.Dispose();

                // Reached only when every drawing step has succeeded; the result is a fresh
                // bitmap, and the caller must dispose it.
                return newBitmap;

            }
            catch (Exception)
            {
                // just return the original bitmap if there is any issue
                return original;
            }
        }

    }
}
