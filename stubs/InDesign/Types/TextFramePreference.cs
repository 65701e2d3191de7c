// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextFramePreference : ModelObject
	{
		public object AutoSizingReferencePoint => Get<object>();
		public idAutoSizingTypeEnum AutoSizingType { get => Get<idAutoSizingTypeEnum>(); set => Set(value); }
		public idFirstBaseline FirstBaselineOffset { get => Get<idFirstBaseline>(); set => Set(value); }
		public bool IgnoreWrap { get => Get<bool>(); set => Set(value); }
		public object InsetSpacing { get => Get<object>(); set => Set(value); }
		public double MinimumFirstBaselineOffset { get => Get<double>(); set => Set(value); }
		public object MinimumHeightForAutoSizing => Get<object>();
		public object MinimumWidthForAutoSizing => Get<object>();
		public int TextColumnCount { get => Get<int>(); set => Set(value); }
		public double TextColumnFixedWidth { get => Get<double>(); set => Set(value); }
		public double TextColumnGutter { get => Get<double>(); set => Set(value); }
		public object TextColumnMaxWidth => Get<object>();
		public bool UseFixedColumnWidth { get => Get<bool>(); set => Set(value); }
		public object UseFlexibleColumnWidth => Get<object>();
		public object UseMinimumHeightForAutoSizing => Get<object>();
		public object UseMinimumWidthForAutoSizing => Get<object>();
		public object UseNoLineBreaksForAutoSizing => Get<object>();
		public object VerticalBalanceColumns => Get<object>();
		public idVerticalJustification VerticalJustification { get => Get<idVerticalJustification>(); set => Set(value); }
		public int VerticalThreshold { get => Get<int>(); set => Set(value); }
	}
}
