/*
 * Builds user-facing error texts, filling their placeholders with string.Format.
 */
using System;

namespace Obtaza.Resources.v2
{
   public class Messages
   {
      #region ERROR MESSAGES
      public static string ErrorMgs_NoDateSelected()
      {
         return "Please select a valid Date";
      }

      public static string ErrorMsg_FolderDoesNotExist(string logPath)
      {
         string output = "The location specified [{0}] is not available or does not exists!";
         return string.Format(output, logPath);
      }

      public static string ErrorMsg_FolderValidationError(string logPath, Exception ex)
      {
         // {0} is the platform newline, so each {0}{0} leaves a blank line between the sections.
         // ex must not be null, because its Message is read.
         string output = "Some problem occurred while validating the location specified, see details below:{0}{0}Folder Specified:{0}{1}{0}{0}Error Message:{0}{2}";
         return string.Format(output, Environment.NewLine, logPath, ex.Message);
      }
      #endregion
   }
}
