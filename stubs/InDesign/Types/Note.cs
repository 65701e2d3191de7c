// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Note : ModelObject
	{
		public Characters Characters => Get<Characters>();
		public dynamic Collapsed { get => Get<object>(); set => Set((object)value); }
		public HiddenTexts HiddenTexts => Get<HiddenTexts>();
		public InsertionPoints InsertionPoints => Get<InsertionPoints>();
		public Lines Lines => Get<Lines>();
		public string Name { get => Get<string>(); set => Set(value); }
		public Paragraphs Paragraphs => Get<Paragraphs>();
		public dynamic StoryOffset { get => Get<object>(); set => Set((object)value); }
		public TextColumns TextColumns => Get<TextColumns>();
		public TextStyleRanges TextStyleRanges => Get<TextStyleRanges>();
		public dynamic TextVariableInstances { get => Get<object>(); set => Set((object)value); }
		public Texts Texts => Get<Texts>();
		/// <summary>
		/// Settable here, though read-only in the host.
		/// </summary>
		public string UserName { get => Get<string>(); set => Set(value); }
		public Words Words => Get<Words>();
	}
}
