// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Cell : ModelObject
	{
		public object AllGraphics { get => Get<object>(); set => Set(value); }
		public object AllPageItems { get => Get<object>(); set => Set(value); }
		public object AppliedCellStyle { get => Get<object>(); set => Set(value); }
		public object AutoGrow { get => Get<object>(); set => Set(value); }
		public Cells Cells { get => Get<Cells>(); set => Set(value); }
		public Changes Changes { get => Get<Changes>(); set => Set(value); }
		public Characters Characters { get => Get<Characters>(); set => Set(value); }
		public int ColumnSpan { get => Get<int>(); set => Set(value); }
		public Columns Columns { get => Get<Columns>(); set => Set(value); }
		public object Contents { get => Get<object>(); set => Set(value); }
		public EventListeners EventListeners { get => Get<EventListeners>(); set => Set(value); }
		public Events Events { get => Get<Events>(); set => Set(value); }
		public object FillColor { get => Get<object>(); set => Set(value); }
		public object FirstBaselineOffset { get => Get<object>(); set => Set(value); }
		public Groups Groups { get => Get<Groups>(); set => Set(value); }
		public object Height { get => Get<object>(); set => Set(value); }
		public HiddenTexts HiddenTexts { get => Get<HiddenTexts>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public InsertionPoints InsertionPoints { get => Get<InsertionPoints>(); set => Set(value); }
		public object KeepWithNextRow { get => Get<object>(); set => Set(value); }
		public Lines Lines { get => Get<Lines>(); set => Set(value); }
		public object MaximumHeight { get => Get<object>(); set => Set(value); }
		public object MinimumFirstBaselineOffset { get => Get<object>(); set => Set(value); }
		public object MinimumHeight { get => Get<object>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public bool Overflows { get => Get<bool>(); set => Set(value); }
		public PageItems PageItems { get => Get<PageItems>(); set => Set(value); }
		public object ParagraphSpacingLimit { get => Get<object>(); set => Set(value); }
		public Paragraphs Paragraphs { get => Get<Paragraphs>(); set => Set(value); }
		public Column ParentColumn { get => Get<Column>(); set => Set(value); }
		public Row ParentRow { get => Get<Row>(); set => Set(value); }
		public int RowSpan { get => Get<int>(); set => Set(value); }
		public Rows Rows { get => Get<Rows>(); set => Set(value); }
		public Row StartRow { get => Get<Row>(); set => Set(value); }
		public Tables Tables { get => Get<Tables>(); set => Set(value); }
		public TextColumns TextColumns { get => Get<TextColumns>(); set => Set(value); }
		public TextFrames TextFrames { get => Get<TextFrames>(); set => Set(value); }
		public TextStyleRanges TextStyleRanges { get => Get<TextStyleRanges>(); set => Set(value); }
		public Texts Texts { get => Get<Texts>(); set => Set(value); }
		public object Width { get => Get<object>(); set => Set(value); }
		public Words Words { get => Get<Words>(); set => Set(value); }
	}
}
