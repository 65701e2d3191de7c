// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Table : ModelObject
	{
		public object AllGraphics => Get<object>();
		public object AllPageItems => Get<object>();
		public object AppliedTableStyle => Get<object>();
		public object BodyRowCount => Get<object>();
		public Cells Cells => Get<Cells>();
		public Changes Changes => Get<Changes>();
		public object ColumnCount => Get<object>();
		public Columns Columns => Get<Columns>();
		public object Contents => Get<object>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public object FooterRowCount => Get<object>();
		public Groups Groups => Get<Groups>();
		public object HeaderRowCount => Get<object>();
		public object Height => Get<object>();
		public HiddenTexts HiddenTexts => Get<HiddenTexts>();
		public string Name => Get<string>();
		public PageItems PageItems => Get<PageItems>();
		public Rectangles Rectangles => Get<Rectangles>();
		public Rows Rows => Get<Rows>();
		public object SkipFirstHeader => Get<object>();
		public object SkipLastFooter => Get<object>();
		public object SpaceAfter => Get<object>();
		public object SpaceBefore => Get<object>();
		public object StoryOffset => Get<object>();
		public TextFrames TextFrames => Get<TextFrames>();
		public object Width => Get<object>();
	}
}
