// Stand-in for the Sage 50 shell's core (its maker's host program, which is not to be had): what the
// add-on reads of the shell that loaded it. The shell's start (stubs/SageL50Shell/Shell) fills it in.
using System;
using System.IO;
using Obtaza.Data.Core;

namespace SageL50Shell.Core
{
    public static class Component
    {
        /// <summary>The add-on's own database, opened by the shell.</summary>
        public static OleDbServerConnection DataServer { get; set; }

        public static bool ComponentIsInitialized { get; set; }

        /// <summary>The folder of the add-on's files (OBTAZA_APP_PATH, else under the user's local data).</summary>
        public static string GetBaseApplicationPath()
        {
            string path = Environment.GetEnvironmentVariable("OBTAZA_APP_PATH");
            if (string.IsNullOrEmpty(path))
                path = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "SageL50Shell");
            Directory.CreateDirectory(path);
            return path;
        }

        public static string GetSageShellVersion()
        {
            return "28";
        }

        /// <summary>The Sage 50 session the shell is logged into.</summary>
        public static class SageApplication
        {
            public static string SageUserName { get; set; }
            /// <summary>The company's data folder, ending in ACCDATA\.</summary>
            public static string CompanyPath { get; set; }
            public static string CompanyName { get; set; }
            public static string SageLine50Version { get { return GetSageShellVersion(); } }
            public static bool ComponentIsInitialized { get { return Component.ComponentIsInitialized; } }
            public static object RunningInstance { get; set; }
            public static OleDbServerConnection DataServer { get { return Component.DataServer; } }
        }
    }
}
