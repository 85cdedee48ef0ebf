/*
 * Provides static helpers around a log folder. It locates a default folder under the common
 * application data path and checks that a folder is writable by creating and removing a random
 * test file. It also deletes log files by age, loads up to 1000 log files for display and opens
 * the viewer form. The cleanup records its own actions in a new HTML log inside the same folder
 * and skips that file while deleting.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using Obtaza.Diagnostics.v2.LogFile;
using Obtaza.Diagnostics.v2.Forms;
using Obtaza.CodeBase;
namespace Obtaza.Diagnostics.v2
{
    public class LogFileServices
    {
        /// <summary>
        /// Creates the folder if it is missing and checks that it is writable before returning its
        /// path.
        /// </summary>
        public static string GetDefaultLogFolder()
        {
            string s = MyFile.Join(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Envisage Logs");
            LogFileServices.ValidateLogFolder(s, true);
            return s;
        }
        /// <summary>
        /// Writability is proven by actually writing a randomly named file. The finally block
        /// deletes that file whether the write succeeded or not. If the failure happens before a
        /// test path is built, testFile is still empty; File.Exists returns false for an empty
        /// path, so nothing is deleted. Every failure, including the missing-folder error, is
        /// rethrown wrapped in the folder validation message.
        /// </summary>
        public static void ValidateLogFolder(string logFolderPath, bool create)
        {
            string testFile = string.Empty;
            try
            {
                if (!Directory.Exists(logFolderPath))
                {
                    if (create)
                    {
                        Directory.CreateDirectory(logFolderPath);
                    }
                    else
                    {
                        throw new Exception(Messages.Error_LogFolderDoesNotExist(logFolderPath));
                    }
                }
                testFile = MyFile.Join(logFolderPath, Path.GetRandomFileName());
                File.WriteAllText(testFile, "Envisage Test File");
            }
            catch (Exception ex)
            {
                throw new Exception(Messages.Error_LogFolderValidationError(logFolderPath, ex));
            }
            finally
            {
                DeleteFileSafe(testFile);
            }
        }
        /// <summary>
        /// Errors are swallowed so that cleanup in the finally block cannot hide the exception that
        /// caused it.
        /// </summary>
        static void DeleteFileSafe(string path)
        {
            try
            {
                if (File.Exists(path)) File.Delete(path);
            }
            catch (Exception) { }
        }
        public static void CleanUpLogFolder(int deleteFilesOlderThanDays)
        {
            LogFileServices.CleanUpLogFolder(string.Empty, deleteFilesOlderThanDays);
        }
        public static void CleanUpLogFolder(string logFolder, int deleteFilesOlderThanDays)
        {
            LogFileServices.CleanUpLogFolder(null, logFolder, deleteFilesOlderThanDays);
        }
        /// <summary>
        /// A null type means csv, xml and html files are all considered. The log object is created
        /// outside the try block, so folder validation errors from its constructor reach the caller
        /// directly. Errors inside the try block are recorded as unexpected-error entries instead
        /// of being thrown, and the log is finalized in every case.
        /// </summary>
        public static void CleanUpLogFolder(LogFileTypeEnum? type, string logFolder, int deleteFilesOlderThanDays)
        {
            HTMLLogFile logFile = new HTMLLogFile(logFolder);
            try
            {
                logFile.InitializeFile("LogFileServices.CleanUpLogFolder", Assembly.GetExecutingAssembly().GetName().Version.ToString(), string.Empty);
                // The format indexes are out of order on purpose: {2} is the pattern text, and {0}
                // puts a line break before the folder path {1}.
                logFile.WriteInfoEntry(string.Format("Loading [{2}] files from directory: {0}{1}", Environment.NewLine, logFolder, GetFileExtension(type)));
                FileInfo[] files = GetFilesInFolder(type, logFolder);
                logFile.WriteSeparator();
                LogFileServices.CleanUpLogFolder(logFile, files, deleteFilesOlderThanDays);
                logFile.WriteSeparator();
            }
            catch (Exception ex)
            {
                logFile.WriteUnexpectedErrorEntry(ex, "CleanUpLogFolderMain");
            }
            finally
            {
                logFile.FinalizeFile();
            }
        }
        /// <summary>
        /// Each file is handled in its own try block, so one failed deletion is logged as an error
        /// and the loop moves on. The age test is strict: with a limit of 7, a file last written
        /// 7.5 days ago is deleted, but one written exactly 7.0 days ago is kept. A limit of 0
        /// removes any file with a positive age.
        /// </summary>
        static void CleanUpLogFolder(HTMLLogFile logFile, FileInfo[] files, int deleteFilesOlderThanDays)
        {
            logFile.WriteInfoEntry(string.Format("Beginning file deletions for files older than {0} day(s)", deleteFilesOlderThanDays.ToString()), "CleanUpLogFolder");
            double days;
            foreach (FileInfo fi in files)
            {
                try
                {
                    days = (DateTime.Now - fi.LastWriteTime).TotalDays;
                    // The exclusion stops the cleanup from deleting the HTML log it is currently
                    // writing into.
                    if (days > deleteFilesOlderThanDays && fi.FullName != logFile.LogFilePath)
                    {
                        logFile.WriteInfoEntry(string.Format("Deleting file ({2} days old):{0}{1}", Environment.NewLine, fi.FullName, days.ToString("N2")), "CleanUpLogFolder");
                        File.Delete(fi.FullName);
                    }
                }
                catch (Exception ex)
                {
                    logFile.WriteErrorEntry(ex, "CleanUpLogFolder");
                }
            }
            logFile.WriteInfoEntry("File deletions completed", "CleanUpLogFolder");
        }
        /// <summary>
        /// A given type returns only that extension's files. A null type, or a value not matched by
        /// the switch, falls through and returns all three extensions concatenated in csv, xml,
        /// html order.
        /// </summary>
        static FileInfo[] GetFilesInFolder(LogFileTypeEnum? type, string logFolderPath)
        {
            if (string.IsNullOrEmpty(logFolderPath))
            {
                logFolderPath = LogFileServices.GetDefaultLogFolder();
            }
            if (!Directory.Exists(logFolderPath)) throw new Exception(string.Format("Log directory not found: {0}", logFolderPath));
            DirectoryInfo dir = new DirectoryInfo(logFolderPath);
            if (type != null)
            {
                switch ((LogFileTypeEnum)type)
                {
                    case LogFileTypeEnum.CSVFormat:
                        return dir.GetFiles("*.csv");
                    case LogFileTypeEnum.HTMLFormat:
                        return dir.GetFiles("*.html");
                    case LogFileTypeEnum.XMLFormat:
                        return dir.GetFiles("*.xml");
                }
            }
            List<FileInfo> allFiles = new List<FileInfo>();
            allFiles.AddRange(dir.GetFiles("*.csv"));
            allFiles.AddRange(dir.GetFiles("*.xml"));
            allFiles.AddRange(dir.GetFiles("*.html"));
            return allFiles.ToArray();
        }
        /// <summary>
        /// The list is capped at 1000 entries. The count is checked after each add, so exactly 1000
        /// files are loaded when more exist.
        /// </summary>
        public static LogFiles LoadLogFiles(LogFileTypeEnum type, string logFolder)
        {
            LogFiles logs = new LogFiles();
            FileInfo[] files = GetFilesInFolder(type, logFolder);
            int count = 0;
            foreach(FileInfo fi in files)
            {
                logs.Add(new LogFile.LogFile(fi.FullName));
                if (++count >= 1000) break;
            }
            return logs;
        }
        /// <summary>
        /// Used only for message text. The semicolon-joined string for the null case is not a
        /// pattern that GetFiles is given.
        /// </summary>
        static string GetFileExtension(LogFileTypeEnum? type)
        {
            if (type != null)
            {
                switch ((LogFileTypeEnum)type)
                {
                    case LogFileTypeEnum.CSVFormat:
                        return "*.csv";
                    case LogFileTypeEnum.HTMLFormat:
                        return "*.html";
                    case LogFileTypeEnum.XMLFormat:
                        return "*.xml";
                }
            }
            return "*.csv;*.xml;*.html";
        }
        public static void OpenLogFileViewer(LogFileTypeEnum type)
        {
            OpenLogFileViewer(type, string.Empty);
        }
        /// <summary>
        /// An empty path is passed through to the form unchanged. Show opens the form non-modally,
        /// so this method returns at once.
        /// </summary>
        public static void OpenLogFileViewer(LogFileTypeEnum type, string logFolderPath)
        {
            LogViewerForm form = new LogViewerForm();
            form.InitializeForm(type, logFolderPath);
            form.Show();
        }
    }
}
