// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextFrame : ModelObject
	{
		public double AbsoluteRotationAngle { get => Get<double>(); set => Set(value); }
		public object AllPageItems => Get<object>();
		public AnchoredObjectSetting AnchoredObjectSettings => Get<AnchoredObjectSetting>();
		public ObjectStyle AppliedObjectStyle { get => Get<ObjectStyle>(); set => Set(value); }
		public void ApplyObjectStyle(ObjectStyle arg1, bool arg2, bool arg3) => Record(nameof(ApplyObjectStyle));
		public object BaselineFrameGridOptions => Get<object>();
		public void BringToFront(object arg1) => Record(nameof(BringToFront));
		public void ClearObjectStyleOverrides() => Record(nameof(ClearObjectStyleOverrides));
		public object ContentType => Get<object>();
		public object FillColor { get => Get<object>(); set => Set(value); }
		public double FillTint { get => Get<double>(); set => Set(value); }
		public object FindText(object arg1) => Call<object>(nameof(FindText));
		public void Fit(idFitOptions arg1) => Record(nameof(Fit));
		public double[] GeometricBounds { get => Get<double[]>(); set => Set(value); }
		public object GridData => Get<object>();
		public Groups Groups => Get<Groups>();
		public HiddenTexts HiddenTexts => Get<HiddenTexts>();
		public Layer ItemLayer => Get<Layer>();
		public void Move(object arg1, object arg2) => Record(nameof(Move));
		public string Name { get => Get<string>(); set => Set(value); }
		public object Overridden => Get<object>();
		public object Override(Page arg1) => Call<object>(nameof(Override));
		public PageItems PageItems => Get<PageItems>();
		public Story ParentStory => Get<Story>();
		public void Recompose() => Record(nameof(Recompose));
		public void Select(idSelectionOptions arg1) => Record(nameof(Select));
		public void SendToBack(object arg1) => Record(nameof(SendToBack));
		public idStrokeAlignment StrokeAlignment => Get<idStrokeAlignment>();
		public Color StrokeColor => Get<Color>();
		public object StrokeWeight { get => Get<object>(); set => Set(value); }
		public Tables Tables => Get<Tables>();
		public object TextFrameIndex => Get<object>();
		public TextFramePreference TextFramePreferences => Get<TextFramePreference>();
		public TextWrapPreference TextWrapPreferences => Get<TextWrapPreference>();
		public bool Visible { get => Get<bool>(); set => Set(value); }
	}
}
