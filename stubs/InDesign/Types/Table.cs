// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Table : ModelObject
	{
		public dynamic AppliedTableStyle { get => Get<object>(); set => Set((object)value); }
		public dynamic BodyRowCount { get => Get<object>(); set => Set((object)value); }
		public Cells Cells => Get<Cells>();
		public Changes Changes => Get<Changes>();
		public dynamic ColumnCount { get => Get<object>(); set => Set((object)value); }
		public Columns Columns => Get<Columns>();
		public dynamic Contents { get => Get<object>(); set => Set((object)value); }
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public dynamic FooterRowCount { get => Get<object>(); set => Set((object)value); }
		public Groups Groups => Get<Groups>();
		public dynamic HeaderRowCount { get => Get<object>(); set => Set((object)value); }
		public dynamic Height { get => Get<object>(); set => Set((object)value); }
		public HiddenTexts HiddenTexts => Get<HiddenTexts>();
		public string Name { get => Get<string>(); set => Set(value); }
		public PageItems PageItems => Get<PageItems>();
		public Rectangles Rectangles => Get<Rectangles>();
		public Rows Rows => Get<Rows>();
		public dynamic SkipFirstHeader { get => Get<object>(); set => Set((object)value); }
		public dynamic SkipLastFooter { get => Get<object>(); set => Set((object)value); }
		public dynamic SpaceAfter { get => Get<object>(); set => Set((object)value); }
		public dynamic SpaceBefore { get => Get<object>(); set => Set((object)value); }
		public dynamic StoryOffset { get => Get<object>(); set => Set((object)value); }
		public TextFrames TextFrames => Get<TextFrames>();
		public dynamic Width { get => Get<object>(); set => Set((object)value); }
	}
}
