// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class HiddenText : ModelObject
	{
		public Characters Characters { get => Get<Characters>(); set => Set(value); }
		public EventListeners EventListeners { get => Get<EventListeners>(); set => Set(value); }
		public Events Events { get => Get<Events>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public InsertionPoints InsertionPoints { get => Get<InsertionPoints>(); set => Set(value); }
		public Lines Lines { get => Get<Lines>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public Paragraphs Paragraphs { get => Get<Paragraphs>(); set => Set(value); }
		public InsertionPoint StoryOffset { get => Get<InsertionPoint>(); set => Set(value); }
		public TextColumns TextColumns { get => Get<TextColumns>(); set => Set(value); }
		public TextStyleRanges TextStyleRanges { get => Get<TextStyleRanges>(); set => Set(value); }
		public Texts Texts { get => Get<Texts>(); set => Set(value); }
		public Words Words { get => Get<Words>(); set => Set(value); }
	}
}
