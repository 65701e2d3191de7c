// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Story : TextRange
	{
		public object AlignToBaseline => Get<object>();
		public object AllGraphics => Get<object>();
		public object AllPageItems => Get<object>();
		public object AppliedCharacterStyle => Get<object>();
		public object AppliedFont => Get<object>();
		public object AppliedLanguage => Get<object>();
		public ParagraphStyle AppliedParagraphStyle { get => Get<ParagraphStyle>(); set => Set(value); }
		public object AutoLeading => Get<object>();
		public object BaselineShift => Get<object>();
		public Changes Changes => Get<Changes>();
		public object Composer => Get<object>();
		public object DesiredGlyphScaling => Get<object>();
		public object DesiredLetterSpacing => Get<object>();
		public object DesiredWordSpacing => Get<object>();
		public object DropCapCharacters => Get<object>();
		public object DropCapLines => Get<object>();
		public object DropCapStyle => Get<object>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public void Export(idExportFormat arg1, string arg2, bool arg3) => Record(nameof(Export));
		public object FillColor => Get<object>();
		public object FirstLineIndent => Get<object>();
		public object FontStyle => Get<object>();
		public Groups Groups => Get<Groups>();
		public HiddenTexts HiddenTexts => Get<HiddenTexts>();
		public object HorizontalScale => Get<object>();
		public object Hyphenation => Get<object>();
		public object IgnoreEdgeAlignment => Get<object>();
		public object Justification => Get<object>();
		public object Leading => Get<object>();
		public object LeftIndent => Get<object>();
		public object Length => Get<object>();
		public object MaximumGlyphScaling => Get<object>();
		public object MaximumLetterSpacing => Get<object>();
		public object MaximumWordSpacing => Get<object>();
		public object MinimumGlyphScaling => Get<object>();
		public object MinimumLetterSpacing => Get<object>();
		public object MinimumWordSpacing => Get<object>();
		public string Name => Get<string>();
		public object NoBreak => Get<object>();
		public PageItems PageItems => Get<PageItems>();
		public object PointSize => Get<object>();
		public object Position => Get<object>();
		public Rectangles Rectangles => Get<Rectangles>();
		public object RightIndent => Get<object>();
		public object SpaceAfter => Get<object>();
		public object SpaceBefore => Get<object>();
		public StoryPreference StoryPreferences => Get<StoryPreference>();
		public Tables Tables => Get<Tables>();
		public TextFrames TextFrames => Get<TextFrames>();
		public bool TrackChanges { get => Get<bool>(); set => Set(value); }
		public object Tracking => Get<object>();
		public object VerticalScale => Get<object>();
	}
}
