// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextPath : ModelObject
	{
		public object CenterBracket => Get<object>();
		public Characters Characters => Get<Characters>();
		public object Contents => Get<object>();
		public object EndBracket => Get<object>();
		public TextFrame EndTextFrame => Get<TextFrame>();
		public object FlipPathEffect => Get<object>();
		public InsertionPoints InsertionPoints => Get<InsertionPoints>();
		public Lines Lines => Get<Lines>();
		public string Name => Get<string>();
		public TextFrame NextTextFrame => Get<TextFrame>();
		public object Overflows => Get<object>();
		public Paragraphs Paragraphs => Get<Paragraphs>();
		public Story ParentStory => Get<Story>();
		public object PathAlignment => Get<object>();
		public object PathEffect => Get<object>();
		public object PathSpacing => Get<object>();
		public TextFrame PreviousTextFrame => Get<TextFrame>();
		public object StartBracket => Get<object>();
		public TextFrame StartTextFrame => Get<TextFrame>();
		public object TextAlignment => Get<object>();
		public TextColumns TextColumns => Get<TextColumns>();
		public object TextFrameIndex => Get<object>();
		public TextStyleRanges TextStyleRanges => Get<TextStyleRanges>();
		public Texts Texts => Get<Texts>();
		public Words Words => Get<Words>();
	}
}
