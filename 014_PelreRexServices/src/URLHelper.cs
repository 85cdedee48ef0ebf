/*
 * Builds every licence-server address by appending an endpoint name to BaseURL, and does the plain
 * web calls. BaseURL is chosen in order: Config's override, then the appSettings key, then the
 * default. DownloadServiceResponse is the single request path; callers put their data in the query
 * string.
 */
using System;
using System.Configuration;
using System.Diagnostics;
using System.Net;
using System.Net.NetworkInformation;
using System.Text;

namespace PelreRex.Services
{
	/// <summary>
	/// The licence server's addresses and the web calls. The server address is the host's appSettings
	/// value <c>PelreRex.LicenseServerURL</c> (fall-back: <c>PelreRex.LicenseServerFallBackURL</c>); without
	/// one it is the licence server on this machine.
	/// </summary>
	public static class URLHelper
	{
		private const string DEFAULT_SERVER_URL = "http://127.0.0.1:18743/";

		/// <summary>
		/// The endpoint names are appended without a separator, so a configured URL must end with
		/// '/'.
		/// </summary>
		private static string BaseURL => string.IsNullOrEmpty(Config.BaseURLOverwrite) ? ConfigurationManager.AppSettings["PelreRex.LicenseServerURL"] ?? DEFAULT_SERVER_URL : Config.BaseURLOverwrite;

		/// <summary>
		/// The fallback ignores Config.BaseURLOverwrite and tries the fallback key before the main
		/// key.
		/// </summary>
		public static string BaseURLFallBack => ConfigurationManager.AppSettings["PelreRex.LicenseServerFallBackURL"] ?? ConfigurationManager.AppSettings["PelreRex.LicenseServerURL"] ?? DEFAULT_SERVER_URL;

		public static string ValidateLicenseURL => BaseURL + "ValidateLicense";

		public static string RequestTrialLicenseURL => BaseURL + "RequestTrialLicense";

		internal static string LogClientErrorURL => BaseURL + "LogClientError";

		internal static string LatestVersionURL => BaseURL + "LatestVersion";

		public static string DefaultLicenseAgreementURL => BaseURL + "LicenseAgreement";

		public static string DefaultTermsAndConditonsURL => BaseURL + "TermsAndConditions";

		public static string DefaultPrivacyPolicyURL => BaseURL + "PrivacyPolicy";

		public static string DownloadServiceResponse(string url)
		{
			// DownloadString throws a WebException on connection or HTTP failures, and this method
			// does not catch it.
			using (WebClient client = new WebClient { Encoding = Encoding.UTF8 })
			{
				return client.DownloadString(url);
			}
		}

		public static void OpenLink(string url)
		{
			Process.Start(url);
		}

		public static void ValidateInternetConnection()
		{
			// GetIsNetworkAvailable only tells whether any network interface is up, not whether
			// the server can be reached.
			if (!NetworkInterface.GetIsNetworkAvailable())
			{
				throw new Exceptions.NoInternetConnectionException();
			}
		}

		public static string BuildOnLineHelpURLStandard(string productCode, string productVersion, string ashCode)
		{
			// The product and version are escaped, and a null version becomes an empty value.
			return BuildURL($"{BaseURL}Help?product={Uri.EscapeDataString(productCode)}&version={Uri.EscapeDataString(productVersion ?? string.Empty)}", URLParameterType.AshCode, ashCode);
		}

		public static string BuildURL(string link, URLParameterType paramType, string paramValue)
		{
			// An empty or null paramValue returns the link unchanged; otherwise the escaped value
			// is appended after '#'.
			return string.IsNullOrEmpty(paramValue) ? link : $"{link}#{Uri.EscapeDataString(paramValue)}";
		}
	}
}
