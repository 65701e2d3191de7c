// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class GridPreference : ModelObject
	{
		public dynamic BaselineColor => Get<object>();
		public double BaselineDivision { get => Get<double>(); set => Set(value); }
		public idBaselineGridRelativeOption BaselineGridRelativeOption { get => Get<idBaselineGridRelativeOption>(); set => Set(value); }
		public dynamic BaselineGridShown => Get<object>();
		public double BaselineStart { get => Get<double>(); set => Set(value); }
		public dynamic BaselineViewThreshold => Get<object>();
		public dynamic DocumentGridShown => Get<object>();
		public dynamic DocumentGridSnapto => Get<object>();
		public dynamic GridColor => Get<object>();
		public dynamic GridsInBack => Get<object>();
		public dynamic HorizontalGridSubdivision => Get<object>();
		public dynamic HorizontalGridlineDivision => Get<object>();
		public dynamic VerticalGridSubdivision => Get<object>();
		public dynamic VerticalGridlineDivision => Get<object>();
	}
}
