/*
 * Validates a product license for the running application and gives callers license-derived data
 * and links. The public overload families (OrKill, Ex, plain and OnLine) fill in defaults such as
 * Application.ProductVersion and lead into ValidateLicenseInternal or
 * ValidateLicenseOnLineInternal. The OrKill and Ex layers add user-facing failure handling on top
 * of the plain one. The file path reads a stored LicenseInfo per product code, creates one by
 * dialog or download when none exists, and refreshes it from the server when it needs redownload.
 * It then checks the license state and may ask the user to agree to the license terms. The online
 * path keeps LicenseInfo objects only in Config.OnLineFiles and sets Config._validateOnLineOnly,
 * and static Config fields carry product and client codes from one call to every later one.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using PelreRex.UI.Forms;

namespace PelreRex.Services
{

	/// <summary>
	/// The attributes make the class visible to COM without an automatically generated class
	/// interface.
	/// </summary>
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.None)]
	public class LicenseService
	{
		/// <summary>
		/// Each ValidateLicenseOrKill overload fills any missing argument with
		/// Application.ProductVersion, a disabled splash screen or no version check, then calls the
		/// four-argument form.
		/// </summary>
		public static string ValidateLicenseOrKill(string productCode)
		{
			return ValidateLicenseOrKill(productCode, Application.ProductVersion, EnableSplashScreenFlag.Disable, CheckVersionFlag.No);
		}

		public static string ValidateLicenseOrKill(string productCode, CheckVersionFlag checkVersion)
		{
			return ValidateLicenseOrKill(productCode, Application.ProductVersion, EnableSplashScreenFlag.Disable, checkVersion);
		}

		public static string ValidateLicenseOrKill(string productCode, EnableSplashScreenFlag splashScreen)
		{
			return ValidateLicenseOrKill(productCode, Application.ProductVersion, splashScreen, CheckVersionFlag.No);
		}

		public static string ValidateLicenseOrKill(string productCode, EnableSplashScreenFlag splashScreen, CheckVersionFlag checkVersion)
		{
			return ValidateLicenseOrKill(productCode, Application.ProductVersion, splashScreen, checkVersion);
		}

		public static string ValidateLicenseOrKill(string productCode, string productVersion)
		{
			return ValidateLicenseOrKill(productCode, productVersion, EnableSplashScreenFlag.Disable, CheckVersionFlag.No);
		}

		public static string ValidateLicenseOrKill(string productCode, string productVersion, CheckVersionFlag checkVersion)
		{
			return ValidateLicenseOrKill(productCode, productVersion, EnableSplashScreenFlag.Disable, checkVersion);
		}

		public static string ValidateLicenseOrKill(string productCode, string productVersion, EnableSplashScreenFlag splashScreen)
		{
			return ValidateLicenseOrKill(productCode, productVersion, splashScreen, CheckVersionFlag.No);
		}

		/// <summary>
		/// Runs ValidateLicense and, on any failure, shows the exception message and kills the
		/// current process, so it returns only when the license passed. An activation request is
		/// shown as a warning and every other error as an error box.
		/// </summary>
		public static string ValidateLicenseOrKill(string productCode, string productVersion, EnableSplashScreenFlag splashScreen, CheckVersionFlag checkVersion)
		{
			string result;
			try
			{
				result = ValidateLicense(productCode, productVersion, splashScreen, checkVersion);
			}
			catch (Exceptions.LicenseActivationRequestedException ex)
			{
				MyMessageBox.Warning(ex.Message);
				Process.GetCurrentProcess().Kill();
				// This throw runs only if the process is still alive after Kill, and it lets the
				// catch block end without a return value.
				throw new Exception("Could not kill :(");
			}
			catch (Exception ex2)
			{
				MyMessageBox.ErrorBox(ex2.Message);
				Process.GetCurrentProcess().Kill();
				throw new Exception("Could not kill :(");
			}
			return result;
		}

		/// <summary>
		/// Sets Config._clientCode first so that, when no license file exists, EnterNewLicense
		/// downloads one for this client instead of showing the entry dialog. ErrorService reports
		/// any failure to the server, and the failure is then rethrown unchanged.
		/// </summary>
		public static string ValidateLicenseExSilent(string clientCode, string productCode)
		{
			string result;
			try
			{
				Config._clientCode = clientCode;
				result = ValidateLicenseEx(productCode, Application.ProductVersion, EnableSplashScreenFlag.Disable, CheckVersionFlag.No);
			}
			catch (Exception originEx)
			{
				ErrorService.LogClientErrorOnServer(originEx);
				throw;
			}
			return result;
		}

		/// <summary>
		/// The ValidateLicenseEx overloads only fill defaults the same way as the OrKill family and
		/// call the four-argument form.
		/// </summary>
		public static string ValidateLicenseEx(string productCode)
		{
			return ValidateLicenseEx(productCode, Application.ProductVersion, EnableSplashScreenFlag.Disable, CheckVersionFlag.No);
		}

		public static string ValidateLicenseEx(string productCode, CheckVersionFlag checkVersion)
		{
			return ValidateLicenseEx(productCode, Application.ProductVersion, EnableSplashScreenFlag.Disable, checkVersion);
		}

		public static string ValidateLicenseEx(string productCode, EnableSplashScreenFlag splashScreen)
		{
			return ValidateLicenseEx(productCode, Application.ProductVersion, splashScreen, CheckVersionFlag.No);
		}

		public static string ValidateLicenseEx(string productCode, EnableSplashScreenFlag splashScreen, CheckVersionFlag checkVersion)
		{
			return ValidateLicenseEx(productCode, Application.ProductVersion, splashScreen, checkVersion);
		}

		public static string ValidateLicenseEx(string productCode, string productVersion)
		{
			return ValidateLicenseEx(productCode, productVersion, EnableSplashScreenFlag.Disable, CheckVersionFlag.No);
		}

		public static string ValidateLicenseEx(string productCode, string productVersion, CheckVersionFlag checkVersion)
		{
			return ValidateLicenseEx(productCode, productVersion, EnableSplashScreenFlag.Disable, checkVersion);
		}

		public static string ValidateLicenseEx(string productCode, string productVersion, EnableSplashScreenFlag splashScreen)
		{
			return ValidateLicenseEx(productCode, productVersion, splashScreen, CheckVersionFlag.No);
		}

		/// <summary>
		/// Wraps ValidateLicense with interactive recovery, unless Config.SuppressWarnings is set,
		/// in which case the original exception is rethrown. Every path that does not return a
		/// product info string ends in ValidateLicenseExException.
		/// </summary>
		public static string ValidateLicenseEx(string productCode, string productVersion, EnableSplashScreenFlag splashScreen, CheckVersionFlag checkVersion)
		{
			try
			{
				return ValidateLicense(productCode, productVersion, splashScreen, checkVersion);
			}
			catch (Exceptions.LicenseActivationRequestedException ex)
			{
				if (Config.SuppressWarnings)
				{
					throw ex;
				}
				// After the warning, control leaves the catch and reaches the final throw.
				MyMessageBox.Warning(ex.Message);
			}
			catch (Exception ex2)
			{
				if (Config.SuppressWarnings)
				{
					throw ex2;
				}
				// Retry in the error form means the user wants to import a license file by hand.
				// Any other result, or a failed import, falls through to
				// ValidateLicenseExException.
				LicenseErrorForm form = new LicenseErrorForm();
				form.InitializeForm(ex2.Message);
				if (form.ShowDialog() == DialogResult.Retry)
				{
					try
					{
						return ImportManualFile(productCode, productVersion, splashScreen, checkVersion);
					}
					catch (Exception ex3)
					{
						// The import error is shown here and then replaced by
						// ValidateLicenseExException below.
						MyMessageBox.ErrorBox(ex3.Message);
					}
				}
			}
			throw new Exceptions.ValidateLicenseExException();
		}

		/// <summary>
		/// The ValidateLicense overloads only fill defaults and do no error handling of their own,
		/// so exceptions from ValidateLicenseInternal reach the caller.
		/// </summary>
		public static string ValidateLicense(string productCode)
		{
			return ValidateLicenseInternal(productCode, Application.ProductVersion, EnableSplashScreenFlag.Disable, CheckVersionFlag.No);
		}

		public static string ValidateLicense(string productCode, CheckVersionFlag checkVersion)
		{
			return ValidateLicenseInternal(productCode, Application.ProductVersion, EnableSplashScreenFlag.Disable, checkVersion);
		}

		public static string ValidateLicense(string productCode, EnableSplashScreenFlag splashScreen)
		{
			return ValidateLicenseInternal(productCode, Application.ProductVersion, splashScreen, CheckVersionFlag.No);
		}

		public static string ValidateLicense(string productCode, EnableSplashScreenFlag splashScreen, CheckVersionFlag checkVersion)
		{
			return ValidateLicenseInternal(productCode, Application.ProductVersion, splashScreen, checkVersion);
		}

		public static string ValidateLicense(string productCode, string productVersion)
		{
			return ValidateLicenseInternal(productCode, productVersion, EnableSplashScreenFlag.Disable, CheckVersionFlag.No);
		}

		public static string ValidateLicense(string productCode, string productVersion, CheckVersionFlag checkVersion)
		{
			return ValidateLicenseInternal(productCode, productVersion, EnableSplashScreenFlag.Disable, checkVersion);
		}

		public static string ValidateLicense(string productCode, string productVersion, EnableSplashScreenFlag splashScreen)
		{
			return ValidateLicenseInternal(productCode, productVersion, splashScreen, CheckVersionFlag.No);
		}

		public static string ValidateLicense(string productCode, string productVersion, EnableSplashScreenFlag splashScreen, CheckVersionFlag checkVersion)
		{
			return ValidateLicenseInternal(productCode, productVersion, splashScreen, checkVersion);
		}

		/// <summary>
		/// The ValidateLicenseOnLine overloads default the version to Application.ProductVersion
		/// and the splash screen to disabled. There is no version-check option on this path.
		/// </summary>
		public static string ValidateLicenseOnLine(string clientCode, string productCode)
		{
			return ValidateLicenseOnLineInternal(clientCode, productCode, Application.ProductVersion, EnableSplashScreenFlag.Disable);
		}

		public static string ValidateLicenseOnLine(string clientCode, string productCode, string productVersion)
		{
			return ValidateLicenseOnLineInternal(clientCode, productCode, productVersion, EnableSplashScreenFlag.Disable);
		}

		public static string ValidateLicenseOnLine(string clientCode, string productCode, EnableSplashScreenFlag splashScreen)
		{
			return ValidateLicenseOnLineInternal(clientCode, productCode, Application.ProductVersion, splashScreen);
		}

		public static string ValidateLicenseOnLine(string clientCode, string productCode, string productVersion, EnableSplashScreenFlag splashScreen)
		{
			return ValidateLicenseOnLineInternal(clientCode, productCode, productVersion, splashScreen);
		}

		/// <summary>
		/// Validates against a license held only in memory: nothing is written to disk, and the
		/// result is cached in Config.OnLineFiles keyed by client and product code.
		/// </summary>
		private static string ValidateLicenseOnLineInternal(string clientCode, string productCode, string productVersion, EnableSplashScreenFlag splashScreen)
		{
			string result;
			try
			{
				Config._clientCode = clientCode;
				Config._productCode = productCode;
				Config._productVersion = productVersion;
				// Once set, this flag stays true for later calls. GetLicenseInfo then reads from
				// the cache, manual import and trial requests are refused, and the agreement
				// prompt is skipped.
				Config._validateOnLineOnly = true;
				OpenSplashScreen(splashScreen);
				LicenseInfo licFile = Config.OnLineFiles.GetInfo(clientCode, productCode);
				// A cached entry that reports NeedsRedownload is dropped, so the branch below
				// fetches a fresh copy and caches that instead.
				if (licFile != null && licFile.NeedsRedownload)
				{
					Config.OnLineFiles.Remove(licFile);
					licFile = null;
				}
				if (licFile == null)
				{
					licFile = new LicenseInfo();
					// DownloadLicense throws on server errors, so only a license that loaded is
					// added to the cache.
					licFile.LoadFromXML(DownloadLicense(clientCode, productCode, productVersion));
					Config.OnLineFiles.Add(licFile);
				}
				ValidateLicenseAndShowMessages(licFile, Config.SuppressWarnings);
				CloseSplashScreen(splashScreen);
				result = licFile.productInfo;
			}
			catch (Exceptions.LicenseExceptionBase)
			{
				// License exceptions pass through unchanged after the splash is closed, and any
				// other exception is wrapped in CommonException.
				CloseSplashScreen(splashScreen);
				throw;
			}
			catch (Exception innerException)
			{
				CloseSplashScreen(splashScreen);
				throw new Exceptions.CommonException(innerException);
			}
			return result;
		}

		/// <summary>
		/// File-based validation runs in this order: record the product code and version in Config,
		/// create a license if none is stored, and show the splash. It then refreshes from the
		/// server if due, checks the license state, optionally checks the version, asks for
		/// agreement to the terms and returns the product info.
		/// </summary>
		private static string ValidateLicenseInternal(string productCode, string productVersion, EnableSplashScreenFlag splashScreen, CheckVersionFlag checkVersion)
		{
			string result;
			try
			{
				Config._productCode = productCode;
				Config._productVersion = productVersion;
				// EnterNewLicense runs before the splash opens, so its dialog is not covered by
				// the splash screen.
				if (!LicenseInfo.HasLicenseFile(productCode))
				{
					EnterNewLicense(productCode, productVersion);
				}
				OpenSplashScreen(splashScreen);
				DownloadAndRefreshFile(productCode, productVersion);
				ValidateLicenseAndShowMessages(productCode, Config.SuppressWarnings);
				if (checkVersion == CheckVersionFlag.Yes)
				{
					VersionCheckServices.ValidateProductVersion(productCode, productVersion, false);
				}
				ShowLicenseAgreementIfRequired(productCode);
				CloseSplashScreen(splashScreen);
				// GetLicenseInfo reads the license again here, so a copy refreshed by
				// DownloadAndRefreshFile is the one whose product info is returned.
				result = GetLicenseInfo(productCode).productInfo;
			}
			catch (Exceptions.LicenseFileCorruptedException ex)
			{
				// A corrupted license is reported and the file named by Config.GetLicenseFileName
				// is deleted. The whole validation then runs again from the start, including the
				// new-license step if HasLicenseFile then reports no file.
				CloseSplashScreen(splashScreen);
				MyMessageBox.ErrorBox(ex.Message);
				File.Delete(Config.GetLicenseFileName(productCode));
				result = ValidateLicenseInternal(productCode, productVersion, splashScreen, checkVersion);
			}
			catch (Exceptions.LicenseExceptionBase)
			{
				CloseSplashScreen(splashScreen);
				throw;
			}
			catch (Exception innerException)
			{
				CloseSplashScreen(splashScreen);
				throw new Exceptions.CommonException(innerException);
			}
			return result;
		}

		/// <summary>
		/// With no client code in Config, the user enters the license through EnterLicenseForm, and
		/// any result but OK ends validation with LicenseNotLoadedException. With a client code,
		/// the license is downloaded and saved without a dialog.
		/// </summary>
		private static void EnterNewLicense(string productCode, string productVersion)
		{
			if (string.IsNullOrEmpty(Config._clientCode))
			{
				EnterLicenseForm form = new EnterLicenseForm();
				form.InitializeForm(productCode, productVersion);
				if (form.ShowDialog() != DialogResult.OK)
				{
					throw new Exceptions.LicenseNotLoadedException();
				}
				return;
			}
			LicenseInfo licFile = new LicenseInfo();
			licFile.LoadFromXML(DownloadLicense(Config._clientCode, productCode, productVersion));
			licFile.SaveFile();
		}

		/// <summary>
		/// Downloads a new copy only when the stored license reports NeedsRedownload. The request
		/// keeps the customer and product codes of the stored file but sends the current product
		/// version. The three listed failure types and any non-license exception go to
		/// DownloadAndRefreshFileHandleError, while other license exceptions are rethrown.
		/// </summary>
		private static void DownloadAndRefreshFile(string productCode, string productVersion)
		{
			LicenseInfo licFile = GetLicenseInfo(productCode);
			try
			{
				if (licFile.NeedsRedownload)
				{
					LicenseInfo newFile = new LicenseInfo();
					string licData = DownloadLicense(licFile.customerCode, licFile.productCode, productVersion);
					newFile.LoadFromXML(licData);
					newFile.SaveFile();
				}
			}
			catch (Exceptions.NoInternetConnectionException ex)
			{
				// These catches come before the LicenseExceptionBase catch, so these three types
				// reach the tolerant handler even if they derive from it.
				DownloadAndRefreshFileHandleError(licFile, ex);
			}
			catch (Exceptions.LicenseDownloadException ex2)
			{
				DownloadAndRefreshFileHandleError(licFile, ex2);
			}
			catch (Exceptions.UnknownServerException ex3)
			{
				DownloadAndRefreshFileHandleError(licFile, ex3);
			}
			catch (Exceptions.LicenseExceptionBase)
			{
				throw;
			}
			catch (Exception ex4)
			{
				DownloadAndRefreshFileHandleError(licFile, ex4);
			}
		}

		/// <summary>
		/// Decides whether the old license may still be used after a failed refresh. The error is
		/// logged first, and an expired license that is not running on bonus fails at once.
		/// Otherwise the license is accepted until more than 30 days have passed since its last
		/// successful check.
		/// </summary>
		private static void DownloadAndRefreshFileHandleError(LicenseInfo file, Exception ex)
		{
			ErrorService.StoreErrorLog(ex, file.productCode, true);
			if (file.IsExpired && !file.IsRunningOnBonus)
			{
				throw new Exceptions.UnableToGetDataFromWebException(ex, file.expiredMessage);
			}
			// Example: a lastCheckDate 31 days before today gives days = 31 and the call fails,
			// while exactly 30 days is still accepted. Convert.ToInt32 rounds a fractional
			// TotalDays to the nearest whole number.
			int days = Convert.ToInt32((DateTime.Today - file.lastCheckDate).TotalDays);
			if (days > 30)
			{
				throw new Exceptions.UnableToGetDataFromWebExceptionForTooLong(ex, days);
			}
		}

		private static void ValidateLicenseAndShowMessages(string productCode, bool doNotShowWarnings)
		{
			ValidateLicenseAndShowMessages(GetLicenseInfo(productCode), doNotShowWarnings);
		}

		/// <summary>
		/// The checks run in order (inactive, then expired, then locked), each throwing its own
		/// exception. An inactive license therefore reports an activation request even if it is
		/// also expired.
		/// </summary>
		private static void ValidateLicenseAndShowMessages(LicenseInfo file, bool doNotShowWarnings)
		{
			if (!file.isActive)
			{
				throw new Exceptions.LicenseActivationRequestedException();
			}
			if (file.IsExpired)
			{
				throw new Exceptions.LicenseExpiredException(file.expiredMessage);
			}
			if (file.isLocked)
			{
				throw new Exceptions.LicenseLockedException(file.lockedMessage);
			}
			// Only one of the bonus and expiring messages can appear, and only while
			// Config.WarningMessageShown is false, which the first shown message sets. Passing
			// doNotShowWarnings suppresses both without setting the flag.
			if (file.IsRunningOnBonus)
			{
				if (!doNotShowWarnings && !Config.WarningMessageShown)
				{
					MyMessageBox.Show(file.bonusMessage);
					Config.WarningMessageShown = true;
				}
			}
			else if (file.ActivateWarningMessage && !doNotShowWarnings && !Config.WarningMessageShown)
			{
				MyMessageBox.Show(file.expiringMessage);
				Config.WarningMessageShown = true;
			}
			// The custom message is shown on every call, whatever doNotShowWarnings or the shown
			// flag say.
			if (!string.IsNullOrEmpty(file.customMessage))
			{
				MyMessageBox.Show(file.customMessage);
			}
		}

		/// <summary>
		/// Asks the license server for one customer's license for one product and returns the
		/// decrypted XML. Connection loss is rethrown as is. Any other failure while requesting or
		/// parsing sets Config.BaseURLOverwrite to the fallback base URL and tries once more, and a
		/// second failure is logged and wrapped in LicenseDownloadException.
		/// </summary>
		internal static string DownloadLicense(string customerCode, string productCode, string productVersion)
		{
			string licData = string.Empty;
			int errorCode = 0;
			string errorMessage = string.Empty;
			try
			{
				string sageVersion = Config.SageVersion;
				// Only the first 400 characters of the Config.SageVersion value are sent.
				if (sageVersion.Length > 400)
				{
					sageVersion = sageVersion.Substring(0, 400);
				}
				// Fields are joined with '|' and any '|' inside a field becomes a space, so the
				// payload always splits into the same eight fields in the same order.
				string url = $"{customerCode.Replace('|', ' ')}|{productCode.Replace('|', ' ')}|{productVersion.Replace('|', ' ')}|{Environment.MachineName.Replace('|', ' ')}|{OSVersionHelper.GetFriendlyVersion().Replace('|', ' ')}|{Environment.UserDomainName.Replace('|', ' ')}|{Environment.UserName.Replace('|', ' ')}|{sageVersion.Replace('|', ' ')}";
				// The payload is encrypted before being passed as the data query parameter, and
				// the response is decrypted before it is parsed.
				licData = Security.DataProtectionService.DecryptText(URLHelper.DownloadServiceResponse($"{URLHelper.ValidateLicenseURL}?data={Security.DataProtectionService.EncryptText(url)}"));
				XmlDocument xmlDoc = new XmlDocument();
				xmlDoc.LoadXml(licData);
				// A serverError element marks a refusal. Its code and message are only read here
				// and acted on after the try, so server refusals do not trigger the fallback
				// retry.
				if (xmlDoc.GetElementsByTagName("serverError").Count > 0)
				{
					XmlElement rootNode = (XmlElement)xmlDoc.GetElementsByTagName("serverError")[0];
					XmlElement errorCodeNode = (XmlElement)rootNode.GetElementsByTagName("errorCode")[0];
					XmlElement errorMessageNode = (XmlElement)rootNode.GetElementsByTagName("errorMessage")[0];
					errorCode = Convert.ToInt32(errorCodeNode.InnerText);
					errorMessage = errorMessageNode.InnerText;
				}
			}
			catch (Exceptions.NoInternetConnectionException)
			{
				throw;
			}
			catch (Exception ex)
			{
				// The retry happens only while no override is set. This line sets one, so the
				// second pass ends in the throw below, and an override set beforehand means no
				// retry at all.
				if (string.IsNullOrEmpty(Config.BaseURLOverwrite))
				{
					Config.BaseURLOverwrite = URLHelper.BaseURLFallBack;
					return DownloadLicense(customerCode, productCode, productVersion);
				}
				ErrorService.StoreErrorLog(ex, productCode);
				throw new Exceptions.LicenseDownloadException(ex);
			}
			// Error codes map as follows: 1 or 2 to LicenseNotFoundException, 4 to
			// LicenseMaxComputerReachedException, 5 to LicenseOnThisComputerLockedException, and 3
			// or anything above 5 to UnknownServerException. A code of zero or below counts as
			// success.
			if (errorCode > 0)
			{
				if (errorCode < 3)
				{
					throw new Exceptions.LicenseNotFoundException(errorCode, errorMessage);
				}
				if (errorCode == 4)
				{
					throw new Exceptions.LicenseMaxComputerReachedException(errorCode, errorMessage);
				}
				if (errorCode == 5)
				{
					throw new Exceptions.LicenseOnThisComputerLockedException(errorCode, errorMessage);
				}
				throw new Exceptions.UnknownServerException(errorCode, errorMessage);
			}
			return licData;
		}

		/// <summary>
		/// The prompt is skipped in online-only mode, when Config.DoNotShowLicenseAgreement is set,
		/// or once a marker file exists for the product. Refusing throws
		/// LicenseTermsNotAgreedException, while any other error is only logged, so a failure to
		/// show the form or write the marker does not stop validation.
		/// </summary>
		private static void ShowLicenseAgreementIfRequired(string productCode)
		{
			try
			{
				if (Config._validateOnLineOnly || Config.DoNotShowLicenseAgreement)
				{
					return;
				}
				if (File.Exists(Config.GetLicenseAgreedFileName(productCode)))
				{
					return;
				}
				AcceptLicenseAgreementForm form = new AcceptLicenseAgreementForm();
				if (form.ShowDialog() != DialogResult.OK)
				{
					throw new Exceptions.LicenseTermsNotAgreedException();
				}
				// The marker records the local time and the user name, though only its existence
				// is checked above.
				StringBuilder doc = new StringBuilder();
				doc.AppendLine($"<?xml version={'"'}1.0{'"'} encoding={'"'}utf-8{'"'} ?>");
				doc.AppendLine("<LicenseAgreed>");
				doc.AppendLine($"   <Date>{DateTime.Now.ToString()}</Date>");
				doc.AppendLine($"   <UserName>{Environment.UserName}</UserName>");
				doc.AppendLine("</LicenseAgreed>");
				File.WriteAllText(Config.GetLicenseAgreedFileName(productCode), doc.ToString());
			}
			catch (Exceptions.LicenseTermsNotAgreedException)
			{
				throw;
			}
			catch (Exception ex)
			{
				ErrorService.StoreErrorLog(ex, productCode);
			}
		}

		/// <summary>
		/// Requests a trial license from the server with the given contact details and saves it as
		/// the product's license file, which is not allowed in online-only mode. Any request or
		/// parsing failure becomes LicenseDownloadException with no fallback URL retry. Any
		/// positive serverError code becomes UnknownServerException.
		/// </summary>
		internal static LicenseInfo RequestTrialLicense(string productCode, string productVersion, string contactName, string contactEMail, string companyName, string telephoneNumber)
		{
			if (Config._validateOnLineOnly)
			{
				throw new Exception("Request Trial License option cannot be used if the license is validated on-line only!");
			}
			string licData = string.Empty;
			int errorCode = 0;
			string errorMessage = string.Empty;
			try
			{
				string url = $"{productCode}|{productVersion}|{Environment.MachineName}|{Environment.OSVersion.VersionString}|{Environment.UserDomainName}|{Environment.UserName}|{contactName.Replace('|', ' ')}|{contactEMail.Replace('|', ' ')}|{companyName.Replace('|', ' ')}|{telephoneNumber.Replace('|', ' ')}|{Config.SageVersion.Replace('|', ' ')}";
				licData = Security.DataProtectionService.DecryptText(URLHelper.DownloadServiceResponse($"{URLHelper.RequestTrialLicenseURL}?data={Security.DataProtectionService.EncryptText(url)}"));
				XmlDocument xmlDoc = new XmlDocument();
				xmlDoc.LoadXml(licData);
				if (xmlDoc.GetElementsByTagName("serverError").Count > 0)
				{
					XmlElement rootNode = (XmlElement)xmlDoc.GetElementsByTagName("serverError")[0];
					XmlElement errorCodeNode = (XmlElement)rootNode.GetElementsByTagName("errorCode")[0];
					XmlElement errorMessageNode = (XmlElement)rootNode.GetElementsByTagName("errorMessage")[0];
					errorCode = Convert.ToInt32(errorCodeNode.InnerText);
					errorMessage = errorMessageNode.InnerText;
				}
			}
			catch (Exception ex)
			{
				throw new Exceptions.LicenseDownloadException(ex);
			}
			if (errorCode > 0)
			{
				throw new Exceptions.UnknownServerException(errorCode, errorMessage);
			}
			LicenseInfo licFile = new LicenseInfo();
			licFile.LoadFromXML(licData);
			licFile.SaveFile();
			return licFile;
		}

		/// <summary>
		/// Opens online help for the product in Config.ProductCode. Without a product-specific help
		/// link, a standard help URL is built from the product code, Config.ProductVersion and the
		/// ash code. Otherwise the ash code is added to the product's help link.
		/// </summary>
		public static void BrowseToHelpOnine()
		{
			BrowseToHelpOnine(string.Empty);
		}

		public static void BrowseToHelpOnine(string ashCode)
		{
			LicenseInfo licFile = GetLicenseInfoFile();
			if (string.IsNullOrEmpty(licFile.HelpLink))
			{
				URLHelper.OpenLink(URLHelper.BuildOnLineHelpURLStandard(licFile.productCode, Config.ProductVersion, ashCode));
			}
			else
			{
				URLHelper.OpenLink(URLHelper.BuildURL(licFile.HelpLink, URLParameterType.AshCode, ashCode));
			}
		}

		/// <summary>
		/// Parameter types other than AshCode need a product help link, since only AshCode can fall
		/// back to the standard help URL.
		/// </summary>
		public static void BrowseToHelpOnine(URLParameterType paramType, string paramValue)
		{
			LicenseInfo licFile = GetLicenseInfoFile();
			if (string.IsNullOrEmpty(licFile.HelpLink))
			{
				if (paramType != URLParameterType.AshCode)
				{
					throw new Exceptions.CommonException("This product does not have any help page!");
				}
				BrowseToHelpOnine(paramValue);
			}
			else
			{
				URLHelper.OpenLink(URLHelper.BuildURL(licFile.HelpLink, paramType, paramValue));
			}
		}

		public static void BrowseToProductSetupPage()
		{
			LicenseInfo licFile = GetLicenseInfoFile();
			if (string.IsNullOrEmpty(licFile.SetupLink))
			{
				throw new Exceptions.CommonException("This product does not have any setup page!");
			}
			URLHelper.OpenLink(licFile.SetupLink);
		}

		public static void BrowseToProductUpgradePage()
		{
			LicenseInfo licFile = GetLicenseInfoFile();
			if (string.IsNullOrEmpty(licFile.UpgradeLink))
			{
				throw new Exceptions.CommonException("This product does not have any upgrade page!");
			}
			URLHelper.OpenLink(licFile.UpgradeLink);
		}

		/// <summary>
		/// Falls back to a fixed home page when the license has no home link.
		/// </summary>
		public static void BrowseToProductHomePage()
		{
			LicenseInfo licFile = GetLicenseInfoFile();
			if (string.IsNullOrEmpty(licFile.HomeLink))
			{
				URLHelper.OpenLink("http://www.cloud-licensing.example");
			}
			else
			{
				URLHelper.OpenLink(licFile.HomeLink);
			}
		}

		/// <summary>
		/// Any failure, including one while loading the license, falls back to the default
		/// agreement URL. The two methods that follow do the same for terms and conditions and for
		/// the privacy policy.
		/// </summary>
		public static void BrowseToLicenseAgreement()
		{
			try
			{
				LicenseInfo licFile = GetLicenseInfoFile();
				if (string.IsNullOrEmpty(licFile.LicenseAgreementPageLink))
				{
					URLHelper.OpenLink(URLHelper.DefaultLicenseAgreementURL);
				}
				else
				{
					URLHelper.OpenLink(licFile.LicenseAgreementPageLink);
				}
			}
			catch (Exception)
			{
				URLHelper.OpenLink(URLHelper.DefaultLicenseAgreementURL);
			}
		}

		public static void BrowseToTermsAndConditons()
		{
			try
			{
				LicenseInfo licFile = GetLicenseInfoFile();
				if (string.IsNullOrEmpty(licFile.TermsAndConditionsPageLink))
				{
					URLHelper.OpenLink(URLHelper.DefaultTermsAndConditonsURL);
				}
				else
				{
					URLHelper.OpenLink(licFile.TermsAndConditionsPageLink);
				}
			}
			catch (Exception)
			{
				URLHelper.OpenLink(URLHelper.DefaultTermsAndConditonsURL);
			}
		}

		public static void BrowseToPrivacyPolicy()
		{
			try
			{
				LicenseInfo licFile = GetLicenseInfoFile();
				if (string.IsNullOrEmpty(licFile.PrivacyPolicyPageLink))
				{
					URLHelper.OpenLink(URLHelper.DefaultPrivacyPolicyURL);
				}
				else
				{
					URLHelper.OpenLink(licFile.PrivacyPolicyPageLink);
				}
			}
			catch (Exception)
			{
				URLHelper.OpenLink(URLHelper.DefaultPrivacyPolicyURL);
			}
		}

		/// <summary>
		/// Loads the license for Config.ProductCode through GetLicenseInfo, so it may validate
		/// online or read the file.
		/// </summary>
		public static bool IsTrialVersion()
		{
			return GetLicenseInfoFile().IsTrialLicense;
		}

		public static void ViewLicenseInfo()
		{
			ViewLicenseInfo(Config.ProductCode, Config.ProductVersion);
		}

		public static void ViewLicenseInfo(string productCode)
		{
			ViewLicenseInfo(productCode, Config.ProductVersion);
		}

		/// <summary>
		/// The internet connection is checked before the form is created.
		/// </summary>
		public static void ViewLicenseInfo(string productCode, string productVersion)
		{
			URLHelper.ValidateInternetConnection();
			ViewLicenseInfoForm form = new ViewLicenseInfoForm();
			form.InitializeForm(productCode, productVersion);
			form.ShowDialog();
		}

		/// <summary>
		/// These getters each read one field of the license for the given product, or for
		/// Config.ProductCode when none is given.
		/// </summary>
		public static string GetCustomerCode()
		{
			return GetCustomerCode(Config.ProductCode);
		}

		public static string GetCustomerCode(string productCode)
		{
			return GetLicenseInfo(productCode).customerCode;
		}

		public static string GetLicenseProductInfo()
		{
			return GetLicenseProductInfo(Config.ProductCode);
		}

		public static string GetLicenseProductInfo(string productCode)
		{
			return GetLicenseInfo(productCode).productInfo;
		}

		public static string[] GetLicenseProductInfos()
		{
			return GetLicenseProductInfos(Config.ProductCode);
		}

		public static string[] GetLicenseProductInfos(string productCode)
		{
			return GetLicenseInfo(productCode).ProductInfos;
		}

		public static string ImportManualFile()
		{
			return ImportManualFile(Config.ProductCode, Config.ProductVersion, EnableSplashScreenFlag.Disable, CheckVersionFlag.No);
		}

		public static string ImportManualFile(string productCode)
		{
			return ImportManualFile(productCode, Config.ProductVersion, EnableSplashScreenFlag.Disable, CheckVersionFlag.No);
		}

		/// <summary>
		/// Loads a license from an encrypted file the user picks, saves it as the stored license,
		/// then runs the full ValidateLicense. The success message appears only after validation
		/// passes. The method is refused in online-only mode, and cancelling the dialog throws.
		/// </summary>
		public static string ImportManualFile(string productCode, string productVersion, EnableSplashScreenFlag splashScreen, CheckVersionFlag checkVersion)
		{
			if (Config._validateOnLineOnly)
			{
				throw new Exception("Import Manual File option cannot be used if the license is validated on-line only!");
			}
			OpenFileDialog ofd = new OpenFileDialog
			{
				Filter = "Obderix Cloud License File|*eclic",
				InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal),
				Title = "Select Obderix Cloud License file"
			};
			if (ofd.ShowDialog() != DialogResult.OK)
			{
				throw new Exception("Import Manual License File was Cancelled!");
			}
			string licData = File.ReadAllText(ofd.FileName);
			licData = Security.DataProtectionService.DecryptText(licData);
			LicenseInfo licFile = new LicenseInfo();
			licFile.LoadFromXML(licData);
			licFile.SaveFile();
			string result = ValidateLicense(productCode, productVersion, splashScreen, checkVersion);
			MyMessageBox.Show("The License file was successfully imported");
			return result;
		}

		/// <summary>
		/// The splash helpers act only when the flag is Enable, so callers can pair open and close
		/// calls without checking the flag.
		/// </summary>
		private static void OpenSplashScreen(EnableSplashScreenFlag splashScreen)
		{
			if (splashScreen == EnableSplashScreenFlag.Enable)
			{
				UI.Forms.SplashScreen.ShowSplashScreen();
			}
		}

		private static void CloseSplashScreen(EnableSplashScreenFlag splashScreen)
		{
			if (splashScreen == EnableSplashScreenFlag.Enable)
			{
				UI.Forms.SplashScreen.CloseSplashScreen();
			}
		}

		private static LicenseInfo GetLicenseInfoFile()
		{
			return GetLicenseInfo(Config.ProductCode);
		}

		/// <summary>
		/// In online-only mode the license comes from Config.OnLineFiles. A missing entry triggers
		/// ValidateLicenseOnLine for Config.ClientCode, and an exception is thrown if the entry is
		/// still missing afterwards. Otherwise a new LicenseInfo is loaded from the product's file
		/// on each call.
		/// </summary>
		internal static LicenseInfo GetLicenseInfo(string productCode)
		{
			if (Config._validateOnLineOnly)
			{
				LicenseInfo result = Config.OnLineFiles.GetInfo(Config.ClientCode, productCode);
				if (result == null)
				{
					ValidateLicenseOnLine(Config.ClientCode, productCode);
					result = Config.OnLineFiles.GetInfo(Config._clientCode, productCode);
					if (result == null)
					{
						throw new Exception($"License not initialised for product code: {productCode}");
					}
				}
				// The Config codes are overwritten with those of the returned license, so later
				// calls without arguments use this product and customer.
				Config._productCode = result.productCode;
				Config._clientCode = result.customerCode;
				Config._clientCode = result.customerCode;
				return result;
			}
			LicenseInfo lic = new LicenseInfo();
			lic.LoadFromFile(productCode);
			return lic;
		}

		/// <summary>
		/// Downloads the agreement page from the license's link, or from the default URL, and
		/// removes a fixed character sequence from the text. On any failure, including one while
		/// loading the license, the agreement bundled in Properties.Resources is returned.
		/// </summary>
		public static string GetLicenseAgreementHTML()
		{
			try
			{
				string url = URLHelper.DefaultLicenseAgreementURL;
				LicenseInfo licFile = GetLicenseInfoFile();
				if (!string.IsNullOrEmpty(licFile.LicenseAgreementPageLink))
				{
					url = licFile.LicenseAgreementPageLink;
				}
				return URLHelper.DownloadServiceResponse(url).Replace("ï»¿", "");
			}
			catch (Exception)
			{
				return Properties.Resources.licenseAgreement;
			}
		}
	}
}
