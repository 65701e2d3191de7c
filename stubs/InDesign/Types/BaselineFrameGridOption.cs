// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class BaselineFrameGridOption : ModelObject
	{
		public object BaselineFrameGridColor { get => Get<object>(); set => Set(value); }
		public object BaselineFrameGridIncrement { get => Get<object>(); set => Set(value); }
		public object BaselineFrameGridRelativeOption { get => Get<object>(); set => Set(value); }
		public object StartingOffsetForBaselineFrameGrid { get => Get<object>(); set => Set(value); }
		public object UseCustomBaselineFrameGrid { get => Get<object>(); set => Set(value); }
	}
}
