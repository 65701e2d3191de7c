// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextPreference : ModelObject
	{
		public bool AbutTextToTextWrap { get => Get<bool>(); set => Set(value); }
		public bool HighlightCustomSpacing { get => Get<bool>(); set => Set(value); }
		public bool HighlightHjViolations { get => Get<bool>(); set => Set(value); }
		public bool HighlightKeeps { get => Get<bool>(); set => Set(value); }
		public bool HighlightKinsoku { get => Get<bool>(); set => Set(value); }
		public bool HighlightSubstitutedFonts { get => Get<bool>(); set => Set(value); }
		public bool HighlightSubstitutedGlyphs { get => Get<bool>(); set => Set(value); }
		public bool HonourTextIndentsWithTextWrap { get => Get<bool>(); set => Set(value); }
		public bool JustifyTextWraps { get => Get<bool>(); set => Set(value); }
		public bool LinkTextFilesWhenImporting { get => Get<bool>(); set => Set(value); }
		public bool ShapeIndicAndLatinWithHarbuzz { get => Get<bool>(); set => Set(value); }
		public bool SmartTextReflow { get => Get<bool>(); set => Set(value); }
		public bool TypographersQuotes { get => Get<bool>(); set => Set(value); }
	}
}
