// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextPath : ModelObject
	{
		public dynamic CenterBracket => Get<object>();
		public Characters Characters => Get<Characters>();
		public dynamic Contents => Get<object>();
		public dynamic EndBracket => Get<object>();
		public TextFrame EndTextFrame => Get<TextFrame>();
		public dynamic FlipPathEffect => Get<object>();
		public InsertionPoints InsertionPoints => Get<InsertionPoints>();
		public Lines Lines => Get<Lines>();
		public string Name => Get<string>();
		public TextFrame NextTextFrame => Get<TextFrame>();
		public dynamic Overflows => Get<object>();
		public Paragraphs Paragraphs => Get<Paragraphs>();
		public Story ParentStory => Get<Story>();
		public dynamic PathAlignment => Get<object>();
		public dynamic PathEffect => Get<object>();
		public dynamic PathSpacing => Get<object>();
		public TextFrame PreviousTextFrame => Get<TextFrame>();
		public dynamic StartBracket => Get<object>();
		public TextFrame StartTextFrame => Get<TextFrame>();
		public dynamic TextAlignment => Get<object>();
		public TextColumns TextColumns => Get<TextColumns>();
		public dynamic TextFrameIndex => Get<object>();
		public TextStyleRanges TextStyleRanges => Get<TextStyleRanges>();
		public Texts Texts => Get<Texts>();
		public Words Words => Get<Words>();
	}
}
