// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Column : ModelObject
	{
		public object AutoGrow { get => Get<object>(); set => Set(value); }
		public Cells Cells { get => Get<Cells>(); set => Set(value); }
		public int ColumnSpan { get => Get<int>(); set => Set(value); }
		public Columns Columns { get => Get<Columns>(); set => Set(value); }
		public object Contents { get => Get<object>(); set => Set(value); }
		public EventListeners EventListeners { get => Get<EventListeners>(); set => Set(value); }
		public Events Events { get => Get<Events>(); set => Set(value); }
		public object FirstBaselineOffset { get => Get<object>(); set => Set(value); }
		public object Height { get => Get<object>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public object KeepWithNextRow { get => Get<object>(); set => Set(value); }
		public object MaximumHeight { get => Get<object>(); set => Set(value); }
		public object MinimumFirstBaselineOffset { get => Get<object>(); set => Set(value); }
		public object MinimumHeight { get => Get<object>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public object Overflows { get => Get<object>(); set => Set(value); }
		public object ParagraphSpacingLimit { get => Get<object>(); set => Set(value); }
		public Column ParentColumn { get => Get<Column>(); set => Set(value); }
		public Row ParentRow { get => Get<Row>(); set => Set(value); }
		public int RowSpan { get => Get<int>(); set => Set(value); }
		public Rows Rows { get => Get<Rows>(); set => Set(value); }
		public Row StartRow { get => Get<Row>(); set => Set(value); }
		public object Width { get => Get<object>(); set => Set(value); }
	}
}
