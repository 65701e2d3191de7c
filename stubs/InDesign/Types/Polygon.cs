// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Polygon : ModelObject
	{
		public object AbsoluteFlip => Get<object>();
		public object AbsoluteHorizontalScale => Get<object>();
		public object AbsoluteRotationAngle => Get<object>();
		public object AbsoluteVerticalScale => Get<object>();
		public object AllGraphics => Get<object>();
		public object AllPageItems => Get<object>();
		public object AllowOverrides => Get<object>();
		public object AppliedObjectStyle => Get<object>();
		public object BottomLeftCornerOption => Get<object>();
		public object BottomLeftCornerRadius => Get<object>();
		public object BottomRightCornerOption => Get<object>();
		public object BottomRightCornerRadius => Get<object>();
		public object ContentType => Get<object>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public object FillColor => Get<object>();
		public object FillTint => Get<object>();
		public object FillTransparencySettings => Get<object>();
		public object Flip => Get<object>();
		public object GeometricBounds => Get<object>();
		public Groups Groups => Get<Groups>();
		public object HorizontalLayoutConstraints => Get<object>();
		public object HorizontalScale => Get<object>();
		public Images Images => Get<Images>();
		public object ItemLayer => Get<object>();
		public object LocalDisplaySetting => Get<object>();
		public object Locked => Get<object>();
		public string Name => Get<string>();
		public object Overridden => Get<object>();
		public object OverriddenMasterPageItem => Get<object>();
		public PageItems PageItems => Get<PageItems>();
		public Page ParentPage => Get<Page>();
		public Polygons Polygons => Get<Polygons>();
		public Rectangles Rectangles => Get<Rectangles>();
		public object RotationAngle => Get<object>();
		public object ShearAngle => Get<object>();
		public TextFrames TextFrames => Get<TextFrames>();
		public TextWrapPreference TextWrapPreferences => Get<TextWrapPreference>();
		public object TopLeftCornerOption => Get<object>();
		public object TopLeftCornerRadius => Get<object>();
		public object TopRightCornerOption => Get<object>();
		public object TopRightCornerRadius => Get<object>();
		public object TransparencySettings => Get<object>();
		public object VerticalLayoutConstraints => Get<object>();
		public object VerticalScale => Get<object>();
		public object Visible => Get<object>();
		public object VisibleBounds => Get<object>();
	}
}
