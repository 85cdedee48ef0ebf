using System;

namespace Obtaza.CodeBase
{
	/// <summary>A key asked for is missing from the appSettings of the .config file.</summary>
	public class AvAppsettingsKeyNotFoundException : ApplicationException
	{
		public AvAppsettingsKeyNotFoundException(string key)
			: base(string.Format("The setting '{0}' is missing from the configuration file.", key)) { }
	}

	/// <summary>A file that must exist does not.</summary>
	public class AvFileNotFoundException : ApplicationException
	{
		public AvFileNotFoundException(string path)
			: base(string.Format("The file '{0}' could not be found.", path)) { }
	}
}
