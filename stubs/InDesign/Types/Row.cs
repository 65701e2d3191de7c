// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Row : ModelObject
	{
		public dynamic AutoGrow => Get<object>();
		public Cells Cells => Get<Cells>();
		public int ColumnSpan => Get<int>();
		public Columns Columns => Get<Columns>();
		public dynamic Contents => Get<object>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public dynamic FirstBaselineOffset => Get<object>();
		public dynamic Height => Get<object>();
		public dynamic KeepWithNextRow => Get<object>();
		public dynamic MaximumHeight => Get<object>();
		public dynamic MinimumFirstBaselineOffset => Get<object>();
		public dynamic MinimumHeight => Get<object>();
		public string Name => Get<string>();
		public dynamic Overflows => Get<object>();
		public dynamic ParagraphSpacingLimit => Get<object>();
		public Column ParentColumn => Get<Column>();
		public Row ParentRow => Get<Row>();
		public int RowSpan => Get<int>();
		public Rows Rows => Get<Rows>();
		public Row StartRow => Get<Row>();
		public dynamic Width => Get<object>();
	}
}
