// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Story : TextRange
	{
		public object AlignToBaseline => Get<object>();
		public object AppliedCharacterStyle => Get<object>();
		public ParagraphStyle AppliedParagraphStyle { get => Get<ParagraphStyle>(); set => Set(value); }
		public object AutoLeading => Get<object>();
		public Changes Changes => Get<Changes>();
		public object DesiredGlyphScaling => Get<object>();
		public object DesiredWordSpacing => Get<object>();
		public void Export(idExportFormat arg1, string arg2, bool arg3) => Record(nameof(Export));
		public object Leading => Get<object>();
		public object Length => Get<object>();
		public object MaximumGlyphScaling => Get<object>();
		public object MaximumWordSpacing => Get<object>();
		public object MinimumGlyphScaling => Get<object>();
		public object MinimumWordSpacing => Get<object>();
		public string Name => Get<string>();
		public object NoBreak => Get<object>();
		public object PointSize => Get<object>();
		public object Position => Get<object>();
		public Rectangles Rectangles => Get<Rectangles>();
		public StoryPreference StoryPreferences => Get<StoryPreference>();
		public bool TrackChanges { get => Get<bool>(); set => Set(value); }
		public object Tracking => Get<object>();
	}
}
