// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextFramePreference : ModelObject
	{
		public dynamic AutoSizingReferencePoint { get => Get<object>(); set => Set((object)value); }
		public idAutoSizingTypeEnum AutoSizingType { get => Get<idAutoSizingTypeEnum>(); set => Set(value); }
		public idFirstBaseline FirstBaselineOffset { get => Get<idFirstBaseline>(); set => Set(value); }
		public bool IgnoreWrap { get => Get<bool>(); set => Set(value); }
		public dynamic InsetSpacing { get => Get<object>(); set => Set((object)value); }
		public double MinimumFirstBaselineOffset { get => Get<double>(); set => Set(value); }
		public dynamic MinimumHeightForAutoSizing { get => Get<object>(); set => Set((object)value); }
		public dynamic MinimumWidthForAutoSizing { get => Get<object>(); set => Set((object)value); }
		public int TextColumnCount { get => Get<int>(); set => Set(value); }
		public double TextColumnFixedWidth { get => Get<double>(); set => Set(value); }
		public double TextColumnGutter { get => Get<double>(); set => Set(value); }
		public dynamic TextColumnMaxWidth { get => Get<object>(); set => Set((object)value); }
		public bool UseFixedColumnWidth { get => Get<bool>(); set => Set(value); }
		public dynamic UseFlexibleColumnWidth { get => Get<object>(); set => Set((object)value); }
		public dynamic UseMinimumHeightForAutoSizing { get => Get<object>(); set => Set((object)value); }
		public dynamic UseMinimumWidthForAutoSizing { get => Get<object>(); set => Set((object)value); }
		public dynamic UseNoLineBreaksForAutoSizing { get => Get<object>(); set => Set((object)value); }
		public dynamic VerticalBalanceColumns { get => Get<object>(); set => Set((object)value); }
		public idVerticalJustification VerticalJustification { get => Get<idVerticalJustification>(); set => Set(value); }
		public int VerticalThreshold { get => Get<int>(); set => Set(value); }
	}
}
