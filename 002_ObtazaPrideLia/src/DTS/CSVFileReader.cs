using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using Obtaza.PrideLia.Properties;
using System.Data;

namespace Obtaza.PrideLia.DTS {
    /// <summary>
    /// Reads a whole comma-separated file into a DataTable in which every column is a string.
    /// </summary>
    public class CSVFileReader {
        private int _expectedColumnCount;
        private string _fileName;

        public int ExpectedColumnCount {
            get { return _expectedColumnCount; }
            set { _expectedColumnCount = value; }
        }

        public string FileName {
            get { return _fileName; }
            set { _fileName = value; }
        }

        public CSVFileReader(int expectedColCount) {
            this._expectedColumnCount = expectedColCount;
        }

        public DataTable ReadFile(string filePath, bool firstRowAsNames, bool validateFieldCount) {
            this._fileName = filePath;
            DataTable dt = new DataTable();
            int colCount = 0;
            int rowCount = 0;

            string[] lines = File.ReadAllLines(filePath);
            // A file with no lines is rejected outright, so an empty file is never treated as an
            // empty table.
            if (lines.Count() == 0)
                throw new Exception("The file is empty!");

            //If there are 'fewer' columns then we expect something wrong
            //The 'More' columns is acceptable since applications may be
            //feeding files with 'extra' data. Whatever the case, any
            //'invalid' row resultin in a failing file.
            string[] fields = SplitValues(lines[0]);
            // The column count comes from the first line only; extra fields on later lines are
            // dropped, and short lines fail when validation is on.
            colCount = fields.Count();
            if (validateFieldCount && colCount < _expectedColumnCount)
                throw new Exception(string.Format(
                    string.Format(Properties.Resources.MsgValidationError_InvalidColumnNumberInFile, _expectedColumnCount)));

            //Are there names on the first line?
            for (int columnIndex = 0; columnIndex <= colCount - 1; columnIndex++) {
                //columns are names, like FXXXX
                string columnName = string.Format("F{0}", columnIndex);
   
                //If columns names are in first line, use them
                if (firstRowAsNames)
                    columnName = fields[columnIndex];

                // When the first line holds names, duplicate or empty names make DataTable throw
                // here.
                dt.Columns.Add(columnName, typeof(string));
            }

            //Read the Datafile
            rowCount = 0;
            if (firstRowAsNames)
                rowCount = 1;   //Don't process the first line (Col Names)
            for (int index = rowCount; index <= lines.Count() - 1; index++) {
                //Load the file into a .Net datatable
                try {
                    string[] readValues = this.SplitValues(lines[index]);
                    // A short row leaves the columns beyond its last field unset in the new row.
                    if (validateFieldCount && readValues.Length < _expectedColumnCount)
                        throw new Exception(string.Format(
                            Properties.Resources.MsgValidationError_InvalidColumnNumberInFile, _expectedColumnCount));

                    DataRow myDataRow = dt.NewRow();
                    for (int columnIndex = 0; columnIndex <= dt.Columns.Count - 1 && columnIndex < readValues.Length; columnIndex++) {
                        //Make sure we remove " # and then do our '#comma#' magic
                        myDataRow[columnIndex] =
                            readValues[columnIndex].Replace('\"', ' ').Replace("#comma#", ",").Trim();
                    }
                    dt.Rows.Add(myDataRow);
                }
                catch (Exception ex) {
                    throw ex;
                }
            }

            return dt;
        }

        /// <summary>
        /// Commas inside quoted fields are replaced with #comma# so that the plain Split below does
        /// not cut those fields.
        /// </summary>
        private string[] SplitValues(string line) {
            try {
                bool inQuotes = false;
                bool fieldHasQuotes = true;

                for (int index = 0; index <= line.Length - 1; index++) {
                    if (line[index] == '\"') {
                        if (inQuotes) {
                            //If the value was in quotes, but these are internal
                            //quotes, then this is the end of the field and not
                            //an internal request for quotes
                            if (index < line.Length - 1 
                                && line.Substring(index + 1, 1) == ",")
                                fieldHasQuotes = true;

                            if (fieldHasQuotes)
                                inQuotes = false;
                            else
                                inQuotes = true;
                        } else {
                            inQuotes = true;
                            fieldHasQuotes = false;
                        }

                    }

                    if (line[index] == ',') {
                        if (inQuotes) {
                            // Replacing one character with seven moves later positions by 6, and
                            // the loop then carries on past the inserted marker.
                            line = line.Remove(index, 1);
                            line = line.Insert(index, "#comma#");
                        } else {
                            fieldHasQuotes = true;
                        }
                    }
                }

                // All the quotes are removed at once, after the scan, so they never reach the
                // split values.
                line = line.Replace('\"', ' ');

                return line.Split(new char[] { ',' });
            }
            catch (Exception ex) {
                throw ex;
            }
        }
    }
}
