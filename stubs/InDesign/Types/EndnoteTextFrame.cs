// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class EndnoteTextFrame : PageItem
	{
		public Characters Characters => Get<Characters>();
		public dynamic Contents { get => Get<object>(); set => Set((object)value); }
		public TextFrame EndTextFrame { get => Get<TextFrame>(); set => Set(value); }
		public InsertionPoints InsertionPoints => Get<InsertionPoints>();
		public Lines Lines => Get<Lines>();
		public dynamic NextTextFrame { get => Get<object>(); set => Set((object)value); }
		/// <summary>
		/// Settable in this stub, while the host reports overflow read-only from its text layout.
		/// </summary>
		public bool Overflows { get => Get<bool>(); set => Set(value); }
		public Paragraphs Paragraphs => Get<Paragraphs>();
		public dynamic PreviousTextFrame { get => Get<object>(); set => Set((object)value); }
		public TextFrame StartTextFrame { get => Get<TextFrame>(); set => Set(value); }
		public TextColumns TextColumns => Get<TextColumns>();
		public TextStyleRanges TextStyleRanges => Get<TextStyleRanges>();
		public Texts Texts => Get<Texts>();
		public Words Words => Get<Words>();
	}
}
