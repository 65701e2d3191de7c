// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Table : ModelObject
	{
		public object AllGraphics { get => Get<object>(); set => Set(value); }
		public object AllPageItems { get => Get<object>(); set => Set(value); }
		public object AppliedTableStyle { get => Get<object>(); set => Set(value); }
		public object BodyRowCount { get => Get<object>(); set => Set(value); }
		public Cells Cells { get => Get<Cells>(); set => Set(value); }
		public Changes Changes { get => Get<Changes>(); set => Set(value); }
		public object ColumnCount { get => Get<object>(); set => Set(value); }
		public Columns Columns { get => Get<Columns>(); set => Set(value); }
		public object Contents { get => Get<object>(); set => Set(value); }
		public EventListeners EventListeners { get => Get<EventListeners>(); set => Set(value); }
		public Events Events { get => Get<Events>(); set => Set(value); }
		public object FooterRowCount { get => Get<object>(); set => Set(value); }
		public Groups Groups { get => Get<Groups>(); set => Set(value); }
		public object HeaderRowCount { get => Get<object>(); set => Set(value); }
		public object Height { get => Get<object>(); set => Set(value); }
		public HiddenTexts HiddenTexts { get => Get<HiddenTexts>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public PageItems PageItems { get => Get<PageItems>(); set => Set(value); }
		public Rectangles Rectangles { get => Get<Rectangles>(); set => Set(value); }
		public Rows Rows { get => Get<Rows>(); set => Set(value); }
		public object SkipFirstHeader { get => Get<object>(); set => Set(value); }
		public object SkipLastFooter { get => Get<object>(); set => Set(value); }
		public object SpaceAfter { get => Get<object>(); set => Set(value); }
		public object SpaceBefore { get => Get<object>(); set => Set(value); }
		public object StoryOffset { get => Get<object>(); set => Set(value); }
		public TextFrames TextFrames { get => Get<TextFrames>(); set => Set(value); }
		public object Width { get => Get<object>(); set => Set(value); }
	}
}
