/*
 * Starts the Python licence server on port 18743, waits until it accepts connections, then calls
 * the licence service methods. Each call must fail with LicenseDownloadException, and the online
 * check's inner WebException must carry HTTP 403. The server process is killed in finally.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using PelreRex.Services;
using PelreRex.Services.Exceptions;
using Xunit;

namespace Obtaza.Tests.Licensing
{
	/// <summary>
	/// Validating a licence reaches the licence server stand-in (stubs/LicenseServer, started here on the
	/// client's default setting, 127.0.0.1:18743) and ends in the refusal the client handles.
	/// </summary>
	public class LicenseServiceTests
	{
		[Fact]
		public void ValidatingALicence_IsRefusedByTheLicenceServer()
		{
			string root = AppDomain.CurrentDomain.BaseDirectory;
			// Walks up from the output folder until a parent contains stubs/LicenseServer.
			while (!Directory.Exists(Path.Combine(root, "stubs", "LicenseServer")))
				root = Path.GetDirectoryName(root.TrimEnd(Path.DirectorySeparatorChar));
			string script = Path.Combine(root, "stubs", "LicenseServer", "license_server.py");
			using (Process server = Process.Start(new ProcessStartInfo("python3", $"\"{script}\" 18743") { UseShellExecute = false }))
			{
				try
				{
					// Polls for up to 10 s until a TCP connect succeeds; the result is ignored, so
					// a server that never starts shows up as failing assertions later.
					SpinWait.SpinUntil(() => { try { new TcpClient("127.0.0.1", 18743).Close(); return true; } catch (SocketException) { return false; } }, 10000);
					Config.SuppressWarnings = true;

					LicenseDownloadException refused = Assert.Throws<LicenseDownloadException>(() => LicenseService.ValidateLicenseOnLine("OBTAZA", "PRIDELIA"));
					// The refusal wraps a WebException whose response has status 403 Forbidden.
					Assert.Equal(HttpStatusCode.Forbidden, ((HttpWebResponse)Assert.IsType<WebException>(refused.InnerException).Response).StatusCode);
					Assert.Throws<LicenseDownloadException>(() => LicenseService.GetCustomerCode("PRIDELIA"));
					Assert.Throws<LicenseDownloadException>(() => LicenseService.ValidateLicenseEx("PRIDELIA", "1.0"));
					// No licence file is kept after the refusals.
					Assert.False(LicenseInfo.HasLicenseFile("PRIDELIA"));
				}
				finally
				{
					// Checks HasExited first, because Kill throws on a process that has already
					// exited.
					if (!server.HasExited)
						server.Kill();
				}
			}
		}
	}
}
