// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class EndnoteTextFrame : PageItem
	{
		public double AbsoluteRotationAngle { get => Get<double>(); set => Set(value); }
		public Objects AllPageItems => Get<Objects>();
		public ObjectStyle AppliedObjectStyle { get => Get<ObjectStyle>(); set => Set(value); }
		public Characters Characters => Get<Characters>();
		public dynamic Contents { get => Get<object>(); set => Set((object)value); }
		public TextFrame EndTextFrame => Get<TextFrame>();
		public dynamic FillColor { get => Get<object>(); set => Set((object)value); }
		public double FillTint { get => Get<double>(); set => Set(value); }
		public double[] GeometricBounds { get => Get<double[]>(); set => Set(value); }
		public InsertionPoints InsertionPoints => Get<InsertionPoints>();
		public Layer ItemLayer => Get<Layer>();
		public Lines Lines => Get<Lines>();
		public void Move(object arg1, object arg2) => Record(nameof(Move));
		public string Name { get => Get<string>(); set => Set(value); }
		public dynamic NextTextFrame { get => Get<object>(); set => Set((object)value); }
		public bool Overflows => Get<bool>();
		public Paragraphs Paragraphs => Get<Paragraphs>();
		public Page ParentPage => Get<Page>();
		public object Place(string arg1, bool arg2) => Call<object>(nameof(Place));
		public dynamic PreviousTextFrame { get => Get<object>(); set => Set((object)value); }
		public void SendToBack(object arg1) => Record(nameof(SendToBack));
		public TextFrame StartTextFrame => Get<TextFrame>();
		public double StrokeWeight { get => Get<double>(); set => Set(value); }
		public TextColumns TextColumns => Get<TextColumns>();
		public TextStyleRanges TextStyleRanges => Get<TextStyleRanges>();
		public Texts Texts => Get<Texts>();
		public bool Visible { get => Get<bool>(); set => Set(value); }
		public Words Words => Get<Words>();
	}
}
