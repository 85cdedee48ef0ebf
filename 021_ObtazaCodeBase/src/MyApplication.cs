using System;
using System.Diagnostics;

namespace Obtaza.CodeBase
{
	public static class MyApplication
	{
		/// <summary>
		/// Opens a file or web address with the program the system has for it (on Unix, through
		/// xdg-open).
		/// </summary>
		public static void StartExternalAppForFile(string fileName)
		{
			if (Environment.OSVersion.Platform == PlatformID.Unix)
				Process.Start("xdg-open", "\"" + fileName + "\"");
			else
				Process.Start(fileName);
		}
	}
}
