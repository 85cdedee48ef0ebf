using System;
using System.Collections.Generic;
using System.IO;

namespace PelreRex.Services
{
	/// <summary>
	/// The state of the licence client: the codes being validated, the host's options and where the
	/// licence files are kept.
	/// </summary>
	public static class Config
	{
		internal static string _clientCode;
		internal static string _productCode;
		internal static string _productVersion;
		internal static bool _validateOnLineOnly;

		/// <summary>Licences validated on-line only (no file), kept for this process.</summary>
		public static readonly LicenseInfoCollection OnLineFiles = new LicenseInfoCollection();

		/// <summary>When set, failures are thrown to the caller instead of shown.</summary>
		public static bool SuppressWarnings { get; set; }

		public static bool WarningMessageShown { get; set; }

		/// <summary>The host's Sage version, sent to the licence server.</summary>
		public static string SageVersion { get; set; } = string.Empty;

		/// <summary>A licence server address used instead of the configured one.</summary>
		public static string BaseURLOverwrite { get; set; }

		public static bool DoNotShowLicenseAgreement { get; set; }

		public static string ProductCode => _productCode;

		public static string ProductVersion => _productVersion;

		public static string ClientCode => _clientCode;

		/// <summary>The folder of the licence files (the user's local application data).</summary>
		internal static string LicenseFolder => Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "PelreRex", "Licenses");

		public static string GetLicenseFileName(string productCode)
		{
			return Path.Combine(LicenseFolder, $"{productCode}.lic");
		}

		public static string GetLicenseAgreedFileName(string productCode)
		{
			return Path.Combine(LicenseFolder, $"{productCode}.agreed.xml");
		}
	}

	/// <summary>Licences held in memory, found by customer and product code.</summary>
	public class LicenseInfoCollection : List<LicenseInfo>
	{
		public LicenseInfo GetInfo(string clientCode, string productCode)
		{
			return Find(l => l.customerCode == clientCode && l.productCode == productCode);
		}
	}
}
