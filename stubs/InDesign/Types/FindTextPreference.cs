// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class FindTextPreference : ModelObject
	{
		public object AppliedCharacterStyle { get => Get<object>(); set => Set(value); }
		public object AppliedParagraphStyle { get => Get<object>(); set => Set(value); }
		public string FindWhat { get => Get<string>(); set => Set(value); }
	}
}
