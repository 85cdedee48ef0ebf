namespace PelreRex.Services.Properties
{
	/// <summary>A strongly-typed resource class for the strings of the licence client.</summary>
	internal class Resources
	{
		private static global::System.Resources.ResourceManager _resourceMan;

		internal static global::System.Resources.ResourceManager ResourceManager
		{
			get
			{
				if (_resourceMan == null)
				{
					_resourceMan = new global::System.Resources.ResourceManager("PelreRex.Services.Properties.Resources", typeof(Resources).Assembly);
				}
				return _resourceMan;
			}
		}

		/// <summary>The licence agreement shown when the server's copy cannot be had.</summary>
		internal static string licenseAgreement => ResourceManager.GetString("licenseAgreement");
	}
}
