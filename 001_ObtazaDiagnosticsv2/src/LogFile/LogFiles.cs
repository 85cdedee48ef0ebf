/*
 * LogFile wraps a full path and takes a display name and a timestamp from a 19-character stamp at
 * the end of the file's base name. Its constructor runs both parsers in turn. Each parser falls
 * back on failure instead of throwing. LogFiles is a plain list of these objects.
 */
using System;
using System.Collections.Generic;

namespace Obtaza.Diagnostics.v2.LogFile
{
    #region LogFiles [Collection Class]
    public class LogFiles : List<LogFile>
    {
        public LogFiles()
        { 
        }
    }
    #endregion

    #region LogFile [class]
    public class LogFile
    {
        #region Public Properties
        public const string FIELD_FileDateTime = "FileDateTime";
        public const string FIELD_FileName = "FileName";
        
        private DateTime _fileDateTime;        
        public DateTime FileDateTime
        {
            get { return _fileDateTime; }
        }

        private string _fileName;        
        public string FileName
        {
            get { return _fileName; }
        }

        private string _fullFileName;        
        public string FullFileName
        {
            get { return _fullFileName; }
        }
        #endregion

        #region Constructor
        public LogFile(string fileFullName)
        {
            _fullFileName = fileFullName;

            GetFileBaseName();
            GetDateAndTime();
        }
        #endregion

        #region Internal Methods
        private void GetFileBaseName()
        {
            try
            {
                _fileName = System.IO.Path.GetFileNameWithoutExtension(_fullFileName);

                // Names shorter than 19 characters make Substring throw, so the catch block keeps
                // the whole base name.
                string justDateAndTime = _fileName.Substring(_fileName.Length - 19);

                // Strips "_" plus the stamp; when no underscore precedes the stamp, the name is
                // left unchanged.
                _fileName = _fileName.Replace("_" + justDateAndTime, String.Empty);
            }
            catch (Exception)
            {
                _fileName = System.IO.Path.GetFileNameWithoutExtension(_fullFileName);
            }
        }
        
        private void GetDateAndTime()
        {
            try
            {
                string fileNameReversed = System.IO.Path.GetFileNameWithoutExtension(_fullFileName);

                string justDateAndTime = fileNameReversed.Substring(fileNameReversed.Length - 19);

                // Characters 0 to 9 become the date, with dots turned into dashes. Character 10 is
                // skipped as a separator, and characters 11 to 18 become the time.
                string date = justDateAndTime.Substring(0, 10).Replace('.', '-');

                string time = justDateAndTime.Substring(11, 8).Replace('.', ':');

                justDateAndTime = String.Format("{0} {1}", date, time);

                // The date is parsed with the current culture's rules. A failed parse falls to
                // DateTime.MinValue.
                _fileDateTime = Convert.ToDateTime(justDateAndTime);
            }
            catch (Exception)
            {
                _fileDateTime = DateTime.MinValue;
            }
        }
        #endregion
    }
    #endregion
    
}
