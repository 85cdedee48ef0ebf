/*
 * Writes a plain-text log to disk one entry at a time, with subclasses supplying the
 * format-specific header, footer, entry, separator and extension. The constructor resolves and
 * checks the folder. InitializeFile then builds a timestamped path, empties or creates the file,
 * runs the subclass hook and writes the header. Every Write overload funnels into WriteEntry,
 * which numbers the entry and updates the per-type counters. FinalizeFile writes the footer and
 * clears the initialized flag. All writes go through FileAppendAllText, and every caught failure
 * is rethrown by HandleError as a plain Exception naming the interrupted task.
 */
using System;
using System.Xml.Xsl;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
namespace Obtaza.Diagnostics.v2.LogFile
{
    public abstract class LogFileBase
    {
        protected LogFileTypeEnum _fileFormatType;
        protected string _logFolderPath;
        protected string _logFilePath;
        protected string _executingAssemblyVersion;
        protected string _executingProcessName;
        protected string _customLogFileName;
        protected DateTime _initializeTime;
        protected DateTime _finalizeTime;
        /// <summary>
        /// Guards the file's lifetime: writes need it true, a second InitializeFile needs it false,
        /// and FinalizeFile resets it so the object can be initialized again.
        /// </summary>
        protected bool _isInitialized = false;
        /// <summary>
        /// Running entry number; it is pre-incremented in WriteEntry, so the first entry receives
        /// number 1.
        /// </summary>
        protected int _totalEntries = 0;
        protected int _errorEntries = 0;
        protected int _unexpectedErrorEntries = 0;
        protected int _warningEnrties = 0;
        public LogFileTypeEnum FileFormatType { get { return _fileFormatType; } }
        public string LogFolderPath { get { return _logFolderPath; } }
        public string LogFilePath { get { return _logFilePath; } }
        public string ExecutingAssemblyVersion { get { return _executingAssemblyVersion; } }
        public string ExecutingProcessName { get { return _executingProcessName; } }
        public string CustomLogFileName { get { return _customLogFileName; } }
        /// <summary>
        /// An empty folder falls back to the default folder, which GetDefaultLogFolder already
        /// creates. The chosen folder is then checked again with the caller's create flag, which
        /// throws if the folder is missing and creation is not allowed, or if it is not writable.
        /// </summary>
        protected LogFileBase(LogFileTypeEnum fileFormatType, string logFolderPath, bool createLogFolderIfMissing)
        {
            if (string.IsNullOrEmpty(logFolderPath))
            {
                logFolderPath = LogFileServices.GetDefaultLogFolder();
            }
            LogFileServices.ValidateLogFolder(logFolderPath, createLogFolderIfMissing);
            _logFolderPath = logFolderPath;
            _fileFormatType = fileFormatType;
        }
        /// <summary>
        /// No assembly version is known on this path, so an empty version string is passed on.
        /// </summary>
        public void InitializeFile(string executingProcessName)
        {
            this.InitializeFile(executingProcessName, string.Empty, string.Empty);
        }
        public void InitializeFile(string executingProcessName, string customLogFileName)
        {
            this.InitializeFile(executingProcessName, string.Empty, customLogFileName);
        }
        public void InitializeFile(Assembly executingAssembly)
        {
            this.InitializeFile(executingAssembly, string.Empty);
        }
        public void InitializeFile(Assembly executingAssembly, string customLogFileName)
        {
            if (executingAssembly == null) throw new ArgumentNullException("executingAssembly");
            this.InitializeFile(executingAssembly.GetName().Name, executingAssembly.GetName().Version.ToString(), customLogFileName);
        }
        /// <summary>
        /// The order matters here. The path must exist before the file is emptied. The flag must be
        /// set before the header is appended, because FileAppendAllText rejects writes while it is
        /// false. The initialize time is set before BuildFileHeader runs, so the header can read
        /// it. Any failure, including an earlier wrapped one, is wrapped again under "Initializing
        /// Log File".
        /// </summary>
        public void InitializeFile(string executingProcessName, string executingAssemblyVersion, string customLogFileName)
        {
            try
            {
                if (this._isInitialized) throw new Exception(Messages.Error_LogFileAlreadyInitialized());
                if (string.IsNullOrEmpty(executingProcessName)) throw new ArgumentNullException("executingProcessName");
                this._customLogFileName = customLogFileName;
                this._executingProcessName = executingProcessName;
                this._executingAssemblyVersion = executingAssemblyVersion;
                this.BuildLogFileNameFileNameSafe();
                // Creates the file, or truncates it if the same path already exists, so the header
                // becomes the first content.
                File.WriteAllText(this._logFilePath, string.Empty);
                this.InitializeFileInternal();
                this._initializeTime = DateTime.Now;
                this._isInitialized = true;
                this.FileAppendAllText(BuildFileHeader());
            }
            catch (Exception ex)
            {
                this.HandleError("Initializing Log File", ex);
            }
        }
        protected abstract void InitializeFileInternal();
        public abstract string BuildFileHeader();
        /// <summary>
        /// The footer is written before the flag is cleared, because FileAppendAllText refuses
        /// writes once the flag is false. The finalize time is set first, so BuildFileFooter can
        /// read it. Calling this method without a prior initialization throws a wrapped "not
        /// initialized" error.
        /// </summary>
        public void FinalizeFile()
        {
            try
            {
                this.ValidateClassInitialized();
                this.FinalizeFileInternal();
                this._finalizeTime = DateTime.Now;
                this.FileAppendAllText(BuildFileFooter());
                this._isInitialized = false;
            }
            catch (Exception ex)
            {
                this.HandleError("Finalizing Log File", ex);
            }
        }
        protected abstract void FinalizeFileInternal();
        public abstract string BuildFileFooter();
        /// <summary>
        /// Uses a border width of 1.
        /// </summary>
        public void WriteSeparator()
        {
            this.FileAppendAllText(BuildSeparatorEntry(1));
        }
        public void WriteSeparator(int borderWidth)
        {
            this.FileAppendAllText(BuildSeparatorEntry(borderWidth));
        }
        public void WriteInfoEntry(string info)
        {
            this.WriteInfoEntry(info, string.Empty);
        }
        public void WriteInfoEntry(string info, string processName)
        {
            this.WriteInfoEntry(info, processName, string.Empty);
        }
        public void WriteInfoEntry(string info, string processName, string additionalNotes)
        {
            this.WriteEntry(LogEntryTypeEnum.Information, info, processName, additionalNotes);
        }
        public void WriteCommentEntry(string comment)
        {
            this.WriteCommentEntry(comment, string.Empty);
        }
        public void WriteCommentEntry(string comment, string processName)
        {
            this.WriteCommentEntry(comment, processName, string.Empty);
        }
        public void WriteCommentEntry(string comment, string processName, string additionalNotes)
        {
            this.WriteEntry(LogEntryTypeEnum.Comment, comment, processName, additionalNotes);
        }
        public void WriteWarningEntry(string warning)
        {
            this.WriteWarningEntry(warning, string.Empty);
        }
        public void WriteWarningEntry(string warning, string processName)
        {
            this.WriteWarningEntry(warning, processName, string.Empty);
        }
        public void WriteWarningEntry(string warning, string processName, string additionalNotes)
        {
            this.WriteEntry(LogEntryTypeEnum.Warning, warning, processName, additionalNotes);
        }
        public void WriteErrorEntry(string error, string processName)
        {
            this.WriteErrorEntry(error, processName, string.Empty);
        }
        public void WriteErrorEntry(string error, string processName, string additionalNotes)
        {
            this.WriteEntry(LogEntryTypeEnum.Error, error, processName, additionalNotes);
        }
        /// <summary>
        /// Uses the exception message as the entry text and its stack trace as the additional
        /// notes.
        /// </summary>
        public void WriteErrorEntry(Exception ex, string processName)
        {
            this.WriteEntry(LogEntryTypeEnum.Error, ex.Message, processName, ex.StackTrace);
        }
        public void WriteUnexpectedErrorEntry(Exception ex, string processName)
        {
            this.WriteEntry(LogEntryTypeEnum.UnexpectedError, ex.Message, processName, ex.StackTrace);
        }
        /// <summary>
        /// The total is incremented while the argument is being built, so a failing append still
        /// uses up a number. In that case the per-type counters are skipped, because the exception
        /// leaves the method first. Information and Comment entries only raise the total.
        /// </summary>
        public void WriteEntry(LogEntryTypeEnum type, string message, string processName, string additionalNotes)
        {
            this.FileAppendAllText(BuildEntry(++_totalEntries, type, message, processName, additionalNotes));
            if (type == LogEntryTypeEnum.Warning) _warningEnrties++;
            if (type == LogEntryTypeEnum.Error) _errorEntries++;
            if (type == LogEntryTypeEnum.UnexpectedError) _unexpectedErrorEntries++;
        }
        protected abstract string BuildEntry(int lineNo, LogEntryTypeEnum type, string message, string processName, string additionalNotes);
        protected abstract string BuildSeparatorEntry(int borderWidth);
        protected void ValidateClassInitialized()
        {
            if (!this._isInitialized) throw new Exception(Messages.Error_LogFileNotInitialized());
        }
        /// <summary>
        /// Adds a trailing newline when one is missing, so each call produces whole lines. For
        /// example, "abc" becomes "abc" followed by Environment.NewLine, while text already ending
        /// in a newline is left unchanged.
        /// </summary>
        void FileAppendAllText(string content)
        {
            try
            {
                this.ValidateClassInitialized();
                if (!content.EndsWith(Environment.NewLine))
                {
                    content = string.Format("{0}{1}", content, Environment.NewLine);
                }
                File.AppendAllText(_logFilePath, content);
            }
            catch (Exception ex)
            {
                this.HandleError("Writing Line on File", ex);
            }
        }
        /// <summary>
        /// Uses the custom name when one is given and otherwise the process name. The result has
        /// the form folder\name_yyyy.MM.dd_HH.mm.ss.ext, where the second-resolution timestamp
        /// separates runs and the subclass supplies the extension.
        /// </summary>
        void BuildLogFileNameFileNameSafe()
        {
            try
            {
                _logFilePath = _customLogFileName;
                if (string.IsNullOrEmpty(_logFilePath))
                {
                    _logFilePath = _executingProcessName;
                }
                _logFilePath = string.Format("{0}\\{1}_{2}.{3}", _logFolderPath, _logFilePath , DateTime.Now.ToString("yyyy.MM.dd_HH.mm.ss"), this.GetFileExtension());
            }
            catch (Exception ex)
            {
                this.HandleError("Building Log File Name", ex);
            }
        }
        protected abstract string GetFileExtension();
        /// <summary>
        /// Always throws. The result is a new Exception whose message is, for example, "The
        /// following error occurred while Writing Line on File:" followed by two newlines and the
        /// inner message. Only the message is kept: the original exception type and stack trace are
        /// not attached.
        /// </summary>
        protected void HandleError(string interruptedTaskName, Exception ex)
        {
            string message = "The following error occurred while {0}:{1}{1}{2}";
            throw new Exception(string.Format(message, interruptedTaskName, Environment.NewLine, ex.Message));
        }
    }
}
