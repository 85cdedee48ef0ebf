using System;
using System.IO;
using System.Data.OleDb;
using System.Data;
using System.Text;

namespace Obtaza.PrideLia.DTS {

    /// <summary>
    /// This code is used in connection with the 'DBF Module' that was
    /// developed to overcome the SageL50UK V2.1 connection inability to read
    /// dBase files as part of the 'Auto Import' process.
    /// 
    /// The final objective of the module is to convert all previously dbf
    /// accessed files to a CSV format and then 'recode' the existing
    /// import routines to use the text (CSV) as source file, instead
    /// of the no longer supported (?) dBase format.
    /// </summary>
    public class DBFFileConverterToCSV {
        /// <summary>
        /// Converts one .dbf file into a .csv file with the same name in the same folder.
        /// </summary>
        private string _dbfFilePath;

        private OleDbConnection _connection;

        /// <summary>
        /// Returns the full physical file path of the source dbf file
        /// used to create the Csv file
        /// </summary>
        public string DbfFilePath {
            get { return _dbfFilePath; }
        }

        /// <summary>
        /// File name of the temp dbf file created in the /env/Temp
        /// folder to read the Auto-Import .dbf
        /// </summary>
        private string TempFileName {
            // One fixed temp name is shared by every conversion, so two conversions running at the
            // same time would overwrite each other.
            get { return "EnvTemp.dbf"; }
        }

        /// <summary>
        /// Full path of the temp dbf created to be used
        /// by the Auto-Import .dbf
        /// </summary>
        private string TempFilePath {
            get {
                return string.Format("{0}\\{1}", 
                    ComponentManager.ApplicationFolderPathTemp, TempFileName);
            }
        }

        /// <summary>
        /// This method returns the full physical file path of the CSV file
        /// created from the source dbf file
        /// </summary>
        public string CsvFilePath {
            get {
                // Swaps the four-character extension; for example, C:\in\CSHICAP0.dbf becomes
                // C:\in\CSHICAP0.csv.
                return string.Format("{0}.csv", DbfFilePath.Substring(0, DbfFilePath.Length - 4));
            }
        }

        /// <summary>
        /// dBase OleDbConnection object
        /// </summary>
        private OleDbConnection Connection {
            get {
                if (_connection == null)
                    throw new Exception("File was not opened!");

                return _connection;
            }
        }

        /// <summary>
        /// Constructor: Inform here the full manes of the file path of
        /// the existing dbf file
        /// </summary>
        public DBFFileConverterToCSV(string dbfFilePath) {
            // The extension test ignores case, so .DBF is accepted as well.
            if (Path.GetExtension(dbfFilePath).ToLower() != ".dbf")
                throw new Exception("Invalid file extension, must be .dbf");
            if (!File.Exists(dbfFilePath))
                throw new FileNotFoundException(
                    "The specified file is missing or was moved", dbfFilePath);

            _dbfFilePath = dbfFilePath;
        }

        /// <summary>
        /// * dBase files cannot be read if they are open or are locked.
        /// 
        /// Even if the file is available it may be locked by another resource
        /// and you may not be able to read it. You first need to create a connection.
        /// Then, copy it to a location that can be readable. 
        /// 
        /// For safety, we recreate the temp subfolder and delete the /Env/Temp/Env.dbf
        /// from another AutoImport resource before creatingthe new temp file.
        /// 
        /// We then convert the source .dbf file to an output CSv file. 
        /// The calling process will delete the original file.
        /// 
        /// This method is called by 'DBFFileConverterToCSV.ConvertDBFFile(string dbfFilePath)'
        /// </summary>
        public string ConvertToCSV() {
            // These steps must run in this order: copy first, then open the connection to the temp
            // folder, then read the temp table.
            CopyForProcessing();
            OpenDBFFileConnection();
            DataTable tbl;
            try {
                tbl = ReadDBFFile();
            }
            finally {
                _connection.Dispose();
                _connection = null;
            }
            BuildCSVFile(tbl);

            return CsvFilePath;
        }

        /// <summary>
        /// Based on the input folder and file.
        /// 
        /// Called before 'OpenDBFFileConnection()'
        /// </summary>
        private void CopyForProcessing() {
            try {
                // A temp file left over from an earlier run is removed first, because File.Copy
                // fails when the target already exists.
                if (File.Exists(TempFilePath))
                    File.Delete(TempFilePath);

                Directory.CreateDirectory(System.IO.Path.GetDirectoryName(TempFilePath));
                File.Copy(DbfFilePath, TempFilePath);
            }
            catch (Exception ex) {
                throw new Exception(
                    string.Format("Unable to copy file (for processing): {0}{1}{0}{0}To location: {0}{2}{0}{0}Error details:{0}{3}",
                        Environment.NewLine, DbfFilePath, TempFilePath, ex.Message));
            }
        }

        /// <summary>
        /// file must be copied to a no-access location
        /// 
        /// Called after 'CopyForProcessing()'
        /// </summary>
        private void OpenDBFFileConnection() {
            try {
                // With Jet and dBase, Data Source names the folder, and each .dbf file in it is
                // read as a table.
                string connectionString = string.Format(
                    "Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};Extended Properties=DBASE III",
                    Path.GetDirectoryName(TempFilePath));

                _connection = new OleDbConnection(connectionString);
                _connection.Open();
            }
            catch (Exception ex) {
                _connection = null;
                throw new Exception(string.Format(
                    "Unable to open dBase file (.dbf):{0}{1}{0}{0}Error details:{0}{0}{2}",
                    Environment.NewLine, DbfFilePath, ex.Message));
            }
        }

        /// <summary>
        /// Once the dBase file is open, the data should be read into
        /// a .NET datatable.
        /// 
        /// Called after 'OpenDBFFileConnection()'
        /// </summary>
        private DataTable ReadDBFFile() {
            try {

                OleDbDataAdapter myDA = new OleDbDataAdapter(
                    new OleDbCommand(string.Format("select * from {0}", TempFileName), Connection));
                DataTable dt = new DataTable();

                myDA.Fill(dt);
                // An empty dBase table is treated as an error, so no CSV is written for it.
                if (dt.Columns.Count == 0)
                    throw new Exception(string.Format("No data (columns) found on table: [{0}]", TempFileName));
                if (dt.Rows.Count == 0)
                    throw new Exception(string.Format("No data (rows) found on table: [{0}]", TempFileName));

                return dt;
            }
            catch (Exception ex) {
                throw new Exception(string.Format("unable to read dBase (.dbf) file. Error Details:{0}{0}{1}", Environment.NewLine, ex.Message));
            }
        }

        /// <summary>
        /// Once a file is created, the .NET datatable object is used to
        /// create the CSV file
        /// 
        /// Called after 'ReadDBFFile()'
        /// </summary>
        private void BuildCSVFile(DataTable tbl) {
            try {
                StringBuilder output = new StringBuilder();
                
                //Add the Column headers to the CSV file we will create.
                output.Append(tbl.Columns[0].ColumnName);
                for (int index = 1; index < tbl.Columns.Count; index++)
                    output.Append(string.Format(",{0}", tbl.Columns[index].ColumnName));
                output.AppendLine();

                //Then, write all the data
                foreach(DataRow rw in tbl.Rows) {
                    output.Append(EscapeCsvValue(rw[0].ToString()));
                    //Count starts at 1, since we did the first column already
                    for(int col=1; col<tbl.Columns.Count; col++) {
                        string value = EscapeCsvValue(rw[col].ToString());
                        
                        output.Append(string.Format(",{0}", value));
                    }
                    //Add the line break
                    output.AppendLine();
                }
                //Output the file
                File.WriteAllText(CsvFilePath, output.ToString());
                
                //Last, delete the 'temp; file in the /Env/Temp folder
                File.Delete(TempFilePath);
            }
            catch (Exception ex) {
                throw new Exception(string.Format("Unable to build CSV file. Error Details:{0}{0}{1}", Environment.NewLine, ex.Message));
            }
        }

        private static readonly char[] CsvSpecialChars = { ',', '"', '\r', '\n' };

        private static string EscapeCsvValue(string value) {
            if (value.IndexOfAny(CsvSpecialChars) < 0)
                return value;
            return "\"" + value.Replace("\"", "\"\"") + "\"";
        }

        /// <summary>
        /// This is the method called by the AutoImport process.
        /// 
        /// This method receives the name of the .dbf file, checks if it really
        /// is a valid dbf.
        /// 
        /// If it is, the file is converted to a CSV file and the .dbf file
        /// is deleted.
        /// 
        /// Finally, the address to the CSV file is returned.
        /// </summary>
        public static string ConvertDBFFile(string dbfFilePath) {
            string filePath = dbfFilePath;

            // Any file that is not .dbf is returned unchanged, so callers can pass every import
            // file through here.
            if (Path.GetExtension(dbfFilePath).ToLower() == ".dbf") {
                DBFFileConverterToCSV converter = new DBFFileConverterToCSV(dbfFilePath);
                filePath = converter.ConvertToCSV();

                // The source .dbf is deleted only after the CSV has been written, because any
                // earlier failure throws before this line.
                File.Delete(dbfFilePath);
            }

            return filePath;
        }
    }
}
