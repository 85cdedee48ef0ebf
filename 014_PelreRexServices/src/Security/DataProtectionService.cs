using System;
using System.Security.Cryptography;
using System.Text;

namespace PelreRex.Services.Security
{
	/// <summary>
	/// Protects the text it is given with the user's data-protection key (DPAPI, current user scope) and
	/// writes it as URL-safe Base64, so that it can go into a query string or a licence file.
	/// </summary>
	public static class DataProtectionService
	{
		public static string EncryptText(string text)
		{
			byte[] data = ProtectedData.Protect(Encoding.UTF8.GetBytes(text), null, DataProtectionScope.CurrentUser);
			return Convert.ToBase64String(data).Replace('+', '-').Replace('/', '_');
		}

		public static string DecryptText(string text)
		{
			byte[] data = Convert.FromBase64String(text.Trim().Replace('-', '+').Replace('_', '/'));
			return Encoding.UTF8.GetString(ProtectedData.Unprotect(data, null, DataProtectionScope.CurrentUser));
		}
	}
}
