using System.Diagnostics;

namespace Obtaza.CodeBase
{
	public static class MyApplication
	{
		/// <summary>
		/// Opens a file or web address with the program the system has for it.
		/// </summary>
		public static void StartExternalAppForFile(string fileName)
		{
			Process.Start(fileName);
		}
	}
}
