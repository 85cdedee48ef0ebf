using System;

namespace Obtaza.PrideLia.Resources
{
    /// <summary>
    /// User-facing error texts for grid and file-import failures.
    /// </summary>
    public class ErrorMessages
    {
        /// <summary>
        /// itemName is placed as given; a null gives an empty slot in the sentence.
        /// </summary>
        public static String Grid_NoItemSelected(String itemName)
        {
            return String.Format("There is no {0} selected on the grid!",
                itemName);
        }

        /// <summary>
        /// Displayed when the supplier file import is failed.
        /// </summary>
        public static String SupplierImportFileFailed()
        {
            // Points the user to a grid column by its caption, so it must match that column's
            // header.
            return "Some problem occurred while importing the supplier file, please refer to the Error Message column for further details";
        }

        /// <summary>
        /// Displayed when the sales file import is failed.
        /// </summary>
        public static String SalesImportFileFailed()
        {
            // Unlike the supplier text, gives no pointer to further details.
            return "Some problem occurred while importing the sales file";
        }

    }
}
