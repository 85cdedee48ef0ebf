namespace PelreRex.Services
{
	/// <summary>Whether the splash screen shows while the licence is validated.</summary>
	public enum EnableSplashScreenFlag
	{
		Disable,
		Enable
	}

	/// <summary>Whether the product version is checked against the latest version.</summary>
	public enum CheckVersionFlag
	{
		No,
		Yes
	}

	/// <summary>How a value is added to a help link.</summary>
	public enum URLParameterType
	{
		AshCode
	}
}
