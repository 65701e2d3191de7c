// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class ObjectStyle : ModelObject
	{
		public dynamic AnchorXoffset { get => Get<object>(); set => Set((object)value); }
		public dynamic AnchorYoffset { get => Get<object>(); set => Set((object)value); }
		public AnchoredObjectSetting AnchoredObjectSettings => Get<AnchoredObjectSetting>();
		public idAnchorPosition AnchoredPosition { get => Get<idAnchorPosition>(); set => Set(value); }
		public NamedGrid AppliedNamedGrid { get => Get<NamedGrid>(); set => Set(value); }
		public dynamic AppliedParagraphStyle { get => Get<object>(); set => Set((object)value); }
		public dynamic ApplyNextParagraphStyle => Get<object>();
		public dynamic BasedOn { get => Get<object>(); set => Set((object)value); }
		public BaselineFrameGridOption BaselineFrameGridOptions => Get<BaselineFrameGridOption>();
		public dynamic BottomLeftCornerOption => Get<object>();
		public dynamic BottomLeftCornerRadius => Get<object>();
		public dynamic BottomRightCornerOption => Get<object>();
		public dynamic BottomRightCornerRadius => Get<object>();
		public ObjectStyle ConfigureSBarImageGroupStyle() => Call<ObjectStyle>(nameof(ConfigureSBarImageGroupStyle));
		public ObjectStyle Duplicate() => Duplicated<ObjectStyle>();
		public bool EnableAnchoredObjectOptions { get => Get<bool>(); set => Set(value); }
		public dynamic EnableExportTagging => Get<object>();
		public bool EnableFill { get => Get<bool>(); set => Set(value); }
		public bool EnableFrameFittingOptions { get => Get<bool>(); set => Set(value); }
		public dynamic EnableObjectExportAltTextOptions => Get<object>();
		public dynamic EnableObjectExportEpubOptions => Get<object>();
		public dynamic EnableObjectExportTaggedPdfOptions => Get<object>();
		public bool EnableParagraphStyle { get => Get<bool>(); set => Set(value); }
		public bool EnableStoryOptions { get => Get<bool>(); set => Set(value); }
		public bool EnableStroke { get => Get<bool>(); set => Set(value); }
		public dynamic EnableStrokeAndCornerOptions => Get<object>();
		public dynamic EnableTextFrameAutoSizingOptions => Get<object>();
		public bool EnableTextFrameBaselineOptions { get => Get<bool>(); set => Set(value); }
		public bool EnableTextFrameGeneralOptions { get => Get<bool>(); set => Set(value); }
		public bool EnableTextWrapAndOthers { get => Get<bool>(); set => Set(value); }
		public bool EnableTransformAttributes { get => Get<bool>(); set => Set(value); }
		public dynamic EndCap => Get<object>();
		public dynamic EndJoin => Get<object>();
		public dynamic FillColor { get => Get<object>(); set => Set((object)value); }
		public double FillTint => Get<double>();
		public dynamic FillTransparencySettings => Get<object>();
		public FrameFittingOption FrameFittingOptions => Get<FrameFittingOption>();
		public dynamic GapColor => Get<object>();
		public dynamic GapTint => Get<object>();
		public dynamic HorizontalAlignment { get => Get<object>(); set => Set((object)value); }
		public idAnchoredRelativeTo HorizontalReferencePoint { get => Get<idAnchoredRelativeTo>(); set => Set(value); }
		public void InsertAnchoredObject(InsertionPoint arg1) => Record(nameof(InsertAnchoredObject));
		public string Name { get => Get<string>(); set => Set(value); }
		public dynamic Nonprinting => Get<object>();
		public dynamic OverprintFill => Get<object>();
		public bool OverprintStroke { get => Get<bool>(); set => Set(value); }
		public Preferences Preferences => Get<Preferences>();
		public void ReleaseAnchoredObject() => Record(nameof(ReleaseAnchoredObject));
		public StoryPreference StoryPreferences => Get<StoryPreference>();
		public dynamic StrokeAlignment => Get<object>();
		public dynamic StrokeColor { get => Get<object>(); set => Set((object)value); }
		public dynamic StrokeTint => Get<object>();
		public double StrokeWeight { get => Get<double>(); set => Set(value); }
		public TextFramePreference TextFramePreferences => Get<TextFramePreference>();
		public TextWrapPreference TextWrapPreferences => Get<TextWrapPreference>();
		public dynamic TopLeftCornerOption => Get<object>();
		public dynamic TopLeftCornerRadius => Get<object>();
		public dynamic TopRightCornerOption => Get<object>();
		public dynamic TopRightCornerRadius => Get<object>();
		public dynamic TransparencySettings => Get<object>();
		public idVerticalAlignment VerticalAlignment { get => Get<idVerticalAlignment>(); set => Set(value); }
		public idVerticallyRelativeTo VerticalReferencePoint { get => Get<idVerticallyRelativeTo>(); set => Set(value); }
	}
}
