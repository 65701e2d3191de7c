// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class BaselineFrameGridOption : ModelObject
	{
		public dynamic BaselineFrameGridColor { get => Get<object>(); set => Set((object)value); }
		public double BaselineFrameGridIncrement { get => Get<double>(); set => Set(value); }
		public idBaselineFrameGridRelativeOption BaselineFrameGridRelativeOption { get => Get<idBaselineFrameGridRelativeOption>(); set => Set(value); }
		public double StartingOffsetForBaselineFrameGrid { get => Get<double>(); set => Set(value); }
		public bool UseCustomBaselineFrameGrid { get => Get<bool>(); set => Set(value); }
	}
}
