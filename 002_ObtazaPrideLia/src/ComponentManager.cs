/*
 * Holds process-wide static state and helpers: folder paths under the base application path,
 * cached shop and parameter records, a single-session login check, scalar query helpers over the
 * shared connection, and last-resort error logging. Shops and ParameterInfo are loaded from the
 * database on first read and kept in static fields until RefreshSettings clears them. After that,
 * the next read reloads them. Every query helper builds its command through PrepareSPCommand, so
 * it runs inside whatever transaction Component.DataServer has open. HandleErrorOfLastResort
 * writes errors that cannot be surfaced to a uniquely named file in the Logs folder, and it
 * swallows any failure while doing so.
 */
using System;
using System.Collections.Generic;
using System.Data.OleDb;
using System.Text;
using System.Windows.Forms;
using System.IO;
using Obtaza.Data.Core;
using SageL50Shell.Core;
using Obtaza.CodeBase;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.CodeBase.Utilities;


namespace Obtaza.PrideLia
{
    public class ComponentManager
    {

        #region Constant Declarations

        public const string APP_NAME = "PrideLiaions (for EvdeVia's)";
        public const string APP_CODE = "PRIDELIA";

        #endregion

        public static bool IsReadOnlyMode;

        #region Shared Properties

        /// <summary>
        /// Builds the McConnections subfolder path under the base application path and creates the
        /// folder if it is missing; every read repeats the existence check. If building or creating
        /// the path throws, the common application data folder is returned instead, so callers get
        /// a usable folder that is not necessarily the McConnections one.
        /// </summary>
        public static string ApplicationFolderPath
        {
            get
            {
                try
                {

                    string appPath = string.Format("{0}\\McConnections", Component.GetBaseApplicationPath());
                    if (!Directory.Exists(appPath))
                    {
                        Directory.CreateDirectory(appPath);
                    }
                    return appPath;
                }
                catch (Exception)
                {
                    return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
                }
            }
        }

        /// <summary>
        /// Temp folder under ApplicationFolderPath, created on demand. Since ApplicationFolderPath
        /// may itself have fallen back to common application data, this can resolve to a Temp
        /// folder there. If creating it fails, the common application data folder itself is
        /// returned.
        /// </summary>
        public static string ApplicationFolderPathTemp
        {
            get
            {
                try
                {

                    string appPath = string.Format("{0}\\Temp", ApplicationFolderPath);
                    if (!Directory.Exists(appPath))
                    {
                        Directory.CreateDirectory(appPath);
                    }
                    return appPath;
                }
                catch (Exception)
                {
                    return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
                }
            }
        }

        /// <summary>
        /// Logs folder under ApplicationFolderPath, created on demand; GetUniqueFileName places
        /// every error report here. It has the same fallback to common application data as the
        /// other folder properties.
        /// </summary>
        public static string ApplicationFolderPathLog
        {
            get
            {
                try
                {

                    string appPath = string.Format("{0}\\Logs", ApplicationFolderPath);
                    if (!Directory.Exists(appPath))
                    {
                        Directory.CreateDirectory(appPath);
                    }
                    return appPath;
                }
                catch (Exception)
                {
                    return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
                }
            }
        }

        private static int _licenseShopCount = 0;
        public static int LicenseShopCount
        {
            // A stored value of zero or below is replaced by 1 and written back into the field, so
            // the licence count never reads below 1; for example, setting -3 and then reading
            // gives 1.
            get { if (_licenseShopCount <= 0) _licenseShopCount = 1; return _licenseShopCount; }
            set { _licenseShopCount = value; }
        }

        /// <summary>
        /// Compares the loaded shop count with the licence count, so reading it may trigger the
        /// first shop load; with no licence count set and one shop loaded, 1 &gt;= 1 gives true.
        /// </summary>
        public static bool LicenseShopCountReached
        {
            get { return Shops.Count >= LicenseShopCount; }
        }

        private static bool _reportModuleEnabled = false;
        public static bool ReportModuleEnabled
        {
            get { return _reportModuleEnabled; }
            set { _reportModuleEnabled = value; }
        }

        /// <summary>
        /// Shop list cache; null means it is not loaded yet, and RefreshSettings sets it back to
        /// null to force a reload.
        /// </summary>
        private static SysShops _shops;
        public static SysShops Shops
        {
            get
            {
                if (_shops == null)
                {
                    _shops = new SysShops();
                    _shops.Load();
                }
                return _shops;
            }
        }

        private static SysParameter _parameterInfo;
        /// <summary>
        /// Returns the single parameter record, fetched once and cached. When SysParameters.Fetch
        /// finds none, a new record comes from AddNew, so callers never get null. That new record
        /// is returned without Update being called on it here.
        /// </summary>
        public static SysParameter ParameterInfo
        {
            get
            {
                if (_parameterInfo == null)
                {
                    _parameterInfo = SysParameters.Fetch();
                    if (_parameterInfo == null)
                        _parameterInfo = new SysParameters().AddNew();
                }
                return _parameterInfo;
            }
        }

        #region DemoMode properties

        /// <summary>
        /// Start of the default enquiry range: today, or the demo helper's date in demo mode, moved
        /// back DefaultEnquiryShowMonths months. AddMonths keeps the day number unless the target
        /// month is shorter, in which case it uses that month's last day.
        /// </summary>
        public static DateTime DefaultDateFrom
        {
            get
            {
                if (ParameterInfo.IsDemo)
                    return DemoHelper.GetDemoTodayDate().AddMonths(-ParameterInfo.DefaultEnquiryShowMonths);
                else
                    return DateTime.Today.AddMonths(-ParameterInfo.DefaultEnquiryShowMonths);
            }
        }

        /// <summary>
        /// End of the default range that pairs with DefaultDateFrom: the demo date in demo mode,
        /// otherwise today at midnight.
        /// </summary>
        public static DateTime DefaultDateTo
        {
            get
            {
                if (ParameterInfo.IsDemo)
                    return DemoHelper.GetDemoTodayDate();
                else
                    return DateTime.Today;
            }
        }

        #endregion
        #endregion

        #region Public Methods

        //# DON'T FORGET TO MANUALLY REFRESH THIS MODULE SETTINGS EACH TIME THEY ARE CHANGED AND SAVED FROM A FORM!!!
        public static void RefreshSettings()
        {
            // Clearing both caches makes the next read of Shops or ParameterInfo reload from the
            // database; references that callers already hold keep the old objects.
            _shops = null;
            _parameterInfo = null;
        }

        /// <summary>
        /// Allows one login session at a time through the single record returned by
        /// SysLogins.Fetch. With no record, a new one is inserted for this user and machine. If the
        /// record has the same user on the same machine, compared trimmed and case-insensitively,
        /// only its login date is refreshed. The same user on another machine, or any other user,
        /// gets an exception naming the holder, and the record is left as it is.
        /// </summary>
        public static void UserLogIn(string userName)
        {
            SysLogin login = SysLogins.Fetch();
            if (login == null)
            {
                login = new SysLogins().AddNew();
                login.UserName = userName;
                login.LoginDate = DateTime.Now;
                login.LoginHost = Environment.MachineName;
                login.Update();
            }
            else if (userName.Trim().ToLower() == login.UserName.Trim().ToLower())
            {
                if (Environment.MachineName.Trim().ToLower() == login.LoginHost.Trim().ToLower())
                {
                    login.LoginDate = DateTime.Now;
                    login.Update();
                }
                else
                    throw new Exception(string.Format("You are already logged in on another host [{0}]", login.LoginHost));
            }
            else
                throw new Exception(string.Format("Another user [{0}] is already logged in from host [{1}]", login.UserName, login.LoginHost));
        }

        /// <summary>
        /// Deletes the login record that matches this user and the current machine. It returns
        /// quietly when the component is not initialised or no record matches. Any failure is
        /// rethrown as a new exception that carries only the original message.
        /// </summary>
        public static void UserLogOut(string userName)
        {
            try
            {
                if (!Component.ComponentIsInitialized) return;
                SysLogin objLogin = SysLogins.Fetch(userName, Environment.MachineName);
                if (objLogin != null)
                {
                    new SysLogins().Delete(objLogin.LoginID);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Unable to log-out user: [{1}]{0}{0}Error Details:{0}{2}", Environment.NewLine, userName, ex.Message));
            }
        }

        #endregion

        #region DataServer

        /// <summary>
        /// Creates a plain text command on the shared active connection and enlists it in the
        /// active transaction, so it runs inside that transaction. The 600-second timeout allows
        /// long queries. The caller owns the returned command.
        /// </summary>
        public static OleDbCommand PrepareSPCommand(string sql)
        {
            OleDbCommand cmd = new OleDbCommand(sql, (OleDbConnection)Component.DataServer.ActiveConnection);
            cmd.Transaction = (OleDbTransaction)Component.DataServer.ActiveTransaction;
            cmd.CommandType = System.Data.CommandType.Text;
            cmd.CommandTimeout = 600;
            return cmd;
        }

        /// <summary>
        /// Returns 0 both for an empty result and for a database null, so callers cannot tell these
        /// apart from a real zero. Other values go through Convert.ToInt32, which throws when the
        /// value cannot be converted.
        /// </summary>
        public static int ExecuteScalarAsInt(OleDbCommand cmd)
        {
            object val = cmd.ExecuteScalar();
            if (val == null) return 0;
            if (val.GetType() == typeof(DBNull)) return 0;
            return Convert.ToInt32(val);
        }

        /// <summary>
        /// String form of the first column of the first row; an empty result and a database null
        /// both become an empty string.
        /// </summary>
        public static string ExecuteScalar(OleDbCommand cmd)
        {
            object val = cmd.ExecuteScalar();
            if (val == null) return string.Empty;
            if (val.GetType() == typeof(DBNull)) return string.Empty;
            return val.ToString();
        }

        /// <summary>
        /// Same as ExecuteScalarAsInt but converts to double, with 0 for an empty result or null.
        /// </summary>
        public static double ExecuteScalarAsDouble(OleDbCommand cmd)
        {
            object val = cmd.ExecuteScalar();
            if (val == null) return 0;
            if (val.GetType() == typeof(DBNull)) return 0;
            return Convert.ToDouble(val);
        }

        /// <summary>
        /// DateTime.MinValue stands for both an empty result and a database null; callers test for
        /// it to detect that no date came back.
        /// </summary>
        public static DateTime ExecuteScalarAsDateTime(OleDbCommand cmd)
        {
            object val = cmd.ExecuteScalar();
            if (val == null) return DateTime.MinValue;
            if (val.GetType() == typeof(DBNull)) return DateTime.MinValue;
            return Convert.ToDateTime(val);
        }

        /// <summary>
        /// Runs the SQL on the shared connection and transaction and fills a new DataTable. The
        /// adapter opens the connection only if it is closed, and only then closes it again
        /// afterwards.
        /// </summary>
        public static System.Data.DataTable ExecuteScriptAndReturnTable(string sql)
        {
            OleDbDataAdapter da = new OleDbDataAdapter(PrepareSPCommand(sql));
            System.Data.DataTable dt = new System.Data.DataTable();
            da.Fill(dt);
            return dt;
        }


        public static int CountRecords(string tableName)
        {
            // The table name is placed into the SQL text exactly as given, so it must be a valid
            // table identifier.
            return ExecuteScalarAsInt(PrepareSPCommand(string.Format("select count(*) from {0}", tableName)));
        }

        /// <summary>
        /// Reports pending work when either pending table has at least one row; the second count
        /// runs only when the first is zero.
        /// </summary>
        public static bool HasPendingTransactions()
        {
            if (ExecuteScalarAsInt(PrepareSPCommand("select count(*) from FCPendInvoiceCredit")) > 0)
            {
                return true;
            }
            if (ExecuteScalarAsInt(PrepareSPCommand("select count(*) from RCPendingTransaction")) > 0)
            {
                return true;
            }
            return false;
        }

        #endregion

        #region Misc

        public static void OpenOnLineHelp()
        {
            OpenOnLineHelp(string.Empty);
        }

        /// <summary>
        /// Opens the help index page, or jumps to a section of it by appending the code as a
        /// fragment after '#'; an empty code opens the index page itself.
        /// </summary>
        public static void OpenOnLineHelp(string ashCode)
        {
            string url = WebClientHelper.URL_PRIDELIAIONS_HELP;
            if (!string.IsNullOrEmpty(ashCode))
            {
                url = string.Format("{0}#{1}", url, ashCode);
            }
            MyApplication.StartExternalAppForFile(url);
        }

        #endregion

        #region CleanUpAndValidation
        /// <summary>
        /// Returns true when the folder exists or was just created. Otherwise it appends one reason
        /// to errorMessage and returns false. A blank path, a missing folder with createIfMissing
        /// false, and a failed create each add their own message. Because the builder is only
        /// appended to, several calls can collect their messages in one place.
        /// </summary>
        public static bool ValidateFolder(string folderName, string folderPath, bool createIfMissing, StringBuilder errorMessage)
        {
            if (string.IsNullOrEmpty(folderPath))
            {
                errorMessage.AppendLine(string.Format("'{0}' path cannot be left blank", folderName));
            }
            else
            {
                if (!Directory.Exists(folderPath))
                {
                    if (createIfMissing)
                    {
                        try
                        {
                            Directory.CreateDirectory(folderPath);
                            return true;
                        }
                        catch (Exception ex)
                        {
                            errorMessage.AppendLine(string.Format("Unable to create '{1}' folder:{0}{0}{2}", Environment.NewLine, folderName, ex.Message));
                        }
                    }
                    else
                    {
                        errorMessage.AppendLine(string.Format("Invalid '{0}' Path!", folderName));
                    }
                }
                else
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Deletes files directly in the folder, not in subfolders, whose last access is more than
        /// DeleteArchivedFilesOlderThanDays ago, measured in fractional days. With a setting of 30,
        /// a file last accessed 30.5 days ago is deleted and one at 29.9 days is kept. A file that
        /// cannot be deleted is skipped silently. A failure to read the folder is logged, not
        /// thrown.
        /// </summary>
        public static void CleanUpFolder(string folderPath)
        {
            try
            {
                DirectoryInfo folder = new DirectoryInfo(folderPath);
                foreach (FileInfo file in folder.GetFiles())
                {
                    if ((DateTime.Now - file.LastAccessTime).TotalDays > ParameterInfo.DeleteArchivedFilesOlderThanDays)
                    {
                        try
                        {
                            File.Delete(file.FullName);
                        }
                        catch (Exception)
                        {
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                HandleErrorOfLastResort("Obtaza.PrideLia.ComponentManager.CleanUpFolder", ex);
            }
        }
        
        /// <summary>
        /// Maps a department code to a shop name. "0" gives "Default", the first shop whose
        /// department matches exactly wins, and no match gives "UNKNOWN". Reading Shops may trigger
        /// the first shop load.
        /// </summary>
        public static string GetShopNameByDepartment(string department)
        {
            if (department == "0") return "Default";
            foreach (SysShop shop in Shops)
            {
                if (shop.SageDepartment == department) return shop.ShopName;
            }
            return "UNKNOWN";
        }
        #endregion

        #region Errorhandling and logging
        /// <summary>
        /// Builds a plain-text report with the time, source, message, stack trace and one level of
        /// inner exception, then saves it through SaveErrorLogFile. For a validation exception,
        /// each collected message is appended to the main message on its own line. Any failure
        /// while building or saving the report is swallowed, so this method does not throw to its
        /// caller.
        /// </summary>
        public static void HandleErrorOfLastResort(string source, Exception ex)
        {
            StringBuilder sb = new StringBuilder();
            try
            {
                string message = ex.Message;
                // The exact-type check means a subclass of the validation exception is reported
                // with its own message only.
                if (ex.GetType() == typeof(AvValidationException))
                {
                    StringBuilder innerSB = new StringBuilder();
                    foreach (Exception innerEx in ((AvValidationException)ex).ExceptionList)
                    {
                        innerSB.AppendLine(innerEx.Message);
                    }
                    message = string.Format("{0}{1}{1}{2}", message, Environment.NewLine, innerSB.ToString());
                }

                sb.AppendLine(string.Format("TMGC ERROR OF LAST RESORT LOG - START"));
                sb.AppendLine();
                sb.AppendLine(string.Format("Date and Time: {0}", DateTime.Now.ToString()));
                sb.AppendLine(string.Format("Throwing Source: {0}", source));
                sb.AppendLine();
                sb.AppendLine("---------------------------------------------------------------");
                sb.AppendLine(string.Format("Error Message:"));
                sb.AppendLine(string.Format("{0}", message));
                sb.AppendLine("---------------------------------------------------------------");
                sb.AppendLine(string.Format("Error Stack Trace:"));
                sb.AppendLine(ex.StackTrace);
                sb.AppendLine("---------------------------------------------------------------");
                if (ex.InnerException != null)
                {
                    sb.AppendLine(string.Format("Inner Error Message:"));
                    sb.AppendLine(ex.InnerException.Message);
                    sb.AppendLine("---------------------------------------------------------------");
                    sb.AppendLine(string.Format("Inner Error Stack Trace:"));
                    sb.AppendLine(ex.InnerException.StackTrace);
                    sb.AppendLine("---------------------------------------------------------------");
                }
                sb.AppendLine();
                sb.AppendLine(string.Format("TMGC ERROR OF LAST RESORT LOG - END"));

                SaveErrorLogFile(source, sb.ToString());
            }
            catch (Exception)
            {
            }
        }



        /// <summary>
        /// Prefixes the name with the current time in yyyy.MM.dd_HH.mm form. Two errors from the
        /// same source within one minute therefore share a base name, and GetUniqueFileName gives
        /// the second one a numbered suffix.
        /// </summary>
        internal static void SaveErrorLogFile(string baseFileName, string fileContent)
        {
            File.WriteAllText(GetUniqueFileName(string.Format("{0}_{1}", DateTime.Now.ToString("yyyy.MM.dd_HH.mm"), baseFileName)), fileContent);
        }

        //# Checks if file exists (For if file is not deleted after error notification is sent)
        //# OriginalBaseFileName (2).log, ... (Up to 9998)
        public static string GetUniqueFileName(string baseFileName)
        {
            // ApplicationFolderPathLog creates the Logs folder if it is missing, so the returned
            // path always points into an existing folder or into the fallback folder.
            string parent = ApplicationFolderPathLog;
            string baseName = baseFileName;
            string fileName = string.Format(@"{0}\{1}.log", parent, baseName);
            if (File.Exists(fileName))
            {
                // Numbering starts at 2, so the unnumbered file counts as the first copy.
                for (int i = 2; i < 9999; i++)
                {
                    fileName = string.Format(@"{0}\{1} ({2}).log", parent, baseName, i.ToString());
                    if (!File.Exists(fileName)) break;
                }
            }
            return fileName;
        }
        #endregion
    }
}
