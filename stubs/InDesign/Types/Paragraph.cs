// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Paragraph : TextRange
	{
		public bool AlignToBaseline { get => Get<bool>(); set => Set(value); }
		public object AllGraphics => Get<object>();
		public object AllPageItems => Get<object>();
		public object AppliedCharacterStyle => Get<object>();
		public object AppliedConditions => Get<object>();
		public object AppliedFont => Get<object>();
		public object AppliedLanguage => Get<object>();
		public ParagraphStyle AppliedParagraphStyle { get => Get<ParagraphStyle>(); set => Set(value); }
		public object Ascent => Get<object>();
		public double AutoLeading => Get<double>();
		public object BaselineShift => Get<object>();
		public idListType BulletsAndNumberingListType => Get<idListType>();
		public object Composer => Get<object>();
		public object Descent => Get<object>();
		public double DesiredGlyphScaling { get => Get<double>(); set => Set(value); }
		public object DesiredLetterSpacing => Get<object>();
		public double DesiredWordSpacing { get => Get<double>(); set => Set(value); }
		public object DropCapCharacters => Get<object>();
		public object DropCapLines => Get<object>();
		public object DropCapStyle => Get<object>();
		public object EndHorizontalOffset => Get<object>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public object FillColor => Get<object>();
		public object FirstLineIndent => Get<object>();
		public object FontStyle => Get<object>();
		public Groups Groups => Get<Groups>();
		public HiddenTexts HiddenTexts => Get<HiddenTexts>();
		public object HorizontalOffset => Get<object>();
		public object HorizontalScale => Get<object>();
		public object Hyphenation => Get<object>();
		public object IgnoreEdgeAlignment => Get<object>();
		public object Justification => Get<object>();
		public bool KeepAllLinesTogether => Get<bool>();
		public object KeepFirstLines => Get<object>();
		public int KeepLastLines => Get<int>();
		public bool KeepLinesTogether { get => Get<bool>(); set => Set(value); }
		public int KeepWithNext => Get<int>();
		public object KeepWithPrevious => Get<object>();
		public object KerningMethod => Get<object>();
		public object LastLineIndent => Get<object>();
		public double Leading { get => Get<double>(); set => Set(value); }
		public object LeftIndent => Get<object>();
		public int Length => Get<int>();
		public double MaximumGlyphScaling { get => Get<double>(); set => Set(value); }
		public object MaximumLetterSpacing => Get<object>();
		public double MaximumWordSpacing { get => Get<double>(); set => Set(value); }
		public double MinimumGlyphScaling { get => Get<double>(); set => Set(value); }
		public object MinimumLetterSpacing => Get<object>();
		public double MinimumWordSpacing { get => Get<double>(); set => Set(value); }
		public object NoBreak => Get<object>();
		public PageItems PageItems => Get<PageItems>();
		public object ParagraphShadingColor => Get<object>();
		public object ParagraphShadingTint => Get<object>();
		public double PointSize { get => Get<double>(); set => Set(value); }
		public object Position => Get<object>();
		public object RightIndent => Get<object>();
		public object RuleAbove => Get<object>();
		public object RuleBelow => Get<object>();
		public object SpaceAfter => Get<object>();
		public object SpaceBefore => Get<object>();
		public idStartParagraph StartParagraph => Get<idStartParagraph>();
		public Tables Tables => Get<Tables>();
		public TextFrames TextFrames => Get<TextFrames>();
		public double Tracking { get => Get<double>(); set => Set(value); }
		public object VerticalScale => Get<object>();
	}
}
