// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class ObjectStyle : ModelObject
	{
		/// <summary>
		/// The insertion point argument is not used here, whereas the host places the anchored
		/// object at that point.
		/// </summary>
		public dynamic AnchorXoffset { get => Get<object>(); set => Set((object)value); }
		public dynamic AnchorYoffset { get => Get<object>(); set => Set((object)value); }
		public AnchoredObjectSetting AnchoredObjectSettings => Get<AnchoredObjectSetting>();
		public idAnchorPosition AnchoredPosition { get => Get<idAnchorPosition>(); set => Set(value); }
		public bool EnableDropshadowAndFeather { get => Get<bool>(); set => Set(value); }
		public bool EnableFrameGridOptions { get => Get<bool>(); set => Set(value); }
		public NamedGrid AppliedNamedGrid { get => Get<NamedGrid>(); set => Set(value); }
		public dynamic AppliedParagraphStyle { get => Get<object>(); set => Set((object)value); }
		public dynamic ApplyNextParagraphStyle { get => Get<object>(); set => Set((object)value); }
		public BaselineFrameGridOption BaselineFrameGridOptions => Get<BaselineFrameGridOption>();
		public dynamic BottomLeftCornerOption { get => Get<object>(); set => Set((object)value); }
		public dynamic BottomLeftCornerRadius { get => Get<object>(); set => Set((object)value); }
		public dynamic BottomRightCornerOption { get => Get<object>(); set => Set((object)value); }
		public dynamic BottomRightCornerRadius { get => Get<object>(); set => Set((object)value); }
		public ObjectStyle Duplicate() => Duplicated<ObjectStyle>();
		public bool EnableAnchoredObjectOptions { get => Get<bool>(); set => Set(value); }
		public dynamic EnableExportTagging { get => Get<object>(); set => Set((object)value); }
		public bool EnableFill { get => Get<bool>(); set => Set(value); }
		public bool EnableFrameFittingOptions { get => Get<bool>(); set => Set(value); }
		public dynamic EnableObjectExportAltTextOptions { get => Get<object>(); set => Set((object)value); }
		public dynamic EnableObjectExportEpubOptions { get => Get<object>(); set => Set((object)value); }
		public dynamic EnableObjectExportTaggedPdfOptions { get => Get<object>(); set => Set((object)value); }
		public bool EnableParagraphStyle { get => Get<bool>(); set => Set(value); }
		public bool EnableStoryOptions { get => Get<bool>(); set => Set(value); }
		public bool EnableStroke { get => Get<bool>(); set => Set(value); }
		public bool EnableStrokeAndCornerEffects { get => Get<bool>(); set => Set(value); }
		public dynamic EnableStrokeAndCornerOptions { get => Get<object>(); set => Set((object)value); }
		public dynamic EnableTextFrameAutoSizingOptions { get => Get<object>(); set => Set((object)value); }
		public bool EnableTextFrameBaselineOptions { get => Get<bool>(); set => Set(value); }
		public bool EnableTextFrameGeneralOptions { get => Get<bool>(); set => Set(value); }
		public bool EnableTextWrapAndOthers { get => Get<bool>(); set => Set(value); }
		public bool EnableTransformAttributes { get => Get<bool>(); set => Set(value); }
		public bool EnableTransparency { get => Get<bool>(); set => Set(value); }
		public dynamic EndCap { get => Get<object>(); set => Set((object)value); }
		public dynamic EndJoin { get => Get<object>(); set => Set((object)value); }
		public dynamic FillColor { get => Get<object>(); set => Set((object)value); }
		public double FillTint { get => Get<double>(); set => Set(value); }
		public dynamic FillTransparencySettings { get => Get<object>(); set => Set((object)value); }
		public FrameFittingOption FrameFittingOptions => Get<FrameFittingOption>();
		public dynamic GapColor { get => Get<object>(); set => Set((object)value); }
		public dynamic GapTint { get => Get<object>(); set => Set((object)value); }
		public dynamic HorizontalAlignment { get => Get<object>(); set => Set((object)value); }
		public idAnchoredRelativeTo HorizontalReferencePoint { get => Get<idAnchoredRelativeTo>(); set => Set(value); }
		public void InsertAnchoredObject(InsertionPoint arg1) => Record(nameof(InsertAnchoredObject));
		public string Name { get => Get<string>(); set => Set(value); }
		public dynamic Nonprinting { get => Get<object>(); set => Set((object)value); }
		public dynamic OverprintFill { get => Get<object>(); set => Set((object)value); }
		public bool OverprintStroke { get => Get<bool>(); set => Set(value); }
		public Preferences Preferences => Get<Preferences>();
		public void ReleaseAnchoredObject() => Record(nameof(ReleaseAnchoredObject));
		public StoryPreference StoryPreferences => Get<StoryPreference>();
		public dynamic StrokeAlignment { get => Get<object>(); set => Set((object)value); }
		public dynamic StrokeColor { get => Get<object>(); set => Set((object)value); }
		public dynamic StrokeTint { get => Get<object>(); set => Set((object)value); }
		public double StrokeWeight { get => Get<double>(); set => Set(value); }
		public TextFramePreference TextFramePreferences => Get<TextFramePreference>();
		public TextWrapPreference TextWrapPreferences => Get<TextWrapPreference>();
		public dynamic TopLeftCornerOption { get => Get<object>(); set => Set((object)value); }
		public dynamic TopLeftCornerRadius { get => Get<object>(); set => Set((object)value); }
		public dynamic TopRightCornerOption { get => Get<object>(); set => Set((object)value); }
		public dynamic TopRightCornerRadius { get => Get<object>(); set => Set((object)value); }
		public TransformAttributeOption TransformAttributeOptions => Get<TransformAttributeOption>();
		public dynamic TransparencySettings { get => Get<object>(); set => Set((object)value); }
		public idVerticalAlignment VerticalAlignment { get => Get<idVerticalAlignment>(); set => Set(value); }
		public idVerticallyRelativeTo VerticalReferencePoint { get => Get<idVerticallyRelativeTo>(); set => Set(value); }
	}
}
