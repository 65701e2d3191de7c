// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Table : ModelObject
	{
		public Objects AllGraphics => Get<Objects>();
		public Objects AllPageItems => Get<Objects>();
		public dynamic AppliedTableStyle => Get<object>();
		public dynamic BodyRowCount => Get<object>();
		public Cells Cells => Get<Cells>();
		public Changes Changes => Get<Changes>();
		public dynamic ColumnCount => Get<object>();
		public Columns Columns => Get<Columns>();
		public dynamic Contents => Get<object>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public dynamic FooterRowCount => Get<object>();
		public Groups Groups => Get<Groups>();
		public dynamic HeaderRowCount => Get<object>();
		public dynamic Height => Get<object>();
		public HiddenTexts HiddenTexts => Get<HiddenTexts>();
		public string Name => Get<string>();
		public PageItems PageItems => Get<PageItems>();
		public Rectangles Rectangles => Get<Rectangles>();
		public Rows Rows => Get<Rows>();
		public dynamic SkipFirstHeader => Get<object>();
		public dynamic SkipLastFooter => Get<object>();
		public dynamic SpaceAfter => Get<object>();
		public dynamic SpaceBefore => Get<object>();
		public dynamic StoryOffset => Get<object>();
		public TextFrames TextFrames => Get<TextFrames>();
		public dynamic Width => Get<object>();
	}
}
