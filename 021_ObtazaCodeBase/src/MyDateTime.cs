using System;

namespace Obtaza.CodeBase
{
	/// <summary>
	/// The "no date" marker of the persistent objects.
	/// </summary>
	public static class MyDateTime
	{
		/// <summary>
		/// 1 January 1900: the earliest date both Jet and a SQL Server datetime column store
		/// (DateTime.MinValue fits neither).
		/// </summary>
		public static readonly DateTime MinValue = new DateTime(1900, 1, 1);

		/// <summary>True for the marker and for any earlier date, DateTime.MinValue included.</summary>
		public static bool IsMinValue(DateTime value)
		{
			return value <= MinValue;
		}
	}
}
