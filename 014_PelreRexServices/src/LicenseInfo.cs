/*
 * Holds one product's licence and moves it between the server's XML and an encrypted file.
 * LoadFromXML fills the fields from XML text, LoadFromFile decrypts the stored file and hands the
 * result to LoadFromXML, and SaveFile writes the same elements back, encrypted, under the
 * licence's own product code. The date properties compare the stored dates and day counts with
 * today's date, so their answers change from day to day without any field changing. The protection
 * uses the current Windows user's key, so a saved file decrypts only for that user.
 */
using System;
using System.IO;
using System.Xml;
using System.Xml.Linq;

namespace PelreRex.Services
{
	/// <summary>
	/// A licence as the licence server issues it: an XML document (root <c>license</c>, one element per
	/// field), kept on disk protected by <see cref="Security.DataProtectionService"/>.
	/// </summary>
	public class LicenseInfo
	{
		/// <summary>
		/// Text fields start empty, so a licence that was never loaded still formats and compares
		/// without null checks.
		/// </summary>
		public string customerCode = string.Empty;
		public string productCode = string.Empty;
		public string productInfo = string.Empty;
		public bool isActive;
		public bool isLocked;
		public bool isTrial;
		public DateTime expiryDate;
		/// <summary>
		/// These are extra days past expiryDate before IsExpired turns true. With expiry 10 days
		/// ago and bonusDays 14, the product runs on bonus; 15 days after expiry it is expired.
		/// With 0 bonus days, the first day after expiry is already expired.
		/// </summary>
		public int bonusDays;
		/// <summary>
		/// With warningDays 7, ActivateWarningMessage turns on 7 days before expiry and stays on
		/// through the expiry day itself, because both the parsed expiryDate and DateTime.Today are
		/// midnight values.
		/// </summary>
		public int warningDays;
		/// <summary>
		/// When the XML has no check date, LoadFromXML sets this to today; NeedsRedownload becomes
		/// true once the date is earlier than today.
		/// </summary>
		public DateTime lastCheckDate;
		public string expiredMessage = string.Empty;
		public string lockedMessage = string.Empty;
		public string bonusMessage = string.Empty;
		public string expiringMessage = string.Empty;
		public string customMessage = string.Empty;

		public string HelpLink { get; private set; }
		public string SetupLink { get; private set; }
		public string UpgradeLink { get; private set; }
		public string HomeLink { get; private set; }
		public string LicenseAgreementPageLink { get; private set; }
		public string TermsAndConditionsPageLink { get; private set; }
		public string PrivacyPolicyPageLink { get; private set; }

		/// <summary>The licence is checked with the server once a day.</summary>
		public bool NeedsRedownload => lastCheckDate < DateTime.Today;

		/// <summary>Past the expiry date and the bonus days.</summary>
		public bool IsExpired => DateTime.Today > expiryDate.AddDays(bonusDays);

		/// <summary>Past the expiry date but within the bonus days.</summary>
		public bool IsRunningOnBonus => DateTime.Today > expiryDate && !IsExpired;

		/// <summary>Within the warning days before the expiry date.</summary>
		public bool ActivateWarningMessage => DateTime.Today <= expiryDate && (expiryDate - DateTime.Today).TotalDays <= warningDays;

		public bool IsTrialLicense => isTrial;

		/// <summary>
		/// Splits on '|'. An empty productInfo gives one empty string, not an empty array.
		/// </summary>
		public string[] ProductInfos => productInfo.Split('|');

		public static bool HasLicenseFile(string productCode)
		{
			return File.Exists(Config.GetLicenseFileName(productCode));
		}

		public void LoadFromXML(string xml)
		{
			XElement root = XDocument.Parse(xml).Root;
			// A missing element reads as an empty string, so every text field and link is non-null
			// after a load.
			string Value(string name) => (string)root.Element(name) ?? string.Empty;
			customerCode = Value("customerCode");
			productCode = Value("productCode");
			productInfo = Value("productInfo");
			// Only the exact text "true" counts, which is what SaveFile writes; "True" or "1"
			// gives false.
			isActive = Value("isActive") == "true";
			isLocked = Value("isLocked") == "true";
			isTrial = Value("isTrial") == "true";
			// expiryDate is required: an empty or differently formatted value makes XmlConvert
			// throw, and LoadFromFile reports that as a corrupted file.
			expiryDate = XmlConvert.ToDateTime(Value("expiryDate"), "yyyy-MM-dd");
			// An absent count becomes 0, and a non-numeric one throws.
			bonusDays = Value("bonusDays") == string.Empty ? 0 : XmlConvert.ToInt32(Value("bonusDays"));
			warningDays = Value("warningDays") == string.Empty ? 0 : XmlConvert.ToInt32(Value("warningDays"));
			// A licence the server has just issued carries no check date: it was checked today.
			lastCheckDate = Value("lastCheckDate") == string.Empty ? DateTime.Today : XmlConvert.ToDateTime(Value("lastCheckDate"), "yyyy-MM-dd");
			expiredMessage = Value("expiredMessage");
			lockedMessage = Value("lockedMessage");
			bonusMessage = Value("bonusMessage");
			expiringMessage = Value("expiringMessage");
			customMessage = Value("customMessage");
			HelpLink = Value("helpLink");
			SetupLink = Value("setupLink");
			UpgradeLink = Value("upgradeLink");
			HomeLink = Value("homeLink");
			LicenseAgreementPageLink = Value("licenseAgreementPageLink");
			TermsAndConditionsPageLink = Value("termsAndConditionsPageLink");
			PrivacyPolicyPageLink = Value("privacyPolicyPageLink");
		}

		/// <summary>
		/// The code argument only selects which file to read. The productCode that ends up in the
		/// object comes from the file's content, and SaveFile uses that one.
		/// </summary>
		public void LoadFromFile(string code)
		{
			if (!HasLicenseFile(code))
			{
				throw new Exceptions.LicenseNotLoadedException();
			}
			try
			{
				// Reading, decrypting, parsing and converting all fail into the catch below,
				// including the case of a file saved under another Windows user.
				LoadFromXML(Security.DataProtectionService.DecryptText(File.ReadAllText(Config.GetLicenseFileName(code))));
			}
			catch (Exception ex)
			{
				throw new Exceptions.LicenseFileCorruptedException(ex);
			}
		}

		public void SaveFile()
		{
			// Element names mirror LoadFromXML, so a saved file loads back to the same values.
			// Null links are written as empty elements and come back as empty strings.
			XElement root = new XElement("license",
				new XElement("customerCode", customerCode),
				new XElement("productCode", productCode),
				new XElement("productInfo", productInfo),
				new XElement("isActive", isActive ? "true" : "false"),
				new XElement("isLocked", isLocked ? "true" : "false"),
				new XElement("isTrial", isTrial ? "true" : "false"),
				new XElement("expiryDate", XmlConvert.ToString(expiryDate, "yyyy-MM-dd")),
				new XElement("bonusDays", bonusDays),
				new XElement("warningDays", warningDays),
				new XElement("lastCheckDate", XmlConvert.ToString(lastCheckDate, "yyyy-MM-dd")),
				new XElement("expiredMessage", expiredMessage),
				new XElement("lockedMessage", lockedMessage),
				new XElement("bonusMessage", bonusMessage),
				new XElement("expiringMessage", expiringMessage),
				new XElement("customMessage", customMessage),
				new XElement("helpLink", HelpLink),
				new XElement("setupLink", SetupLink),
				new XElement("upgradeLink", UpgradeLink),
				new XElement("homeLink", HomeLink),
				new XElement("licenseAgreementPageLink", LicenseAgreementPageLink),
				new XElement("termsAndConditionsPageLink", TermsAndConditionsPageLink),
				new XElement("privacyPolicyPageLink", PrivacyPolicyPageLink));
			// The folder may not exist yet when a licence is saved for the first time.
			Directory.CreateDirectory(Config.LicenseFolder);
			File.WriteAllText(Config.GetLicenseFileName(productCode), Security.DataProtectionService.EncryptText(root.ToString()));
		}
	}
}
