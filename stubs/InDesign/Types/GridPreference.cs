// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class GridPreference : ModelObject
	{
		public object BaselineColor { get => Get<object>(); set => Set(value); }
		public double BaselineDivision { get => Get<double>(); set => Set(value); }
		public idBaselineGridRelativeOption BaselineGridRelativeOption { get => Get<idBaselineGridRelativeOption>(); set => Set(value); }
		public object BaselineGridShown { get => Get<object>(); set => Set(value); }
		public double BaselineStart { get => Get<double>(); set => Set(value); }
		public object BaselineViewThreshold { get => Get<object>(); set => Set(value); }
		public object DocumentGridShown { get => Get<object>(); set => Set(value); }
		public object DocumentGridSnapto { get => Get<object>(); set => Set(value); }
		public object GridColor { get => Get<object>(); set => Set(value); }
		public object GridsInBack { get => Get<object>(); set => Set(value); }
		public object HorizontalGridSubdivision { get => Get<object>(); set => Set(value); }
		public object HorizontalGridlineDivision { get => Get<object>(); set => Set(value); }
		public object VerticalGridSubdivision { get => Get<object>(); set => Set(value); }
		public object VerticalGridlineDivision { get => Get<object>(); set => Set(value); }
	}
}
