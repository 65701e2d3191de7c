// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Font : ModelObject
	{
		public object AllowPrinting { get => Get<object>(); set => Set(value); }
		public string FontFamily { get => Get<string>(); set => Set(value); }
		public string FontStyleName { get => Get<string>(); set => Set(value); }
		public string FontStyleNameNative { get => Get<string>(); set => Set(value); }
		public object FontType { get => Get<object>(); set => Set(value); }
		public string FullName { get => Get<string>(); set => Set(value); }
		public string FullNameNative { get => Get<string>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public string Location { get => Get<string>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public string PlatformName { get => Get<string>(); set => Set(value); }
		public object PostScriptName { get => Get<object>(); set => Set(value); }
		public object RestrictedPrinting { get => Get<object>(); set => Set(value); }
		public idFontStatus Status { get => Get<idFontStatus>(); set => Set(value); }
	}
}
