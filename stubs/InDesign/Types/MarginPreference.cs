// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class MarginPreference : ModelObject
	{
		public double Bottom { get => Get<double>(); set => Set(value); }
		public int ColumnCount { get => Get<int>(); set => Set(value); }
		public object ColumnDirection { get => Get<object>(); set => Set(value); }
		public double ColumnGutter { get => Get<double>(); set => Set(value); }
		public double[] ColumnsPositions { get => Get<double[]>(); set => Set(value); }
		public object CustomColumns { get => Get<object>(); set => Set(value); }
		public EventListeners EventListeners { get => Get<EventListeners>(); set => Set(value); }
		public Events Events { get => Get<Events>(); set => Set(value); }
		public double Left { get => Get<double>(); set => Set(value); }
		public double Right { get => Get<double>(); set => Set(value); }
		public double Top { get => Get<double>(); set => Set(value); }
	}
}
