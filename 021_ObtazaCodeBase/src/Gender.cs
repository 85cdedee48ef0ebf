namespace Obtaza.CodeBase
{
	/// <summary>
	/// The codes stored in a one-character gender column.
	/// </summary>
	public static class Gender
	{
		public const string Male = "M";
		public const string Female = "F";
	}
}
