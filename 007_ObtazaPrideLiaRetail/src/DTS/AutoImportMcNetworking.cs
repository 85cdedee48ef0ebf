using System;
using System.IO;

namespace Obtaza.PrideLia.Retail.DTS
{
    /// <summary>
    /// Connects to and disconnects from a shop's share (on Windows: \\&lt;shop IP&gt;\&lt;share&gt;, a
    /// network connection made with the shop's user and password). Here the only machine reached is
    /// this one: the shop's address setting names 127.0.0.1 (or localhost), and its share is the
    /// local folder &lt;OBTAZA_SHOP_SHARE_ROOT&gt;/&lt;address&gt;/&lt;share&gt; (default root
    /// /tmp/obtaza-shops).
    /// </summary>
    public static class AutoImportMcNetworking
    {
        /// <summary>
        /// Returns an empty string when the share can be reached, else the error text
        /// (53 = network path not found).
        /// </summary>
        public static string ConnectToRemote(string remoteComputerName, string userAndDomain, string password)
        {
            string host = remoteComputerName.TrimStart('\\').Split('\\')[0];
            if (host != "127.0.0.1" && host != "localhost")
                return string.Format("Error: unknown, 53 (only this machine is reached, not {0})", host);
            if (!Directory.Exists(GetLocalPath(remoteComputerName)))
                return string.Format("Error: unknown, 53 (share {0} not found)", GetLocalPath(remoteComputerName));
            return string.Empty;
        }

        /// <summary>
        /// Nothing stays open for a local folder.
        /// </summary>
        public static void DisconnectRemote(string remoteComputerName)
        {
        }

        /// <summary>
        /// Turns \\&lt;address&gt;\&lt;share&gt;\... into the local folder that stands for the share.
        /// </summary>
        public static string GetLocalPath(string remotePath)
        {
            string root = Environment.GetEnvironmentVariable("OBTAZA_SHOP_SHARE_ROOT");
            if (string.IsNullOrEmpty(root))
                root = Path.Combine(Path.GetTempPath(), "obtaza-shops");
            return Path.Combine(root, remotePath.TrimStart('\\').Replace('\\', Path.DirectorySeparatorChar));
        }
    }
}
