/*
 * Opens a file in Excel, using the user's configured Excel program path or EXCEL.EXE. If the
 * launch fails, it explains the error and opens the file with the operating system's default
 * program for its extension.
 */
using Obtaza.CodeBase;
using Obtaza.Windows.Forms;
using System;
using System.Diagnostics;
using System.IO;

namespace Obtaza.PrideLia
{
    public class OpenXMLExcelFileService
    {
        public static void OpenFile(string fileName)
        {
            try
            {
                Process p = new Process();
                p.StartInfo.WindowStyle = ProcessWindowStyle.Normal;
                p.StartInfo.ErrorDialog = true;
                p.StartInfo.FileName = GetExcelProgramPath();
                // The file name is wrapped in quotes so a path containing spaces reaches Excel as
                // one argument.
                p.StartInfo.Arguments = string.Format("\"{0}\"", fileName);
                p.StartInfo.ErrorDialog = false;
                p.StartInfo.CreateNoWindow = true;
                p.StartInfo.UseShellExecute = true;
                p.Start();
            }
            catch (Exception ex)
            {
                MyMessageBox.ErrorBox(string.Format("{1} Application failed to open the file for the following error:{0}{0}{2}{0}{0}After you click ok the operative system will use the default program for {3} extensions.", Environment.NewLine, GetExcelProgramPath(), ex.Message, Path.GetExtension(fileName)));
                // This fallback runs after the error box is dismissed and ignores the configured
                // Excel path, using whatever program is registered for the file's extension.
                MyApplication.StartExternalAppForFile(fileName);
            }
        }

        private static string GetExcelProgramPath()
        {
            // A null or empty setting falls back to the bare name EXCEL.EXE, which the shell
            // resolves, because the launch uses UseShellExecute.
            if (string.IsNullOrEmpty(UserSettings.ExcelProgramPath))
            {
                return "EXCEL.EXE";
            }
            else
            {
                return UserSettings.ExcelProgramPath;
            }
        }
    }
}
