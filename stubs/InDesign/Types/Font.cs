// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Font : ModelObject
	{
		public dynamic AllowPrinting => Get<object>();
		public string FontFamily => Get<string>();
		public string FontStyleName => Get<string>();
		public string FontStyleNameNative => Get<string>();
		public dynamic FontType => Get<object>();
		public string FullName => Get<string>();
		public string FullNameNative => Get<string>();
		public string Location => Get<string>();
		public string Name => Get<string>();
		public string PlatformName => Get<string>();
		public dynamic PostScriptName => Get<object>();
		public dynamic RestrictedPrinting => Get<object>();
		public idFontStatus Status => Get<idFontStatus>();
	}
}
