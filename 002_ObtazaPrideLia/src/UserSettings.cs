/*
 * Keeps per-user settings in static fields: two last-refresh timestamps and the Excel program
 * path. They are stored as a small XML file named after the Windows user in the application's temp
 * folder. Getters load the file while a field still holds its unset value (DateTime.MinValue or
 * null). Setters load first so the other fields are not lost, then rewrite the whole file. Load
 * and save errors go to ComponentManager.HandleErrorOfLastResort instead of being thrown.
 */
using System;
using System.Xml;
using System.Windows.Forms;
using Obtaza.Windows.Forms;
using System.IO;

namespace Obtaza.PrideLia
{
    public class UserSettings
    {
         static DateTime _lastCOADataRefreshRequest;
         static DateTime _lastCOADataRefreshRequestByDep;
        private static string _excelProgramPath;

        private static string FilePath
        {
            get
            {
                // For example, a user named u1 gets u1.settings in
                // ComponentManager.ApplicationFolderPathTemp, so each Windows user has a separate
                // file.
                return string.Format("{0}\\{1}.settings", ComponentManager.ApplicationFolderPathTemp, Environment.UserName);
            }
        }

        public static DateTime LastCOADataRefreshRequest
        {
            get
            {
                // If the file is missing or holds MinValue, the field stays MinValue, and every
                // read attempts the load again.
                if (_lastCOADataRefreshRequest == DateTime.MinValue)
                    LoadUserSettings();

                return _lastCOADataRefreshRequest;
            }

            set
            {
                // Without this load, the save below would write the unset values of the other two
                // fields over values already stored in the file.
                LoadIfNeeded();
                _lastCOADataRefreshRequest = value;
                SaveUserSettings();
            }
        }

        public static DateTime LastCOADataRefreshRequestByDep
        {
            get
            {
                if (_lastCOADataRefreshRequestByDep == DateTime.MinValue)
                    LoadUserSettings();

                return _lastCOADataRefreshRequestByDep;
            }

            set
            {
                LoadIfNeeded();
                _lastCOADataRefreshRequestByDep = value;
                SaveUserSettings();
            }
        }

        public static string ExcelProgramPath
        {
            get
            {
                // A loaded file always sets this to at least an empty string, which stops further
                // reloads; it stays null only while no file exists.
                if (_excelProgramPath == null) LoadUserSettings();

                return _excelProgramPath;
            }
            set
            {
                LoadIfNeeded();
                _excelProgramPath = value;
                SaveUserSettings();
            }
        }

        /// <summary>
        /// Loads when any field is still unset, so one unset field makes the load overwrite all
        /// three from the file.
        /// </summary>
        private static void LoadIfNeeded()
        {
            if (_lastCOADataRefreshRequest == DateTime.MinValue || _lastCOADataRefreshRequestByDep == DateTime.MinValue || _excelProgramPath == null)
                LoadUserSettings();
        }

        public static void LoadUserSettings()
        {
            try
            {
                if (File.Exists(FilePath) == false)
                    return;

                XmlDocument doc = new XmlDocument();
                doc.Load(FilePath);

                // GetInnerText returns MinValue for a missing tag, which converts to MinValue. A
                // present tag is parsed with the current culture, matching the ToString used when
                // saving.
                _lastCOADataRefreshRequest = Convert.ToDateTime(GetInnerText(doc, "LastCOADataRefreshRequest", DateTime.MinValue));
                _lastCOADataRefreshRequestByDep = Convert.ToDateTime(GetInnerText(doc, "LastCOADataRefreshRequestByDep", DateTime.MinValue));
                _excelProgramPath = GetInnerText(doc, "ExcelProgramPath", string.Empty).ToString();
            }
            catch (Exception ex)
            {
                ComponentManager.HandleErrorOfLastResort("Obtaza.PrideLia.UserSettings.LoadUserSettings", ex);
            }
        }

        /// <summary>
        /// Only the first element with the tag name is read. A missing tag or any lookup error
        /// yields defaultValue, so callers get a typed default instead of an exception.
        /// </summary>
        private static object GetInnerText(XmlDocument xml, string tagName, object defaultValue)
        {
            try
            {
                var allElements = xml.GetElementsByTagName(tagName);
                if (allElements.Count == 0)
                    return defaultValue;

                return allElements[0].InnerText;
            }
            catch (Exception)
            {
                return defaultValue;
            }
        }

        /// <summary>
        /// Always writes all three fields, so the file mirrors the in-memory state, including unset
        /// dates written as DateTime.MinValue.
        /// </summary>
        public static void SaveUserSettings()
        {
            try
            {
                XmlWriterSettings settings = new XmlWriterSettings();
                settings.Indent = true;
                XmlWriter writer = XmlWriter.Create(FilePath, settings);
                writer.WriteStartDocument();
                writer.WriteStartElement("UserSettings");
                writer.WriteStartElement("LastCOADataRefreshRequest");
                // Dates are written with the current culture's default format. A file saved under
                // one culture may not parse under another, and LoadUserSettings would then report
                // the error.
                writer.WriteValue(_lastCOADataRefreshRequest.ToString());
                writer.WriteEndElement(); // LastCOADataRefreshRequest

                writer.WriteStartElement("LastCOADataRefreshRequestByDep");
                writer.WriteValue(_lastCOADataRefreshRequestByDep.ToString());
                writer.WriteEndElement(); // LastCOADataRefreshRequestByDep

                writer.WriteStartElement("ExcelProgramPath");
                // A null path writes an empty element, which reads back as an empty string, so
                // GetExcelProgramPath falls back to EXCEL.EXE.
                if (_excelProgramPath != null) writer.WriteValue(_excelProgramPath);
                writer.WriteEndElement(); // ExcelProgramPath

                writer.WriteEndElement(); // UserSettings
                writer.WriteEndDocument();
                writer.Close();
                writer.Flush();
            }
            catch (Exception ex)
            {
                ComponentManager.HandleErrorOfLastResort("Obtaza.PrideLia.UserSettings.SaveUserSettings", ex);
            }
        }
    }
}
