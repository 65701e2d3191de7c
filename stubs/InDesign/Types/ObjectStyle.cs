// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class ObjectStyle : ModelObject
	{
		public object AnchorXoffset { get => Get<object>(); set => Set(value); }
		public object AnchorYoffset { get => Get<object>(); set => Set(value); }
		public AnchoredObjectSetting AnchoredObjectSettings => Get<AnchoredObjectSetting>();
		public idAnchorPosition AnchoredPosition { get => Get<idAnchorPosition>(); set => Set(value); }
		public NamedGrid AppliedNamedGrid { get => Get<NamedGrid>(); set => Set(value); }
		public object AppliedParagraphStyle { get => Get<object>(); set => Set(value); }
		public object ApplyNextParagraphStyle => Get<object>();
		public object BasedOn { get => Get<object>(); set => Set(value); }
		public BaselineFrameGridOption BaselineFrameGridOptions => Get<BaselineFrameGridOption>();
		public object BottomLeftCornerOption => Get<object>();
		public object BottomLeftCornerRadius => Get<object>();
		public object BottomRightCornerOption => Get<object>();
		public object BottomRightCornerRadius => Get<object>();
		public ObjectStyle ConfigureSBarImageGroupStyle() => Call<ObjectStyle>(nameof(ConfigureSBarImageGroupStyle));
		public ObjectStyle Duplicate() => Duplicated<ObjectStyle>();
		public bool EnableAnchoredObjectOptions { get => Get<bool>(); set => Set(value); }
		public object EnableExportTagging => Get<object>();
		public bool EnableFill { get => Get<bool>(); set => Set(value); }
		public bool EnableFrameFittingOptions { get => Get<bool>(); set => Set(value); }
		public object EnableObjectExportAltTextOptions => Get<object>();
		public object EnableObjectExportEpubOptions => Get<object>();
		public object EnableObjectExportTaggedPdfOptions => Get<object>();
		public bool EnableParagraphStyle { get => Get<bool>(); set => Set(value); }
		public bool EnableStoryOptions { get => Get<bool>(); set => Set(value); }
		public bool EnableStroke { get => Get<bool>(); set => Set(value); }
		public object EnableStrokeAndCornerOptions => Get<object>();
		public object EnableTextFrameAutoSizingOptions => Get<object>();
		public bool EnableTextFrameBaselineOptions { get => Get<bool>(); set => Set(value); }
		public bool EnableTextFrameGeneralOptions { get => Get<bool>(); set => Set(value); }
		public bool EnableTextWrapAndOthers { get => Get<bool>(); set => Set(value); }
		public bool EnableTransformAttributes { get => Get<bool>(); set => Set(value); }
		public object EndCap => Get<object>();
		public object EndJoin => Get<object>();
		public object FillColor { get => Get<object>(); set => Set(value); }
		public double FillTint => Get<double>();
		public object FillTransparencySettings => Get<object>();
		public FrameFittingOption FrameFittingOptions => Get<FrameFittingOption>();
		public object GapColor => Get<object>();
		public object GapTint => Get<object>();
		public object HorizontalAlignment { get => Get<object>(); set => Set(value); }
		public idAnchoredRelativeTo HorizontalReferencePoint { get => Get<idAnchoredRelativeTo>(); set => Set(value); }
		public void InsertAnchoredObject(InsertionPoint arg1) => Record(nameof(InsertAnchoredObject));
		public string Name { get => Get<string>(); set => Set(value); }
		public object Nonprinting => Get<object>();
		public object OverprintFill => Get<object>();
		public bool OverprintStroke { get => Get<bool>(); set => Set(value); }
		public Preferences Preferences => Get<Preferences>();
		public void ReleaseAnchoredObject() => Record(nameof(ReleaseAnchoredObject));
		public StoryPreference StoryPreferences => Get<StoryPreference>();
		public object StrokeAlignment => Get<object>();
		public object StrokeColor { get => Get<object>(); set => Set(value); }
		public object StrokeTint => Get<object>();
		public double StrokeWeight { get => Get<double>(); set => Set(value); }
		public TextFramePreference TextFramePreferences => Get<TextFramePreference>();
		public TextWrapPreference TextWrapPreferences => Get<TextWrapPreference>();
		public object TopLeftCornerOption => Get<object>();
		public object TopLeftCornerRadius => Get<object>();
		public object TopRightCornerOption => Get<object>();
		public object TopRightCornerRadius => Get<object>();
		public object TransparencySettings => Get<object>();
		public idVerticalAlignment VerticalAlignment { get => Get<idVerticalAlignment>(); set => Set(value); }
		public idVerticallyRelativeTo VerticalReferencePoint { get => Get<idVerticallyRelativeTo>(); set => Set(value); }
	}
}
