/*
 * Supplies demo-mode values and paths: a capped "today" date, demo attachment and auto-import
 * folders derived from the company path, a demo mailbox address, and helpers that create a folder
 * or write the demo mail settings file. Demo mode comes from
 * ComponentManager.ParameterInfo.IsDemo. The file helpers report failures in an error box instead
 * of throwing.
 */
using Obtaza.Windows.Forms;
using ObtazaMailUtility;
using static SageL50Shell.Core.Component;
using System;
using System.IO;
using Obtaza.PrideLia.Properties;

namespace Obtaza.PrideLia
{
    public class DemoHelper
    {
        public static DateTime DEMO_TODAY_DATE = new DateTime(2013, 11, 30);

        public const string MAIL_DEMO = "demo.mailbox@mail.example";

        /// <summary>
        /// Outside demo mode this returns the real date. In demo mode it returns the earlier of
        /// today and DEMO_TODAY_DATE, so demo data never sees a date past the fixed demo date.
        /// </summary>
        public static DateTime GetDemoTodayDate()
        {
            if (ComponentManager.ParameterInfo.IsDemo == false)
                return DateTime.Today;

            return DateTime.Today > DEMO_TODAY_DATE ? DEMO_TODAY_DATE : DateTime.Today;
        }

        public static string GetBasePath()
        {
            // Replaces the ACCDATA\ segment with the demo attachments folder, so C:\Co\ACCDATA\
            // becomes C:\Co\Attachments\PrideLiaionsDemo\. A company path without that segment
            // comes back unchanged.
            return SageApplication.CompanyPath.Replace(@"ACCDATA\", @"Attachments\PrideLiaionsDemo\");
        }

        public static string GetDemoAutoImportPath()
        {
            // A configured DemoAutoImportPath takes precedence; only a null or empty setting falls
            // back to the Retail\AutoImport folder beside the demo attachments.
            if (string.IsNullOrEmpty(ComponentManager.ParameterInfo.DemoAutoImportPath))
            {
                return SageApplication.CompanyPath.Replace(@"ACCDATA\", @"Attachments\PrideLiaionsDemo\Retail\AutoImport");
            }
            else
            {
                return ComponentManager.ParameterInfo.DemoAutoImportPath;
            }
        }

        public static string CreateFolder(string path)
        {
            try
            {
                if (Directory.Exists(path) == false)
                {
                    Directory.CreateDirectory(path);
                }
            }
            catch (Exception ex)
            {
                MyMessageBox.ErrorBox("Unable to create folder:" + Environment.NewLine + path + Environment.NewLine + Environment.NewLine + "Error Details:" + Environment.NewLine + ex.Message);
            }

            // The path is returned even when creation failed and the error box was shown, so the
            // result does not prove that the folder exists.
            return path;
        }

        public static void CreateObtazaUtilitySettingsFile()
        {
            try
            {
                // Overwrites any existing file at Settings.FileName with the embedded demo mail
                // settings text.
                File.WriteAllText(Settings.FileName, Properties.Resources.DemoMailSettings);
            }
            catch (Exception ex)
            {
                MyMessageBox.ErrorBox("Unable to create Mail Settings (DEMO) File :" + Environment.NewLine + Settings.FileName + Environment.NewLine + Environment.NewLine + "Error Details:" + Environment.NewLine + ex.Message);
            }
        }
    }
}
