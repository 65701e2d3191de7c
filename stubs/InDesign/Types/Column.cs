// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Column : ModelObject
	{
		public object AutoGrow => Get<object>();
		public Cells Cells => Get<Cells>();
		public int ColumnSpan => Get<int>();
		public Columns Columns => Get<Columns>();
		public object Contents => Get<object>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public object FirstBaselineOffset => Get<object>();
		public object Height => Get<object>();
		public object KeepWithNextRow => Get<object>();
		public object MaximumHeight => Get<object>();
		public object MinimumFirstBaselineOffset => Get<object>();
		public object MinimumHeight => Get<object>();
		public string Name => Get<string>();
		public object Overflows => Get<object>();
		public object ParagraphSpacingLimit => Get<object>();
		public Column ParentColumn => Get<Column>();
		public Row ParentRow => Get<Row>();
		public int RowSpan => Get<int>();
		public Rows Rows => Get<Rows>();
		public Row StartRow => Get<Row>();
		public object Width => Get<object>();
	}
}
