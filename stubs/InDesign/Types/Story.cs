// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Story : TextRange
	{
		public object AlignToBaseline { get => Get<object>(); set => Set(value); }
		public object AllGraphics { get => Get<object>(); set => Set(value); }
		public object AllPageItems { get => Get<object>(); set => Set(value); }
		public object AppliedCharacterStyle { get => Get<object>(); set => Set(value); }
		public object AppliedFont { get => Get<object>(); set => Set(value); }
		public object AppliedLanguage { get => Get<object>(); set => Set(value); }
		public ParagraphStyle AppliedParagraphStyle { get => Get<ParagraphStyle>(); set => Set(value); }
		public object AutoLeading { get => Get<object>(); set => Set(value); }
		public object BaselineShift { get => Get<object>(); set => Set(value); }
		public Changes Changes { get => Get<Changes>(); set => Set(value); }
		public object Composer { get => Get<object>(); set => Set(value); }
		public object DesiredGlyphScaling { get => Get<object>(); set => Set(value); }
		public object DesiredLetterSpacing { get => Get<object>(); set => Set(value); }
		public object DesiredWordSpacing { get => Get<object>(); set => Set(value); }
		public object DropCapCharacters { get => Get<object>(); set => Set(value); }
		public object DropCapLines { get => Get<object>(); set => Set(value); }
		public object DropCapStyle { get => Get<object>(); set => Set(value); }
		public EventListeners EventListeners { get => Get<EventListeners>(); set => Set(value); }
		public Events Events { get => Get<Events>(); set => Set(value); }
		public void Export(idExportFormat arg1, string arg2, bool arg3) => Record(nameof(Export));
		public object FillColor { get => Get<object>(); set => Set(value); }
		public object FirstLineIndent { get => Get<object>(); set => Set(value); }
		public object FontStyle { get => Get<object>(); set => Set(value); }
		public Groups Groups { get => Get<Groups>(); set => Set(value); }
		public HiddenTexts HiddenTexts { get => Get<HiddenTexts>(); set => Set(value); }
		public object HorizontalScale { get => Get<object>(); set => Set(value); }
		public object Hyphenation { get => Get<object>(); set => Set(value); }
		public object IgnoreEdgeAlignment { get => Get<object>(); set => Set(value); }
		public object Justification { get => Get<object>(); set => Set(value); }
		public object Leading { get => Get<object>(); set => Set(value); }
		public object LeftIndent { get => Get<object>(); set => Set(value); }
		public object Length { get => Get<object>(); set => Set(value); }
		public object MaximumGlyphScaling { get => Get<object>(); set => Set(value); }
		public object MaximumLetterSpacing { get => Get<object>(); set => Set(value); }
		public object MaximumWordSpacing { get => Get<object>(); set => Set(value); }
		public object MinimumGlyphScaling { get => Get<object>(); set => Set(value); }
		public object MinimumLetterSpacing { get => Get<object>(); set => Set(value); }
		public object MinimumWordSpacing { get => Get<object>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public object NoBreak { get => Get<object>(); set => Set(value); }
		public PageItems PageItems { get => Get<PageItems>(); set => Set(value); }
		public object PointSize { get => Get<object>(); set => Set(value); }
		public object Position { get => Get<object>(); set => Set(value); }
		public Rectangles Rectangles { get => Get<Rectangles>(); set => Set(value); }
		public object RightIndent { get => Get<object>(); set => Set(value); }
		public object SpaceAfter { get => Get<object>(); set => Set(value); }
		public object SpaceBefore { get => Get<object>(); set => Set(value); }
		public StoryPreference StoryPreferences { get => Get<StoryPreference>(); set => Set(value); }
		public Tables Tables { get => Get<Tables>(); set => Set(value); }
		public TextFrames TextFrames { get => Get<TextFrames>(); set => Set(value); }
		public bool TrackChanges { get => Get<bool>(); set => Set(value); }
		public object Tracking { get => Get<object>(); set => Set(value); }
		public object VerticalScale { get => Get<object>(); set => Set(value); }
	}
}
