// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class GridPreference : ModelObject
	{
		public dynamic BaselineColor { get => Get<object>(); set => Set((object)value); }
		public double BaselineDivision { get => Get<double>(); set => Set(value); }
		public idBaselineGridRelativeOption BaselineGridRelativeOption { get => Get<idBaselineGridRelativeOption>(); set => Set(value); }
		public dynamic BaselineGridShown { get => Get<object>(); set => Set((object)value); }
		public double BaselineStart { get => Get<double>(); set => Set(value); }
		public dynamic BaselineViewThreshold { get => Get<object>(); set => Set((object)value); }
		public dynamic DocumentGridShown { get => Get<object>(); set => Set((object)value); }
		public dynamic DocumentGridSnapto { get => Get<object>(); set => Set((object)value); }
		public dynamic GridColor { get => Get<object>(); set => Set((object)value); }
		public dynamic GridsInBack { get => Get<object>(); set => Set((object)value); }
		public dynamic HorizontalGridSubdivision { get => Get<object>(); set => Set((object)value); }
		public dynamic HorizontalGridlineDivision { get => Get<object>(); set => Set((object)value); }
		public dynamic VerticalGridSubdivision { get => Get<object>(); set => Set((object)value); }
		public dynamic VerticalGridlineDivision { get => Get<object>(); set => Set((object)value); }
	}
}
