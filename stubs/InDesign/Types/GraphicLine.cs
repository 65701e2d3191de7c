// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class GraphicLine : ModelObject
	{
		public object AbsoluteFlip => Get<object>();
		public object AbsoluteHorizontalScale => Get<object>();
		public object AbsoluteRotationAngle => Get<object>();
		public object AbsoluteVerticalScale => Get<object>();
		public object AppliedObjectStyle => Get<object>();
		public object FillColor => Get<object>();
		public object FillTint => Get<object>();
		public object FillTransparencySettings => Get<object>();
		public object Flip => Get<object>();
		public double[] GeometricBounds { get => Get<double[]>(); set => Set(value); }
		public GraphicLines GraphicLines => Get<GraphicLines>();
		public Graphics Graphics => Get<Graphics>();
		public Groups Groups => Get<Groups>();
		public object HorizontalLayoutConstraints => Get<object>();
		public object HorizontalScale => Get<object>();
		public Images Images => Get<Images>();
		public object ItemLayer => Get<object>();
		public object LocalDisplaySetting => Get<object>();
		public object Locked => Get<object>();
		public string Name => Get<string>();
		public object Nonprinting => Get<object>();
		public object Overridden => Get<object>();
		public object OverriddenMasterPageItem => Get<object>();
		public PageItems PageItems => Get<PageItems>();
		public Page ParentPage => Get<Page>();
		public object RotationAngle => Get<object>();
		public void SendToBack() => Record(nameof(SendToBack));
		public object ShearAngle => Get<object>();
		public object StrokeWeight { get => Get<object>(); set => Set(value); }
		public TextFrames TextFrames => Get<TextFrames>();
		public TextWrapPreference TextWrapPreferences => Get<TextWrapPreference>();
		public object TransparencySettings => Get<object>();
		public object VerticalLayoutConstraints => Get<object>();
		public object VerticalScale => Get<object>();
		public object Visible => Get<object>();
		public object VisibleBounds => Get<object>();
	}
}
