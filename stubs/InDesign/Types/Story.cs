// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Story : TextRange
	{
		public dynamic AlignToBaseline => Get<object>();
		public dynamic AppliedCharacterStyle => Get<object>();
		public ParagraphStyle AppliedParagraphStyle { get => Get<ParagraphStyle>(); set => Set(value); }
		public dynamic AutoLeading => Get<object>();
		public Changes Changes => Get<Changes>();
		public dynamic DesiredGlyphScaling => Get<object>();
		public dynamic DesiredWordSpacing => Get<object>();
		public void Export(idExportFormat arg1, string arg2, bool arg3) => Record(nameof(Export));
		public dynamic Leading => Get<object>();
		public dynamic Length => Get<object>();
		public dynamic MaximumGlyphScaling => Get<object>();
		public dynamic MaximumWordSpacing => Get<object>();
		public dynamic MinimumGlyphScaling => Get<object>();
		public dynamic MinimumWordSpacing => Get<object>();
		public string Name => Get<string>();
		public dynamic NoBreak => Get<object>();
		public dynamic PointSize => Get<object>();
		public dynamic Position => Get<object>();
		public Rectangles Rectangles => Get<Rectangles>();
		public StoryPreference StoryPreferences => Get<StoryPreference>();
		public bool TrackChanges { get => Get<bool>(); set => Set(value); }
		public dynamic Tracking => Get<object>();
	}
}
