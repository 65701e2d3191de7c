// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Paragraph : TextRange
	{
		public bool AlignToBaseline { get => Get<bool>(); set => Set(value); }
		public object AllGraphics { get => Get<object>(); set => Set(value); }
		public object AllPageItems { get => Get<object>(); set => Set(value); }
		public object AppliedCharacterStyle { get => Get<object>(); set => Set(value); }
		public object AppliedConditions { get => Get<object>(); set => Set(value); }
		public object AppliedFont { get => Get<object>(); set => Set(value); }
		public object AppliedLanguage { get => Get<object>(); set => Set(value); }
		public ParagraphStyle AppliedParagraphStyle { get => Get<ParagraphStyle>(); set => Set(value); }
		public object Ascent { get => Get<object>(); set => Set(value); }
		public double AutoLeading { get => Get<double>(); set => Set(value); }
		public object BaselineShift { get => Get<object>(); set => Set(value); }
		public idListType BulletsAndNumberingListType { get => Get<idListType>(); set => Set(value); }
		public object Composer { get => Get<object>(); set => Set(value); }
		public object Descent { get => Get<object>(); set => Set(value); }
		public double DesiredGlyphScaling { get => Get<double>(); set => Set(value); }
		public object DesiredLetterSpacing { get => Get<object>(); set => Set(value); }
		public double DesiredWordSpacing { get => Get<double>(); set => Set(value); }
		public object DropCapCharacters { get => Get<object>(); set => Set(value); }
		public object DropCapLines { get => Get<object>(); set => Set(value); }
		public object DropCapStyle { get => Get<object>(); set => Set(value); }
		public object EndHorizontalOffset { get => Get<object>(); set => Set(value); }
		public EventListeners EventListeners { get => Get<EventListeners>(); set => Set(value); }
		public Events Events { get => Get<Events>(); set => Set(value); }
		public object FillColor { get => Get<object>(); set => Set(value); }
		public object FirstLineIndent { get => Get<object>(); set => Set(value); }
		public object FontStyle { get => Get<object>(); set => Set(value); }
		public Groups Groups { get => Get<Groups>(); set => Set(value); }
		public HiddenTexts HiddenTexts { get => Get<HiddenTexts>(); set => Set(value); }
		public object HorizontalOffset { get => Get<object>(); set => Set(value); }
		public object HorizontalScale { get => Get<object>(); set => Set(value); }
		public object Hyphenation { get => Get<object>(); set => Set(value); }
		public object IgnoreEdgeAlignment { get => Get<object>(); set => Set(value); }
		public object Justification { get => Get<object>(); set => Set(value); }
		public bool KeepAllLinesTogether { get => Get<bool>(); set => Set(value); }
		public object KeepFirstLines { get => Get<object>(); set => Set(value); }
		public int KeepLastLines { get => Get<int>(); set => Set(value); }
		public bool KeepLinesTogether { get => Get<bool>(); set => Set(value); }
		public int KeepWithNext { get => Get<int>(); set => Set(value); }
		public object KeepWithPrevious { get => Get<object>(); set => Set(value); }
		public object KerningMethod { get => Get<object>(); set => Set(value); }
		public object LastLineIndent { get => Get<object>(); set => Set(value); }
		public double Leading { get => Get<double>(); set => Set(value); }
		public object LeftIndent { get => Get<object>(); set => Set(value); }
		public int Length { get => Get<int>(); set => Set(value); }
		public double MaximumGlyphScaling { get => Get<double>(); set => Set(value); }
		public object MaximumLetterSpacing { get => Get<object>(); set => Set(value); }
		public double MaximumWordSpacing { get => Get<double>(); set => Set(value); }
		public double MinimumGlyphScaling { get => Get<double>(); set => Set(value); }
		public object MinimumLetterSpacing { get => Get<object>(); set => Set(value); }
		public double MinimumWordSpacing { get => Get<double>(); set => Set(value); }
		public object NoBreak { get => Get<object>(); set => Set(value); }
		public PageItems PageItems { get => Get<PageItems>(); set => Set(value); }
		public object ParagraphShadingColor { get => Get<object>(); set => Set(value); }
		public object ParagraphShadingTint { get => Get<object>(); set => Set(value); }
		public double PointSize { get => Get<double>(); set => Set(value); }
		public object Position { get => Get<object>(); set => Set(value); }
		public object RightIndent { get => Get<object>(); set => Set(value); }
		public object RuleAbove { get => Get<object>(); set => Set(value); }
		public object RuleBelow { get => Get<object>(); set => Set(value); }
		public object SpaceAfter { get => Get<object>(); set => Set(value); }
		public object SpaceBefore { get => Get<object>(); set => Set(value); }
		public idStartParagraph StartParagraph { get => Get<idStartParagraph>(); set => Set(value); }
		public Tables Tables { get => Get<Tables>(); set => Set(value); }
		public TextFrames TextFrames { get => Get<TextFrames>(); set => Set(value); }
		public double Tracking { get => Get<double>(); set => Set(value); }
		public object VerticalScale { get => Get<object>(); set => Set(value); }
	}
}
