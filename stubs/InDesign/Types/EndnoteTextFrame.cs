// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class EndnoteTextFrame : ModelObject
	{
		public double AbsoluteRotationAngle { get => Get<double>(); set => Set(value); }
		public object AllPageItems => Get<object>();
		public AnchoredObjectSetting AnchoredObjectSettings => Get<AnchoredObjectSetting>();
		public ObjectStyle AppliedObjectStyle { get => Get<ObjectStyle>(); set => Set(value); }
		public void ApplyObjectStyle(ObjectStyle arg1, bool arg2, bool arg3) => Record(nameof(ApplyObjectStyle));
		public void BringToFront(object arg1) => Record(nameof(BringToFront));
		public Characters Characters => Get<Characters>();
		public object Contents { get => Get<object>(); set => Set(value); }
		public TextFrame EndTextFrame => Get<TextFrame>();
		public object FillColor { get => Get<object>(); set => Set(value); }
		public double FillTint { get => Get<double>(); set => Set(value); }
		public object FindText(object arg1) => Call<object>(nameof(FindText));
		public void Fit(idFitOptions arg1) => Record(nameof(Fit));
		public double[] GeometricBounds { get => Get<double[]>(); set => Set(value); }
		public Groups Groups => Get<Groups>();
		public HiddenTexts HiddenTexts => Get<HiddenTexts>();
		public InsertionPoints InsertionPoints => Get<InsertionPoints>();
		public Layer ItemLayer => Get<Layer>();
		public Lines Lines => Get<Lines>();
		public void Move(object arg1, object arg2) => Record(nameof(Move));
		public string Name { get => Get<string>(); set => Set(value); }
		public object NextTextFrame { get => Get<object>(); set => Set(value); }
		public object Overflows => Get<object>();
		public object Overridden => Get<object>();
		public PageItems PageItems => Get<PageItems>();
		public Paragraphs Paragraphs => Get<Paragraphs>();
		public Page ParentPage => Get<Page>();
		public Story ParentStory => Get<Story>();
		public object Place(string arg1, bool arg2) => Call<object>(nameof(Place));
		public object PreviousTextFrame { get => Get<object>(); set => Set(value); }
		public void Recompose() => Record(nameof(Recompose));
		public void Select(idSelectionOptions arg1) => Record(nameof(Select));
		public void SendToBack(object arg1) => Record(nameof(SendToBack));
		public TextFrame StartTextFrame => Get<TextFrame>();
		public double StrokeWeight { get => Get<double>(); set => Set(value); }
		public Tables Tables => Get<Tables>();
		public TextColumns TextColumns => Get<TextColumns>();
		public object TextFrameIndex => Get<object>();
		public TextFramePreference TextFramePreferences => Get<TextFramePreference>();
		public TextStyleRanges TextStyleRanges => Get<TextStyleRanges>();
		public TextWrapPreference TextWrapPreferences => Get<TextWrapPreference>();
		public Texts Texts => Get<Texts>();
		public bool Visible { get => Get<bool>(); set => Set(value); }
		public Words Words => Get<Words>();
	}
}
