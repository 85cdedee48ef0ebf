using System;

namespace Obtaza.Data.Core.Util
{
	/// <summary>
	/// Turns a value read from either database into text.
	/// </summary>
	internal static class DbValue
	{
		internal static string AsString(object value)
		{
			return (value == null || value == DBNull.Value) ? string.Empty : value.ToString();
		}
	}
}
