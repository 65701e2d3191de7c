// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Change : ModelObject
	{
		/// <summary>
		/// Accept only records its name, whereas the host applies the tracked change and removes it
		/// from the document's changes.
		/// </summary>
		public void Accept() => Record(nameof(Accept));
		public dynamic ChangeType { get => Get<object>(); set => Set((object)value); }
		public Characters Characters => Get<Characters>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public InsertionPoints InsertionPoints => Get<InsertionPoints>();
		public Lines Lines => Get<Lines>();
		public Paragraphs Paragraphs => Get<Paragraphs>();
		public dynamic StoryOffset { get => Get<object>(); set => Set((object)value); }
		public TextColumns TextColumns => Get<TextColumns>();
		public TextStyleRanges TextStyleRanges => Get<TextStyleRanges>();
		public dynamic TextVariableInstances { get => Get<object>(); set => Set((object)value); }
		public Texts Texts => Get<Texts>();
		public string UserName { get => Get<string>(); set => Set(value); }
		public Words Words => Get<Words>();
	}
}
