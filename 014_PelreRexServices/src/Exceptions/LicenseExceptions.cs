/*
 * Defines every failure of the licence check as one hierarchy under the abstract
 * LicenseExceptionBase, so a caller can catch that single type and show its Message. Each class
 * fixes or builds its message in its constructor. The four classes taking an error code and text
 * append the server's code to the server's text, and the classes that wrap a cause keep it as
 * InnerException.
 */
using System;

namespace PelreRex.Services.Exceptions
{
	/// <summary>Base of every failure of the licence check.</summary>
	public abstract class LicenseExceptionBase : Exception
	{
		/// <summary>
		/// innerException defaults to null, so subclasses with no cause pass only a message.
		/// </summary>
		protected LicenseExceptionBase(string message, Exception innerException = null) : base(message, innerException) { }
	}

	public class CommonException : LicenseExceptionBase
	{
		/// <summary>
		/// Copies the cause's message, so the cause must not be null: reading its Message would
		/// throw NullReferenceException before the base constructor runs.
		/// </summary>
		public CommonException(Exception innerException) : base(innerException.Message, innerException) { }
		public CommonException(string message) : base(message) { }
	}

	public class LicenseActivationRequestedException : LicenseExceptionBase
	{
		public LicenseActivationRequestedException() : base("Your licence has not been activated yet. Please contact your supplier to activate it.") { }
	}

	public class ValidateLicenseExException : LicenseExceptionBase
	{
		public ValidateLicenseExException() : base("The licence could not be validated.") { }
	}

	public class LicenseNotLoadedException : LicenseExceptionBase
	{
		public LicenseNotLoadedException() : base("No licence has been loaded for this product.") { }
	}

	public class LicenseTermsNotAgreedException : LicenseExceptionBase
	{
		public LicenseTermsNotAgreedException() : base("The licence agreement has not been accepted.") { }
	}

	public class LicenseFileCorruptedException : LicenseExceptionBase
	{
		/// <summary>
		/// Any failure while a licence file is loaded arrives here, and the original error is kept
		/// as the inner exception.
		/// </summary>
		public LicenseFileCorruptedException(Exception innerException) : base("The licence file is corrupted and will be removed.", innerException) { }
	}

	public class NoInternetConnectionException : LicenseExceptionBase
	{
		public NoInternetConnectionException() : base("No internet connection is available.") { }
	}

	public class LicenseDownloadException : LicenseExceptionBase
	{
		/// <summary>
		/// The cause's own text follows the fixed prefix, so innerException must not be null.
		/// </summary>
		public LicenseDownloadException(Exception innerException) : base($"The licence could not be downloaded from the licence server: {innerException.Message}", innerException) { }
	}

	public class UnknownServerException : LicenseExceptionBase
	{
		/// <summary>
		/// For example, code 5 with the text "Unknown request" gives "Unknown request (licence
		/// server error 5)"; the next three classes build their text the same way.
		/// </summary>
		public UnknownServerException(int errorCode, string errorMessage) : base($"{errorMessage} (licence server error {errorCode})") { }
	}

	public class LicenseNotFoundException : LicenseExceptionBase
	{
		public LicenseNotFoundException(int errorCode, string errorMessage) : base($"{errorMessage} (licence server error {errorCode})") { }
	}

	public class LicenseMaxComputerReachedException : LicenseExceptionBase
	{
		public LicenseMaxComputerReachedException(int errorCode, string errorMessage) : base($"{errorMessage} (licence server error {errorCode})") { }
	}

	public class LicenseOnThisComputerLockedException : LicenseExceptionBase
	{
		public LicenseOnThisComputerLockedException(int errorCode, string errorMessage) : base($"{errorMessage} (licence server error {errorCode})") { }
	}

	public class UnableToGetDataFromWebException : LicenseExceptionBase
	{
		/// <summary>
		/// Unlike most classes here, the caller supplies the whole message.
		/// </summary>
		public UnableToGetDataFromWebException(Exception innerException, string message) : base(message, innerException) { }
	}

	public class UnableToGetDataFromWebExceptionForTooLong : LicenseExceptionBase
	{
		/// <summary>
		/// The days value goes straight into the text: 30 gives "has not been reached for 30 days".
		/// </summary>
		public UnableToGetDataFromWebExceptionForTooLong(Exception innerException, int days) : base($"The licence server has not been reached for {days} days. Please connect to the internet to check your licence.", innerException) { }
	}

	public class LicenseExpiredException : LicenseExceptionBase
	{
		/// <summary>
		/// The caller supplies the text, and this class adds nothing to it.
		/// </summary>
		public LicenseExpiredException(string message) : base(message) { }
	}

	public class LicenseLockedException : LicenseExceptionBase
	{
		public LicenseLockedException(string message) : base(message) { }
	}
}
