// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Cell : ModelObject
	{
		public object AllGraphics => Get<object>();
		public object AllPageItems => Get<object>();
		public object AppliedCellStyle => Get<object>();
		public object AutoGrow => Get<object>();
		public Cells Cells => Get<Cells>();
		public Changes Changes => Get<Changes>();
		public Characters Characters => Get<Characters>();
		public int ColumnSpan => Get<int>();
		public Columns Columns => Get<Columns>();
		public object Contents => Get<object>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public object FillColor => Get<object>();
		public object FirstBaselineOffset => Get<object>();
		public Groups Groups => Get<Groups>();
		public object Height => Get<object>();
		public HiddenTexts HiddenTexts => Get<HiddenTexts>();
		public InsertionPoints InsertionPoints => Get<InsertionPoints>();
		public object KeepWithNextRow => Get<object>();
		public Lines Lines => Get<Lines>();
		public object MaximumHeight => Get<object>();
		public object MinimumFirstBaselineOffset => Get<object>();
		public object MinimumHeight => Get<object>();
		public string Name => Get<string>();
		public bool Overflows => Get<bool>();
		public PageItems PageItems => Get<PageItems>();
		public object ParagraphSpacingLimit => Get<object>();
		public Paragraphs Paragraphs => Get<Paragraphs>();
		public Column ParentColumn => Get<Column>();
		public Row ParentRow => Get<Row>();
		public int RowSpan => Get<int>();
		public Rows Rows => Get<Rows>();
		public Row StartRow => Get<Row>();
		public Tables Tables => Get<Tables>();
		public TextColumns TextColumns => Get<TextColumns>();
		public TextFrames TextFrames => Get<TextFrames>();
		public TextStyleRanges TextStyleRanges => Get<TextStyleRanges>();
		public Texts Texts => Get<Texts>();
		public object Width => Get<object>();
		public Words Words => Get<Words>();
	}
}
