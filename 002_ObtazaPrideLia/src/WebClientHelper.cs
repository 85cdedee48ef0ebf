/*
 * Holds the application's web addresses and one shared WebClient, created on first use, for
 * downloading files and strings. A download call can discard the shared client first so that a
 * fresh one is built. Download failures are rethrown with the link and target in the message. File
 * deletion failures are logged through ComponentManager instead of thrown.
 */
using System;
using System.Net;
using System.Windows.Forms;
using Obtaza.CodeBase;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.CodeBase.Utilities;
using System.IO;

namespace Obtaza.PrideLia
{
    public class WebClientHelper
    {
        #region Declarations

        public const string URL_ENVISAGE = "http://www.vendorportal.example";
        public const string URL_ENVISAGE_LICENSE_AGREEMENT = "http://www.vendorsupport.example/helps/licenseAgreement.html";
        public const string URL_ACCESS_DB_ENGINE = "http://www.vendorsupport.example/support/utils/access-db-engine/accessdatabaseengine.exe";

        public const string URL_LastReleaseInfo = "http://www.vendorsupport.example/support/prideliaions/PrideLiaions.xml";
        public const string URL_PRIDELIAIONS_HELP = "http://www.vendorsupport.example/support/prideliaions/PrideLiaions_index.html";

        private static WebClient _webClient;
        #endregion

        #region Shared Properties
        public static WebClient WebClient
        {
            get
            {
                if (_webClient == null)
                {
                    // Both the proxy object and the client send the current user's default
                    // credentials. The client is built once and reused by every later download
                    // until a caller asks for a refresh.
                    WebProxy proxy = new WebProxy();
                    proxy.UseDefaultCredentials = true;
                    _webClient = new WebClient();
                    _webClient.UseDefaultCredentials = true;
                    _webClient.Proxy = proxy;
                }
                return _webClient;
            }
        }
        #endregion

        #region Methods

        public static void DownaloadFile(string url, string fileName)
        {
            DownaloadFile(url, fileName, false);
        }

        public static void DownaloadFile(string url, string fileName, bool refreshWebClient)
        {
            try
            {
                // Setting the field to null makes the WebClient getter on the next line build a
                // new client, so no state from the old one carries over.
                if (refreshWebClient) _webClient = null;
                WebClient.DownloadFile(url, fileName);
            }
            catch (Exception ex)
            {
                // The original exception is not kept as the inner exception; only its message goes
                // into the new one, together with the link and the target file.
                throw new Exception(string.Format("Downloading error:{0}{0}{1}{0}{0}Link: {2}{0}{0}Target File: {3}", Environment.NewLine, ex.Message, url, fileName));
            }
        }

        public static string DownaloadString(string url)
        {
            return DownaloadString(url, false);
        }

        public static string DownaloadString(string url, bool refreshWebClient)
        {
            try
            {
                if (refreshWebClient) _webClient = null;
                return WebClient.DownloadString(url);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Downloading error:{0}{0}{1}{0}{0}Link: {2}", Environment.NewLine, ex.Message, url));
            }
        }

        /// <summary>
        /// Removes the file if it exists. A failure is logged through HandleErrorOfLastResort
        /// rather than thrown, so the caller carries on either way.
        /// </summary>
        public static void DeleteFileSafe(string filePath)
        {
            try
            {
                if (File.Exists(filePath))
                    File.Delete(filePath);
            }
            catch (Exception ex)
            {
                ComponentManager.HandleErrorOfLastResort("TM.Core.TMWebClient.DeleteFileSafe", ex);
            }
        }
        #endregion
    }
}
