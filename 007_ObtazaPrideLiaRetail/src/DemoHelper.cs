/*
 * Points the archive, export, import and log paths of the shared parameter record at Retail
 * subfolders under basePath, creating each folder through the general helper, then saves the
 * record with Update.
 */
namespace Obtaza.PrideLia.Retail
{
    public class DemoHelper
    {
        public static void SetDefaultFolders(string basePath)
        {
            // basePath is joined with no separator, so it must end with one: "C:\Demo\" gives
            // "C:\Demo\Retail\Archive".
            ComponentManager.ParameterInfo.ArchivePath = Obtaza.PrideLia.DemoHelper.CreateFolder(string.Format(@"{0}Retail\Archive", basePath));
            ComponentManager.ParameterInfo.ExportPath = Obtaza.PrideLia.DemoHelper.CreateFolder(string.Format(@"{0}Retail\Exports", basePath));
            ComponentManager.ParameterInfo.ImportPath = Obtaza.PrideLia.DemoHelper.CreateFolder(string.Format(@"{0}Retail\Imports", basePath));
            ComponentManager.ParameterInfo.LogPath = Obtaza.PrideLia.DemoHelper.CreateFolder(string.Format(@"{0}Retail\Logs", basePath));
            ComponentManager.ParameterInfo.Update();
        }
    }
}
