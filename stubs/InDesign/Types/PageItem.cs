// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class PageItem : ModelObject
	{
		public dynamic AbsoluteFlip => Get<object>();
		public dynamic AbsoluteHorizontalScale => Get<object>();
		public dynamic AbsoluteVerticalScale => Get<object>();
		public dynamic AllowOverrides => Get<object>();
		public AnchoredObjectSetting AnchoredObjectSettings => Get<AnchoredObjectSetting>();
		public void ApplyObjectStyle(ObjectStyle arg1, bool arg2, bool arg3) => Record(nameof(ApplyObjectStyle));
		public dynamic BottomLeftCornerOption => Get<object>();
		public dynamic BottomLeftCornerRadius => Get<object>();
		public dynamic BottomRightCornerOption => Get<object>();
		public dynamic BottomRightCornerRadius => Get<object>();
		public void BringToFront(object arg1) => Record(nameof(BringToFront));
		public void ClearObjectStyleOverrides() => Record(nameof(ClearObjectStyleOverrides));
		public dynamic ContentType => Get<object>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public dynamic FillTransparencySettings => Get<object>();
		public object FindText(object arg1) => Call<object>(nameof(FindText));
		public void Fit(idFitOptions arg1) => Record(nameof(Fit));
		public dynamic Flip => Get<object>();
		public Groups Groups => Get<Groups>();
		public HiddenTexts HiddenTexts => Get<HiddenTexts>();
		public dynamic HorizontalLayoutConstraints => Get<object>();
		public dynamic HorizontalScale => Get<object>();
		public Images Images => Get<Images>();
		public dynamic LocalDisplaySetting => Get<object>();
		public dynamic Locked => Get<object>();
		public dynamic Nonprinting => Get<object>();
		public dynamic Overridden => Get<object>();
		public dynamic OverriddenMasterPageItem => Get<object>();
		public PageItems PageItems => Get<PageItems>();
		public Story ParentStory => Get<Story>();
		public void Recompose() => Record(nameof(Recompose));
		public Rectangles Rectangles => Get<Rectangles>();
		public dynamic RotationAngle => Get<object>();
		public void Select(idSelectionOptions arg1) => Record(nameof(Select));
		public dynamic ShearAngle => Get<object>();
		public Tables Tables => Get<Tables>();
		public dynamic TextFrameIndex => Get<object>();
		public TextFramePreference TextFramePreferences => Get<TextFramePreference>();
		public TextFrames TextFrames => Get<TextFrames>();
		public TextWrapPreference TextWrapPreferences => Get<TextWrapPreference>();
		public dynamic TopLeftCornerOption => Get<object>();
		public dynamic TopLeftCornerRadius => Get<object>();
		public dynamic TopRightCornerOption => Get<object>();
		public dynamic TopRightCornerRadius => Get<object>();
		public dynamic TransparencySettings => Get<object>();
		public dynamic VerticalLayoutConstraints => Get<object>();
		public dynamic VerticalScale => Get<object>();
		public dynamic VisibleBounds => Get<object>();
	}
}
