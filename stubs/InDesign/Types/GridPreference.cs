// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class GridPreference : ModelObject
	{
		public object BaselineColor => Get<object>();
		public double BaselineDivision { get => Get<double>(); set => Set(value); }
		public idBaselineGridRelativeOption BaselineGridRelativeOption { get => Get<idBaselineGridRelativeOption>(); set => Set(value); }
		public object BaselineGridShown => Get<object>();
		public double BaselineStart { get => Get<double>(); set => Set(value); }
		public object BaselineViewThreshold => Get<object>();
		public object DocumentGridShown => Get<object>();
		public object DocumentGridSnapto => Get<object>();
		public object GridColor => Get<object>();
		public object GridsInBack => Get<object>();
		public object HorizontalGridSubdivision => Get<object>();
		public object HorizontalGridlineDivision => Get<object>();
		public object VerticalGridSubdivision => Get<object>();
		public object VerticalGridlineDivision => Get<object>();
	}
}
