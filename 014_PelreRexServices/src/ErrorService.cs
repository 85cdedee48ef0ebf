using System;
using System.IO;

namespace PelreRex.Services
{
	/// <summary>Keeps the licence client's errors: in a log beside the licence files, and on the server.</summary>
	public static class ErrorService
	{
		public static void StoreErrorLog(Exception ex, string productCode)
		{
			StoreErrorLog(ex, productCode, false);
		}

		/// <summary>Appends the error to <c>&lt;productCode&gt;_errors.log</c>; never throws.</summary>
		public static void StoreErrorLog(Exception ex, string productCode, bool isWarning)
		{
			try
			{
				Directory.CreateDirectory(Config.LicenseFolder);
				File.AppendAllText(Path.Combine(Config.LicenseFolder, $"{productCode}_errors.log"), $"{DateTime.Now:yyyy-MM-dd HH:mm:ss} {(isWarning ? "Warning" : "Error")}: {ex}{Environment.NewLine}");
			}
			catch (Exception)
			{
			}
		}

		/// <summary>Sends the error to the licence server; if that fails, stores it locally. Never throws.</summary>
		public static void LogClientErrorOnServer(Exception ex)
		{
			try
			{
				string data = $"{Config.ClientCode}|{Config.ProductCode}|{Config.ProductVersion}|{Environment.MachineName}|{ex}";
				URLHelper.DownloadServiceResponse($"{URLHelper.LogClientErrorURL}?data={Security.DataProtectionService.EncryptText(data)}");
			}
			catch (Exception)
			{
				StoreErrorLog(ex, Config.ProductCode);
			}
		}
	}
}
