// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class PageItem : ModelObject
	{
		public dynamic AbsoluteFlip { get => Get<object>(); set => Set((object)value); }
		public dynamic AbsoluteHorizontalScale { get => Get<object>(); set => Set((object)value); }
		public dynamic AbsoluteVerticalScale { get => Get<object>(); set => Set((object)value); }
		public dynamic AllowOverrides { get => Get<object>(); set => Set((object)value); }
		public AnchoredObjectSetting AnchoredObjectSettings => Get<AnchoredObjectSetting>();
		public dynamic BottomLeftCornerOption { get => Get<object>(); set => Set((object)value); }
		public dynamic BottomLeftCornerRadius { get => Get<object>(); set => Set((object)value); }
		public dynamic BottomRightCornerOption { get => Get<object>(); set => Set((object)value); }
		public dynamic BottomRightCornerRadius { get => Get<object>(); set => Set((object)value); }
		public dynamic ContentType { get => Get<object>(); set => Set((object)value); }
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public dynamic FillTransparencySettings { get => Get<object>(); set => Set((object)value); }
		public dynamic Flip { get => Get<object>(); set => Set((object)value); }
		public Groups Groups => Get<Groups>();
		public HiddenTexts HiddenTexts => Get<HiddenTexts>();
		public dynamic HorizontalLayoutConstraints { get => Get<object>(); set => Set((object)value); }
		public dynamic HorizontalScale { get => Get<object>(); set => Scale((object)value, true); }
		public dynamic LocalDisplaySetting { get => Get<object>(); set => Set((object)value); }
		public dynamic Nonprinting { get => Get<object>(); set => Set((object)value); }
		/// <summary>
		/// This stub allows this to be set, but the host reports it read-only.
		/// </summary>
		public dynamic Overridden { get => Get<object>(); set => Set((object)value); }
		public dynamic OverriddenMasterPageItem { get => Get<object>(); set => Set((object)value); }
		public PageItems PageItems => Get<PageItems>();
		/// <summary>
		/// This stub allows this to be set, but the host reports the parent story read-only.
		/// </summary>
		public Story ParentStory { get => Get<Story>(); set => Set(value); }
		public void Recompose() => Record(nameof(Recompose));
		public Rectangles Rectangles => Get<Rectangles>();
		public dynamic RotationAngle { get => Get<object>(); set => Set((object)value); }
		public dynamic ShearAngle { get => Get<object>(); set => Set((object)value); }
		public Tables Tables => Get<Tables>();
		public dynamic TextFrameIndex { get => Get<object>(); set => Set((object)value); }
		public TextFramePreference TextFramePreferences => Get<TextFramePreference>();
		public TextFrames TextFrames => Get<TextFrames>();
		public TextWrapPreference TextWrapPreferences => Get<TextWrapPreference>();
		public dynamic TopLeftCornerOption { get => Get<object>(); set => Set((object)value); }
		public dynamic TopLeftCornerRadius { get => Get<object>(); set => Set((object)value); }
		public dynamic TopRightCornerOption { get => Get<object>(); set => Set((object)value); }
		public dynamic TopRightCornerRadius { get => Get<object>(); set => Set((object)value); }
		public dynamic TransparencySettings { get => Get<object>(); set => Set((object)value); }
		public dynamic VerticalLayoutConstraints { get => Get<object>(); set => Set((object)value); }
		public dynamic VerticalScale { get => Get<object>(); set => Scale((object)value, false); }
	}
}
