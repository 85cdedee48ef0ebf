using System.IO;

namespace Obtaza.PrideLia.Retail.DTS
{
    /// <summary>
    /// Connects to and disconnects from a shop's share \\&lt;shop IP&gt;\&lt;share&gt; (on Windows a
    /// network connection made with the shop's user and password). The share is read by its path as
    /// it stands; under Mono with MONO_IOMAP=all that path is the folder /&lt;shop IP&gt;/&lt;share&gt;.
    /// </summary>
    public static class AutoImportMcNetworking
    {
        /// <summary>
        /// Returns an empty string when the share can be reached, else the error text
        /// (53 = network path not found).
        /// </summary>
        public static string ConnectToRemote(string remoteComputerName, string userAndDomain, string password)
        {
            if (!Directory.Exists(remoteComputerName))
                return string.Format("Error: unknown, 53 (share {0} not found)", remoteComputerName);
            return string.Empty;
        }

        /// <summary>
        /// Nothing stays open for a share read by its path.
        /// </summary>
        public static void DisconnectRemote(string remoteComputerName)
        {
        }
    }
}
