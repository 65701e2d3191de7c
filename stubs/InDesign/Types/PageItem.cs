// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class PageItem : ModelObject
	{
		public object AbsoluteFlip => Get<object>();
		public object AbsoluteHorizontalScale => Get<object>();
		public object AbsoluteVerticalScale => Get<object>();
		public object AllowOverrides => Get<object>();
		public AnchoredObjectSetting AnchoredObjectSettings => Get<AnchoredObjectSetting>();
		public void ApplyObjectStyle(ObjectStyle arg1, bool arg2, bool arg3) => Record(nameof(ApplyObjectStyle));
		public object BottomLeftCornerOption => Get<object>();
		public object BottomLeftCornerRadius => Get<object>();
		public object BottomRightCornerOption => Get<object>();
		public object BottomRightCornerRadius => Get<object>();
		public void BringToFront(object arg1) => Record(nameof(BringToFront));
		public void ClearObjectStyleOverrides() => Record(nameof(ClearObjectStyleOverrides));
		public object ContentType => Get<object>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public object FillTransparencySettings => Get<object>();
		public object FindText(object arg1) => Call<object>(nameof(FindText));
		public void Fit(idFitOptions arg1) => Record(nameof(Fit));
		public object Flip => Get<object>();
		public Groups Groups => Get<Groups>();
		public HiddenTexts HiddenTexts => Get<HiddenTexts>();
		public object HorizontalLayoutConstraints => Get<object>();
		public object HorizontalScale => Get<object>();
		public Images Images => Get<Images>();
		public object LocalDisplaySetting => Get<object>();
		public object Locked => Get<object>();
		public object Nonprinting => Get<object>();
		public object Overridden => Get<object>();
		public object OverriddenMasterPageItem => Get<object>();
		public PageItems PageItems => Get<PageItems>();
		public Story ParentStory => Get<Story>();
		public void Recompose() => Record(nameof(Recompose));
		public Rectangles Rectangles => Get<Rectangles>();
		public object RotationAngle => Get<object>();
		public void Select(idSelectionOptions arg1) => Record(nameof(Select));
		public object ShearAngle => Get<object>();
		public Tables Tables => Get<Tables>();
		public object TextFrameIndex => Get<object>();
		public TextFramePreference TextFramePreferences => Get<TextFramePreference>();
		public TextFrames TextFrames => Get<TextFrames>();
		public TextWrapPreference TextWrapPreferences => Get<TextWrapPreference>();
		public object TopLeftCornerOption => Get<object>();
		public object TopLeftCornerRadius => Get<object>();
		public object TopRightCornerOption => Get<object>();
		public object TopRightCornerRadius => Get<object>();
		public object TransparencySettings => Get<object>();
		public object VerticalLayoutConstraints => Get<object>();
		public object VerticalScale => Get<object>();
		public object VisibleBounds => Get<object>();
	}
}
