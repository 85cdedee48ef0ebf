/*
 * Builds user-facing error text about the log folder and about whether the log file has been
 * initialized. Each static method fills a fixed template through String.Format, passing
 * Environment.NewLine as placeholder {0}.
 */
using System;
using System.IO;

namespace Obtaza.Diagnostics.v2
{
    internal class Messages
    {
        #region Error Messages
        public static String Error_LogFolderDoesNotExist(string logPath)
        {
            // The doubled {0} puts a blank line between the sentence and the folder path.
            string msg = "The location specified for saving Log files (see below) is not available or does not exists{0}{0}{1}";

            return String.Format(msg, Environment.NewLine, logPath);
        }

        public static String Error_LogFolderValidationError(string logPath, Exception ex)
        {
            string msg = "Some problem occurred while validating the location specified for saving log files, see details below:{0}{0}Log Folder Specified:{0}{1}{0}{0}Error Message:{0}{2}";

            // Only the exception's message goes into the text, not its type or stack trace.
            return String.Format(msg, Environment.NewLine, logPath, ex.Message);
        }

        public static String Error_LogFileNotInitialized()
        {
            string msg = "The Log File has NOT been initialized!";

            // The template has no placeholders, so the newline argument is ignored and the text
            // comes back unchanged.
            return String.Format(msg, Environment.NewLine);
        }

        public static String Error_LogFileAlreadyInitialized()
        {
            string msg = "The Log File has already been initialized!";

            return String.Format(msg, Environment.NewLine);
        }
        #endregion

        #region TEMPLATE
        public static String Template()
        {
            string msg = "";

            return String.Format(msg, Environment.NewLine);
        }
        #endregion
    }
}
