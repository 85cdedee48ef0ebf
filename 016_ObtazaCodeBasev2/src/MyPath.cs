/*
 * Checks that a folder path is usable: it must be non-empty, must exist or be created on request,
 * and must accept a written file. Writability is tested with a short-lived file that is removed
 * afterwards whether or not the write succeeded.
 */
using Obtaza.Resources.v2;
using System;
using System.IO;

namespace Obtaza.CodeBase.v2
{
    public class MyPath
    {
        public static void ValidateFolder(string folderPath)
        {
            ValidateFolder(folderPath, false);
        }

        public static void ValidateFolder(string folderPath, bool create)
        {
            string tempFile = string.Empty;

            try
            {
                if (string.IsNullOrEmpty(folderPath))
                    throw new Exception($"No folder specified!");

                if (!Directory.Exists(folderPath))
                {
                    if (create)
                    {
                        Directory.CreateDirectory(folderPath);
                    }
                    else
                    {
                        throw new Exception(Obtaza.Resources.v2.Messages.ErrorMsg_FolderDoesNotExist(folderPath));
                    }
                }

                // GetTempFileName creates a zero-byte file in the system temp folder; it is
                // deleted at once, and only its unique name is reused for the test file in the
                // target folder.
                string systemTempFile = Path.GetTempFileName();
                DeleteFileSafe(systemTempFile);
                tempFile = Obtaza.CodeBase.MyFile.Join(folderPath, Path.GetFileName(systemTempFile));
                System.IO.File.WriteAllText(tempFile, $"Envisage Test File");
            }
            catch (Exception exec)
            {
                throw exec;
            }
            finally
            {
                // Runs even on failure; while tempFile is still empty, File.Exists is false and
                // nothing is deleted.
                DeleteFileSafe(tempFile);
            }
        }

        /// <summary>
        /// Swallows every exception, so a file that can't be deleted is silently left in place.
        /// </summary>
        public static void DeleteFileSafe(string path)
        {
            try
            {
                if (File.Exists(path))
                    File.Delete(path);
            }
            catch (Exception) { }
        }
    }
}
