/*
 * Builds the delete prompt text: the question, a blank line, a details heading, and then the
 * caller's details on the next line.
 */
using System;

namespace Obtaza.PrideLia.Resources
{
    public class ConfirmationMessages
    {
        public static String ConfirmDeletion(String details)
        {
            return String.Format("Are you sure you want to delete the selected item?{0}{0}Selected Item Details:{0}{1}",
                Environment.NewLine, details);
        }
    }
}
