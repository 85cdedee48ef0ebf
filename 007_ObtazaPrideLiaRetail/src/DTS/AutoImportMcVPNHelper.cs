/*
 * Checks that a shop's remote drive can be reached before importing. In a demo database it checks
 * instead that the local demo folder exists. Each check throws on failure, and the connection
 * error names the shop code and the host.
 */
using Obtaza.PrideLia.BusinessObjects;
using System;
using System.Data.OleDb;

namespace Obtaza.PrideLia.Retail.DTS
{
    public static class AutoImportMcVPNHelper
    {
        public static void ValidateShopConnection(SysShop shop)
        {
            if (Obtaza.PrideLia.ComponentManager.ParameterInfo.IsDemo)
            {
                // Called only for the exception it throws; the returned path is not used.
                AutoImportMcVPNHelper.GetDemoAutoImportPath();
                return;
            }
            // The host and the user come from the shop's settings combined with the global VPN
            // parameters.
            string remoteComputerName = shop.GetIPAddress(ComponentManager.ParameterInfo.McDVPNIPAddress);
            string userAndDomain = shop.GetIPUserName(ComponentManager.ParameterInfo.McDVPNUserDomainAndName);

            string message = AutoImportMcNetworking.ConnectToRemote(remoteComputerName, userAndDomain, shop.McDVPNUserPassword);
            // A non-empty message from ConnectToRemote means the connection failed.
            if (string.IsNullOrEmpty(message) == false)
    		{
                throw new Exception($"[{shop.ShopCode}] Could not connect to remote drive [{remoteComputerName}]{Environment.NewLine}{message.ToString()}");
            }
        }

        public static string GetDemoAutoImportPath()
        {
            if (!Obtaza.PrideLia.ComponentManager.ParameterInfo.IsDemo)
            {
                throw new Exception("This database is not set as demo database!");
            };

            string demoPath = Obtaza.PrideLia.DemoHelper.GetDemoAutoImportPath();
            if (System.IO.Directory.Exists(demoPath) == false)
            {
                throw new Exception($"Demo Auto Import Path:{Environment.NewLine}{demoPath}{Environment.NewLine}{Environment.NewLine}Not found on local computer!");
            };
            return demoPath;
        }
    }
}
