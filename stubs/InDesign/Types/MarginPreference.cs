// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class MarginPreference : ModelObject
	{
		public double Bottom { get => Get<double>(); set => Set(value); }
		public int ColumnCount { get => Get<int>(); set => Set(value); }
		public dynamic ColumnDirection { get => Get<object>(); set => Set((object)value); }
		public double ColumnGutter { get => Get<double>(); set => Set(value); }
		public object ColumnsPositions { get => Get<object>() is System.Array edges ? System.Linq.Enumerable.ToArray(System.Linq.Enumerable.Cast<object>(edges)) : null; set => Set(value); }
		public dynamic CustomColumns { get => Get<object>(); set => Set((object)value); }
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public double Left { get => Get<double>(); set => Set(value); }
		public double Right { get => Get<double>(); set => Set(value); }
		public double Top { get => Get<double>(); set => Set(value); }
	}
}
