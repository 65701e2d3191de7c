// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class EndnoteTextFrame : ModelObject
	{
		public double AbsoluteRotationAngle { get => Get<double>(); set => Set(value); }
		public object AllPageItems { get => Get<object>(); set => Set(value); }
		public AnchoredObjectSetting AnchoredObjectSettings { get => Get<AnchoredObjectSetting>(); set => Set(value); }
		public ObjectStyle AppliedObjectStyle { get => Get<ObjectStyle>(); set => Set(value); }
		public void ApplyObjectStyle(ObjectStyle arg1, bool arg2, bool arg3) => Record(nameof(ApplyObjectStyle));
		public void BringToFront(object arg1) => Record(nameof(BringToFront));
		public Characters Characters { get => Get<Characters>(); set => Set(value); }
		public object Contents { get => Get<object>(); set => Set(value); }
		public void Delete() => Record(nameof(Delete));
		public TextFrame EndTextFrame { get => Get<TextFrame>(); set => Set(value); }
		public object FillColor { get => Get<object>(); set => Set(value); }
		public double FillTint { get => Get<double>(); set => Set(value); }
		public object FindText(object arg1) => Call<object>(nameof(FindText));
		public void Fit(idFitOptions arg1) => Record(nameof(Fit));
		public double[] GeometricBounds { get => Get<double[]>(); set => Set(value); }
		public Groups Groups { get => Get<Groups>(); set => Set(value); }
		public HiddenTexts HiddenTexts { get => Get<HiddenTexts>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public InsertionPoints InsertionPoints { get => Get<InsertionPoints>(); set => Set(value); }
		public Layer ItemLayer { get => Get<Layer>(); set => Set(value); }
		public Lines Lines { get => Get<Lines>(); set => Set(value); }
		public void Move(object arg1, object arg2) => Record(nameof(Move));
		public string Name { get => Get<string>(); set => Set(value); }
		public object NextTextFrame { get => Get<object>(); set => Set(value); }
		public object Overflows { get => Get<object>(); set => Set(value); }
		public object Overridden { get => Get<object>(); set => Set(value); }
		public PageItems PageItems { get => Get<PageItems>(); set => Set(value); }
		public Paragraphs Paragraphs { get => Get<Paragraphs>(); set => Set(value); }
		public Page ParentPage { get => Get<Page>(); set => Set(value); }
		public Story ParentStory { get => Get<Story>(); set => Set(value); }
		public object Place(string arg1, bool arg2) => Call<object>(nameof(Place));
		public object PreviousTextFrame { get => Get<object>(); set => Set(value); }
		public void Recompose() => Record(nameof(Recompose));
		public void Select(idSelectionOptions arg1) => Record(nameof(Select));
		public void SendToBack(object arg1) => Record(nameof(SendToBack));
		public TextFrame StartTextFrame { get => Get<TextFrame>(); set => Set(value); }
		public double StrokeWeight { get => Get<double>(); set => Set(value); }
		public Tables Tables { get => Get<Tables>(); set => Set(value); }
		public TextColumns TextColumns { get => Get<TextColumns>(); set => Set(value); }
		public object TextFrameIndex { get => Get<object>(); set => Set(value); }
		public TextFramePreference TextFramePreferences { get => Get<TextFramePreference>(); set => Set(value); }
		public TextStyleRanges TextStyleRanges { get => Get<TextStyleRanges>(); set => Set(value); }
		public TextWrapPreference TextWrapPreferences { get => Get<TextWrapPreference>(); set => Set(value); }
		public Texts Texts { get => Get<Texts>(); set => Set(value); }
		public bool Visible { get => Get<bool>(); set => Set(value); }
		public Words Words { get => Get<Words>(); set => Set(value); }
	}
}
