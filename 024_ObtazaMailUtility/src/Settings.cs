/*
 * Locates and reads an XML settings file into static properties used by the mail sender. FileName
 * takes the path from an environment variable or the local application data folder, and it creates
 * the folder each time it is read. Load reads child elements of the root by name, and a missing
 * element reads as empty. The values stay unset until Load runs, except that DefaultSignature
 * loads the file itself on first use when the file exists.
 */
using System;
using System.IO;
using System.Xml.Linq;

namespace ObtazaMailUtility
{
    /// <summary>
    /// The mail utility's settings file: the SMTP server it sends through and the sender's details.
    /// Its place is OBTAZA_MAIL_SETTINGS, else ObtazaMailUtility.settings in the user's local data.
    /// </summary>
    public static class Settings
    {
        #region Properties

        public static string FileName
        {
            get
            {
                string fileName = Environment.GetEnvironmentVariable("OBTAZA_MAIL_SETTINGS");
                if (string.IsNullOrEmpty(fileName))
                    fileName = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "ObtazaMailUtility", "ObtazaMailUtility.settings");
                // This runs on every read of FileName, HasSettingsFile included, so merely
                // checking for the file creates its folder.
                Directory.CreateDirectory(Path.GetDirectoryName(fileName));
                return fileName;
            }
        }

        public static bool HasSettingsFile { get { return File.Exists(FileName); } }

        public static string SmtpServer { get; private set; }
        public static int SmtpPort { get; private set; }
        public static bool EnableSsl { get; private set; }
        public static string UserName { get; private set; }
        public static string Password { get; private set; }
        public static string FromAddress { get; private set; }
        public static string FromName { get; private set; }

        public static string DefaultSignature
        {
            get
            {
                // A null SmtpServer marks that Load has not run, since Load always assigns it a
                // string. With no file, the signature stays null.
                if (HasSettingsFile && SmtpServer == null)
                    Load();
                return _defaultSignature;
            }
        }
        private static string _defaultSignature;

        #endregion

        #region Methods

        /// <summary>Reads the settings file; a missing file is an error.</summary>
        public static void Load()
        {
            if (!HasSettingsFile)
                throw new FileNotFoundException("The mail settings file does not exist.", FileName);

            // XDocument.Load throws on a file that is not well-formed XML, and no property is
            // changed before that point.
            XElement root = XDocument.Load(FileName).Root;
            Func<string, string> value = name => (string)root.Element(name) ?? string.Empty;
            SmtpServer = value("SmtpServer");
            // An absent or empty SmtpPort gives 25. Any other text must be an integer, or
            // int.Parse throws FormatException and Load stops, leaving the later properties as
            // they were.
            SmtpPort = string.IsNullOrEmpty(value("SmtpPort")) ? 25 : int.Parse(value("SmtpPort"));
            // Only "true", in any letter case, enables SSL, so "1" or "yes" leave it off.
            EnableSsl = value("EnableSsl").Equals("true", StringComparison.OrdinalIgnoreCase);
            UserName = value("UserName");
            Password = value("Password");
            FromAddress = value("FromAddress");
            FromName = value("FromName");
            _defaultSignature = value("DefaultSignature");
        }

        #endregion
    }
}
