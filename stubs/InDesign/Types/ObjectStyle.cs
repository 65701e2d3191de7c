// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class ObjectStyle : ModelObject
	{
		public object AnchorXoffset { get => Get<object>(); set => Set(value); }
		public object AnchorYoffset { get => Get<object>(); set => Set(value); }
		public AnchoredObjectSetting AnchoredObjectSettings { get => Get<AnchoredObjectSetting>(); set => Set(value); }
		public idAnchorPosition AnchoredPosition { get => Get<idAnchorPosition>(); set => Set(value); }
		public NamedGrid AppliedNamedGrid { get => Get<NamedGrid>(); set => Set(value); }
		public object AppliedParagraphStyle { get => Get<object>(); set => Set(value); }
		public object ApplyNextParagraphStyle { get => Get<object>(); set => Set(value); }
		public object BasedOn { get => Get<object>(); set => Set(value); }
		public BaselineFrameGridOption BaselineFrameGridOptions { get => Get<BaselineFrameGridOption>(); set => Set(value); }
		public object BottomLeftCornerOption { get => Get<object>(); set => Set(value); }
		public object BottomLeftCornerRadius { get => Get<object>(); set => Set(value); }
		public object BottomRightCornerOption { get => Get<object>(); set => Set(value); }
		public object BottomRightCornerRadius { get => Get<object>(); set => Set(value); }
		public ObjectStyle ConfigureSBarImageGroupStyle() => Call<ObjectStyle>(nameof(ConfigureSBarImageGroupStyle));
		public ObjectStyle Duplicate() => Call<ObjectStyle>(nameof(Duplicate));
		public bool EnableAnchoredObjectOptions { get => Get<bool>(); set => Set(value); }
		public object EnableExportTagging { get => Get<object>(); set => Set(value); }
		public bool EnableFill { get => Get<bool>(); set => Set(value); }
		public bool EnableFrameFittingOptions { get => Get<bool>(); set => Set(value); }
		public object EnableObjectExportAltTextOptions { get => Get<object>(); set => Set(value); }
		public object EnableObjectExportEpubOptions { get => Get<object>(); set => Set(value); }
		public object EnableObjectExportTaggedPdfOptions { get => Get<object>(); set => Set(value); }
		public bool EnableParagraphStyle { get => Get<bool>(); set => Set(value); }
		public bool EnableStoryOptions { get => Get<bool>(); set => Set(value); }
		public bool EnableStroke { get => Get<bool>(); set => Set(value); }
		public object EnableStrokeAndCornerOptions { get => Get<object>(); set => Set(value); }
		public object EnableTextFrameAutoSizingOptions { get => Get<object>(); set => Set(value); }
		public bool EnableTextFrameBaselineOptions { get => Get<bool>(); set => Set(value); }
		public bool EnableTextFrameGeneralOptions { get => Get<bool>(); set => Set(value); }
		public bool EnableTextWrapAndOthers { get => Get<bool>(); set => Set(value); }
		public bool EnableTransformAttributes { get => Get<bool>(); set => Set(value); }
		public object EndCap { get => Get<object>(); set => Set(value); }
		public object EndJoin { get => Get<object>(); set => Set(value); }
		public object FillColor { get => Get<object>(); set => Set(value); }
		public double FillTint { get => Get<double>(); set => Set(value); }
		public object FillTransparencySettings { get => Get<object>(); set => Set(value); }
		public FrameFittingOption FrameFittingOptions { get => Get<FrameFittingOption>(); set => Set(value); }
		public object GapColor { get => Get<object>(); set => Set(value); }
		public object GapTint { get => Get<object>(); set => Set(value); }
		public object HorizontalAlignment { get => Get<object>(); set => Set(value); }
		public idAnchoredRelativeTo HorizontalReferencePoint { get => Get<idAnchoredRelativeTo>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public void InsertAnchoredObject(InsertionPoint arg1) => Record(nameof(InsertAnchoredObject));
		public string Name { get => Get<string>(); set => Set(value); }
		public object Nonprinting { get => Get<object>(); set => Set(value); }
		public object OverprintFill { get => Get<object>(); set => Set(value); }
		public bool OverprintStroke { get => Get<bool>(); set => Set(value); }
		public Preferences Preferences { get => Get<Preferences>(); set => Set(value); }
		public void ReleaseAnchoredObject() => Record(nameof(ReleaseAnchoredObject));
		public StoryPreference StoryPreferences { get => Get<StoryPreference>(); set => Set(value); }
		public object StrokeAlignment { get => Get<object>(); set => Set(value); }
		public object StrokeColor { get => Get<object>(); set => Set(value); }
		public object StrokeTint { get => Get<object>(); set => Set(value); }
		public double StrokeWeight { get => Get<double>(); set => Set(value); }
		public TextFramePreference TextFramePreferences { get => Get<TextFramePreference>(); set => Set(value); }
		public TextWrapPreference TextWrapPreferences { get => Get<TextWrapPreference>(); set => Set(value); }
		public object TopLeftCornerOption { get => Get<object>(); set => Set(value); }
		public object TopLeftCornerRadius { get => Get<object>(); set => Set(value); }
		public object TopRightCornerOption { get => Get<object>(); set => Set(value); }
		public object TopRightCornerRadius { get => Get<object>(); set => Set(value); }
		public object TransparencySettings { get => Get<object>(); set => Set(value); }
		public idVerticalAlignment VerticalAlignment { get => Get<idVerticalAlignment>(); set => Set(value); }
		public idVerticallyRelativeTo VerticalReferencePoint { get => Get<idVerticallyRelativeTo>(); set => Set(value); }
	}
}
