// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextPath : ModelObject
	{
		public dynamic CenterBracket { get => Get<object>(); set => Set((object)value); }
		public Characters Characters => Get<Characters>();
		public dynamic Contents { get => Get<object>(); set => Set((object)value); }
		public dynamic EndBracket { get => Get<object>(); set => Set((object)value); }
		public TextFrame EndTextFrame { get => Get<TextFrame>(); set => Set(value); }
		public dynamic FlipPathEffect { get => Get<object>(); set => Set((object)value); }
		public InsertionPoints InsertionPoints => Get<InsertionPoints>();
		public Lines Lines => Get<Lines>();
		public string Name { get => Get<string>(); set => Set(value); }
		public TextFrame NextTextFrame { get => Get<TextFrame>(); set => Set(value); }
		public dynamic Overflows { get => Get<object>(); set => Set((object)value); }
		public Paragraphs Paragraphs => Get<Paragraphs>();
		public Story ParentStory { get => Get<Story>(); set => Set(value); }
		public dynamic PathAlignment { get => Get<object>(); set => Set((object)value); }
		public dynamic PathEffect { get => Get<object>(); set => Set((object)value); }
		public dynamic PathSpacing { get => Get<object>(); set => Set((object)value); }
		public TextFrame PreviousTextFrame { get => Get<TextFrame>(); set => Set(value); }
		public dynamic StartBracket { get => Get<object>(); set => Set((object)value); }
		public TextFrame StartTextFrame { get => Get<TextFrame>(); set => Set(value); }
		public dynamic TextAlignment { get => Get<object>(); set => Set((object)value); }
		public TextColumns TextColumns => Get<TextColumns>();
		public dynamic TextFrameIndex { get => Get<object>(); set => Set((object)value); }
		public TextStyleRanges TextStyleRanges => Get<TextStyleRanges>();
		public Texts Texts => Get<Texts>();
		public Words Words => Get<Words>();
	}
}
