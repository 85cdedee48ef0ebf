using System;
using System.Linq;
using System.Data;
using System.IO;
using Obtaza.PrideLia.Properties;
using Obtaza.Data.Core;
using Obtaza.CodeBase;

namespace Obtaza.PrideLia.DTS {
    /// <summary>
    /// This is the Base DTS object manipulation abstract class. 
    /// You first create an intance of the inherited class which will then
    /// take care of reading all needed data from a SAGE CSV data file.
    /// This class will create a datatable for each processed csv file,
    /// perform a basic validation and then pass it to the specilized
    /// DTS class, Such as 'PayrollBalanceConverter.cs'. 
    /// </summary>
    public abstract class CSVImportFileManagerBase {
        protected string _archivePath;
        protected string _filePath;
        protected DataTable _fileContent;
        protected bool _hasLoadingErrors;

        public string FilePath {
            get { return _filePath; }
        }

        public DataTable FileContent {
            get { return _fileContent; }
        }

        public bool HasLoadingErrors {
            get { return _hasLoadingErrors; }
        }

        /// <summary>
        /// The whole file is read and checked in the constructor, so a bad file throws before
        /// ReadFile is ever called.
        /// </summary>
        public CSVImportFileManagerBase(string filePath, int expectedNumberOfColumns,
            bool hasHeaders, string archivePath) {
                if (!File.Exists(filePath))
                    throw new Exception(string.Format(
                        Properties.Resources.MsgError_InvalidFilePath, filePath));

                if (!Directory.Exists(archivePath))
                    throw new Exception("The Archive Path is missing or not available!");

                _filePath = filePath;
                _archivePath = archivePath;

            CSVFileReader reader = new CSVFileReader(expectedNumberOfColumns);
            // Column counts are only checked when a positive expected count is given.
            _fileContent = reader.ReadFile(filePath, hasHeaders, expectedNumberOfColumns > 0);
        }

        public bool ReadFile() {
            try {
                _hasLoadingErrors = false;

                //Custom validation
                if (!InitializeFileReading()) {
                    _hasLoadingErrors = true;
                    return false;
                }

                // Every row is still passed to ReadLine after a failure, so one pass reports every
                // bad line.
                foreach(DataRow row in _fileContent.Rows)
                 {
                    if (!ReadLine(row))
                        _hasLoadingErrors = true;
                }

                // A finalize failure returns at once, which leaves the file where it is.
                if(!FinalizeFileReading()) {
                    _hasLoadingErrors = true;
                    return false;
                }

                // The file is archived only when every step succeeded; a failed file stays in
                // place so it can be retried.
                if(!_hasLoadingErrors)
                    MoveFileToArchive();

                return !_hasLoadingErrors;
            } catch (Exception ex) {
                _hasLoadingErrors = true;
                throw ex;
            }
        }

        protected bool IsValidaDate(string date) {
            DateTime dateTm;
            return DateTime.TryParse(date, out dateTm);
        }

        protected bool IsValidaInt32(string value) {
            int intValue;
            return Int32.TryParse(value, out intValue);
        }

        protected bool IsValidaDouble(string value) {
            double dblValue;
            return double.TryParse(value, out dblValue);
        }

        protected void MoveFileToArchive() {
            MoveFileToArchive(_filePath);
        }

        /// <summary>
        /// Failures while archiving are reported through HandleErrorOfLastResort and not thrown, so
        /// ReadFile still returns true.
        /// </summary>
        protected void MoveFileToArchive(string filePath) {
            try {
                if (!File.Exists(filePath))
                    return;

                string fileName = Path.GetFileName(filePath);

                string archiveFilePath = MyFile.Join(_archivePath, fileName);
                if (File.Exists(archiveFilePath)) {
                    fileName = Path.GetFileNameWithoutExtension(filePath);

                    // A name that already exists in the archive gets a timestamp, for example
                    // sales_2020.01.31_14.05.09.csv.
                    fileName = string.Format("{0}_{1}{2}", fileName,
                        DateTime.Now.ToString("yyyy.MM.dd_HH.mm.ss"), Path.GetExtension(filePath));
                    archiveFilePath = MyFile.Join(_archivePath, fileName);
                }

                if (File.Exists(filePath))
                    File.Move(filePath, archiveFilePath);
            }
            catch (Exception ex) {
                ComponentManager.HandleErrorOfLastResort(
                    "Obtaza.PrideLia.DTS.CSVImportFileManagerBase.MoveFileToArchive", ex);
            }
        }

        #region Methods that must be Overridden

        /// <summary>
        /// Called as the first line of the read() method.
        /// </summary>
        protected abstract bool InitializeFileReading();

        /// <summary>
        /// Called by read() for each row of data presented by the File content
        /// </summary>
        protected abstract bool ReadLine(DataRow row);

        ///<summary>
        ///While a file is processed through the method read, each record is sent
        ///to the abstract method ReadLine.
        /// <remarks>
        /// After all records are read, the read() method call this abstract method 
        /// to allow any necessary global finalization action, like closing an
        /// opened StreamWriter, or a call to a database.
        /// </remarks>
        ///</summary>
        protected abstract bool FinalizeFileReading();
        #endregion
    }
}
