// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Note : ModelObject
	{
		public Characters Characters => Get<Characters>();
		public dynamic Collapsed => Get<object>();
		public HiddenTexts HiddenTexts => Get<HiddenTexts>();
		public InsertionPoints InsertionPoints => Get<InsertionPoints>();
		public Lines Lines => Get<Lines>();
		public string Name => Get<string>();
		public Paragraphs Paragraphs => Get<Paragraphs>();
		public dynamic StoryOffset => Get<object>();
		public TextColumns TextColumns => Get<TextColumns>();
		public TextStyleRanges TextStyleRanges => Get<TextStyleRanges>();
		public dynamic TextVariableInstances => Get<object>();
		public Texts Texts => Get<Texts>();
		public string UserName => Get<string>();
		public Words Words => Get<Words>();
	}
}
