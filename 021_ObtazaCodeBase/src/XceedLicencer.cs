namespace Obtaza.CodeBase
{
	/// <summary>
	/// The licence keys handed to the grid component. No key is held here: the component's own
	/// licence check decides.
	/// </summary>
	public static class XceedLicencer
	{
		public static string GridLicense { get { return string.Empty; } }
	}
}
