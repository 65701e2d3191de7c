// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Rectangle : ModelObject
	{
		public object AbsoluteFlip { get => Get<object>(); set => Set(value); }
		public object AbsoluteHorizontalScale { get => Get<object>(); set => Set(value); }
		public object AbsoluteRotationAngle { get => Get<object>(); set => Set(value); }
		public object AbsoluteVerticalScale { get => Get<object>(); set => Set(value); }
		public Graphics AllGraphics { get => Get<Graphics>(); set => Set(value); }
		public object AllPageItems { get => Get<object>(); set => Set(value); }
		public object AllowOverrides { get => Get<object>(); set => Set(value); }
		public object AppliedObjectStyle { get => Get<object>(); set => Set(value); }
		public object BottomLeftCornerOption { get => Get<object>(); set => Set(value); }
		public object BottomLeftCornerRadius { get => Get<object>(); set => Set(value); }
		public object BottomRightCornerOption { get => Get<object>(); set => Set(value); }
		public object BottomRightCornerRadius { get => Get<object>(); set => Set(value); }
		public void ClearObjectStyleOverrides() => Record(nameof(ClearObjectStyleOverrides));
		public object ContentType { get => Get<object>(); set => Set(value); }
		public object Delete() => Call<object>(nameof(Delete));
		public EventListeners EventListeners { get => Get<EventListeners>(); set => Set(value); }
		public Events Events { get => Get<Events>(); set => Set(value); }
		public object FillColor { get => Get<object>(); set => Set(value); }
		public object FillTint { get => Get<object>(); set => Set(value); }
		public object FillTransparencySettings { get => Get<object>(); set => Set(value); }
		public void Fit(idFitOptions arg1) => Record(nameof(Fit));
		public object Flip { get => Get<object>(); set => Set(value); }
		public void FlipItem(idFlip arg1) => Record(nameof(FlipItem));
		public double[] GeometricBounds { get => Get<double[]>(); set => Set(value); }
		public Groups Groups { get => Get<Groups>(); set => Set(value); }
		public object HorizontalLayoutConstraints { get => Get<object>(); set => Set(value); }
		public object HorizontalScale { get => Get<object>(); set => Set(value); }
		public Images Images { get => Get<Images>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public object ItemLayer { get => Get<object>(); set => Set(value); }
		public object LocalDisplaySetting { get => Get<object>(); set => Set(value); }
		public object Locked { get => Get<object>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public object Overridden { get => Get<object>(); set => Set(value); }
		public object OverriddenMasterPageItem { get => Get<object>(); set => Set(value); }
		public PageItems PageItems { get => Get<PageItems>(); set => Set(value); }
		public Page ParentPage { get => Get<Page>(); set => Set(value); }
		public object Place(string arg1, bool arg2) => Call<object>(nameof(Place));
		public Rectangles Rectangles { get => Get<Rectangles>(); set => Set(value); }
		public object RotationAngle { get => Get<object>(); set => Set(value); }
		public object ShearAngle { get => Get<object>(); set => Set(value); }
		public TextFrames TextFrames { get => Get<TextFrames>(); set => Set(value); }
		public TextWrapPreference TextWrapPreferences { get => Get<TextWrapPreference>(); set => Set(value); }
		public object TopLeftCornerOption { get => Get<object>(); set => Set(value); }
		public object TopLeftCornerRadius { get => Get<object>(); set => Set(value); }
		public object TopRightCornerOption { get => Get<object>(); set => Set(value); }
		public object TopRightCornerRadius { get => Get<object>(); set => Set(value); }
		public object TransparencySettings { get => Get<object>(); set => Set(value); }
		public object VerticalLayoutConstraints { get => Get<object>(); set => Set(value); }
		public object VerticalScale { get => Get<object>(); set => Set(value); }
		public object Visible { get => Get<object>(); set => Set(value); }
		public object VisibleBounds { get => Get<object>(); set => Set(value); }
	}
}
