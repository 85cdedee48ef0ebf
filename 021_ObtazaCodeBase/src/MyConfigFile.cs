using System.Configuration;

namespace Obtaza.CodeBase
{
	/// <summary>
	/// Reads the program's .config file.
	/// </summary>
	public static class MyConfigFile
	{
		public static class AppSettings
		{
			/// <summary>
			/// The value of an appSettings key; throws AvAppsettingsKeyNotFoundException when the key
			/// is not there.
			/// </summary>
			public static string GetValue(string key)
			{
				string value = ConfigurationManager.AppSettings[key];
				if (value == null) throw new AvAppsettingsKeyNotFoundException(key);
				return value;
			}
		}
	}
}
