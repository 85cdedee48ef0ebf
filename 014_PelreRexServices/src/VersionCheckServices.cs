using System;
using System.Windows.Forms;

namespace PelreRex.Services
{
	/// <summary>Compares the product version with the latest one the licence server offers.</summary>
	public static class VersionCheckServices
	{
		/// <summary>
		/// Offers the upgrade page when a newer version exists (unless <paramref name="silent"/>). A failed
		/// check is logged and does not stop the product.
		/// </summary>
		public static void ValidateProductVersion(string productCode, string productVersion, bool silent)
		{
			try
			{
				string latest = URLHelper.DownloadServiceResponse($"{URLHelper.LatestVersionURL}?product={Uri.EscapeDataString(productCode)}").Trim();
				if (new Version(latest) > new Version(productVersion) && !silent
					&& MessageBox.Show($"Version {latest} of this product is available. Open the upgrade page?", "New Version", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
				{
					LicenseService.BrowseToProductUpgradePage();
				}
			}
			catch (Exception ex)
			{
				ErrorService.StoreErrorLog(ex, productCode, true);
			}
		}
	}
}
