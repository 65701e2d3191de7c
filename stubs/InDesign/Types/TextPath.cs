// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextPath : ModelObject
	{
		public object CenterBracket { get => Get<object>(); set => Set(value); }
		public Characters Characters { get => Get<Characters>(); set => Set(value); }
		public object Contents { get => Get<object>(); set => Set(value); }
		public object EndBracket { get => Get<object>(); set => Set(value); }
		public TextFrame EndTextFrame { get => Get<TextFrame>(); set => Set(value); }
		public object FlipPathEffect { get => Get<object>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public InsertionPoints InsertionPoints { get => Get<InsertionPoints>(); set => Set(value); }
		public Lines Lines { get => Get<Lines>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public TextFrame NextTextFrame { get => Get<TextFrame>(); set => Set(value); }
		public object Overflows { get => Get<object>(); set => Set(value); }
		public Paragraphs Paragraphs { get => Get<Paragraphs>(); set => Set(value); }
		public Story ParentStory { get => Get<Story>(); set => Set(value); }
		public object PathAlignment { get => Get<object>(); set => Set(value); }
		public object PathEffect { get => Get<object>(); set => Set(value); }
		public object PathSpacing { get => Get<object>(); set => Set(value); }
		public TextFrame PreviousTextFrame { get => Get<TextFrame>(); set => Set(value); }
		public object StartBracket { get => Get<object>(); set => Set(value); }
		public TextFrame StartTextFrame { get => Get<TextFrame>(); set => Set(value); }
		public object TextAlignment { get => Get<object>(); set => Set(value); }
		public TextColumns TextColumns { get => Get<TextColumns>(); set => Set(value); }
		public object TextFrameIndex { get => Get<object>(); set => Set(value); }
		public TextStyleRanges TextStyleRanges { get => Get<TextStyleRanges>(); set => Set(value); }
		public Texts Texts { get => Get<Texts>(); set => Set(value); }
		public Words Words { get => Get<Words>(); set => Set(value); }
	}
}
