// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextFramePreference : ModelObject
	{
		public dynamic AutoSizingReferencePoint => Get<object>();
		public idAutoSizingTypeEnum AutoSizingType { get => Get<idAutoSizingTypeEnum>(); set => Set(value); }
		public idFirstBaseline FirstBaselineOffset { get => Get<idFirstBaseline>(); set => Set(value); }
		public bool IgnoreWrap { get => Get<bool>(); set => Set(value); }
		public dynamic InsetSpacing { get => Get<object>(); set => Set((object)value); }
		public double MinimumFirstBaselineOffset { get => Get<double>(); set => Set(value); }
		public dynamic MinimumHeightForAutoSizing => Get<object>();
		public dynamic MinimumWidthForAutoSizing => Get<object>();
		public int TextColumnCount { get => Get<int>(); set => Set(value); }
		public double TextColumnFixedWidth { get => Get<double>(); set => Set(value); }
		public double TextColumnGutter { get => Get<double>(); set => Set(value); }
		public dynamic TextColumnMaxWidth => Get<object>();
		public bool UseFixedColumnWidth { get => Get<bool>(); set => Set(value); }
		public dynamic UseFlexibleColumnWidth => Get<object>();
		public dynamic UseMinimumHeightForAutoSizing => Get<object>();
		public dynamic UseMinimumWidthForAutoSizing => Get<object>();
		public dynamic UseNoLineBreaksForAutoSizing => Get<object>();
		public dynamic VerticalBalanceColumns => Get<object>();
		public idVerticalJustification VerticalJustification { get => Get<idVerticalJustification>(); set => Set(value); }
		public int VerticalThreshold { get => Get<int>(); set => Set(value); }
	}
}
