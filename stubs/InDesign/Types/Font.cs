// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Font : ModelObject
	{
		/// <summary>
		/// Every property here has a setter, while the host's font properties are read-only.
		/// </summary>
		public dynamic AllowPrinting { get => Get<object>(); set => Set((object)value); }
		public string FontFamily { get => Get<string>(); set => Set(value); }
		public string FontStyleName { get => Get<string>(); set => Set(value); }
		public string FontStyleNameNative { get => Get<string>(); set => Set(value); }
		public dynamic FontType { get => Get<object>(); set => Set((object)value); }
		public string FullName { get => Get<string>(); set => Set(value); }
		public string FullNameNative { get => Get<string>(); set => Set(value); }
		public string Location { get => Get<string>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public string PlatformName { get => Get<string>(); set => Set(value); }
		public dynamic PostScriptName { get => Get<object>(); set => Set((object)value); }
		public dynamic RestrictedPrinting { get => Get<object>(); set => Set((object)value); }
		public idFontStatus Status { get => Get<idFontStatus>(); set => Set(value); }
	}
}
