// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class EPS : ModelObject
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
		public object GeometricBounds => Get<object>();
		public object HorizontalLayoutConstraints => Get<object>();
		public object HorizontalScale => Get<object>();
		public object ImageTypeName => Get<object>();
		public object ItemLayer => Get<object>();
		public Link ItemLink => Get<Link>();
		public object LocalDisplaySetting => Get<object>();
		public object Locked => Get<object>();
		public string Name => Get<string>();
		public object Nonprinting => Get<object>();
		public object Overridden => Get<object>();
		public object OverriddenMasterPageItem => Get<object>();
		public Page ParentPage => Get<Page>();
		public object RotationAngle => Get<object>();
		public object ShearAngle => Get<object>();
		public TextWrapPreference TextWrapPreferences => Get<TextWrapPreference>();
		public object TransparencySettings => Get<object>();
		public object VerticalLayoutConstraints => Get<object>();
		public object VerticalScale => Get<object>();
		public object Visible => Get<object>();
		public object VisibleBounds => Get<object>();
	}
}
