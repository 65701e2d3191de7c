// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Column : ModelObject
	{
		/// <summary>
		/// Models a table column whose properties are read and written through inherited Get and
		/// Set.
		/// </summary>
		public dynamic AutoGrow { get => Get<object>(); set => Set((object)value); }
		public Cells Cells => Get<Cells>();
		public int ColumnSpan { get => Get<int>(); set => Set(value); }
		public Columns Columns => Get<Columns>();
		public dynamic Contents { get => Get<object>(); set => Set((object)value); }
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public dynamic FirstBaselineOffset { get => Get<object>(); set => Set((object)value); }
		public dynamic Height { get => Get<object>(); set => Set((object)value); }
		public dynamic KeepWithNextRow { get => Get<object>(); set => Set((object)value); }
		public dynamic MaximumHeight { get => Get<object>(); set => Set((object)value); }
		public dynamic MinimumFirstBaselineOffset { get => Get<object>(); set => Set((object)value); }
		public dynamic MinimumHeight { get => Get<object>(); set => Set((object)value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public dynamic Overflows { get => Get<object>(); set => Set((object)value); }
		public dynamic ParagraphSpacingLimit { get => Get<object>(); set => Set((object)value); }
		public Column ParentColumn { get => Get<Column>(); set => Set(value); }
		public Row ParentRow { get => Get<Row>(); set => Set(value); }
		public int RowSpan { get => Get<int>(); set => Set(value); }
		public Rows Rows => Get<Rows>();
		public Row StartRow { get => Get<Row>(); set => Set(value); }
		public dynamic Width { get => Get<object>(); set => Set((object)value); }
	}
}
