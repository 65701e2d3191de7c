// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class HiddenText : ModelObject
	{
		public Characters Characters => Get<Characters>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public InsertionPoints InsertionPoints => Get<InsertionPoints>();
		public Lines Lines => Get<Lines>();
		public string Name { get => Get<string>(); set => Set(value); }
		public Paragraphs Paragraphs => Get<Paragraphs>();
		public InsertionPoint StoryOffset { get => Get<InsertionPoint>(); set => Set(value); }
		public TextColumns TextColumns => Get<TextColumns>();
		public TextStyleRanges TextStyleRanges => Get<TextStyleRanges>();
		public Texts Texts => Get<Texts>();
		public Words Words => Get<Words>();
	}
}
