// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class FindTextPreference : ModelObject
	{
		public CharacterStyle AppliedCharacterStyle { get => Get<CharacterStyle>(); set => Set(value); }
		public ParagraphStyle AppliedParagraphStyle { get => Get<ParagraphStyle>(); set => Set(value); }
		public string FindWhat { get => Get<string>(); set => Set(value); }
	}
}
