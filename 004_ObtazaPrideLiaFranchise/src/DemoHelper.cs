/*
 * Points the franchise archive, export, import and log folders at subfolders of a base path, each
 * passed through the shared demo helper's CreateFolder, then saves the parameter record.
 */
using Obtaza.PrideLia;

namespace Obtaza.PrideLia.Franchise
{
    public class DemoHelper
    {
        /// <summary>
        /// basePath is joined by plain concatenation, so it needs a trailing separator: "C:\Demo\"
        /// gives "C:\Demo\Franchise\Logs", but "C:\Demo" gives "C:\DemoFranchise\Logs".
        /// </summary>
        public static void SetDefaultFolders(string basePath)
        {
            ComponentManager.ParameterInfo.ArchivePath = Obtaza.PrideLia.DemoHelper.CreateFolder($@"{basePath}Franchise\Archive");
            ComponentManager.ParameterInfo.ExportPath = Obtaza.PrideLia.DemoHelper.CreateFolder($@"{basePath}Franchise\Exports");
            ComponentManager.ParameterInfo.ImportPath = Obtaza.PrideLia.DemoHelper.CreateFolder($@"{basePath}Franchise\Imports");
            ComponentManager.ParameterInfo.LogPath = Obtaza.PrideLia.DemoHelper.CreateFolder($@"{basePath}Franchise\Logs");
            ComponentManager.ParameterInfo.Update();
        }
    }
}
