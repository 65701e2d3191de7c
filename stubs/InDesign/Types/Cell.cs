// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Cell : ModelObject
	{
		/// <summary>
		/// Models a table cell whose properties are read and written through inherited Get and Set.
		/// </summary>
		public dynamic AppliedCellStyle { get => Get<object>(); set => Set((object)value); }
		public dynamic AutoGrow { get => Get<object>(); set => Set((object)value); }
		public Cells Cells => Get<Cells>();
		public Changes Changes => Get<Changes>();
		public Characters Characters => Get<Characters>();
		public int ColumnSpan { get => Get<int>(); set => Set(value); }
		public Columns Columns => Get<Columns>();
		public dynamic Contents { get => Get<object>(); set => Set((object)value); }
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public dynamic FillColor { get => Get<object>(); set => Set((object)value); }
		public dynamic FirstBaselineOffset { get => Get<object>(); set => Set((object)value); }
		public Groups Groups => Get<Groups>();
		public dynamic Height { get => Get<object>(); set => Set((object)value); }
		public HiddenTexts HiddenTexts => Get<HiddenTexts>();
		public InsertionPoints InsertionPoints => Get<InsertionPoints>();
		public dynamic KeepWithNextRow { get => Get<object>(); set => Set((object)value); }
		public Lines Lines => Get<Lines>();
		public dynamic MaximumHeight { get => Get<object>(); set => Set((object)value); }
		public dynamic MinimumFirstBaselineOffset { get => Get<object>(); set => Set((object)value); }
		public dynamic MinimumHeight { get => Get<object>(); set => Set((object)value); }
		public string Name { get => Get<string>(); set => Set(value); }
		/// <summary>
		/// Settable here, whereas the host exposes overflow as read-only.
		/// </summary>
		public bool Overflows { get => Get<bool>(); set => Set(value); }
		public PageItems PageItems => Get<PageItems>();
		public dynamic ParagraphSpacingLimit { get => Get<object>(); set => Set((object)value); }
		public Paragraphs Paragraphs => Get<Paragraphs>();
		/// <summary>
		/// Settable here, whereas in the host a cell's parent column and parent row are read-only.
		/// </summary>
		public Column ParentColumn { get => Get<Column>(); set => Set(value); }
		public Row ParentRow { get => Get<Row>(); set => Set(value); }
		public int RowSpan { get => Get<int>(); set => Set(value); }
		public Rows Rows => Get<Rows>();
		public Row StartRow { get => Get<Row>(); set => Set(value); }
		public Tables Tables => Get<Tables>();
		public TextColumns TextColumns => Get<TextColumns>();
		public TextFrames TextFrames => Get<TextFrames>();
		public TextStyleRanges TextStyleRanges => Get<TextStyleRanges>();
		public Texts Texts => Get<Texts>();
		public dynamic Width { get => Get<object>(); set => Set((object)value); }
		public Words Words => Get<Words>();
	}
}
