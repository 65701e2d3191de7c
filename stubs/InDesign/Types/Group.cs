// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Group : ModelObject
	{
		public object AbsoluteFlip { get => Get<object>(); set => Set(value); }
		public object AbsoluteHorizontalScale { get => Get<object>(); set => Set(value); }
		public object AbsoluteRotationAngle { get => Get<object>(); set => Set(value); }
		public object AbsoluteVerticalScale { get => Get<object>(); set => Set(value); }
		public Graphics AllGraphics { get => Get<Graphics>(); set => Set(value); }
		public PageItems AllPageItems { get => Get<PageItems>(); set => Set(value); }
		public object AllowOverrides { get => Get<object>(); set => Set(value); }
		public AnchoredObjectSetting AnchoredObjectSettings { get => Get<AnchoredObjectSetting>(); set => Set(value); }
		public ObjectStyle AppliedObjectStyle { get => Get<ObjectStyle>(); set => Set(value); }
		public object ArticleChildren { get => Get<object>(); set => Set(value); }
		public object BottomLeftCornerOption { get => Get<object>(); set => Set(value); }
		public object BottomLeftCornerRadius { get => Get<object>(); set => Set(value); }
		public object BottomRightCornerOption { get => Get<object>(); set => Set(value); }
		public object BottomRightCornerRadius { get => Get<object>(); set => Set(value); }
		public void ClearObjectStyleOverrides() => Record(nameof(ClearObjectStyleOverrides));
		public void Delete() => Record(nameof(Delete));
		public EventListeners EventListeners { get => Get<EventListeners>(); set => Set(value); }
		public Events Events { get => Get<Events>(); set => Set(value); }
		public object FillColor { get => Get<object>(); set => Set(value); }
		public object FillTint { get => Get<object>(); set => Set(value); }
		public object FillTransparencySettings { get => Get<object>(); set => Set(value); }
		public object Flip { get => Get<object>(); set => Set(value); }
		public double[] GeometricBounds { get => Get<double[]>(); set => Set(value); }
		public Groups Groups { get => Get<Groups>(); set => Set(value); }
		public object HorizontalLayoutConstraints { get => Get<object>(); set => Set(value); }
		public object HorizontalScale { get => Get<object>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public object ItemLayer { get => Get<object>(); set => Set(value); }
		public object LocalDisplaySetting { get => Get<object>(); set => Set(value); }
		public object Locked { get => Get<object>(); set => Set(value); }
		public object Move(double[] arg1, object arg2 = null) => Call<object>(nameof(Move));
		public string Name { get => Get<string>(); set => Set(value); }
		public object Overridden { get => Get<object>(); set => Set(value); }
		public object OverriddenMasterPageItem { get => Get<object>(); set => Set(value); }
		public PageItems PageItems { get => Get<PageItems>(); set => Set(value); }
		public Page ParentPage { get => Get<Page>(); set => Set(value); }
		public Rectangles Rectangles { get => Get<Rectangles>(); set => Set(value); }
		public object RotationAngle { get => Get<object>(); set => Set(value); }
		public void Select(idSelectionOptions arg1) => Record(nameof(Select));
		public void SetFrameBottomToClosestBaselineGrid(Page arg1, bool arg2, bool arg3, bool arg4, object arg5) => Record(nameof(SetFrameBottomToClosestBaselineGrid));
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
		public bool Visible { get => Get<bool>(); set => Set(value); }
		public object VisibleBounds { get => Get<object>(); set => Set(value); }
	}
}
