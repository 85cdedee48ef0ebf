/*
 * Turns the running Windows version into its marketing name, using major and minor version numbers
 * and, for 10.0, the build number; other platforms and unknown versions return the raw version
 * string.
 */
using System;

namespace PelreRex.Services
{
	/// <summary>The operating system's name as people know it.</summary>
	public static class OSVersionHelper
	{
		public static string GetFriendlyVersion()
		{
			OperatingSystem os = Environment.OSVersion;
			if (os.Platform != PlatformID.Win32NT)
			{
				return os.VersionString;
			}
			// Packs the version as major×10+minor, so 6.1 becomes 61 and 10.0 becomes 100; Windows
			// 11 shares 10.0 and differs only by build number.
			switch (os.Version.Major * 10 + os.Version.Minor)
			{
				case 61: return $"Windows 7 {os.ServicePack}".Trim();
				case 62: return "Windows 8";
				case 63: return "Windows 8.1";
				case 100: return os.Version.Build >= 22000 ? "Windows 11" : "Windows 10";
				default: return os.VersionString;
			}
		}
	}
}
