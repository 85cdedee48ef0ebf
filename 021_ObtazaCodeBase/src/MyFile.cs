using System.IO;

namespace Obtaza.CodeBase
{
	public static class MyFile
	{
		/// <summary>A folder and a file name joined into one path.</summary>
		public static string Join(string folder, string fileName)
		{
			return Path.Combine(folder, fileName);
		}
	}
}
